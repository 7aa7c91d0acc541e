' Gives the last part of a full path, the file name plus extension, for a one-way WPF binding:
' "C:\docs\informe.pdf" shows "informe.pdf".
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Data

Namespace Converter.NombreFichero

    <ValueConversion(GetType(String), GetType(String))>
    Public Class StringNombreCompletoToSoloNombreMasExtensionConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

            Try
                Dim miDato As String = value
                ' A path ending in a separator, such as "C:\docs\", gives an empty string, and
                ' Nothing gives Nothing.
                Return System.IO.Path.GetFileName(miDato)
            Catch ex As Exception
                ' A value that cannot become a string lands here, and UnsetValue makes the binding
                ' use its fallback.
                Return DependencyProperty.UnsetValue

            End Try

        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function

    End Class
End Namespace
