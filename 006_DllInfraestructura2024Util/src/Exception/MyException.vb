' Builds a serializable exception whose message can be a formatted multi-line error report. The
' public constructor hands the source, target site, text and caught exception to GenerarMensaje.
' That method writes a header, the local time and a labelled line for each value, with a
' placeholder for blank ones. When an exception is given, it also writes that exception's type,
' source, stack trace, target site and message. The protected constructors instead take a plain
' message or reuse the inner exception's message.
Imports System.Globalization
Imports System.IO
Imports System.Reflection

Namespace Excepciones
<Serializable()>
Public Class MyException
  Inherits System.Exception

  ''' <summary>
  ''' Printed as the "Manejador del error" line of every report.
  ''' </summary>
  Private Const DESCRIPCION_TRABAJO_CLASE As String = "Clase Base que debe heredarse"

  ''' <summary>
  ''' Overridable HelpLink gets a default here, and the public constructor assigns the same value
  ''' again.
  ''' </summary>
  Public Overrides Property HelpLink As String = "https://docs.microsoft.com/es-es/dotnet/api/system.exception"
  ''' <summary>
  ''' Set only by the constructor taking message and inner exception and by the public constructor;
  ''' the other two leave it empty.
  ''' </summary>
  Public ReadOnly Property TextoDelError As String = String.Empty

#Region "Constructores"

  Protected Sub New()
    MyBase.New("Error no previsto")
  End Sub

  ''' <summary>
  ''' The checks run after the base exception is built and after TextoDelError is set; a blank
  ''' message or a missing inner exception makes construction throw ArgumentException instead.
  ''' </summary>
  Protected Friend Sub New(message As String, innerException As System.Exception)
    MyBase.New(message, innerException)
    ' Controlar que el message no sea nulo ni tenga espacios en blanco
    _TextoDelError = message
    If (String.IsNullOrWhiteSpace(message) = True) _
    Then Throw New ArgumentException("Falta un [Mensaje] describiendo el error", NameOf(message))

    ' Controlar que la excepcion que contiene el error sea distinto de [Nothing]
    If (innerException Is Nothing) _
    Then Throw New ArgumentException("Falta el objeto [System.Exception] que contiene el error", innerException)
  End Sub

  ''' <summary>
  ''' The inner exception is dereferenced before the base constructor runs, so it must not be
  ''' Nothing.
  ''' </summary>
  Protected Sub New(ByVal innerException As System.Exception)
    MyBase.New(innerException.Message, innerException)
  End Sub

  Public Sub New(
    paramSource As String, paramTargetSite As String, paramTextoDelError As String,
    paramExcepcion As System.Exception)
    MyBase.New(GenerarMensaje(paramSource, paramTargetSite, paramTextoDelError, paramExcepcion), paramExcepcion)
    Me.HelpLink = "https://docs.microsoft.com/es-es/dotnet/api/system.exception"
    ' GenerarMensaje runs a second time here and reads the clock again, so TextoDelError and
    ' Message are built separately.
    _TextoDelError = GenerarMensaje(paramSource, paramTargetSite, paramTextoDelError, paramExcepcion)
    ' Hay que generar un mensaje, teniendo como base los datos que se han aportado

  End Sub
#End Region

  Private Overloads Shared Function GenerarMensaje(
    paramSource As String, paramTargetSite As String, paramTextoDelError As String,
    paramExcepcion As System.Exception) As String
    Dim Salida As String
    ' Labels are left-aligned in 20 columns and values bracketed, so "Source" with value x prints
    ' as Source, 14 spaces, then " : [x]".
    Dim mascara As String = "{0,-20} : [{1}]"
    Using sw As New StringWriter(CultureInfo.CurrentCulture)
      sw.WriteLine("----")
      sw.WriteLine("PROBLEMA - ERROR")
      sw.WriteLine("----")
      sw.WriteLine(mascara, "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
      sw.WriteLine(mascara, "Manejador del error", DESCRIPCION_TRABAJO_CLASE)
      ' GetCurrentMethod is GenerarMensaje itself, so this line always names MyException's module
      ' and type, even when a derived class is thrown.
      sw.WriteLine(mascara, "Situación", _
        $"{MethodBase.GetCurrentMethod().Module.Name} > {MethodBase.GetCurrentMethod().DeclaringType.Name} ")
      sw.WriteLine("----")
      sw.WriteLine(mascara, "Error local", "Lugar donde se produce el error")
      If String.IsNullOrWhiteSpace(paramSource) _
      Then sw.WriteLine(mascara, "Source", "No esta declarado") _
      Else sw.WriteLine(mascara, "Source", paramSource)
      If String.IsNullOrWhiteSpace(paramTargetSite) _
      Then sw.WriteLine(mascara, "TargetSite", "No esta declarada") _
      Else sw.WriteLine(mascara, "TargetSite", paramTargetSite)
      If String.IsNullOrWhiteSpace(paramTextoDelError) _
      Then sw.WriteLine(mascara, "TextoDelError", "No esta declarado") _
      Else sw.WriteLine(mascara, "Message", paramTextoDelError)

      If paramExcepcion IsNot Nothing Then
        sw.WriteLine("---")
        sw.WriteLine(mascara, "Error del sistema", "Descripción")
        ' Sacamos, de paramExcepcion, los siguientes datos: GetType, Source, StackTrace, TargetSite y Message
        If paramExcepcion.GetType Is Nothing _
        Then sw.WriteLine(mascara, "GetType", "No esta declarado") _
        Else sw.WriteLine(mascara, "GetType", paramExcepcion.GetType.ToString)
        ' Source, StackTrace and TargetSite lines are left out when Nothing, as StackTrace is for
        ' an exception that was never thrown.
        If paramExcepcion.Source IsNot Nothing _
        Then sw.WriteLine(mascara, "Source", paramExcepcion.Source.ToString)
        If paramExcepcion.StackTrace IsNot Nothing _
        Then sw.WriteLine(mascara, "StackTrace", paramExcepcion.StackTrace.ToString)
        If paramExcepcion.TargetSite IsNot Nothing _
        Then sw.WriteLine(mascara, "TargetSite", paramExcepcion.TargetSite.ToString)
        If String.IsNullOrWhiteSpace(paramExcepcion.Message) _
        Then sw.WriteLine(mascara, "Message", "No esta declarado") _
        Else sw.WriteLine(mascara, "Message", paramExcepcion.Message)

      End If
      sw.WriteLine("---")
      sw.WriteLine("/ Eof")
      sw.Flush()
      Salida = sw.ToString
    End Using
    Return Salida

  End Function

End Class
End Namespace
