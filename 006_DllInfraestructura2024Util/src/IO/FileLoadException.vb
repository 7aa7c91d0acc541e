' Defines an exception for failed text-file loads whose Message is a multi-line diagnostic report,
' built before the base constructor runs. Both public constructors pass their arguments through
' the shared ComponerMensajeERROR. It writes the file path, a clipped sample of the text read, the
' encoding, a caller message and the inner exception's type and message into a StringWriter. Each
' null or blank input gets a fixed sentence instead. The inner exception is also handed to the
' base class, so it stays reachable as InnerException.
Imports System.IO
Imports System.Text

Namespace IO

    <Serializable>
    Public Class FileLoadException
        Inherits Exception


        ''' <summary>
        ''' Shared because it is evaluated inside the MyBase.New argument list, where instance
        ''' members cannot be used yet. No argument is required: each Nothing produces a placeholder
        ''' line instead of a NullReferenceException.
        ''' </summary>
        Private Shared Function ComponerMensajeERROR(ByVal paramNombreFicheroOriginal As FileInfo,
                                                     ByVal paramTextoQueSeLeeDelDisco As String,
                                                     ByVal paramCodificacion As Encoding,
                                                     ByVal paramMessageDeError As String,
                                                     ByVal paramExcepcion As Exception) As String
            Dim Retorno As String

            Using miSW As StringWriter =
                    New StringWriter(Globalization.CultureInfo.CurrentCulture)
                miSW.WriteLine("----")
                ' GetCurrentMethod runs inside this method, so DeclaringType.Name always yields
                ' FileLoadException, never the type of the code that failed.
                miSW.WriteLine("Error [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                ' The label is left-aligned in a 16-character field, and the local time uses the
                ' current culture's full date/time pattern "F".
                miSW.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                miSW.WriteLine("Se ha producido un error al realizarse una operación LOAD de ficheros")
                miSW.WriteLine("----")
                miSW.WriteLine("Valores de trabajo de la clase")

                If paramNombreFicheroOriginal Is Nothing Then
                    miSW.WriteLine("Nombre original [{0}]", "Nombre original tiene un valor NULL")
                Else
                    miSW.WriteLine("Nombre original [{0}]", paramNombreFicheroOriginal.FullName)
                End If

                ' Null, empty and whitespace-only text all take the Else branch, so no excerpt is
                ' printed for them.
                If Not String.IsNullOrWhiteSpace(paramTextoQueSeLeeDelDisco) Then
                    Dim CantidadCaracteresMax As Integer
                    CantidadCaracteresMax = 120
                    ' Caps the excerpt at 120 characters so the Substring below never runs past
                    ' the end: a 300-character text prints its first 120, a 45-character text
                    ' prints all 45.
                    If paramTextoQueSeLeeDelDisco.Length < CantidadCaracteresMax Then CantidadCaracteresMax = paramTextoQueSeLeeDelDisco.Length
                    miSW.WriteLine("Recorte del texto que se LEE del disco:")
                    miSW.WriteLine("El texto tiene un tamaño de [{0}] caracteres", paramTextoQueSeLeeDelDisco.Length)
                    miSW.WriteLine("Se muestran únicamente [{0}]", CantidadCaracteresMax)
                    miSW.WriteLine("{0}", paramTextoQueSeLeeDelDisco.Substring(0, CantidadCaracteresMax))
                    miSW.WriteLine("/ Eof recorte")
                Else
                    miSW.WriteLine("El texto que se lee del disco tiene un valor [Null], [Empty ] o [WhiteSpace].")
                End If

                If paramCodificacion Is Nothing Then
                    miSW.WriteLine("El Objeto [Codificación] tiene un valor NULL. ")
                Else
                    miSW.WriteLine("Codificación : [{0}] ", paramCodificacion.ToString)
                End If

                miSW.WriteLine("----")
                If Not String.IsNullOrWhiteSpace(paramMessageDeError) Then
                    miSW.WriteLine("Mensaje de error:")
                    miSW.WriteLine(paramMessageDeError)
                Else
                    miSW.WriteLine("Sin mensaje de error del usuario")
                End If
                miSW.WriteLine("----")

                ' Only the inner exception's type and Message go into the report; its stack trace
                ' stays on the InnerException object.
                If paramExcepcion IsNot Nothing Then
                    miSW.WriteLine("Mensaje de error del sistema (InnerException):")
                    If paramExcepcion.GetType Is Nothing Then
                        miSW.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        miSW.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    End If

                    miSW.WriteLine("Message del sistema:")
                    miSW.WriteLine("{0}", paramExcepcion.Message)
                Else
                    miSW.WriteLine("Sin mensaje de error del sistema (InnerException)")
                End If

                miSW.WriteLine("/ Eof")
                miSW.Flush()
                ' Flush before ToString so the whole report is captured; the text is copied to
                ' Retorno before the Using disposes the writer.
                Retorno = miSW.ToString()
            End Using
            Return Retorno
        End Function

        ''' <summary>
        ''' Constructor Protegido para evitar fallo en serialización
        ''' https://docs.microsoft.com/en-us/visualstudio/code-quality/ca2229-implement-serialization-constructors?view=vs-2019
        ''' </summary>
        Protected Sub New()
            ' Protected, so only derived types can call it; it skips the report and uses a fixed
            ' sentence as Message.
            MyBase.New("Se ha producido un error al realizarse una operación LOAD de ficheros")
        End Sub

        Public Sub New(paramNombreFicheroOriginal As FileInfo,
                       paramTextoQueSeLeeDelDisco As String,
                       paramCodificacion As Encoding,
                       paramMessageDeError As String,
                       paramExcepcion As Exception)
            ' The report becomes Message and paramExcepcion becomes InnerException; every argument
            ' may be Nothing.
            MyBase.New(ComponerMensajeERROR(paramNombreFicheroOriginal,
                                           paramTextoQueSeLeeDelDisco,
                                           paramCodificacion,
                                           paramMessageDeError,
                                           paramExcepcion),
                       paramExcepcion)

        End Sub

        ''' <summary>
        ''' Wraps an existing exception: path, text and encoding are reported as missing, and the
        ''' inner exception's Message doubles as the caller message. The argument must not be
        ''' Nothing, because its Message is read while the report is built.
        ''' </summary>
        Public Sub New(paramInnerException As Exception)
            MyBase.New(ComponerMensajeERROR(Nothing, Nothing, Nothing, paramInnerException.Message, paramInnerException),
                       paramInnerException)

        End Sub

    End Class

End Namespace
