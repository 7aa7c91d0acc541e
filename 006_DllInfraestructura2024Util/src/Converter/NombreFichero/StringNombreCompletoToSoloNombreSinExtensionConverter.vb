' Gives the file name without its folder or final extension for a one-way WPF binding:
' "C:\docs\informe.pdf" shows "informe".
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Data

Namespace Converter.NombreFichero

    ''' <summary>
    ''' Convierte una string nombre completo, en una string solo nombre SIN la extension
    ''' </summary>
    ''' <remarks></remarks>
    <ValueConversion(GetType(String), GetType(String))>
    Friend Class StringNombreCompletoToSoloNombreSinExtensionConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

            Try
                Dim miDato As String = value
                ' Only the last extension is dropped, so "copia.tar.gz" gives "copia.tar". A name
                ' that starts with a dot, such as ".config", gives an empty string.
                Return System.IO.Path.GetFileNameWithoutExtension(miDato)
            Catch ex As Exception
                ' UnsetValue lets the binding fall back when the value cannot be turned into a
                ' string.
                Return DependencyProperty.UnsetValue

            End Try

        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function

    End Class
End Namespace
