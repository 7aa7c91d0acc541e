Option Explicit On
Option Strict On

Imports System.Runtime.CompilerServices

Namespace Log
Public Interface ILogSencillo2020
  Inherits IDisposable

#Region "Propiedades"
  Property ZClienteQueEjecutaEsteLog As String

#End Region
#Region "Métodos"
  Sub WriteEntry(paramTextoDelEvento As String)
  Sub WriteEntry(paramEntryType As MyEventLogEntryType, paramFormato As String, ParamArray paramArgs() As Object)
  Sub WriteEntry(paramFormato As String, ParamArray ParamArgs() As Object)
  Sub WriteEntry(paramEntryType As MyEventLogEntryType, paramLocalizacionDelEvento As String, paramTextoDelEvento As String)
  ''' <summary>
  ''' The returned Task lets callers wait on the write and catch its errors.
  ''' </summary>
  Function WriteEntryAsyncrono(paramEntryType As MyEventLogEntryType, paramLocalizacionDelEvento As String, paramTextoDelEvento As String) As System.Threading.Tasks.Task

  ''' <summary>
  ''' When the caller omits the last argument, the compiler fills it with the calling source file's
  ''' full path. Passing a value explicitly replaces it.
  ''' </summary>
  Sub WriteEntryInfo(paramTextoDelEvento As String, <CallerFilePath()> Optional paramRutaCompletaClaseLlamadora As String = Nothing)
  Sub WriteEntryError(paramTextoDelEvento As String, <CallerFilePath()> Optional paramRutaCompletaClaseLlamadora As String = Nothing)
  Sub WriteEntryWarning(paramTextoDelEvento As String, <CallerFilePath()> Optional paramRutaCompletaClaseLlamadora As String = Nothing)

  Sub WriteEntry(paramLineaLog As LineaLog2020)
  Function WriteEntryAsyncrono(paramLineaLog As LineaLog2020) As System.Threading.Tasks.Task

  Sub Flush()

  Sub Close()

  ReadOnly Property IsDisposed As Boolean

#End Region

End Interface
End Namespace
