Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter
    ''' <summary>
    ''' Clase que convierte un String con digitos Numericos  a un valor Numerico integer asociado
    ''' Será muy util a la hora de  leer campos de Base de Datos Access
    ''' </summary>
    ''' <remarks>
    '''  Convertir solo el string 
    '''  123 a Int32 = 123
    '''  abc a Int32   = 0
    '''  
    '''  Fecha de creación: 09/03/24
    ''' </remarks>
    <ValueConversion(GetType(String), GetType(Integer))>
    Friend Class StringToIntegerConverter
        Implements IValueConverter

#Region "Constructor-destructor"

#End Region

#Region "Properties"

#End Region

#Region "Settings para esta clase"

#End Region

#Region "Variables de instancia"

#End Region

#Region "Metodos,funciones, procedimientos de la clase asociadas con la conversión"

        ''' <summary>
        ''' Typed entry point used by the binding Convert. Blank, non-numeric, decimal or
        ''' out-of-range text all give 0: "123" gives 123, "abc" gives 0, "1.5" gives 0.
        ''' </summary>
        Public Shared Function Convert(pTexto As String) As Integer
            Return ConvertirTextoToNumeroInteger(pTexto)
        End Function

        ''' <summary>
        ''' Returns the value as text with its sign: -42 gives "-42" and 0 gives "0", so a round
        ''' trip keeps the value.
        ''' </summary>
        Public Shared Function ConvertBack(unNumeroInteger As Integer) As String
            Return ConvertirNumeroToTexto(unNumeroInteger)
        End Function

        ''' <summary>
        ''' Devuelve el valor numerico del texto dado 
        ''' El texto no debe de contener un signo sino puede indicar error 
        ''' </summary>
        ''' <param name="pTexto">Rea contener digitos y un signo inicial en el valor </param>
        ''' <returns>Retorna un valor entero , "-" + ValorAbsoluto para ser mas rapidos </returns>
        ''' 
        Private Shared Function ConvertirTextoToNumeroInteger(pTexto As String) As Integer

            If String.IsNullOrWhiteSpace(pTexto) Then
                Return 0
            End If

            Dim resultado As Integer

            Try
                ' Parsing uses the current culture, not the culture the binding passes. A leading
                ' sign and surrounding spaces are accepted, so " -7 " gives -7.
                resultado = System.Convert.ToInt32(pTexto, CultureInfo.CurrentCulture)
            Catch ex As Exception
                resultado = 0
            End Try

            Return resultado


        End Function

        ''' <summary>
        ''' Devuelve un valor string numerico del valor dado 
        ''' </summary>
        ''' <param name="unNumeroInteger">Recibe un número  Integer con signo </param>
        ''' <returns>Devuelve un string con digitos numericos, con signo si es negativo </returns>
        ''' 
        Private Shared Function ConvertirNumeroToTexto(unNumeroInteger As Integer) As String

            If unNumeroInteger = 0 Then
                Return "0"
            End If

            Dim resultado As String

            Try
                resultado = System.Convert.ToString(unNumeroInteger, CultureInfo.CurrentCulture)
            Catch ex As Exception
                resultado = "0"
            End Try

            Return resultado

        End Function

        ''' <summary>
        ''' Método de interfaz Convert 
        ''' Hemos de recibir un texto
        ''' </summary>
        ''' <param name="value"></param>
        ''' <param name="targetType"></param>
        ''' <param name="parameter"></param>
        ''' <param name="culture"></param>
        ''' <returns></returns>
        ''' 
        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

            Try
                ' Recibe un String con el Valor del control que me interesa obtener
                ' Leer el valor del Objeto asociado a el
                ' Modificar el Objeto
                Return Convert(CStr(value))

            Catch ex As Exception

                Return DependencyProperty.UnsetValue

            End Try

        End Function


        ''' <summary>
        ''' Método de interfaz ConvertBack 
        ''' Hemos de recibir un numero
        ''' </summary>
        ''' <param name="value"></param>
        ''' <param name="targetType"></param>
        ''' <param name="parameter"></param>
        ''' <param name="culture"></param>
        ''' <returns></returns>
        ''' 
        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Try
                ' Recibe un Objeto Property  asociado con el valor numerico
                ' Obtener el Texto
                ' Modificar el objeto (Control)
                Return ConvertBack(CInt(value))

            Catch ex As Exception

                Return DependencyProperty.UnsetValue

            End Try

        End Function

#End Region

    End Class


End Namespace
