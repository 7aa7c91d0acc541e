Imports System
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Util.Converter

''' <summary>
''' Convierte de decimal a String formateado en Español
''' </summary>
<ValueConversion(GetType(String), GetType(String))>
Public Class DecimalToStringFormateadoEspañolConverter
    Implements IValueConverter

    ''' <summary>
    ''' Me devuelve una Cadena[string] formateada en Español del número Decimal
    ''' </summary>
    ''' <param name="paramNumeroDecimal">Número tipo Decimal</param>
    ''' <returns>Cadena [String] con los digitos separados adeacuadamente </returns>
    ''' <exception cref="ArgumentNullException">Me puede producir una diferencia del tipo nulo</exception>
    ''' <exception cref="FormatException">Me puede producir un error de formato</exception>
    ''' <exception cref="Exception">Otra cosa muy rara</exception>
    Public Shared Function ConvertToStringEspañol(paramNumeroDecimal As Decimal) As String
        Try
            Dim localNumberFormatInfoEspaña As NumberFormatInfo = New CultureInfo("es-ES").NumberFormat
            ' Two decimals with es-ES grouping: 1234.5 gives "1.234,50" and 2.345 gives "2,35".
            Return String.Format(localNumberFormatInfoEspaña, "{0:N2}", paramNumeroDecimal)
        Catch ex As ArgumentNullException
            Throw
        Catch ex As FormatException
            Throw
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Me pasan la salida formateada en [es-Es] y yo devuelvo un decimal
    ''' </summary>
    ''' <param name="paramStringFormateadoEspañol">Cadena de Texto (con el formato [España])</param>
    ''' <returns>Decimal Invariante</returns>
    ''' <exception cref="Exception">Errores en el formato Español</exception>
    Public Shared Function ConvertBackToDecimal(ByVal paramStringFormateadoEspañol As String) As Decimal
        Dim localNumberFormatInfoEspaña As NumberFormatInfo = New CultureInfo("es-ES").NumberFormat
        ' A blank entry becomes 0, so clearing the field writes 0 instead of failing.
        If String.IsNullOrWhiteSpace(paramStringFormateadoEspañol) Then
            Return 0
        Else
            ' A period is a thousands separator here, so "1.5" is read as 15. Non-numeric text
            ' throws FormatException.
            Return System.Convert.ToDecimal(paramStringFormateadoEspañol, localNumberFormatInfoEspaña)
        End If
    End Function

    ''' <summary>Me pasan un Valor de [Decimal] y yo devuelvo un formato En Español</summary>
    ''' <param name="value">Cadena [Decimal]</param>
    ''' <returns>Cadena de [String] formateada Español de España</returns>
    ''' <remarks>Del tipo [string] viene</remarks>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Try
            ' CType turns Nothing into 0, so a null value shows "0,00". Any failure returns
            ' UnsetValue.
            Return ConvertToStringEspañol(CType(value, Decimal))
        Catch ex As Exception
            Return DependencyProperty.UnsetValue
        End Try
    End Function

    ''' <summary>
    ''' Establece de nuevo el tipo [decimal] 
    ''' </summary>
    ''' <param name="value">Cadena de [string]</param>
    ''' <returns>Cadena [decimal] </returns>
    ''' <remarks>Del formato español [x,yy] al tipo decimal</remarks>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Try
            Return ConvertBackToDecimal(CType(value, String))
        Catch ex As Exception
            ' UnsetValue keeps the binding from writing to the source.
            Return DependencyProperty.UnsetValue
        End Try
    End Function

End Class

End Namespace
