' Provides two pieces of the logging support: an exception raised when writing the log fails, and
' a logger that discards everything. The exception builds its whole message once, in the shared
' ComponerMensajeERROR, from the log and backup file names, the backup flag, the default
' extension, whether a StreamWriter exists, a user message and an optional caught exception. The
' same values are then kept in properties for callers that catch it. The null logger implements
' ILogSencillo2020 with empty bodies and completed tasks, so code can log unconditionally when
' logging is switched off.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices

Namespace Log
''' <summary>
''' Clase LogSencillo2020Exception es una excepcion Runtime (Unchease).
''' Ver: https://msdn.microsoft.com/en-us/library/87cdya3t.aspx
''' </summary>
<Serializable>
Public Class LogSencillo2020Exception
    Inherits Exception

    ''' <summary>
    ''' Keeps this default when the inner-exception constructor is used, while the full constructor
    ''' replaces it with whatever it is given.
    ''' </summary>
    Public Property ExtensionPorDefecto As String = "LandavelLog"

    ''' <summary>
    ''' Both file names start from CreateNew. Each is replaced by the Clone of its argument only
    ''' when that argument is not Nothing.
    ''' </summary>
    Public Property NombreDeFicheroLogUsado As NomFic.NombreDeFichero2020 = NomFic.NombreDeFichero2020.CreateNew()

    Public Property NombreCompletoFicheroBack As NomFic.NombreDeFichero2020 = NomFic.NombreDeFichero2020.CreateNew()

    Public Property SemaforoCopiaSeguridadRealizada As Boolean

#Region "ContructoresSobrecargados"

    ''' <summary>
    ''' Shared because it runs inside the base constructor call, before the instance exists. The
    ''' text has sections separated by "----": a header with the local time, the working values, the
    ''' user message, the system exception, and then a closing "/ Eof" line.
    ''' </summary>
    Private Shared Function ComponerMensajeERROR(ByVal paramNombreFicheroLog As NomFic.NombreDeFichero2020,
                                                 ByVal paramNombreFicheroBak As NomFic.NombreDeFichero2020,
                                                 ByVal paramSemaforoCopiaSeguridadRealizada As Boolean,
                                                 ByVal paramExtensionPorDefecto As String,
                                                 ByVal paramObjetoEscritor As StreamWriter,
                                                 ByVal paramMessageDeError As String,
                                                 ByVal paramExcepcion As Exception) As String

        Dim localTextoCompleto As String

        Using vStrinWriter As New StringWriter(CultureInfo.CurrentCulture)
            vStrinWriter.WriteLine("----")
            ' GetCurrentMethod here returns ComponerMensajeERROR itself, so the name printed is
            ' always that of its declaring class, LogSencillo2020Exception.
            vStrinWriter.WriteLine("Error [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
            ' Format "F" is the current culture's full date and long time pattern. The label is
            ' left-aligned in 16 characters.
            vStrinWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
            vStrinWriter.WriteLine("Se ha producido un error en el proceso escribir el LOG")
            vStrinWriter.WriteLine("----")
            vStrinWriter.WriteLine("Valores de trabajo de la clase")

            ' Each name falls into one of three cases: Nothing, IsEmpty, or usable. FullName is
            ' read only in the last case.
            If paramNombreFicheroLog Is Nothing Then
                vStrinWriter.WriteLine("Nombre Fichero LOG [{0}]", " Tiene un valor NULL")
            Else
                If paramNombreFicheroLog.IsEmpty Then
                    vStrinWriter.WriteLine("Nombre Fichero LOG [{0}]", "Esta declarado pero su variable interna FileInfo tiene un valor NULL")
                Else
                    vStrinWriter.WriteLine("Nombre Fichero LOG [{0}]", paramNombreFicheroLog.FullName)
                End If
            End If

            If paramNombreFicheroBak Is Nothing Then
                vStrinWriter.WriteLine("Nombre Fichero BAK [{0}]", " Tiene un valor NULL")
            Else
                If paramNombreFicheroBak.IsEmpty Then
                    vStrinWriter.WriteLine("Nombre Fichero BAK [{0}]", "Esta declarado pero su variable interna FileInfo tiene un valor NULL")
                Else
                    vStrinWriter.WriteLine("Nombre Fichero BAK [{0}]", paramNombreFicheroBak.FullName)
                End If
            End If

            vStrinWriter.WriteLine("Semáforo Copia Seguridad [{0}]", paramSemaforoCopiaSeguridadRealizada)
            vStrinWriter.WriteLine("Extension Por Defecto    [{0}]", paramExtensionPorDefecto)

            ' Reports only whether the writer exists; nothing is read from it.
            If paramObjetoEscritor Is Nothing Then
                vStrinWriter.WriteLine("El Objeto StreamWriter   [{0}]", "En NULL")
            Else
                vStrinWriter.WriteLine("El Objeto StreamWriter   [{0}]", "Si esta creado")
            End If

            vStrinWriter.WriteLine("----")

            ' A message that is blank or only whitespace counts as missing.
            If String.IsNullOrWhiteSpace(paramMessageDeError) Then
                vStrinWriter.WriteLine("Sin mensaje de error del usuario")
            Else
                vStrinWriter.WriteLine("Mensaje de error:")
                vStrinWriter.WriteLine(paramMessageDeError)
            End If

            vStrinWriter.WriteLine("----")

            ' Only the exception's type and Message are written, not its stack trace or its own
            ' inner exceptions.
            If paramExcepcion Is Nothing Then
                vStrinWriter.WriteLine("Sin mensaje de error del sistema (InnerException)")
            Else
                vStrinWriter.WriteLine("Mensaje de error del sistema (InnerException):")

                If paramExcepcion.GetType Is Nothing Then
                    vStrinWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                Else
                    vStrinWriter.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                End If

                vStrinWriter.WriteLine("Message del sistema:")
                vStrinWriter.WriteLine("{0}", paramExcepcion.Message)
            End If

            vStrinWriter.WriteLine("/ Eof")
            vStrinWriter.Flush()

            localTextoCompleto = vStrinWriter.ToString

        End Using

        Return localTextoCompleto
    End Function

    ''' <summary>
    ''' Protected, so only derived classes can create the exception with just the fixed message and
    ''' the default property values.
    ''' </summary>
    Protected Sub New()
        MyBase.New("Se ha producido un error en el proceso escribir el LOG")
    End Sub

    Public Sub New(ByVal paramNombreFicheroLog As NomFic.NombreDeFichero2020,
                   ByVal paramNombreFicheroBak As NomFic.NombreDeFichero2020,
                   ByVal paramSemaforoCopiaSeguridadRealizada As Boolean,
                   ByVal paramExtensionPorDefecto As String,
                   ByVal paramObjetoEscritor As StreamWriter,
                   ByVal paramMessageDeError As String,
                   ByVal paramExcepcion As Exception)

        ' The message has to be computed in the MyBase.New call, which must come first. The
        ' properties are therefore assigned after the text is fixed, and changing them later does
        ' not change Message.
        MyBase.New(ComponerMensajeERROR(paramNombreFicheroLog, paramNombreFicheroBak, paramSemaforoCopiaSeguridadRealizada, paramExtensionPorDefecto, paramObjetoEscritor, paramMessageDeError, paramExcepcion))

        If paramNombreFicheroLog IsNot Nothing Then Me.NombreDeFicheroLogUsado = paramNombreFicheroLog.Clone
        If paramNombreFicheroBak IsNot Nothing Then Me.NombreCompletoFicheroBack = paramNombreFicheroBak.Clone
        Me.SemaforoCopiaSeguridadRealizada = paramSemaforoCopiaSeguridadRealizada
        ' Unlike the names, the extension is taken as given, so Nothing or empty replaces
        ' "LandavelLog".
        Me.ExtensionPorDefecto = paramExtensionPorDefecto
    End Sub

    ''' <summary>
    ''' Constructor de esta excepcion basandonos en la excepcion capturada
    ''' </summary>
    ''' <param name="paramInnerException"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal paramInnerException As Exception)
        ' paramInnerException must not be Nothing, because its Message is read before the base
        ' constructor runs. Only its type and message go into the report; it is not passed on as
        ' the base InnerException. The properties keep their defaults, including "LandavelLog",
        ' although the report shows an empty extension.
        MyBase.New(ComponerMensajeERROR(Nothing, Nothing, False, String.Empty, Nothing, paramInnerException.Message, paramInnerException))
    End Sub

#End Region

End Class

''' <summary>
''' Clase para que cuando se desactiva el LOG usamos ESTA CLASE
''' No hacer nada de nada.
''' </summary>
''' <remarks></remarks>
Public Class LogSencillo2020Null
    Implements ILogSencillo2020
    Implements IDisposable

#Region "Propiedades"

    ''' <summary>
    ''' Only stored. Nothing in this class reads it, and Dispose resets it to Nothing.
    ''' </summary>
    Public Property ZClienteQueEjecutaEsteLog() As String Implements ILogSencillo2020.ZClienteQueEjecutaEsteLog

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "Implements from ILogSencillo2020"

    ''' <summary>
    ''' This and every other WriteEntry overload, together with the level-specific writers below,
    ''' discard their arguments, so format strings and arguments are never checked or formatted.
    ''' </summary>
    Public Sub WriteEntry(ByVal paramTextoDelEvento As String) Implements ILogSencillo2020.WriteEntry

    End Sub

    Public Sub WriteEntry(ByVal paramEntryType As MyEventLogEntryType, ByVal paramFormato As String, ByVal ParamArray paramArgs() As Object) Implements ILogSencillo2020.WriteEntry

    End Sub

    Public Sub WriteEntry(ByVal paramFormato As String, ByVal ParamArray ParamArgs() As Object) Implements ILogSencillo2020.WriteEntry

    End Sub

    Public Sub WriteEntry(ByVal paramEntryType As MyEventLogEntryType,
                          ByVal paramLocalizacionDelEvento As String,
                          ByVal paramTextoDelEvento As String) Implements ILogSencillo2020.WriteEntry

    End Sub

    Public Function WriteEntryAsyncrono(ByVal paramEntryType As MyEventLogEntryType,
                                   ByVal paramLocalizacionDelEvento As String,
                                   ByVal paramTextoDelEvento As String) As System.Threading.Tasks.Task Implements ILogSencillo2020.WriteEntryAsyncrono
        ' Returns an already completed task, so callers that await it continue at once.
        Return System.Threading.Tasks.Task.CompletedTask
    End Function

    ''' <summary>
    ''' CallerFilePath makes the compiler pass the caller's source path when the argument is
    ''' omitted. The path is ignored, like the text.
    ''' </summary>
    Public Sub WriteEntryInfo(ByVal paramTextoDelEvento As String, <CallerFilePath> Optional ByVal paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryInfo

    End Sub

    Public Sub WriteEntryError(ByVal paramTextoDelEvento As String, <CallerFilePath> Optional ByVal paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryError

    End Sub

    Public Sub WriteEntryWarning(ByVal paramTextoDelEvento As String, <CallerFilePath> Optional ByVal paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryWarning

    End Sub

    ''' <summary>
    ''' Overridable, so a derived class can act on LineaLog2020 entries while the string overloads
    ''' stay no-ops.
    ''' </summary>
    Public Overridable Sub WriteEntry(ByVal paramLineaLog As LineaLog2020) Implements ILogSencillo2020.WriteEntry

    End Sub

    Public Overridable Function WriteEntryAsyncrono(ByVal paramLineaLog As LineaLog2020) As System.Threading.Tasks.Task Implements ILogSencillo2020.WriteEntryAsyncrono
        Return System.Threading.Tasks.Task.CompletedTask
    End Function

    Public Sub Flush() Implements ILogSencillo2020.Flush

    End Sub

    Public Sub Close() Implements ILogSencillo2020.Close

    End Sub

#End Region

#Region "Dispose para no generar warnig con la implementacion del factory"

    ''' <summary>
    ''' Pero no esta DISPOSE
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsDisposed() As Boolean Implements ILogSencillo2020.IsDisposed
        Get
            ' Reports False even after Dispose, because no disposed flag is kept.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Virtual dispose method
    ''' </summary>
    ''' <param name="paramQuienMeLLama"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

        ' Clears only the client name, with no guard, so repeated calls just clear it again.
        ZClienteQueEjecutaEsteLog = Nothing

    End Sub

    ''' <summary>
    ''' Free resources
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() _
    Implements IDisposable.Dispose

        ' Calls the overridable Dispose(True), so derived classes can add their own cleanup.
        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

#End Region

End Class
End Namespace
