' Encodes text so that every character in it has a code from 0 to 255, for storing in ini-style
' files, and decodes it again. Shared Convert turns CR and LF into code 0 and escapes each '#' as
' "#35#". If IsUnicode finds non-ASCII text, Convert then writes every character above 255 as '#',
' its decimal code and '#'. Shared ConvertBack splits on '#' and turns every second piece back
' into a character. The IValueConverter methods wrap both for WPF bindings, ProvideValue lets the
' class act as its own markup extension, and Test runs round trips and stores them through an
' IniFileXml.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Text
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup
Imports Dll_Infraestructura2024.Util.Ini
Imports Dll_Infraestructura2024.Util.LogAplicacion

Imports NombreNamespaceActual = Dll_Infraestructura2024.Util.Converter

Namespace Converter


    ''' <summary>
    ''' Convertidor que nos sirve para guardar textos en formato ini
    ''' </summary>
    ''' <remarks></remarks>
    <ValueConversion(GetType(String), GetType(String))>
    Public Class TextoToUnicodeConverter
        Inherits MarkupExtension
        Implements IValueConverter
        Implements IDisposable


        ' Para detectar llamadas redundantes
        Private campoDisposedValue As Boolean ' para detectar llamadas redundantes

        ''' <summary>
        ''' Convierte un texto con cualquier codigopage : 850,1252 etc, a una cadena de str (alfanumeric)
        ''' </summary>
        ''' <param name="paramTextoNormal"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Convert(paramTextoNormal As String) As String

            ' Null, empty or blank text throws here. Through the binding Convert below, empty or
            ' blank text ends as UnsetValue.
            ArgumentException.ThrowIfNullOrWhiteSpace(paramTextoNormal, NameOf(paramTextoNormal))

            ' ConvertFromUtf32 returns a String, and assigning it to a Char keeps its single
            ' character, so these three hold the characters with codes 13, 10 and 0.
            Dim sRetornoCarro As Char = Char.ConvertFromUtf32(13)
            Dim sSaltoLinea As Char = Char.ConvertFromUtf32(10)
            Dim sVacio As Char = Char.ConvertFromUtf32(0)

            Dim sResultado As String = paramTextoNormal
            ' Each CR and LF is replaced by the code-0 character, not removed, so the length is
            ' kept. "a" CR LF "b" becomes four characters with two code-0 ones in the middle, and
            ' ConvertBack gives back those code-0 characters, not the line break.
            sResultado = sResultado.Replace(sRetornoCarro, sVacio)
            sResultado = sResultado.Replace(sSaltoLinea, sVacio)

            'Añadimos un '#' al # 
            'no se añade #35# ya no no hay #00# 19/04/2022
            Dim sResultadoConAlmohadillas As String = sResultado.Replace("#", "#" & System.Convert.ToInt32("#"c) & "#")
            ' By now every '#' has become "#35#", since ToInt32 of '#' is 35, so "A #2" is "A
            ' #35#2". This copy is the result when IsUnicode finds only ASCII.
            Dim iResultado As String = sResultadoConAlmohadillas

            ' IsUnicode is true when any character has code 128 or above. Characters from 128 to
            ' 255 start the loop but are kept as they are, and only codes above 255 become
            ' markers.
            If IsUnicode(sResultadoConAlmohadillas) Then

                iResultado = String.Empty

                For Each itemChar As Char In sResultadoConAlmohadillas

                    Dim iChar As Integer = System.Convert.ToInt32(itemChar)
                    Dim elValorFormateado As String = itemChar

                    ' 'đ' is 273 and 'ó' is 243, so "đó" becomes "#273#ó". Each half of a
                    ' surrogate pair is written as its own marker, and ConvertBack rebuilds both
                    ' halves.
                    If iChar > 255 OrElse iChar < 0 Then
                        elValorFormateado = "#" & System.Convert.ToString(iChar) & "#"
                    End If
                    iResultado = iResultado & elValorFormateado


                Next

            End If

            Return iResultado

        End Function

        ''' <summary>
        ''' Cuando se pasa un string con Extended characters de 0 a 255 se convierte a Texto
        ''' </summary>
        ''' <param name="paramTextoUnicode"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function ConvertBack(paramTextoUnicode As String) As String

            ' Null, empty or blank input throws here, so a stored value made only of spaces cannot
            ' be decoded.
            ArgumentException.ThrowIfNullOrWhiteSpace(paramTextoUnicode, NameOf(paramTextoUnicode))

            Dim sResultado As String

            ' Un string NO SERY DE 255 blocs que siguin entre 0 y 255
            Dim textoDeEntradaUTF16 As String = paramTextoUnicode


            ' Input without any '#' holds no markers and is returned unchanged.
            If Not textoDeEntradaUTF16.Contains("#"c) Then
                sResultado = textoDeEntradaUTF16
            Else
                Dim i As Integer
                Dim sepChar As Char = "#"c
                ' Split leaves the text between markers at even indexes and each code at an odd
                ' index: "Sa#273#o" gives "Sa", "273", "o".
                Dim partes As String() = textoDeEntradaUTF16.Split(sepChar)
                Dim n As Integer = partes.GetUpperBound(0)
                ' Step 2 visits only the odd indexes, so decoding needs every '#' to come in pairs
                ' around a decimal code. "#35#" gives "", "35", "" and decodes to "#".
                For i = 1 To n Step 2
                    ' A piece that is not a whole number, as from the lone '#' in "a#b" or the
                    ' empty piece in "##", throws FormatException. A code above 65535 throws
                    ' OverflowException in ToChar, and nothing here catches either one.
                    Dim codi As Integer = System.Convert.ToInt32(partes(i))
                    Dim caracter As Char = System.Convert.ToChar(codi)

                    partes(i) = caracter
                Next

                ' Joining with no separator drops the '#' marks, so "Sa", "đ", "o" gives "Sađo".
                sResultado = String.Join("", partes)

            End If

            Return sResultado

        End Function

        ''' <summary>
        ''' Returns true when some character has code 128 or above. ASCII counts one byte per
        ''' character, while UTF-8 needs more than one byte for such characters, so the two counts
        ''' differ. Null input throws from GetByteCount.
        ''' </summary>
        Public Shared Function IsUnicode(paramTexto As String) As Boolean

            Dim numBytesAscii As Integer = Encoding.ASCII.GetByteCount(paramTexto)
            Dim numBytesUtf8 As Integer = Encoding.UTF8.GetByteCount(paramTexto)

            Return numBytesAscii <> numBytesUtf8

        End Function

        ''' <summary>
        ''' Builds a readable report of four round trips, two through this class and two through
        ''' XmlConvert name encoding for comparison. Each round trip ends in "Funciona" or "Error".
        ''' </summary>
        Private Function Test() As String

            Using mySW As New System.IO.StringWriter
                Dim unaCadena As String
                Dim otraCadena As String
                Dim ultimaCadena As String


                mySW.WriteLine("Pruebas de la clase [{0}]",
                        System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name()
                        )

                '1 .- Pasar cadena de texto larga unicode 08/01/2022
                mySW.WriteLine("Prueba 01")

                unaCadena = "Sau đó một số phụ âm đầu biến đổi cho tới ngày nay."
                mySW.WriteLine("Valor inicial      [{0}]",
                         unaCadena
                         )

                otraCadena = NombreNamespaceActual.TextoToUnicodeConverter.Convert(unaCadena)
                mySW.WriteLine("Valor Unicode      [{0}]",
                                otraCadena
                                )

                'Pasa el proceso de recuperada
                ultimaCadena = NombreNamespaceActual.TextoToUnicodeConverter.ConvertBack(otraCadena)

                mySW.WriteLine("Valor reconvertido [{0}]", ultimaCadena)

                If String.Equals(unaCadena, ultimaCadena) Then
                    mySW.WriteLine("Funciona")
                Else
                    mySW.WriteLine("Error")
                End If

                ' Aquí es donde grabamos????

                Dim miFichero As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Dim miSeccion As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name()
                ' The IniFileXml is created from the module's file name without extension. Each
                ' test writes its input and its encoded form under keys prefixed with the test
                ' number, in a section named after this class.
                Using currentIni As Ini.IIniFile = New Ini.IniFileXml(miFichero)
                    currentIni.WriteValue(miSeccion, "01cadenaEscritaNormalitaInicial", unaCadena)
                    currentIni.WriteValue(miSeccion, "01cadenaUnicode", otraCadena)

                    mySW.WriteLine("Prueba 02")

                    ' This text is plain ASCII with no '#', so Convert returns it unchanged and
                    ' ConvertBack, finding no '#', returns it as it is.
                    unaCadena = "Hola : caracola"
                    mySW.WriteLine("Valor inicial      [{0}]",
                             unaCadena
                             )

                    otraCadena = NombreNamespaceActual.TextoToUnicodeConverter.Convert(unaCadena)
                    mySW.WriteLine("Valor Unicode      [{0}]",
                                    otraCadena
                                    )

                    'Pasa el proceso de recuperada
                    ultimaCadena = NombreNamespaceActual.TextoToUnicodeConverter.ConvertBack(otraCadena)

                    mySW.WriteLine("Valor reconvertido [{0}]", ultimaCadena)

                    If String.Equals(unaCadena, ultimaCadena) Then
                        mySW.WriteLine("Funciona")
                    Else
                        mySW.WriteLine("Error")
                    End If

                    ' Aquí es donde grabamos????
                    currentIni.WriteValue(miSeccion, "02cadenaEscritaNormalitaInicial", unaCadena)
                    currentIni.WriteValue(miSeccion, "02cadenaUnicode", otraCadena)

                    '3 .- Pasar cadena de texto larga unicode 08/01/2022

                    mySW.WriteLine("Prueba 03 XML")

                    unaCadena = "Sau đó một số phụ âm đầu biến đổi cho tới ngày nay."
                    mySW.WriteLine("Valor inicial      [{0}]",
                             unaCadena
                             )

                    ' EncodeLocalName writes characters not allowed in an XML name as _xHHHH_
                    ' escapes, and DecodeName reverses them, so these tests show that scheme
                    ' beside this class's own.
                    otraCadena = Xml.XmlConvert.EncodeLocalName(unaCadena)
                    mySW.WriteLine("Valor Unicode      [{0}]",
                                    otraCadena
                                    )

                    'Pasa el proceso de recuperada
                    ultimaCadena = Xml.XmlConvert.DecodeName(otraCadena)

                    mySW.WriteLine("Valor reconvertido [{0}]", ultimaCadena)

                    If String.Equals(unaCadena, ultimaCadena) Then
                        mySW.WriteLine("Funciona")
                    Else
                        mySW.WriteLine("Error")
                    End If

                    ' Aquí es donde grabamos????

                    currentIni.WriteValue(miSeccion, "03cadenaEscritaNormalitaInicial", unaCadena)
                    currentIni.WriteValue(miSeccion, "03cadenaUnicode", otraCadena)

                    mySW.WriteLine("Prueba 04 XML")

                    unaCadena = "Hola : caracola"
                    mySW.WriteLine("Valor inicial      [{0}]",
                             unaCadena
                             )

                    otraCadena = Xml.XmlConvert.EncodeLocalName(unaCadena)
                    mySW.WriteLine("Valor Unicode      [{0}]",
                                    otraCadena
                                    )

                    'Pasa el proceso de recuperada
                    ultimaCadena = Xml.XmlConvert.DecodeName(otraCadena)

                    mySW.WriteLine("Valor reconvertido [{0}]", ultimaCadena)

                    If String.Equals(unaCadena, ultimaCadena) Then
                        mySW.WriteLine("Funciona")
                    Else
                        mySW.WriteLine("Error")
                    End If

                    currentIni.WriteValue(miSeccion, "04cadenaEscritaNormalitaInicial", unaCadena)
                    currentIni.WriteValue(miSeccion, "04cadenaUnicode", otraCadena)

                End Using

                mySW.Flush()
                Return mySW.ToString

            End Using

        End Function

        ''' <summary>
        ''' Null gives empty text and the target must be exactly String. Conversion errors,
        ''' including blank text, return UnsetValue.
        ''' </summary>
        Public Function Convert(value As Object,
                                targetType As Type,
                                parameter As Object,
                                culture As CultureInfo) As Object Implements IValueConverter.Convert

            'Controles previos
            If value Is Nothing Then
                Return String.Empty
            End If

            ' This check sits outside the Try, so a wrong target type throws to the binding engine
            ' instead of becoming UnsetValue.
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

        Public Function ConvertBack(value As Object,
                                    targetType As Type,
                                    parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack

            'Controles previos
            If value Is Nothing Then
                ' Unlike Convert, a null coming back from the target throws instead of becoming
                ' empty text.
                Throw New ArgumentNullException("value", "El valor de entrada no debe de ser nulo")
            End If

            If targetType IsNot GetType(String) Then
                Throw New ArgumentException("El tipo convertido tiene que ser exactamente [System.String] ",
                                            "targetType")
            End If

            Try
                'conversion
                Return ConvertBack(System.Convert.ToString(value))
            Catch e As Exception
                ' Any failure in shared ConvertBack ends here as UnsetValue, for example a lone
                ' '#' in the edited text.
                Return DependencyProperty.UnsetValue
            End Try

        End Function

        ''' <summary>
        ''' Returning this instance lets XAML use the class directly as the Converter value, without
        ''' a resource entry, and each such use creates its own instance.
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

            ' The flag is set only when this is called with True, so a call with False leaves
            ' IsDisposed False. The class holds no resource to release in either case.
            If campoDisposedValue = False Then
                If paramQuienMeLLama = True Then
                    ' liberar recursos administrados invocados de manera explícita
                    campoDisposedValue = True
                Else
                End If

            End If

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
