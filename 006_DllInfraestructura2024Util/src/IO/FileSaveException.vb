' Builds the exception raised when saving a file fails. Its message is a multi-line text report
' listing the file name, a cut of the text being written, the encoding, the caller's message and
' the inner exception's type and message. Both public constructors build that report through
' ComponerMensajeERROR. The protected constructor uses a fixed message instead. The class is
' marked Serializable.
Imports System.IO
Imports System.Globalization
Imports System.Reflection
Imports System.Text


Namespace IO
    ''' <summary>
    ''' Detecta los fallos en el ciclo de escritura de un fichero
    ''' </summary>
    ''' <remarks>Basado en un mensaje de error y un puntero al camino del fichero en cuestión</remarks>
    <Serializable>
    Public Class FileSaveException
        Inherits Exception


        ''' <summary>
        ''' The report is built section by section. Each block is separated by "----" lines, and a
        ''' Nothing value is reported with a fixed sentence rather than left out.
        ''' </summary>
        Private Shared Function ComponerMensajeERROR(ByVal paramNombreFicheroOriginal As FileInfo,
                                            paramTextoQueSeGrabaEnDisco As String,
                                            paramCodificacion As System.Text.Encoding,
                                            ByVal paramMessageDeError As String,
                                            ByVal paramExcepcion As System.Exception) As String

            Dim construccionCadena As String

            ' The writer takes the current culture, so the date below and the formatted numbers
            ' follow the user's regional settings.
            Using StringBuilderTempoInt As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)


                StringBuilderTempoInt.WriteLine("----")
                ' DeclaringType is the type that declares this Shared method, so the header reads
                ' FileSaveException even when the exception object is of a derived type.
                StringBuilderTempoInt.WriteLine("Error [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
                ' The "F" pattern prints the full local date with long time in the current
                ' culture.
                StringBuilderTempoInt.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F",
                                                    System.Globalization.CultureInfo.CurrentCulture))

                StringBuilderTempoInt.WriteLine("Se ha producido un error al realizarse una operación SAVE de ficheros")
                StringBuilderTempoInt.WriteLine("----")

                StringBuilderTempoInt.WriteLine("Valores de trabajo de la clase")

                If paramNombreFicheroOriginal Is Nothing Then
                    StringBuilderTempoInt.WriteLine("Nombre original [{0}]", "Nombre original tiene un valor NULL")
                Else
                    StringBuilderTempoInt.WriteLine("Nombre original [{0}]", paramNombreFicheroOriginal.FullName)
                End If

                ' Text that is only whitespace is treated as empty, so no cut is printed for it.
                If Not String.IsNullOrWhiteSpace(paramTextoQueSeGrabaEnDisco) Then

                    ' Only the first 120 characters are shown. A 300-character text prints 120; a
                    ' 50-character text prints all 50, because the count drops to the text's
                    ' length.
                    Dim caracteresDelResumen As Integer = 120
                    If paramTextoQueSeGrabaEnDisco.Length < caracteresDelResumen Then
                        caracteresDelResumen = paramTextoQueSeGrabaEnDisco.Length
                    End If
                    StringBuilderTempoInt.WriteLine("Recorte del texto que se graba en disco:")
                    StringBuilderTempoInt.WriteLine("El texto tiene un tamaño de [{0}] caracteres", paramTextoQueSeGrabaEnDisco.Length)
                    StringBuilderTempoInt.WriteLine("Se muestran únicamente [{0}]", caracteresDelResumen)
                    StringBuilderTempoInt.WriteLine("{0}", paramTextoQueSeGrabaEnDisco.Substring(0, caracteresDelResumen))
                    StringBuilderTempoInt.WriteLine("/ Eof recorte")

                Else

                    StringBuilderTempoInt.WriteLine("El texto que se va a grabar en disco tiene un valor [Null], [Empty ] o [WhiteSpace].")

                End If

                If paramCodificacion Is Nothing Then
                    StringBuilderTempoInt.WriteLine("El Objeto [Codificación] tiene un valor NULL. ")
                Else
                    ' The encoding is shown through its ToString.
                    StringBuilderTempoInt.WriteLine("Codificación : [{0}] ", paramCodificacion.ToString)


                End If


                StringBuilderTempoInt.WriteLine("----")


                ' This is the caller's message. A blank or whitespace-only message is reported as
                ' missing.
                If Not String.IsNullOrWhiteSpace(paramMessageDeError) Then
                    StringBuilderTempoInt.WriteLine("Mensaje de error:")
                    StringBuilderTempoInt.WriteLine(paramMessageDeError)
                Else
                    StringBuilderTempoInt.WriteLine("Sin mensaje de error del usuario")
                End If

                StringBuilderTempoInt.WriteLine("----")
                ' The inner exception's type and message are copied into the report, so they can
                ' be read without walking InnerException.
                If paramExcepcion IsNot Nothing Then

                    StringBuilderTempoInt.WriteLine("Mensaje de error del sistema (InnerException):")

                    If paramExcepcion.GetType Is Nothing Then
                        StringBuilderTempoInt.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        StringBuilderTempoInt.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    End If

                    StringBuilderTempoInt.WriteLine("Message del sistema:")
                    StringBuilderTempoInt.WriteLine("{0}", paramExcepcion.Message)

                Else
                    StringBuilderTempoInt.WriteLine("Sin mensaje de error del sistema (InnerException)")
                End If

                StringBuilderTempoInt.WriteLine("/ Eof")
                ' The writer is flushed and read before the Using block disposes it.
                StringBuilderTempoInt.Flush()
                construccionCadena = StringBuilderTempoInt.ToString
            End Using

            Return construccionCadena

        End Function

        ''' <summary>
        ''' This constructor skips the report and uses only the fixed sentence about a failed SAVE
        ''' operation.
        ''' </summary>
        Protected Sub New()
            MyBase.New("Se ha producido un error al realizarse una operación SAVE de ficheros")
        End Sub


        Public Sub New(paramNombreFicheroOriginal As System.IO.FileInfo,
                       paramTextoQueSeGrabaEnDisco As String,
                       paramCodificacion As System.Text.Encoding,
                       paramMessageDeError As String,
                       paramExcepcion As System.Exception)

            ' The report becomes Message, and paramExcepcion also becomes InnerException. Either
            ' value may be Nothing.
            MyBase.New(ComponerMensajeERROR(paramNombreFicheroOriginal,
                                            paramTextoQueSeGrabaEnDisco,
                                            paramCodificacion,
                                            paramMessageDeError,
                                            paramExcepcion), paramExcepcion)

        End Sub

        ''' <summary>
        ''' paramInnerException must not be Nothing, because its Message is read while the base
        ''' constructor arguments are being built.
        ''' </summary>
        Public Sub New(paramInnerException As Exception)

            MyBase.New(ComponerMensajeERROR(Nothing, Nothing, Nothing,
                                            paramInnerException.Message,
                                            paramInnerException),
                       paramInnerException)

        End Sub
    End Class

End Namespace
