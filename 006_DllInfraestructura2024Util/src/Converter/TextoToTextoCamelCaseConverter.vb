Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup

Namespace Converter

    ''' <summary>
    ''' Clase que convierte una cadena de caracteres en una cadena Camel Case
    ''' No hay una manera directa de convertir una Cadena de texto A una cadena Camel Case
    ''' Hay que 
    ''' Quitar signos de puntuación , quitar espacios, letras mayusculas tras simbolos
    ''' Convertir en Mayusculas la letra inicial 
    '''
    ''' </summary>
    ''' <remarks>
    ''' Version 1.0.0  12/03/24
    '''
    ''' </remarks>
    <ValueConversion(GetType(String), GetType(String))>
    Public Class TextoToTextoCamelCaseConverter
        Inherits MarkupExtension
        Implements IValueConverter, IDisposable


#Region "Constructor-destructor"
        ''' <summary>
        ''' XAML needs a public parameterless constructor to create the converter, whether as a
        ''' resource or through the markup-extension form ProvideValue allows.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' ************************************************************************************
            ' poner en New las llamadas a instancia de variables
            ' ************************************************************************************

            ' ************************************************************************************
            ' Poner en Load las llamadas a rutinas de inicio
            ' ************************************************************************************

        End Sub
#End Region

#Region "Properties"

#End Region

#Region "Settings para esta clase"

#End Region

#Region "Variables de instancia"
        Private campoDisposedValue As Boolean ' Detectar llamadas redundantes

#End Region

#Region "Métodos,funciones, procedimientos de la clase"


        ''' <summary>
        ''' Convierte una cadena de caracteres en una cadena CamelCase
        '''
        ''' </summary>
        ''' <param name="paramFraseDeEntrada"></param>
        ''' <returns></returns>
        '''
        Public Shared Function ToCamelCase(ByVal paramFraseDeEntrada As String) As String
            ' Null, empty or blank input gives String.Empty, never Nothing.
            If String.IsNullOrWhiteSpace(paramFraseDeEntrada) Then Return String.Empty

            Try

                Dim builder As New System.Text.StringBuilder

                '    Quitar espacios
                ' Quitar puntuación
                ' Ignorar símbolos
                paramFraseDeEntrada = paramFraseDeEntrada.Trim

                Dim longitud As Int32 = paramFraseDeEntrada.Length
                Dim letraActual As Int32 = 0
                ' AnotarEnMyausculas carries over between characters: a dropped character sets it,
                ' and only the next kept character clears it.
                Dim AnotarEnMyausculas As Boolean = False ' Anotar caracter en Mayusculas, evita calcularlo todo el rato 
                Dim AnotarElCaracter As Boolean = False ' Anotar el caracter si es que se llega a ese punto 


                ' Per character: the first is uppercased. Punctuation, separators, symbols and
                ' control characters are dropped and make the next kept character uppercase.
                ' Everything else, digits included, is kept. "en un-lugar+de_la" gives
                ' "EnUnLugarDeLa".
                For Each caracterEvaluado As Char In paramFraseDeEntrada

                    AnotarElCaracter = True 'Por defecto se anota 

                    letraActual += 1
                    ' This runs before the drop tests, so a first character that is punctuation is
                    ' still dropped and the uppercase flag passes on to the next kept character.
                    If letraActual = 1 Then
                        AnotarEnMyausculas = True
                        AnotarElCaracter = True ' Se ha de anotar la primera letra 
                    End If

                    If Char.IsPunctuation(caracterEvaluado) Then
                        AnotarEnMyausculas = True
                        AnotarElCaracter = False
                    End If

                    If Char.IsSeparator(caracterEvaluado) Then
                        AnotarEnMyausculas = True
                        AnotarElCaracter = False
                    End If

                    If Char.IsSymbol(caracterEvaluado) Then
                        AnotarEnMyausculas = True
                        AnotarElCaracter = False
                    End If

                    ' Control characters include the line breaks in multi-line input, so a new
                    ' line starts a new word just as a space does.
                    If Char.IsControl(caracterEvaluado) Then
                        AnotarEnMyausculas = True
                        AnotarElCaracter = False
                    End If

                    If AnotarElCaracter Then
                        ' A digit uses up the uppercase flag without changing, so the letter after
                        ' it stays lowercase: "1en" stays "1en", and "1234  nombre" gives
                        ' "1234Nombre".
                        If AnotarEnMyausculas Then
                            builder.Append(Char.ToUpper(caracterEvaluado))
                            AnotarEnMyausculas = False
                        Else
                            ' Kept characters are lowercased, so a word written in capitals
                            ' keeps only its initial capital.
                            builder.Append(Char.ToLower(caracterEvaluado))
                        End If
                    End If

                Next
                Return builder.ToString()

            Catch exc As Exception
                ' The report holds the input phrase and the exception message and is thrown as a
                ' plain Exception. It is not logged here, and the binding Convert turns it into
                ' UnsetValue.
                Dim cadenaSalidaExc As String ' Imagen spool 
                Using tw As StringWriter = New StringWriter()

                    tw.WriteLine("----")
                    tw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))
                    tw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod.Module.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod.Name)
                    tw.WriteLine("Error no previsto.")
                    tw.WriteLine("Texto Tratado ")
                    tw.WriteLine("[{0}]", paramFraseDeEntrada)
                    tw.WriteLine("Mensaje de error del sistema:")
                    tw.WriteLine("[{0}]", exc.Message)
                    tw.WriteLine("/ Eof")
                    tw.Flush()

                    cadenaSalidaExc = tw.ToString

                End Using

                Throw New Exception(cadenaSalidaExc)

            End Try

        End Function

        ''' <summary>
        ''' Runs four sample phrases through ToCamelCase. Returns a text report with one line per
        ''' case: "Ok", or "Problema" followed by the input, expected and obtained text.
        ''' </summary>
        Private Shared Function Test() As String

            ' >> --PRUEBAS
            Using lTextWriter As StringWriter = New StringWriter()

                Dim cadenaOriginal As String
                Dim camelCaseEsperado As String
                Dim camelCaseObtenido As String
                Dim prueba As String

                prueba = "Test 001  "
                cadenaOriginal = " en un lugar de la mancha,de cuyo   nombre: no quiero.Acordarme. "
                camelCaseEsperado = "EnUnLugarDeLaManchaDeCuyoNombreNoQuieroAcordarme"
                camelCaseObtenido = ToCamelCase(cadenaOriginal)
                lTextWriter.Write(prueba)

                If Not String.Equals(camelCaseEsperado, camelCaseObtenido) Then
                    lTextWriter.WriteLine("Problema")
                    lTextWriter.WriteLine("texto Original  [{0}]", cadenaOriginal)
                    lTextWriter.WriteLine("texto Esperado  [{0}]", camelCaseEsperado)
                    lTextWriter.WriteLine("texto Calculado [{0}]", camelCaseObtenido)
                    lTextWriter.WriteLine("/Eof")
                Else
                    lTextWriter.WriteLine("      Ok  ")
                End If

                prueba = "Test 002  "
                cadenaOriginal = " 1en un-lugar+de_la mancha,de cuyo  1234  nombre: no quiero.Acordarme. "
                camelCaseEsperado = "1enUnLugarDeLaManchaDeCuyo1234NombreNoQuieroAcordarme"
                camelCaseObtenido = ToCamelCase(cadenaOriginal)
                lTextWriter.Write(prueba)

                If Not String.Equals(camelCaseEsperado, camelCaseObtenido) Then
                    lTextWriter.WriteLine("Problema")
                    lTextWriter.WriteLine("texto Original  [{0}]", cadenaOriginal)
                    lTextWriter.WriteLine("texto Esperado  [{0}]", camelCaseEsperado)
                    lTextWriter.WriteLine("texto Calculado [{0}]", camelCaseObtenido)
                    lTextWriter.WriteLine("/Eof")

                Else
                    lTextWriter.WriteLine("      Ok  ")
                End If


                prueba = "Test 003  "
                Using unStringWriter As StringWriter = New StringWriter()
                    ' WriteLine puts line breaks inside the input, which exercises the
                    ' control-character rule.
                    unStringWriter.WriteLine(" Uno; DOS: TRES_")
                    unStringWriter.WriteLine(" cuatro, cinco +-*/=")
                    unStringWriter.Flush()
                    cadenaOriginal = unStringWriter.ToString
                End Using
                camelCaseEsperado = "UnoDosTresCuatroCinco"
                camelCaseObtenido = ToCamelCase(cadenaOriginal)
                lTextWriter.Write(prueba)

                If Not String.Equals(camelCaseEsperado, camelCaseObtenido) Then
                    lTextWriter.WriteLine("Problema")
                    lTextWriter.WriteLine("texto Original  [{0}]", cadenaOriginal)
                    lTextWriter.WriteLine("texto Esperado  [{0}]", camelCaseEsperado)
                    lTextWriter.WriteLine("texto Calculado [{0}]", camelCaseObtenido)
                    lTextWriter.WriteLine("/Eof")

                Else
                    lTextWriter.WriteLine("      Ok  ")
                End If

                prueba = "Test 004  "
                Using unStringWriter As StringWriter = New StringWriter()
                    ' """" is a single double-quote character, so this input holds quoted words.
                    unStringWriter.WriteLine(" Uno {0}DOS{0}, TRES", """")
                    unStringWriter.WriteLine(" {0}cuatro{0}, cinco, +-*/", """")
                    unStringWriter.Flush()
                    cadenaOriginal = unStringWriter.ToString
                End Using
                camelCaseEsperado = "UnoDosTresCuatroCinco"
                camelCaseObtenido = ToCamelCase(cadenaOriginal)
                lTextWriter.Write(prueba)

                If Not String.Equals(camelCaseEsperado, camelCaseObtenido) Then
                    lTextWriter.WriteLine("Problema")
                    lTextWriter.WriteLine("texto Original  [{0}]", cadenaOriginal)
                    lTextWriter.WriteLine("texto Esperado  [{0}]", camelCaseEsperado)
                    lTextWriter.WriteLine("texto Calculado [{0}]", camelCaseObtenido)
                    lTextWriter.WriteLine("/Eof")
                Else
                    lTextWriter.WriteLine("      Ok  ")
                End If

                lTextWriter.Flush()

                Return lTextWriter.ToString
            End Using

            ' << --PRUEBAS

        End Function

        Public Shared Function Convert(paramTextoOriginal As String) As String
            Return ToCamelCase(paramTextoOriginal)
        End Function

        ''' <summary>
        ''' Always throws. The binding ConvertBack catches this and returns UnsetValue, so a two-way
        ''' binding never writes back.
        ''' </summary>
        Public Shared Function ConvertBack(paramTextoCamelCase As String) As String
            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' Interfaz para Convert VALUE CONVERTER
        ''' </summary>
        ''' <param name="value">Objeto con el string a convertir</param>
        ''' <param name="targetType"></param>
        ''' <param name="parameter"></param>
        ''' <param name="culture"></param>
        ''' <returns></returns>
        ''' 
        Public Function Convert(value As Object, targetType As Type,
            parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

            ' A null source, as before the data loads, gives empty text.
            If value Is Nothing Then
                Return String.Empty
            End If

            ' targetType must be exactly String; a target property typed Object, for example,
            ' throws here.
            If targetType <> GetType(String) Then
                Throw New ArgumentException("El tipo convertido tiene que ser exactamente [System.string] ", NameOf(targetType))
            End If

            Try
                Return Convert(System.Convert.ToString(value))

            Catch ex As Exception

                Return DependencyProperty.UnsetValue

            End Try


        End Function


        '''<summary>
        ''' Interfaz para ConvertBack VALUE CONVERTER
        '''</summary>
        ''' 
        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack

            If value Is Nothing Then
                Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")
            End If

            If targetType <> GetType(String) Then
                Throw New ArgumentException("El tipo convertido tiene que ser exactamente [System.String] ", NameOf(targetType))
            End If

            Try
                Return ConvertBack(System.Convert.ToString(value))

            Catch ex As Exception

                Return DependencyProperty.UnsetValue

            End Try

        End Function

        ''' <summary>
        ''' Returning the instance lets XAML use the converter inline as a markup extension; each
        ''' such use makes its own instance.
        ''' </summary>
        Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
            Return Me
        End Function

#End Region

#Region "Implementación de  IDisposable"

        ''' <summary>
        ''' Acceso público  al campo campoDisposedValue  
        ''' 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property


        ' "Dispose(args)" tiene lógica que aún no me queda  clara del todo
        ' se ha de revisar.
        ' Este código está muchas veces asociado con la liberación de los erroes no 
        ' gestionados 
        ' Asociado  con otra clase de VisualBasic cuyo puntero es gestionado también por Windows. 

        '''' <summary>
        '''' Este código de Visual Basic se agregó para implementar correctamente el modelo descartable.
        '''' </summary>
        '''' <remarks>
        '''' No cambie este código. Coloque el código de limpieza en Dispose(paramQuienMeLLama As Boolean), que se encuentra más arriba.
        '''' </remarks>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    ' ************************************************************************************
                    ' Libera otros objetos. Pueden incluir objetos gestionados 
                    ' ************************************************************************************

                    Finalize()

                Else
                    ' ************************************************************************************
                    ' Libera los recursos no administrados que se asignan explícitamente
                    ' ************************************************************************************
                End If

            End If
            ' The flag is set whichever branch ran, so the guarded body runs at most once.
            Me.campoDisposedValue = True
        End Sub
        ' No Cambiar este código 
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en Dispose(paramQuienMeLLama As Boolean), que se encuentra más arriba.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class
End Namespace
