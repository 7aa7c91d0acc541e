' Defines the exception raised when writing to the in-memory report log fails; its message is a
' multi-line diagnostic text built before the base constructor runs. Both public constructors pass
' their arguments to the Shared ComponerMensajeERROR. It writes the class name and local time,
' then says whether the log object's writers, header text and counters are set. It ends with the
' failing function, the caller's message and the inner exception's type and message. The protected
' constructor uses a fixed message instead.
Imports System.Globalization
Imports System.IO

Namespace Log
 ''' <summary>
 ''' Definicion de la excepcion de errores producidos en el objeto de LOG a fichero
 ''' </summary>
<Serializable()>
 Public Class LogParaInformesBaseException2025
  Inherits System.Exception

  ''' <summary>
  ''' Permite producir la cadena que produce el error a presentar por pantalla (MessageBox)
  ''' </summary>
  Private Shared Function ComponerMensajeERROR(ByVal ObjetoInformeLogBase2025 As LogParaInformesBase2025, ByVal paramFuncionDondeOcurreElError As String, ByVal paramMessageDeError As String, ByVal paramExcepcion As Exception) As String
   ' The writer formats with the current culture so dates follow the user's locale, and the Return
   ' inside Using takes the text before disposal.
   Using swEscribirEn As New StringWriter(CultureInfo.CurrentCulture)

    swEscribirEn.WriteLine("----")
    ' GetCurrentMethod is this Shared function, so DeclaringType.Name is always this exception
    ' class's name, not the log class's.
    swEscribirEn.WriteLine("Error [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
    ' The {0,-16} item left-aligns the label in a 16-character field so the values line up; "F" is
    ' the culture's full date and long time pattern.
    swEscribirEn.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
    swEscribirEn.WriteLine("Se ha producido un error al realizarse una de escritura en un log (2025) en memoria")
    swEscribirEn.WriteLine("----")
    swEscribirEn.WriteLine("Valores de trabajo de la clase")

    ' A Nothing log object gets one line and skips all the member checks below.
    If ObjetoInformeLogBase2025 Is Nothing Then
     swEscribirEn.WriteLine("El ObjetoInformeLogBase2025 que hace la atrea de escribir un texto en un log en memoria tiene un valor NULL")
    Else
     swEscribirEn.WriteLine("Objeto StringWriter estandard en el que escribimos el texto para devolver el informe")
     If ObjetoInformeLogBase2025.ObjetoContenidoStringWriter Is Nothing Then
      swEscribirEn.WriteLine("ObjetoContenidoStringWriter tiene un valor NULL")
     Else
      swEscribirEn.WriteLine("ObjetoContenidoStringWriter esta definido")
     End If

     swEscribirEn.WriteLine("Objeto [TextWriter.SynchronizedWriter] para escribir un texto en ambientes multihilo")
     If ObjetoInformeLogBase2025.ObjetoContenidoSynchronizedWriter Is Nothing Then
      swEscribirEn.WriteLine("ObjetoContenidoSynchronizedWriter tiene un valor NULL")
     Else
      swEscribirEn.WriteLine("ObjetoContenidoSynchronizedWriter esta definido")
      If ObjetoInformeLogBase2025.ObjetoContenidoSynchronizedWriter.ToString.Length > 0 Then
       swEscribirEn.WriteLine("ObjetoContenidoSynchronizedWriter tiene [{0}] caracteres", ObjetoInformeLogBase2025.ObjetoContenidoSynchronizedWriter.ToString.Length)
      End If
     End If

     swEscribirEn.WriteLine(" [MustOverride] El texto que esta en el encabezado del informe y explica brevemente que contiene el informe")
     ' Nothing, empty and blank-only headers are reported alike, so only a header with visible
     ' text gets its length printed, e.g. "  Ventas" reports 8 because leading spaces count.
     If String.IsNullOrWhiteSpace(ObjetoInformeLogBase2025.TextoEncabezadoDelInfome) Then
      swEscribirEn.WriteLine("El texto del encabezado tiene un valor NULL, esta vacío, o son espacios en blanco")
     Else
      If ObjetoInformeLogBase2025.TextoEncabezadoDelInfome.Length > 0 Then
       swEscribirEn.WriteLine("El texto del encabezado tiene [{0}] caracteres", ObjetoInformeLogBase2025.TextoEncabezadoDelInfome.Length)
      End If
     End If

     swEscribirEn.WriteLine(" Diccionario para acumular los contadores de aceptados, rechazados, erróneos, etc")
     If ObjetoInformeLogBase2025.Contadores Is Nothing Then
      swEscribirEn.WriteLine("el objeto Contadores tiene un valor NULL")
     Else
      swEscribirEn.WriteLine("el objeto Contadores esta definido")
     End If

    End If

    swEscribirEn.WriteLine("----")

    ' Blank or Nothing arguments fall back to a fixed sentence, so each section always prints a
    ' line.
    If Not String.IsNullOrWhiteSpace(paramFuncionDondeOcurreElError) Then
     swEscribirEn.WriteLine("Fuincion donde se produce el error: [{0}] ", paramFuncionDondeOcurreElError)
    Else
     swEscribirEn.WriteLine("No esta definida la situacion del error")
    End If

    If Not String.IsNullOrWhiteSpace(paramMessageDeError) Then
     swEscribirEn.WriteLine("Mensaje de error:")
     swEscribirEn.WriteLine(paramMessageDeError)
    Else
     swEscribirEn.WriteLine("Sin mensaje de error del usuario")
    End If

    swEscribirEn.WriteLine("----")
    ' Only the exception's type and Message are written; its stack trace and nested inner
    ' exceptions are not included.
    If Not paramExcepcion Is Nothing Then
     swEscribirEn.WriteLine("Mensaje de error del sistema (InnerException):")
     If paramExcepcion.GetType Is Nothing Then
      swEscribirEn.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
     Else
      swEscribirEn.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
     End If

     swEscribirEn.WriteLine("Message del sistema:")
     swEscribirEn.WriteLine("{0}", paramExcepcion.Message)
    Else
     swEscribirEn.WriteLine("Sin mensaje de error del sistema (InnerException)")
    End If

    swEscribirEn.WriteLine("/ Eof")
    Call swEscribirEn.Flush()

    Return swEscribirEn.ToString

   End Using

  End Function

  ''' <summary>
  ''' Constructor vacio de la clase
  ''' </summary>
  Protected Sub New()
   ' Leaves InnerException as Nothing and carries no diagnostic details; being Protected, only
   ' derived classes can call it.
   MyBase.New("Se ha producido un error al realizarse una operación de escritura en memoria del LOG 2025")
  End Sub

  ''' <summary>
  ''' Información para la muestra por pantalla de los resultados
  ''' </summary>
  Public Sub New(ByVal miLogParaInformesBase As LogParaInformesBase2025, _
                 ByVal miMetodoError As String, _
                 ByVal miLinea As String, _
                 ByVal ex As Exception)
   ' MyBase.New must be the first statement, so the text is built by a Shared function;
   ' ex may be Nothing and becomes InnerException.
   MyBase.New(ComponerMensajeERROR(miLogParaInformesBase, miMetodoError, miLinea, ex), ex)
  End Sub

  ''' <summary>
  ''' Información para la muestra por pantalla de los resultados
  ''' </summary>
  Public Sub New(ByVal paramInnerException As Exception)
   ' The inner exception's Message also serves as the user message, so it appears under both
   ' headings, while the class section reports the log object as Nothing and the function line as
   ' undefined.
   MyBase.New(ComponerMensajeERROR(Nothing, Nothing, paramInnerException.Message, paramInnerException), paramInnerException)
  End Sub


 End Class


End Namespace
