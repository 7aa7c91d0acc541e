Imports System.Globalization
Imports System.IO

Namespace NomFic.ValidationRule

    ''' <summary>
    ''' Rules of the PATH of a full file name: a text that is not blank, and whose every sub-folder
    ''' (after the root) holds no character that a file name cannot hold.
    ''' </summary>
    Public Class StringRutaValidationRule
        Inherits System.Windows.Controls.ValidationRule
        Implements IDisposable

        ''' <summary>
        ''' Checks the blank case first. Then it walks the folders in order and stops at the first
        ''' one with a forbidden character, naming that folder in the message.
        ''' </summary>
        Public Overrides Function Validate(ByVal paramValue As Object, ByVal paramCultureInfo As CultureInfo) As ValidationResult
            ' Any value that is not a String becomes Nothing and so fails the blank check.
            Dim textoAValidar As String = TryCast(paramValue, String)
            If String.IsNullOrWhiteSpace(textoAValidar) Then
                Return New ValidationResult(False, ComponerMensaje(paramCultureInfo, Convert.ToString(paramValue),
                    " La ruta debe ser un [String] que no sea NULL, ni esté vacío, ni sean espacios en blanco"))
            End If

            ' Each folder name is tested against the file-name character set, not the path set. A
            ' dot, as in "net8.0-windows", therefore passes.
            For Each carpeta As String In New Enumerable.RutaToCarpetasEnumerable(textoAValidar)
                ' Because file-name characters are used, a separator or a ":" inside a single
                ' folder name makes it fail.
                If carpeta.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then
                    Return New ValidationResult(False, ComponerMensaje(paramCultureInfo, textoAValidar,
                        String.Format(CultureInfo.CurrentCulture, " El sub-directorio [{0}] contiene caracteres NO PERMITIDOS", carpeta)))
                End If
            Next

            Return ValidationResult.ValidResult
        End Function

        ''' <summary>
        ''' Builds the text shared by both failures. It writes a blank line, the class name, a
        ''' heading, the path, the problem and an end marker, each on its own line.
        ''' </summary>
        Private Shared Function ComponerMensaje(ByVal paramCultureInfo As CultureInfo, ByVal paramRuta As String, ByVal paramProblema As String) As String
            ' A null culture falls back to CurrentCulture for the writer's formatting.
            Using sw As New StringWriter(If(paramCultureInfo, CultureInfo.CurrentCulture))
                sw.WriteLine()
                sw.WriteLine(NameOf(StringRutaValidationRule))
                sw.WriteLine(" Reglas de la RUTA de un nombre de fichero ")
                sw.WriteLine(" --> {0} ", paramRuta)
                sw.WriteLine(paramProblema)
                sw.WriteLine(" /Eof")
                sw.Flush()
                Return sw.ToString()
            End Using
        End Function

        ''' <summary>
        ''' The rule holds no resources; Dispose only suppresses finalization.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
