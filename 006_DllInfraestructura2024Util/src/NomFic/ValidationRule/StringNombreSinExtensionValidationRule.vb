Imports System.Globalization
Imports System.IO

Namespace NomFic.ValidationRule

    ''' <summary>
    ''' Rules of the NAME (without path and extension) of a file: a text that is not blank and
    ''' holds no character that a file name cannot hold.
    ''' </summary>
    Public Class StringNombreSinExtensionValidationRule
        Inherits System.Windows.Controls.ValidationRule
        Implements IDisposable

        ''' <summary>
        ''' Returns ValidResult, or a failure whose ErrorContent is a multi-line text. Only the
        ''' first problem found is reported, and the blank check runs before the character check.
        ''' </summary>
        Public Overrides Function Validate(ByVal paramValue As Object, ByVal paramCultureInfo As CultureInfo) As ValidationResult
            ' TryCast gives Nothing for any value that is not a String, so a number or a FileInfo
            ' fails as blank instead of throwing.
            Dim textoAValidar As String = TryCast(paramValue, String)
            Dim problema As String = String.Empty

            If String.IsNullOrWhiteSpace(textoAValidar) Then
                problema = " El nombre debe ser un [String] que no sea NULL, ni esté vacío, ni sean espacios en blanco"
            ElseIf textoAValidar.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then
                problema = " El nombre contiene caracteres NO PERMITIDOS"
            End If

            ' An empty problema means both checks passed.
            If problema.Length = 0 Then Return ValidationResult.ValidResult

            ' A null culture falls back to CurrentCulture. The raw value is written through
            ' Convert.ToString, so Nothing shows as an empty text.
            Using sw As New StringWriter(If(paramCultureInfo, CultureInfo.CurrentCulture))
                sw.WriteLine()
                sw.WriteLine(NameOf(StringNombreSinExtensionValidationRule))
                sw.WriteLine(" Reglas del NOMBRE (sin extensión) de un nombre de fichero ")
                sw.WriteLine(" --> {0} ", Convert.ToString(paramValue))
                sw.WriteLine(problema)
                sw.WriteLine(" /Eof")
                sw.Flush()
                Return New ValidationResult(False, sw.ToString())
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
