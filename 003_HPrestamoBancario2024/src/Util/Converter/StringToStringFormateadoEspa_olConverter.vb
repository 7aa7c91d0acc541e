Imports System
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Util.Converter

''' <summary>
''' Convierte de (IN) un string con el formato Español en cadenas de strng formateadas en (OUT) (0.00) ó (x,yy)
''' </summary>
''' <remarks>
''' [string] a [string] Formateado
''' </remarks>
<ValueConversion(GetType(String), GetType(String))>
Public Class StringToStringFormateadoEspañolConverter
    Implements IValueConverter

    ''' <summary>
    ''' Me devuelve una Cadena[string] formateada en Español
    ''' </summary>
    ''' <param name="paramCadenaString">Cadena de [string]</param>
    ''' <returns>Cadena [String] con los digitos separados adeacuadamente </returns>
    ''' <exception cref="ArgumentNullException">Me puede producir una diferencia del tipo nulo</exception>
    ''' <exception cref="FormatException">Me puede producir un error de formato</exception>
    ''' <exception cref="Exception">Otra cosa muy rara</exception>
    Public Shared Function ConvertToStringEspañol(paramCadenaString As String) As String
        Try
            ' es-ES uses a comma for decimals and a period for thousands.
            Dim localNumberFormatInfoEspaña As NumberFormatInfo = New CultureInfo("es-ES").NumberFormat
            ' Convert.ToDecimal returns 0 for Nothing, so a null input gives "0,00". An empty or
            ' non-numeric text throws FormatException. A period is read as a thousands separator,
            ' so "2.345" becomes 2345.
            Dim numeroDecimal As Decimal = System.Convert.ToDecimal(paramCadenaString, localNumberFormatInfoEspaña)
            ' Rounds to two decimals with thousands grouping, so "1234,5" gives "1.234,50".
            Return String.Format(localNumberFormatInfoEspaña, "{0:N2}", numeroDecimal)
        Catch ex As ArgumentNullException
            ' These catches only rethrow, so the caller sees the original exception.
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
    Public Shared Function ConvertBackToStringInvariante(ByVal paramStringFormateadoEspañol As String) As String
        Dim localNumberFormatInfoEspaña As NumberFormatInfo = New CultureInfo("es-ES").NumberFormat
        Dim numeroDecimal As Decimal = System.Convert.ToDecimal(paramStringFormateadoEspañol, localNumberFormatInfoEspaña)
        ' Gives the same number in invariant format, so "1.234,5" gives "1,234.50".
        Return String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:N2}", numeroDecimal)
    End Function

    ''' <summary>
    ''' Devuelve una Cadena [string] formateada
    ''' </summary>
    ''' <param name="value">Número Decimal</param>
    ''' <returns>Cadena de [string] con el formato: x,yy</returns>
    ''' <remarks>Del tipo [string] viene</remarks>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Try
            Return ConvertToStringEspañol(CType(value, String))
        Catch ex As Exception
            ' Any failure returns UnsetValue, so the binding uses its fallback value instead of
            ' raising an error.
            Return DependencyProperty.UnsetValue
        End Try
    End Function

    ''' <summary>
    ''' Establece de nuevo el tipo [decimal] 
    ''' </summary>
    ''' <param name="value">Cadena de [string]</param>
    ''' <returns>Cadena [String] con los digitos separados adeacuadamente </returns>
    ''' <remarks>Del formato español [x,yy] al tipo decimal</remarks>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Try
            Return ConvertBackToStringInvariante(CType(value, String))
        Catch ex As Exception
            ' On failure, UnsetValue keeps the binding from writing back to the source.
            Return DependencyProperty.UnsetValue
        End Try
    End Function

End Class

End Namespace
