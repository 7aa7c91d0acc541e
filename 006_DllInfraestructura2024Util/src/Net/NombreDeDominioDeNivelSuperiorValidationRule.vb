Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace Net

    ''' <summary>
    ''' Top-level domain name, with its dot: ".com", ".es", or an internationalised ".xn--..." one.
    ''' After the dot come 2 to 63 letters, or "xn--" and letters, digits or hyphens.
    ''' </summary>
    Public NotInheritable Class NombreDeDominioDeNivelSuperiorValidationRule
        Inherits System.Windows.Controls.ValidationRule

        Private Const EXPRESION_NOMBRE_DOMINIO As String = "^\.([a-z]{2,63}|xn--[a-z0-9-]{1,59})$"

        Public Shared Function IsValid(ByVal paramTexto As String) As Boolean
            If String.IsNullOrWhiteSpace(paramTexto) Then Return False
            Return Regex.IsMatch(paramTexto, EXPRESION_NOMBRE_DOMINIO, RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant)
        End Function

        Public Overrides Function Validate(ByVal value As Object, ByVal cultureInfo As CultureInfo) As ValidationResult
            If IsValid(Convert.ToString(value)) Then Return ValidationResult.ValidResult
            Return New ValidationResult(False, String.Format(CultureInfo.CurrentCulture,
                "El Nombre de Dominio de NivelSuperior [{0}] no tiene un formato correcto", value))
        End Function

    End Class

End Namespace
