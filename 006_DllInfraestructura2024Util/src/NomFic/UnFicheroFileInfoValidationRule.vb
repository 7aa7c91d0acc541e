Imports System.Globalization
Imports System.IO

Namespace NomFic

    ''' <summary>
    ''' Rule for the full name of one file. It takes an UnFicheroFI, a FileInfo or a String with the full
    ''' name. The folders (the program's own, e.g. bin\Debug\net8.0-windows) may hold dots: they are
    ''' refused only for characters that no file name may hold, and the checks of
    ''' NombreFicheroFileInfoValidationRule apply to the name under the root. A blank string or a path
    ''' with no file name is refused as [NULL].
    ''' </summary>
    Public Class UnFicheroFileInfoValidationRule
        Inherits NombreFicheroFileInfoValidationRule

        Public Overrides Function Validate(ByVal paramValue As Object, ByVal paramCultureInfo As CultureInfo) As ValidationResult
            If TypeOf paramValue Is UnFicheroFI Then
                paramValue = CType(paramValue, UnFicheroFI).NombreFicheroFI
            End If
            If TypeOf paramValue Is String Then
                paramValue = If(String.IsNullOrWhiteSpace(CStr(paramValue)), Nothing, New FileInfo(CStr(paramValue)))
            End If
            Dim _fi As FileInfo = TryCast(paramValue, FileInfo)
            ' A folder with a character no name may hold leaves the whole path to the base, which refuses it.
            If _fi IsNot Nothing AndAlso _fi.FullName.Substring(Path.GetPathRoot(_fi.FullName).Length).Split(Path.DirectorySeparatorChar).All(Function(_parte) _parte.IndexOfAny(Path.GetInvalidFileNameChars()) < 0) Then
                paramValue = If(Path.GetFileName(_fi.FullName).Length = 0, Nothing, New FileInfo(Path.Combine(Path.GetPathRoot(_fi.FullName), Path.GetFileName(_fi.FullName))))
            End If
            Return MyBase.Validate(paramValue, paramCultureInfo)
        End Function

    End Class

End Namespace
