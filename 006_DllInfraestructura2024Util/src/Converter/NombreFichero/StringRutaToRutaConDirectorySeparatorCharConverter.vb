' Passes a bound path string through one UtilDirectorios helper on display and through its paired
' helper on write-back. In both directions null throws ArgumentNullException before the Try, so
' that exception reaches the binding engine, while any failure inside the Try returns Nothing.
Imports System.Globalization
Imports System.IO
Imports System.Windows.Data
Imports Dll_Infraestructura2024.Util.Directorios

Namespace Converter.NombreFichero

    ''' <summary>
    ''' Comprueba si la ruta que le pasan, acaba en un System.IO.Path.Dir..Sep..Char (forzar \ o / ) y lo deja con 
    ''' </summary>
    ''' <remarks></remarks>
    <ValueConversion(GetType(String), GetType(String))>
    Friend Class StringRutaToRutaConDirectorySeparatorCharConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

            'Controles previos
            If value Is Nothing Then
                Throw New ArgumentNullException("value", "El valor de entrada no debe de ser nulo")
            End If

            Try

                ''conversion
                Dim miRuta As String = CType(value, String)
                ' CType turns a non-string value into its text where VB can. An object it cannot
                ' convert throws and ends as Nothing.
                miRuta = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(miRuta)

                Return miRuta
            Catch ex As Exception
                ' Nothing, unlike UnsetValue, reaches the target as a real null value, so no
                ' fallback is used.
                Return Nothing
            End Try

        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack

            'Controles previos
            If value Is Nothing Then
                Throw New ArgumentNullException("value", "El valor de entrada no debe de ser nulo")
            End If

            Try

                ''conversion
                Dim miRuta As String = CType(value, String)
                miRuta = UtilDirectorios.RutaQuitarDelFinalElCaracterDirectorySeparatorChar(miRuta)

                Return miRuta
            Catch ex As Exception
                ' Returning Nothing here writes null to the source when the edited text cannot be
                ' converted.
                Return Nothing
            End Try

        End Function

    End Class
End Namespace
