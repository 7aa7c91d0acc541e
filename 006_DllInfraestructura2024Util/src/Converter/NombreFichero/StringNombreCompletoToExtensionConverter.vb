' Gives the extension of a full file name for a one-way WPF binding: "C:\docs\informe.pdf" shows
' ".pdf", dot included.
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Data

Namespace Converter.NombreFichero

    <ValueConversion(GetType(String), GetType(String))>
    Public Class StringNombreCompletoToExtensionConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

            Try
                Dim miDato As String = value
                ' For "copia.tar.gz" only ".gz" comes back. A name without a dot gives an empty
                ' string, and Nothing gives Nothing.
                Return Path.GetExtension(miDato)
            Catch ex As Exception
                ' UnsetValue lets the binding use its fallback value.
                Return DependencyProperty.UnsetValue

            End Try

        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function

    End Class
End Namespace
