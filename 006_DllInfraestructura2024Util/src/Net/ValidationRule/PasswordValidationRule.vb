' Checks a password against configurable minimum counts of length, uppercase, lowercase, digits
' and non-alphanumeric characters, plus three optional pattern rules, and reports every failure in
' one ValidationResult. WPF binding calls Validate, which converts the bound value to a string and
' passes the instance's properties to the shared ValidatePassword, so the same checks can also be
' run without an instance. ValidatePassword collects each failed rule as a message in a list and
' builds an error text only if the list is non-empty. The constructor and Reset set the defaults,
' while Dispose sets every minimum to zero and every control flag to False.
Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Controls


Namespace Net.ValidationRule
    ''' <summary>
    ''' Inherits WPF's ValidationRule so it can be attached to a binding. IDisposable here only sets
    ''' a flag and clears the settings; no resources are held.
    ''' </summary>
    Public Class PasswordValidationRule
        Inherits System.Windows.Controls.ValidationRule
        Implements IDisposable

#Region "Propiedades de la clase"

        ''' <summary>
        ''' These defaults match Reset and the optional parameters of ValidatePassword, and changing
        ''' one without the others makes Validate and direct calls disagree. A value of 0 turns its
        ''' check off. Because the tests use Count &lt; minimum, a negative value also never fails.
        ''' </summary>
        Public Property NumeroMinimoCaracteresContraseña As Integer = 8
        Public Property NumeroMinimoMayusculas As Integer = 1
        Public Property NumeroMinimoMinusculas As Integer = 1
        Public Property NumeroMinimoCaracteresNumericos As Integer = 1
        Public Property NumeroMinimoCaracteresEspeciales As Integer = 1

        ''' <summary>
        ''' These three flags switch on rules that do not depend on counts: a lone uppercase letter
        ''' at position 0, the last two characters both being letters, and keyboard-row or digit
        ''' runs.
        ''' </summary>
        Public Property ControlSiSoloUnCaracterMayusculaNoSeaElPrimero As Boolean = True
        Public Property ControlDosUltimosCaracteresNoSeanLetras As Boolean = True
        Public Property ControlLetrasqwerty As Boolean = True

#End Region

        ''' <summary>
        ''' Reset reassigns the same defaults as the property initializers, so a new instance starts
        ''' with length 8, one character of each class and all three controls on.
        ''' </summary>
        Public Sub New()
            Reset()
        End Sub


#Region "Parámetros que son opcionales"

        ''' <summary>
        ''' Returns a fresh instance with default settings; Empty does the same.
        ''' </summary>
        Public Shared Function CreateNew() As PasswordValidationRule
            Return New PasswordValidationRule
        End Function

        ''' <summary>
        ''' Set once by Dispose(Boolean) and never cleared, not even by Reset.
        ''' </summary>
        Private campoDisposedValue As Boolean

#End Region

        ''' <summary>
        ''' Turns the bound value into a string and delegates to ValidatePassword with this
        ''' instance's current settings, so changing properties between calls changes the rules
        ''' applied.
        ''' </summary>
        Public Overrides Function Validate(paramValue As Object, paramCultureInfo As CultureInfo) As ValidationResult

            ' A Nothing culture is replaced so the StringWriter messages below always have a
            ' format provider.
            If (paramCultureInfo Is Nothing) Then
                paramCultureInfo = CultureInfo.CurrentCulture
            End If

            ' A Nothing value fails before conversion. It is not treated as an empty password, so
            ' its message differs from the one ValidatePassword gives for empty text.
            If (paramValue Is Nothing) Then
                Using miSw As New StringWriter(paramCultureInfo)

                    miSw.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [String]")
                    miSw.WriteLine("y en realidad contiene un valor [Nothing] ")
                    miSw.Flush()
                    Return New ValidationResult(False, miSw.ToString)

                End Using
            Else
                'Convertimos el objeto a String
                Dim miContraseña As String

                Try
                    ' CStr throws for values with no string conversion, such as an arbitrary
                    ' object. That case is reported as a failed result instead of escaping to the
                    ' binding engine.
                    miContraseña = CStr(paramValue)
                Catch ex As Exception
                    Using miSw As New StringWriter(paramCultureInfo)

                        miSw.WriteLine("Problemas de conversión")
                        miSw.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [String]")
                        miSw.WriteLine("Problema: {0}", ex.Message)
                        miSw.Flush()
                        Return New ValidationResult(False, miSw.ToString)

                    End Using
                End Try


                ' Arguments are passed by position in the same order as ValidatePassword's
                ' parameters, so reordering either list silently swaps rules.
                Return ValidatePassword(miContraseña, Me.NumeroMinimoCaracteresContraseña, Me.NumeroMinimoMayusculas, Me.NumeroMinimoMinusculas, Me.NumeroMinimoCaracteresNumericos, Me.NumeroMinimoCaracteresEspeciales, Me.ControlSiSoloUnCaracterMayusculaNoSeaElPrimero, Me.ControlDosUltimosCaracteresNoSeanLetras, Me.ControlLetrasqwerty)

            End If

        End Function


        ''' <summary>
        ''' Valida que la contraseña cumpla con los requisitos especificados.
        ''' </summary>
        ''' <param name="paramContraseña"></param>
        ''' <param name="paramNumeroMinimoCaracteresContraseña"></param>
        ''' <param name="paramNumeroMinimoMayusculas"></param>
        ''' <param name="paramNumeroMinimoMinusculas"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function ValidatePassword(paramContraseña As String, Optional paramNumeroMinimoCaracteresContraseña As Integer = 8, Optional paramNumeroMinimoMayusculas As Integer = 1, Optional paramNumeroMinimoMinusculas As Integer = 1, Optional ParamNumeroMinimoCaracteresNumericos As Integer = 1, Optional ParamNumeroMinimoCaracteresEspeciales As Integer = 1, Optional ParamControlSiSoloUnCaracterMayusculaNoSeaElPrimero As Boolean = True, Optional ParamControlDosUltimosCaracteresNoSeanLetras As Boolean = True, Optional ParamControlLetrasQwerty As Boolean = True) As ValidationResult

            ' The four patterns count ASCII uppercase, ASCII lowercase, ASCII digits, and anything
            ' else. The last class counts spaces and accented letters such as ñ as special
            ' characters. For "Abc1!" the counts are 1, 2, 1 and 1.
            Dim miRegexUc As New Regex("[A-Z]")
            Dim miRegexC As New Regex("[a-z]")
            Dim miRegexD As New Regex("[0-9]")
            Dim miRegexE As New Regex("[^a-zA-Z0-9]")

            ' Returned unchanged when no rule failed, with no error content.
            Dim oValidationResultOk As New ValidationResult(True, Nothing)

            'Creamos la colección de posibles errores, cada uno en un String
            Dim miColeccioStringProblemas As New List(Of String)

            ' Nothing becomes an empty string so the later Regex and indexer calls get a non-null
            ' input.
            If (paramContraseña Is Nothing) Then
                paramContraseña = String.Empty
            End If

            ' Only the length and uppercase checks sit inside this Else. The lowercase, digit,
            ' special and pattern checks below still run on empty or whitespace input. With
            ' defaults, an empty password therefore produces four messages: empty, no lowercase,
            ' no digit, no special.
            If (String.IsNullOrWhiteSpace(paramContraseña)) Then
                miColeccioStringProblemas.Add("La contraseña tiene un valor [Nothing], [Empty], o [WhiteSpace].")
            Else

                If paramNumeroMinimoCaracteresContraseña = 0 Then
                    'aquí no hacemos nada, 
                    'el programador no quiere que validemos el número mínimo de caracteres

                Else
                    ' With the default minimum of 8, "Abc1!" has length 5 and adds one message
                    ' quoting both 5 and 8.
                    If paramContraseña.Length < paramNumeroMinimoCaracteresContraseña Then
                        miColeccioStringProblemas.Add(String.Format("La contraseña tiene una longitud [{0}] menor que el tamaño mínimo permitido [{1}].", paramContraseña.Length, paramNumeroMinimoCaracteresContraseña))
                    End If
                End If

                If paramNumeroMinimoMayusculas = 0 Then
                    'aquí no hacemos nada, 
                    'el programador no quiere que validemos el número mínimo de mayúsculas

                Else
                    ' Matches is evaluated again inside the message, so the count shown is the
                    ' same one that failed the test.
                    If miRegexUc.Matches(paramContraseña).Count < paramNumeroMinimoMayusculas Then
                        miColeccioStringProblemas.Add(String.Format("La contraseña tiene [{0}] mayúsculas, y NO cumple la condición de tener [{1}] mayúsculas como mínimo.", miRegexUc.Matches(paramContraseña).Count, paramNumeroMinimoMayusculas))
                    End If
                End If

            End If

            If paramNumeroMinimoMinusculas = 0 Then
                'aquí no hacemos nada, 
                'el programador no quiere que validemos el número mínimo de minúsculas

            Else
                If miRegexC.Matches(paramContraseña).Count < paramNumeroMinimoMinusculas Then
                    miColeccioStringProblemas.Add(String.Format("La contraseña tiene [{0}] minúsculas, y NO cumple la condición de tener [{1}] minúsculas como mínimo.", miRegexC.Matches(paramContraseña).Count, paramNumeroMinimoMinusculas))
                End If
            End If


            '----------------------- NuevasTest ---------------------

            If ParamNumeroMinimoCaracteresNumericos = 0 Then
                'aquí no hacemos nada, 
                'el programador no quiere que validemos el número minimo de números

            Else
                ' Only ASCII 0-9 raise this count; other Unicode digits fall into the
                ' special-character class instead.
                If miRegexD.Matches(paramContraseña).Count < ParamNumeroMinimoCaracteresNumericos Then
                    miColeccioStringProblemas.Add(String.Format("La contraseña tiene [{0}] números, y NO cumple la condición de tener [{1}] números como mínimo.", miRegexD.Matches(paramContraseña).Count, ParamNumeroMinimoCaracteresNumericos))
                End If
            End If


            If ParamNumeroMinimoCaracteresEspeciales = 0 Then
                'aquí no hacemos nada, 
                'el programador no quiere que validemos el número de caracteres especiales como nummero mínimo

            Else
                If miRegexE.Matches(paramContraseña).Count < ParamNumeroMinimoCaracteresEspeciales Then
                    miColeccioStringProblemas.Add(String.Format("La contraseña tiene [{0}] caracteres especiales, y NO cumple la condición de tener [{1}]  caracteres especiales como mínimo.", miRegexE.Matches(paramContraseña).Count, ParamNumeroMinimoCaracteresEspeciales))
                End If
            End If

            ' se suele usar así ..... Abcd
            ' no se suele usar así ...... AbcD
            'Control...... si solo hay 1 carácter en mayúsculas, 
            'este no podrá ser el primer carácter de la cadena

            If ParamControlSiSoloUnCaracterMayusculaNoSeaElPrimero Then
                'Contamos los caracteres que son mayúsculas y vemos si es 1
                If (miRegexUc.Matches(paramContraseña).Count = 1) Then

                    'Comprobamos si la primera letra de la contraseña está en mayúscula
                    Dim miPrimerCaracter As Char = paramContraseña(0)
                    ' Fires only when there is exactly one A-Z letter and the first character is
                    ' uppercase: "Abcdef1!" is flagged, while "aBcdef1!" and "ABcdef1!" are not.
                    ' An uppercase count of 1 guarantees the string is non-empty before index 0 is
                    ' read.
                    If Char.IsUpper(miPrimerCaracter) Then
                        miColeccioStringProblemas.Add(String.Format("Problema, solo hay un [1] carácter en mayúsculas, y esta en la primera posición"))
                    End If

                End If

            End If

            If ParamControlDosUltimosCaracteresNoSeanLetras Then
                ' Needs more than two characters, so a two-character password is never checked
                ' here. For "Abc1de" the last two are 'd' and 'e', both letters, and the rule
                ' fails, while "Abcde1" passes. Char.IsLetter accepts any Unicode letter, so an
                ' ending such as "ñé" also fails.
                If paramContraseña.Length > 2 Then
                    Dim miCarater_uno As Char = paramContraseña(paramContraseña.Length - 1)
                    Dim miCarater_dos As Char = paramContraseña(paramContraseña.Length - 2)
                    If (Char.IsLetter(miCarater_uno)) AndAlso (Char.IsLetter(miCarater_dos)) Then
                        miColeccioStringProblemas.Add(String.Format("Problema, Los dos últimos caracteres NO deben ser letras"))
                    End If
                End If
            End If


            If ParamControlLetrasQwerty Then
                ' Both the password and each row are upper-cased, so the row checks ignore case:
                ' "QwErTy" matches the "QWERTY" row.
                Dim miPassword As String = paramContraseña.ToUpper
                Dim miFila As String

                'pensemos en la fila de arriba, desde la qwerty.... (  q / w / e / y )  ...   hasta qwertyuiop, (10 caracteres) 

                miFila = "qwertyuiop".ToUpper
                ' The row strings are nested prefixes, so one run adds a message for every shorter
                ' prefix it contains. A password holding "qwertyuiop" gets five top-row messages,
                ' while one holding only "qwerty" gets one. A run must start at the row's first
                ' key, so "wertyu" matches none.
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila superior del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "qwertyuio".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila superior del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "qwertyui".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila superior del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "qwertyu".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila superior del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "qwerty".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila superior del teclado [{1}]", paramContraseña, miFila))
                End If

                '---------------------------------------------------------------------------

                miFila = "asdfghjklñ".ToUpper
                ' The longest middle-row string includes ñ after L. A run that stops at L is still
                ' caught by "asdfghjkl" and its shorter prefixes, down to five characters.
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila media del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "asdfghjkl".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila media del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "asdfghjk".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila media del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "asdfghj".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila media del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "asdfgh".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila media del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "asdfg".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila media del teclado [{1}]", paramContraseña, miFila))
                End If

                '---------------------------------------------------------------------------

                miFila = "zxcvbnm".ToUpper
                ' Bottom-row prefixes go down to four keys, so "zxcv" alone is enough to fail. The
                ' top row needs six keys and the middle row five.
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila inferior del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "zxcvbn".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila inferior del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "zxcvb".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila inferior del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "zxcv".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila inferior del teclado [{1}]", paramContraseña, miFila))
                End If

                '---------------------------------------------------------------------------

                miFila = "1234567890".ToUpper
                ' Digit runs are checked the same way, from "1234567890" down to "1234", and
                ' upper-casing leaves digits unchanged. "pass12345" therefore adds two messages,
                ' for "12345" and "1234".
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres numéricos del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "123456789".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres numéricos del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "12345678".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres numéricos del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "1234567".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres numéricos del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "123456".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres numéricos del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "12345".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres numéricos del teclado [{1}]", paramContraseña, miFila))
                End If

                miFila = "1234".ToUpper
                If (miPassword.Contains(miFila)) Then
                    miColeccioStringProblemas.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres numéricos del teclado [{1}]", paramContraseña, miFila))
                End If

            End If


            '----------------------- NuevasTest ---------------------

            If (miColeccioStringProblemas.Count > 0) Then

                'Será un contrarol visual, y el StringBuilder no lo considera válido
                Using miPresentacionProblemas As New StringWriter(CultureInfo.CurrentCulture)

                    ' The header states how many rules failed. Each message then follows on its
                    ' own line, in the order the checks ran.
                    If (miColeccioStringProblemas.Count = 1) Then
                        miPresentacionProblemas.WriteLine("PROBLEMA: (solo 1)")
                    Else
                        miPresentacionProblemas.WriteLine("PROBLEMAS: (hay {0})", miColeccioStringProblemas.Count)
                    End If


                    For Each Linea As String In miColeccioStringProblemas
                        miPresentacionProblemas.WriteLine(Linea)
                    Next

                    miPresentacionProblemas.Flush()

                    ' All failures are returned together as one error text, so the user sees every
                    ' unmet rule at once rather than only the first.
                    Return New ValidationResult(False, miPresentacionProblemas.ToString)
                End Using

            Else

                ' The same pre-built success result is returned whenever the list is empty.
                Return oValidationResultOk

            End If


        End Function

        ''' <summary>
        ''' Restores the defaults after changes or after Dispose, but leaves IsDisposed True once it
        ''' has been set.
        ''' </summary>
        Public Sub Reset()
            NumeroMinimoCaracteresContraseña = 8
            NumeroMinimoMayusculas = 1
            NumeroMinimoMinusculas = 1
            NumeroMinimoCaracteresNumericos = 1
            NumeroMinimoCaracteresEspeciales = 1

            ControlSiSoloUnCaracterMayusculaNoSeaElPrimero = True
            ControlDosUltimosCaracteresNoSeanLetras = True
            ControlLetrasqwerty = True
        End Sub

        ''' <summary>
        ''' Identical to CreateNew: it returns a new default-configured instance, not a shared one.
        ''' </summary>
        Public Shared Function Empty() As PasswordValidationRule
            Return CreateNew()
        End Function


        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' The body runs only on the first call. Besides marking the instance, it sets every
        ''' minimum to 0 and every control to False, so a later Validate reports only Nothing, empty
        ''' or whitespace input.
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If (Not Me.IsDisposed) Then
                Me.campoDisposedValue = True

                If (paramQuienMeLLama) Then
                    'liberar recursos manejados
                End If

                NumeroMinimoCaracteresContraseña = 0
                NumeroMinimoMayusculas = 0
                NumeroMinimoMinusculas = 0
                NumeroMinimoCaracteresNumericos = 0
                NumeroMinimoCaracteresEspeciales = 0

                ControlSiSoloUnCaracterMayusculaNoSeaElPrimero = False
                ControlDosUltimosCaracteresNoSeanLetras = False
                ControlLetrasqwerty = False

            End If
        End Sub

        ''' <summary>
        ''' Este código se agrega para implementar correctamente el patrón descartable.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Calls the Boolean overload with True and suppresses finalization; the class declares
            ' no finalizer of its own.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class
End Namespace
