Namespace Converter

    ''' <summary>
    ''' Clase base  paraTodos los convertidores de tipo Decimal <--> Hexadecimal
    ''' 
    ''' </summary>
    ''' <remarks>
    ''' - CreadoEN: VISUAL STUDIO 2019
    ''' </remarks>
    Public MustInherit Class HexadecimalBaseConverter
        Implements IDisposable

#Region "Constructor-destructor"
        ''' <summary>
        ''' Protected on a MustInherit class: only a derived converter such as
        ''' DecimalToHexadecimalConverter builds it, and that class supplies the IValueConverter
        ''' side.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
            ' ************************************************************************************
            ' poner en New las llamadas a instancia de variables
            ' ************************************************************************************

            ' ************************************************************************************
            ' Poner en Load las llamadas a rutinas de inicio
            ' ************************************************************************************


        End Sub

        ''' <summary>
        ''' No resources are held here. The only lasting effect is setting campoDisposedValue, so
        ''' repeated calls do no harm and IsDisposed reads True afterwards.
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    ' ************************************************************************************
                    ' Libera otros objetos. Pueden incluir objetos gestionados 
                    ' ************************************************************************************

                End If

                ' ************************************************************************************
                ' Libera los recursos no administrados que se asignan explícitamente
                ' ************************************************************************************

            End If
            ' The flag is set outside the If, so it is True after the first call whichever
            ' argument was passed.
            Me.campoDisposedValue = True
        End Sub
#End Region

#Region "Properties"

#End Region

#Region "Settings para esta clase"

#End Region

#Region "Variables de instancia"
        Private campoDisposedValue As Boolean ' Detectar llamadas redundantes


#End Region

#Region "Procedimientos, Constructores, Destructores "

        ''' <summary>
        ''' Función que avera si una cadena de entrada es o no un numero hexadecimal
        ''' 
        ''' </summary>
        ''' <param name="paramCadenaConUnNumeroHexadecimal">
        ''' </param>
        ''' <returns></returns>
        ''' <remarks>
        ''' OJO, no controla bien temas como 25 x 102
        ''' </remarks>
        Friend Function EsUnNumeroHexadecimal(paramCadenaConUnNumeroHexadecimal As String) As Boolean

            ' Returns False for an empty string and True only if every character passes the range
            ' test below. The input is uppercased first so 'a'..'f' compare like 'A'..'F'. A null
            ' string is not screened here, so callers check for blanks first, as
            ' ConvertirCadenaHexadecimalToNumeroDecimal does.
            Dim longitudDeLaCadenaDeEntrada As Int32
            Dim esUnHex As Boolean
            Dim unCaracterConcreto As Char


            esUnHex = True

            paramCadenaConUnNumeroHexadecimal = paramCadenaConUnNumeroHexadecimal.ToUpper
            longitudDeLaCadenaDeEntrada = paramCadenaConUnNumeroHexadecimal.Length


            ' An empty string is not a hexadecimal number; without this the loop would run zero
            ' times and leave esUnHex True.
            If longitudDeLaCadenaDeEntrada = 0 Then
                esUnHex = False
            Else
                For Each unCaracterConcreto In paramCadenaConUnNumeroHexadecimal

                    If unCaracterConcreto.CompareTo("0"c) < 0 Or unCaracterConcreto.CompareTo("F"c) > 0 Then
                        esUnHex = False
                        Exit For
                    End If
                Next
            End If


            Return esUnHex

        End Function


        ''' <summary>
        ''' Función que devuelve el caracter hexadecimal asociado  un numero decimal  
        ''' </summary>
        ''' <param name="paramValorNumericoDecimal">
        ''' Cadena
        ''' </param>
        ''' <returns></returns>
        ''' <remarks>
        ''' 2 Dígitos de entrada (16 opciones)
        ''' combinaciones de 
        ''' 0 1 2 3 4 5 6 7 8 9 A B C D E F
        ''' </remarks>
        Friend Function ValorNumericoDecimal_CaracterHexadecimal(paramValorNumericoDecimal As Int32) As Char

            ' Maps 0..15 to '0'..'9' and 'A'..'F' in uppercase: 10 gives 'A', 15 gives 'F'. Any
            ' other value, negatives and 16 included, throws, so callers pass one digit's value,
            ' never a whole number.
            Dim resultado As Char

            Select Case paramValorNumericoDecimal
                Case 0
                    resultado = "0"c
                Case 1
                    resultado = "1"c
                Case 2
                    resultado = "2"c
                Case 3
                    resultado = "3"c
                Case 4
                    resultado = "4"c
                Case 5
                    resultado = "5"c
                Case 6
                    resultado = "6"c
                Case 7
                    resultado = "7"c
                Case 8
                    resultado = "8"c
                Case 9
                    resultado = "9"c
                Case 10
                    resultado = "A"c
                Case 11
                    resultado = "B"c
                Case 12
                    resultado = "C"c
                Case 13
                    resultado = "D"c
                Case 14
                    resultado = "E"c
                Case 15
                    resultado = "F"c
                Case Else
                    ' The name given is the method's, not the argument's, so the error text points
                    ' at this method.
                    Throw New ArgumentOutOfRangeException("ValorNumericoDecimal_CaracterHexadecimal", paramValorNumericoDecimal, "El valor decimal no corresponde a un Dígito hexadecimal")
            End Select

            Return resultado
        End Function

        ''' <summary>
        ''' Función que devuelve el valor decimal asociado a un caracter hexadecimal
        ''' </summary>
        ''' <param name="paramCaracterHexadecimal">
        ''' caracter
        ''' </param>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        Friend Function CaracterHexadecimal_ValorNumericoDecimal(paramCaracterHexadecimal As Char) As Int32


            Dim resultado As Int32

            ' UCase first lets lowercase 'a'..'f' map to 10..15; without it they would fall
            ' through to Case Else.
            paramCaracterHexadecimal = UCase(paramCaracterHexadecimal)

            Select Case paramCaracterHexadecimal
                Case "0"c
                    resultado = 0
                Case "1"c
                    resultado = 1
                Case "2"c
                    resultado = 2
                Case "3"c
                    resultado = 3
                Case "4"c
                    resultado = 4
                Case "5"c
                    resultado = 5
                Case "6"c
                    resultado = 6
                Case "7"c
                    resultado = 7
                Case "8"c
                    resultado = 8
                Case "9"c
                    resultado = 9
                Case "A"c
                    resultado = 10
                Case "B"c
                    resultado = 11
                Case "C"c
                    resultado = 12
                Case "D"c
                    resultado = 13
                Case "E"c
                    resultado = 14
                Case "F"c
                    resultado = 15
                Case Else
                    ' Any other character, such as 'G', a space or '-', throws
                    ' ArgumentOutOfRangeException carrying that character as the actual value.
                    Throw New ArgumentOutOfRangeException("CaracterHexadecimal_ValorNumericoDecimal", paramCaracterHexadecimal, "No es un Dígito hexadecimal")
            End Select

            Return resultado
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
                ' Reports only this class's flag; a derived class that declares its own IsDisposed
                ' hides this property.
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
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en Dispose(paramQuienMeLLama As Boolean), que se encuentra más arriba.
            Dispose(True)
            ' Tells the garbage collector that no finalization is needed for this instance once
            ' Dispose has run.
            GC.SuppressFinalize(Me)
        End Sub

#End Region
    End Class
End Namespace
