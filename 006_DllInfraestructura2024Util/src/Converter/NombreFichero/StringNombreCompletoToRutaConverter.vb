Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Data

Namespace Converter.NombreFichero

    ''' <summary>
    ''' Obtiene la ruta de un fichero, busca el ultimo \ o /, y se queda con un string hasta el ultimo
    ''' separador
    ''' </summary>
    ''' <remarks></remarks>
    <ValueConversion(GetType(String), GetType(String))>
    Public Class StringNombreCompletoToRutaConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

            Try
                Dim miDato As String = value
                ' "C:\a\b.txt" gives "C:\a" with no trailing separator. A root such as "C:\" or a
                ' null value gives Nothing, and conversion errors return UnsetValue.
                Return System.IO.Path.GetDirectoryName(miDato)
            Catch ex As Exception
                Return DependencyProperty.UnsetValue

            End Try

        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function

    End Class
End Namespace
