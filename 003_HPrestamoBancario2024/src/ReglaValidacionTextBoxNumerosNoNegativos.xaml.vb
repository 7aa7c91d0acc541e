' Validates that a WPF bound value is non-empty, parses as a Decimal and is not negative. The text
' is first converted from Spanish-formatted form to invariant form and then parsed with the
' invariant culture. Empty or negative input and any exception each produce a failed result with a
' Spanish message.
Imports System.Globalization
Imports System.IO
Imports System.Windows.Controls

Public Class ReglaValidacionTextBoxNumerosNoNegativos
    Inherits ValidationRule

    Public Overrides Function Validate(value As Object, cultureInfo As CultureInfo) As ValidationResult
        ' Starts as valid, and only the failing branches replace it.
        Dim resultadoValidacion As ValidationResult = ValidationResult.ValidResult
        Try
            ' A null value throws here, and the catch block reports it as a format error.
            Dim stringEntrante As String = value.ToString()
            stringEntrante = Util.Converter.StringToStringFormateadoEspañolConverter.ConvertBackToStringInvariante(stringEntrante)

            If String.IsNullOrWhiteSpace(stringEntrante) Then
                resultadoValidacion = New ValidationResult(False,
                                                           "No se permiten entradas vacías")
            Else
                Dim elNumero As Decimal
                ' The text is now in invariant form ("10,000.00"), so it is read as invariant.
                elNumero = Decimal.Parse(stringEntrante, CultureInfo.InvariantCulture)
                ' Zero is accepted: "0" parses to 0, which is not below 0.
                If elNumero < 0 Then
                    resultadoValidacion = New ValidationResult(False,
                                                               "No se permiten números negativos")
                End If
            End If

        Catch ex As Exception
            Dim mensaje As String
            ' The message is built line by line and starts with a blank line, followed by the
            ' exception's own message.
            Using sw As New StringWriter
                sw.WriteLine()
                sw.WriteLine("La cadena no tiene el formato numérico adecuado")
                sw.WriteLine("No se permiten caracteres (solo números)")
                sw.WriteLine(ex.Message)
                sw.Flush()
                mensaje = sw.ToString
            End Using
            resultadoValidacion = New ValidationResult(False,
                                                       mensaje)
        End Try
        Return resultadoValidacion
    End Function

End Class
