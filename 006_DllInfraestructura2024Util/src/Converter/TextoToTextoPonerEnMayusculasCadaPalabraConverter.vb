Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup
Imports Dll_Infraestructura2024.Util.LogAplicacion

Namespace Converter

    ''' <summary>
    ''' Convierte cada palabra de la FRase en una que empieza por mayúscula
    ''' </summary>
    ''' <remarks></remarks>
    <ValueConversion(GetType(String), GetType(String))>
    Public Class TextoToTextoPonerEnMayusculasCadaPalabraConverter
        Inherits MarkupExtension
        Implements IValueConverter
        Implements IDisposable

        ' Para detectar llamadas redundantes
        Private campoDisposedValue As Boolean ' para detectar llamadas redundantes

        ''' <summary>
        ''' Devuelve el texto, en el que cada palabra empieza por mayúscula
        ''' </summary>
        ''' <param name="paramFraseDeEntrada"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function PonerEnMayusculasCadaPalabra(paramFraseDeEntrada As String) As String

            'Manejo de errores previstos
            If String.IsNullOrWhiteSpace(paramFraseDeEntrada) Then
                ' Null, empty or blank input gives an empty string rather than an error.
                Return String.Empty
            End If

            Try

                Dim elTextoQueFormateamos As New StringBuilder

                'La primer LEtra debe de ser mayuscula 08/01/2022
                paramFraseDeEntrada = paramFraseDeEntrada.ToLower
                ' The whole phrase is lowercased just above, so letters after a word start come
                ' out lower case: "mADRID" gives "Madrid". ToLower and Char.ToUpper both follow
                ' the current culture.
                Dim longitudOriginal As Integer = paramFraseDeEntrada.Length

                Dim contador As Integer = 0

                'Cuando se activela bandera ya no se puede desactivar 08/01/2022
                Dim bandera As Boolean = False

                'Latch que se activa una sola vez que quiere decir que hemos terminado una palabra
                'sin ser una MAYÚSCULA 08/01/2022
                Dim latchTerminadoUnaPalabra As Boolean = False

                ' Each character is tested against three classes. Tabs and line breaks count as
                ' separators, and anything in none of the classes, such as '+' or '$', is kept as is.
                For Each caracterActual As Char In paramFraseDeEntrada

                    contador = contador + 1
                    ' bandera starts False, so this is what raises the first letter of the phrase
                    ' when nothing precedes it.
                    If contador = 1 Then
                        bandera = True
                    End If

                    If Char.IsPunctuation(caracterActual) Then
                        'Punctuation - chars that separate words (includes chars like commas, semicolons, periods) 08/01/2022
                        bandera = True
                        ' Punctuation arms the latch, so the next letter or digit gets a space in
                        ' front: ",de" becomes ", De". A separator in between clears the latch, so
                        ' ": no" keeps a single space.
                        latchTerminadoUnaPalabra = True
                        elTextoQueFormateamos.Append(caracterActual)
                    End If

                    If Char.IsSeparator(caracterActual) OrElse Char.IsControl(caracterActual) Then
                        ' Separator - chars used to separate segments of text 08/01/2022
                        bandera = True
                        latchTerminadoUnaPalabra = False
                        elTextoQueFormateamos.Append(caracterActual)
                    End If

                    If Char.IsLetterOrDigit(caracterActual) Then

                        If latchTerminadoUnaPalabra Then
                            'Insertamos un espacio hasta que encontramos un caracter válido 08/01/2022
                            elTextoQueFormateamos.Append(" "c)
                            latchTerminadoUnaPalabra = False
                        End If

                        ' Only the first letter or digit after a start, separator or punctuation
                        ' is raised. A digit uses up that turn, so "3er piso" gives "3er Piso".
                        If bandera Then
                            elTextoQueFormateamos.Append(Char.ToUpper(caracterActual))
                            bandera = False
                        Else
                            elTextoQueFormateamos.Append(caracterActual)
                        End If

                    End If

                    If Not (Char.IsPunctuation(caracterActual) OrElse Char.IsSeparator(caracterActual) OrElse
                            Char.IsControl(caracterActual) OrElse Char.IsLetterOrDigit(caracterActual)) Then
                        elTextoQueFormateamos.Append(caracterActual)
                    End If

                Next

                Return elTextoQueFormateamos.ToString

            Catch ex As Exception

                ' Any failure is rethrown as a plain Exception whose message is this report: local
                ' time, module, type, method, input and original message. The original exception
                ' object is not attached.
                Dim sResultado As String
                Using mySW As New StringWriter

                    mySW.WriteLine("----")
                    mySW.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F"))

                    'Sentimos un error inesperado 10/07/2021
                    mySW.WriteLine("ERROR {0} > {1} > {2}",
                                            System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                            System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                            System.Reflection.MethodBase.GetCurrentMethod().Name)

                    mySW.WriteLine("Error no previsto.")

                    mySW.WriteLine("Texto Tratado ")
                    mySW.WriteLine("[{0}]", paramFraseDeEntrada)

                    mySW.WriteLine("Mensaje de error del sistema:")
                    mySW.WriteLine("[{0}]", ex.Message)

                    mySW.WriteLine("/ Eof")
                    mySW.Flush()

                    sResultado = mySW.ToString
                End Using

                Throw New Exception(sResultado)

            End Try

        End Function


        ''' <summary>
        ''' Self-check on one sample. It returns "Ok" or the original, expected and obtained texts.
        ''' </summary>
        Public Shared Function Test() As String

            Using mySW As New StringWriter

                Dim testNro As String = "Test 001  "
                Dim textoOriginal As String = " en un lugar de la mancha,de cuyo nombre: no quiero.Acordarme."
                Dim resultadoEsperado As String = " En Un Lugar De La Mancha, De Cuyo Nombre: No Quiero. Acordarme."
                Dim resultadoObtenido As String = String.Empty

                resultadoObtenido = PonerEnMayusculasCadaPalabra(textoOriginal)

                mySW.Write(testNro)
                If Not (String.Equals(resultadoEsperado, resultadoObtenido)) Then
                    mySW.WriteLine("Problema")
                    mySW.WriteLine("texto Original  [{0}]", textoOriginal)
                    mySW.WriteLine("texto Esperado  [{0}]", resultadoEsperado)
                    mySW.WriteLine("texto Calculado [{0}]", resultadoObtenido)
                    mySW.WriteLine("/Eof")
                Else
                    mySW.WriteLine("      Ok  ")
                End If

                mySW.Flush()
                Return mySW.ToString
            End Using

        End Function

        Public Function Convert(paramTextoOriginal As String) As String

            Return PonerEnMayusculasCadaPalabra(paramTextoOriginal)

        End Function

        Public Function ConvertBack(paramTextoTipoTitulo As String) As String
            Throw New NotImplementedException("No implementada")
        End Function

        ''' <summary>
        ''' Null gives empty text, and the target must be exactly String, so binding to an
        ''' Object-typed property throws. Errors inside the conversion return UnsetValue, so the
        ''' binding falls back.
        ''' </summary>
        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

            'Controles previos
            If value Is Nothing Then
                Return String.Empty
            End If

            If targetType IsNot GetType(String) Then
                Throw New ArgumentException("El tipo convertido tiene que ser exactamente [System.string] ",
                                            "targetType")
            End If

            Try
                'conversion
                Return Convert(System.Convert.ToString(value))
            Catch e As Exception
                Return DependencyProperty.UnsetValue
            End Try

        End Function

        ''' <summary>
        ''' Write-back always throws, so this converter only fits OneWay or OneTime bindings.
        ''' </summary>
        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotImplementedException("No implementada")
        End Function

        ''' <summary>
        ''' Returning the instance lets XAML use the converter inline. Each such use creates its own
        ''' instance.
        ''' </summary>
        Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
            Return Me
        End Function

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ' IDisposable
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

            If campoDisposedValue = False Then
                If paramQuienMeLLama = True Then
                    ' liberar recursos administrados invocados de manera explícita
                    campoDisposedValue = True
                Else
                End If

                ' Hacemos ya el finalize de .net para que libere todo lo que le pegamos nosotros 22/11/2019
                MyBase.Finalize()
            End If

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

    End Class
End Namespace
