Imports System
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Util.Converter

''' <summary>
''' Convierte una cadena de Texto en en tipo Datetime [Depende del CultureInfo del usuario]
''' "yyyy/mm/dad" [DateTime] a Cadena "2023-20-20"
''' </summary>
<ValueConversion(GetType(System.String), GetType(System.DateTime))>
Public Class StringToDateTimeConverter
    Implements System.Windows.Data.IValueConverter

    ''' <summary>
    ''' Convierte de cadena String a Tipo Fecha
    ''' </summary>
    ''' <param name="paramCadenaConFechaString">Cadena con la fecha</param>
    ''' <returns>Devuelve un tipo fecha, lista para ser usada</returns>
    ''' <exception cref="ArgumentNullException">Me puede producir una diferencia del tipo nulo</exception>
    ''' <exception cref="FormatException">Me puede producir un error de formato</exception>
    ''' <exception cref="Exception">Otra cosa muy rara</exception>
    Public Shared Function Convert(paramCadenaConFechaString As String) As System.DateTime
        Try
            ' Parsing follows the current culture, so "01/02" is read day first or month first
            ' depending on it. Nothing throws ArgumentNullException.
            Return Date.Parse(paramCadenaConFechaString)
        Catch ex As ArgumentNullException
            Throw
        Catch ex As FormatException
            Throw
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Convierte de tipo Fecha a Cadena string
    ''' </summary>
    ''' <param name="paramUnaFechaDateTime">EL tipo fecha</param>
    ''' <returns>Devuelve un cadena STring que indica la fecha</returns>
    ''' <remarks>
    ''' NO necesita ningun tratamiento de cultureInfo
    ''' </remarks>
    Public Shared Function ConvertBack(paramUnaFechaDateTime As System.DateTime) As System.String
        ' Only the date is kept, as yyyy-MM-dd. The time of day is dropped, so a round trip loses
        ' it.
        Return String.Format("{0,4:0000}-{1,2:00}-{2,2:00}", paramUnaFechaDateTime.Year, paramUnaFechaDateTime.Month, paramUnaFechaDateTime.Day)
    End Function

    ''' <summary>
    ''' Convierte una cadena de [String] por la que hay en la Base de datos (el formato del usuario) a un [System.DateTime] 
    ''' </summary>
    ''' <param name="value">Un valor String desde la Base de datos</param>
    ''' <returns>Un valor con formato DateTime </returns>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Try
            ' A null value ends in ArgumentNullException and so returns UnsetValue.
            Return Convert(CType(value, System.String))
        Catch ex As Exception
            Return DependencyProperty.UnsetValue
        End Try
    End Function

    ''' <summary>
    ''' Convierte una fecha en formato [DateTime] por un [string]
    ''' </summary>
    ''' <param name="value">Un valor con formato DateTime</param>
    ''' <returns>Un valor con formato [String]</returns>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Try
            ' CType turns Nothing into the default Date, so a null value gives "0001-01-01".
            Return ConvertBack(CType(value, DateTime))
        Catch ex As Exception
            Return DependencyProperty.UnsetValue
        End Try
    End Function
End Class

End Namespace
