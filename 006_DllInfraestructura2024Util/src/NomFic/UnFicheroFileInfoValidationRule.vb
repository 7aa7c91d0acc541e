Imports System.Globalization

Namespace NomFic

    ''' <summary>
    ''' Rule for the name of one file. It takes an UnFicheroFI, a FileInfo or a String with the full
    ''' name, and applies to its FileInfo the checks of NombreFicheroFileInfoValidationRule.
    ''' </summary>
    Public Class UnFicheroFileInfoValidationRule
        Inherits NombreFicheroFileInfoValidationRule

        Public Overrides Function Validate(ByVal paramValue As Object, ByVal paramCultureInfo As CultureInfo) As ValidationResult
            If TypeOf paramValue Is UnFicheroFI Then
                Return MyBase.Validate(CType(paramValue, UnFicheroFI).NombreFicheroFI, paramCultureInfo)
            End If
            If TypeOf paramValue Is String Then
                Return MyBase.Validate(New System.IO.FileInfo(CStr(paramValue)), paramCultureInfo)
            End If
            Return MyBase.Validate(paramValue, paramCultureInfo)
        End Function

    End Class

End Namespace
