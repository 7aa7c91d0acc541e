' Runs MimeTypeEsImagenValidationRule against Nothing and six fixed file paths, building one
' report with each result's ErrorContent on its own line. AuxTest creates a fresh rule for each
' case, so no result carries over between cases.
Imports System.IO
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Net.ValidationRule

Namespace Net.ValidationRule.Test

Friend Class MimeTypeEsImagenValidationRuleTest

    Shared Function Test() As String
        Using sw As StringWriter = New StringWriter
            ' Nothing goes to the FileInfo overload, which raises an ArgumentNullException and
            ' reports it as an invalid result instead of letting it propagate.
            sw.WriteLine(AuxTest(Nothing))
            Dim nombreFicheroSpring As String

            ' Only the extension is examined, so a missing file ending in ".JPG" is still judged
            ' by its extension. The next cases cover a file with no extension and one with an
            ' unregistered extension.
            nombreFicheroSpring = "F:\PruebasClaseImage\noExiste.JPG"
            Dim fileInfoLocal As FileInfo = New FileInfo(nombreFicheroSpring)
            sw.WriteLine(AuxTest(fileInfoLocal))

            nombreFicheroSpring = "F:\PruebasClaseImage\SinExtension"
            fileInfoLocal = New FileInfo(nombreFicheroSpring)
            sw.WriteLine(AuxTest(fileInfoLocal))

            nombreFicheroSpring = "F:\PruebasClaseImage\noRegistrada.xxx"
            fileInfoLocal = New FileInfo(nombreFicheroSpring)
            sw.WriteLine(AuxTest(fileInfoLocal))

            nombreFicheroSpring = "F:\PruebasClaseImage\Imagen01.JPG"
            fileInfoLocal = New FileInfo(nombreFicheroSpring)
            sw.WriteLine(AuxTest(fileInfoLocal))

            nombreFicheroSpring = "F:\PruebasClaseImage\LicenciaCreativeCommon.png"
            fileInfoLocal = New FileInfo(nombreFicheroSpring)
            sw.WriteLine(AuxTest(fileInfoLocal))

            nombreFicheroSpring = "F:\PruebasClaseImage\books.xml"
            fileInfoLocal = New FileInfo(nombreFicheroSpring)
            sw.WriteLine(AuxTest(fileInfoLocal))
            '
            sw.Flush()
            Return (sw.ToString())
        End Using
    End Function
    ''' <summary>
    ''' </summary>
    ''' <returns></returns>
    Private Shared Function AuxTest(ByVal paramFichero As FileInfo) As String
        Using sw As StringWriter = New StringWriter
            Dim reglaLocal As MimeTypeEsImagenValidationRule
            Dim resultadoLocal As ValidationResult
            reglaLocal = New MimeTypeEsImagenValidationRule
            ' Because paramFichero is typed FileInfo, this call binds to the FileInfo overload
            ' rather than the Object-and-culture Validate.
            resultadoLocal = reglaLocal.Validate(paramFichero)
            sw.Write(resultadoLocal.ErrorContent.ToString)
            sw.Flush()
            Return (sw.ToString())
        End Using
    End Function

End Class
End Namespace
