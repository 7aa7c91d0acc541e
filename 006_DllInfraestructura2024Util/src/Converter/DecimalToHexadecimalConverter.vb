Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup
Imports Dll_Infraestructura2024.Util.Log

Namespace Converter

    ''' <summary>
    ''' Clase que devuelve Números hexadecimales Dos digitos  a partir de un String con Dos cifras en hexadecimal
    ''' </summary>
    ''' <remarks>
    ''' OJO hay que tratar todo lo referente a NULL (System.DbNull)
    ''' </remarks>
    <ValueConversion(GetType(Decimal), GetType(String))>
    Public Class DecimalToHexadecimalConverter
        Inherits HexadecimalBaseConverter
        Implements IValueConverter 'Usado para enlazar de DATOS  (no binding )

#Region "Constructor-destructor"

#End Region

#Region "Properties"

#End Region

#Region "Settings para esta clase"

#End Region

#Region "Variables de instancia"

        ''' <summary>
        ''' A flag kept apart from the private one in the base class. It guards this class's Dispose
        ''' override and is the value this class's IsDisposed reports.
        ''' </summary>
        Private campoDisposedValueClasesDerivadas As Boolean ' Detectar llamadas redundantes

#End Region

#Region "Metodos,funciones, procedimientos de la clase"

        ''' <summary>
        ''' Typed entry point for calls from code. Unlike the binding Convert, errors are thrown
        ''' here rather than turned into UnsetValue.
        ''' </summary>
        Public Function Convert(paramNumeroEnBaseDecimal As Decimal) As String
            Return ConvertirNumeroDecimalToCadenaHexadecimal(paramNumeroEnBaseDecimal)
        End Function


        ''' <summary>
        ''' Typed entry point for calls from code; a string with non-hexadecimal characters throws
        ''' here.
        ''' </summary>
        Public Function ConvertBack(paramNumeroEnBaseHexadecimal As String) As Decimal
            Return ConvertirCadenaHexadecimalToNumeroDecimal(paramNumeroEnBaseHexadecimal)
        End Function

        ''' <summary>
        ''' Función que a partir de un numero Decimal calcula el string hexadecimal
        ''' </summary>
        ''' 
        ''' <param name="paramNumeroEnBaseDecimal">
        ''' </param>
        ''' <returns></returns>
        ''' <remarks>
        ''' operadores bit a bit
        ''' FF AND &H80 = 10000000 = 128
        ''' FF AND &H0F = 00001111 = 15
        ''' </remarks>
        Friend Function ConvertirNumeroDecimalToCadenaHexadecimal(paramNumeroEnBaseDecimal As Decimal) As String

            Dim cadenaHexadecimal As String

            ' Decimal rounding goes to the nearest even number on a tie, so 2.5 becomes 2 and 3.5
            ' becomes 4 before Hex is applied.
            paramNumeroEnBaseDecimal = Math.Round(paramNumeroEnBaseDecimal, 0)
            cadenaHexadecimal = UCase(Hex(paramNumeroEnBaseDecimal))

            ' Only a single digit is padded: 5 gives "05" and 255 gives "FF", but 256 gives "100".
            ' The output is never cut to two digits.
            If cadenaHexadecimal.Length = 1 Then
                cadenaHexadecimal = "0" & cadenaHexadecimal
            End If

            Return cadenaHexadecimal

        End Function

        Friend Function ConvertirCadenaHexadecimalToNumeroDecimal(paramNumeroEnBaseHexadecimal As String) As Decimal


            Dim resultado As Decimal

            ' A null, empty or blank string converts to 0 instead of failing, so a cleared text
            ' box writes 0 back.
            If String.IsNullOrWhiteSpace(paramNumeroEnBaseHexadecimal) Then

                resultado = 0

            Else

                ' Comprobar que la cadena es un hexadecimal
                paramNumeroEnBaseHexadecimal = paramNumeroEnBaseHexadecimal.ToUpper

                ' The whole string is validated before any digit is converted.
                If Not EsUnNumeroHexadecimal(paramNumeroEnBaseHexadecimal) Then
                    Throw New ArgumentOutOfRangeException("paramNumeroEnBaseHexadecimal", paramNumeroEnBaseHexadecimal, " El numero hexadecimal contiene caracteres extraños")
                End If

                ' Declaraciones de trabajo 
                Dim elNumero As Decimal
                Dim cadenaLongitud As Int32
                Dim elCaracter As Char
                Dim numeroHexadimalDeLaCadena As Int32

                elNumero = 0
                cadenaLongitud = paramNumeroEnBaseHexadecimal.Length
                ' ------------------------------------------------------------------------------------------------------------------
                ' Si la cadena está vacía   numero = 0
                ' ------------------------------------------------------------------------------------------------------------------

                If cadenaLongitud = 0 Then
                    resultado = elNumero
                Else
                    '
                    ' 25 = (2 * (16 ^ (2-1))) + ( 5 * (16^ (1-1)))  ;  
                    ' 32 = 2 * ( 16 ^ (2 - 1) ) +  ( 0 * (16 ^ (1-1) ) 

                    Try
                        Dim i As Int32
                        Dim exponente As Int32 = cadenaLongitud - 1

                        ' Positional sum with the most significant digit first. For "1F" the
                        ' exponent starts at 1: 1*16 + 15 = 31. For "FF": 15*16 + 15 = 255.
                        For i = 0 To cadenaLongitud - 1
                            elCaracter = paramNumeroEnBaseHexadecimal(i)
                            numeroHexadimalDeLaCadena = CaracterHexadecimal_ValorNumericoDecimal(elCaracter)
                            elNumero = elNumero + CDec(numeroHexadimalDeLaCadena * Math.Pow(16, exponente))
                            exponente = exponente - 1
                        Next i

                    Catch ex As Exception
                        ' Any failure is rethrown as a plain Exception whose message is the full
                        ' text of the original, so its exception type is not kept.
                        Throw New Exception(ex.ToString)
                    End Try
                    resultado = Math.Round(elNumero, 0)
                End If
            End If

            Return resultado

        End Function

        Public Function Convert(value As Object, targetType As Type,
        parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

            '   Establece las dos direcciones del espejo mágico
            '   Recibe   Un Decimal 
            '   Result   Una cadena hexadecimal encapsulada en String 

            Try

                ' CDec turns a null value into 0, which shows as "00". A value CDec cannot convert
                ' ends in the catch, and WPF treats UnsetValue as no value produced.
                Return ConvertirNumeroDecimalToCadenaHexadecimal(CDec(value))

            Catch ex As Exception

                Return DependencyProperty.UnsetValue

            End Try

        End Function


        '     Propósito: Este método se llama cuando un enlace actualiza la fuente 
        '     enlazada con la de destino bidireccional
        '     Parámetros:
        '      Valor = Objeto que se actualizará en el origen.
        '      Tipo de destino = Tipo del origen
        '      Parameter = Info adicional definida en el Binding 
        '      Cultura = CultureInfo   que es la información de cultura 
        Public Function ConvertBack(value As Object, targetType As Type,
            parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' Recibe un String con el Valor del control que me interesa obtener
            ' Result    Resultado de la conversión a un Decimal
            Try
                ' CStr on a null value gives Nothing, which converts to 0. An invalid string ends
                ' in the catch, and UnsetValue leaves the source unchanged.
                Return ConvertirCadenaHexadecimalToNumeroDecimal(CStr(value))
            Catch ex As Exception

                Return DependencyProperty.UnsetValue

            End Try

        End Function

#End Region

#Region "Implementación de  IDisposable"


        ''' <summary>
        ''' Hides the base IsDisposed rather than overriding it; a caller holding a
        ''' HexadecimalBaseConverter reference reads the base flag instead.
        ''' </summary>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValueClasesDerivadas
            End Get
        End Property

        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            If Not campoDisposedValueClasesDerivadas Then
                ' The flag is set before the base call, so a second call returns at once. The base
                ' is always called with True, whatever argument arrived here.
                campoDisposedValueClasesDerivadas = True
                If paramQuienMeLLama Then
                    ' *************************************************************************************************
                    ' Se pueden poner aquí las nuevas liberaciones de objetos 
                    ' quedaría mas claro 
                    ' *************************************************************************************************

                End If
                ' *************************************************************************************************
                'Se pueden liberar nuevos recursos no gestionados.
                ' *************************************************************************************************

                MyBase.Dispose(True)
            End If
        End Sub

#End Region
    End Class


End Namespace
