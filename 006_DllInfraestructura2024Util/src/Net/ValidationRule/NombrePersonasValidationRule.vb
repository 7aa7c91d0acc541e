Imports System.IO
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Windows.Controls

Namespace Net.ValidationRule
    ''' <summary>
    ''' Regla de validación que comprueba que el nombre de una persona tenga un tamaño 
    ''' permitido y solo contenga caracteres permitidos.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public NotInheritable Class NombrePersonasValidationRule
        Inherits System.Windows.Controls.ValidationRule
        Implements IDisposable

        ''' <summary>
        ''' Constante donde se indica el número de caracteres mínimo que tiene que tener el
        ''' nombre de una persona.
        ''' Nombre real de la constante: <see langword="CARATERES_MINIMOS"/><br/>
        ''' Naturaleza de la constante: <see langword="3"/>
        ''' </summary>
        ''' <remarks></remarks>
        ''' <historial></historial>
        Private Const CARATERES_MINIMOS As Integer = 3

        ''' <summary>
        ''' Constante donde se indica el número máximo de caracteres que puede tener 
        ''' el nombre de una persona.
        ''' Nombre real de la constante: <see langword="CARATERES_MAXIMOS"/><br/>
        ''' Naturaleza de la constante: <see langword="250"/>
        ''' </summary>
        ''' <remarks></remarks>
        ''' <historial></historial>
        Private Const CARATERES_MAXIMOS As Integer = 250

        ''' <summary>
        ''' Propiedad que indica el número mínimo de caracteres que puede componer un
        ''' nombre de persona.
        ''' Nombre interno del campo (propiedad): <c>_CarateresMinimosPermitidos</c><br/>
        ''' Naturaleza del campo (propiedad): <see cref="System.Int32"/><br/>
        ''' </summary>
        ''' <remarks>
        ''' En las reglas de validación <c>Wpf_Dll_Win10</c> se ha impuesto ([3] tres) caracteres 
        ''' como el tamaño mínimo permitido.<br/>
        ''' Esta regla de validación está diseñada para que si se le pasa una cadena con un tamaño menor,
        ''' a dicho valor no sea <see langword="Empty"/> sea rechazada.<br/>
        ''' </remarks>
        ''' <historial></historial>
        Public Property CarateresMinimosPermitidos As Integer

        ''' <summary>
        ''' Propiedad que indica el número máximo de caracteres que puede componer un
        ''' nombre de persona.
        ''' Nombre interno del campo (propiedad): <c>_CarateresMaximosPermitidos</c><br/>
        ''' Naturaleza del campo (propiedad): <see cref="System.Int32"/><br/>
        ''' </summary>
        ''' <remarks></remarks>
        ''' <historial></historial>
        Public Property CarateresMaximosPermitidos As Integer

        ''' <summary>
        ''' Propiedad que indica si se aceptan valores <see langword="String.Empty"/>.<br/>
        ''' Nombre interno del campo (propiedad): <c>_ValoresEmptyPermitidos</c><br/>
        ''' Naturaleza del campo (propiedad): <see cref="System.Boolean"/><br/>
        ''' <list type="number">
        ''' <item><see langword="True"/> Se aceptan los valores Empty </item>
        ''' <item><see langword="False"/> No se aceptan valores Empty.</item>
        ''' </list>
        ''' </summary>
        ''' <remarks></remarks>
        ''' <historial></historial>
        Public Property ValoresEmptyPermitidos As Boolean

        ''' <summary>
        ''' Constructor por defecto de la clase. Fija los valores por defecto.
        ''' </summary>
        ''' <remarks></remarks>
        ''' <historial></historial>
        Public Sub New()
            MyBase.New()

            ' The defaults are at least 3 and at most 250 characters, with empty text rejected;
            ' Reset restores these same values.
            Me.CarateresMinimosPermitidos = CARATERES_MINIMOS
            Me.CarateresMaximosPermitidos = CARATERES_MAXIMOS
            Me.ValoresEmptyPermitidos = False

            Me.CarateresMinimosPermitidos = CARATERES_MINIMOS
            Me.CarateresMaximosPermitidos = CARATERES_MAXIMOS
            Me.ValoresEmptyPermitidos = False
        End Sub

        ''' <summary>
        ''' Constructor de la clase con parámetros donde se indica: 
        ''' <list type="number">
        ''' <item>El número de caracteres mínimo que debe de validarse como nombre de persona</item>
        ''' <item>El tamaño/número máximo de caracteres que se puede tener un nombre de persona válido</item>
        ''' <item>Si el valor <see langword="Empty"/> es o no válido.</item>.
        ''' </list>
        ''' </summary>
        ''' <param name="carateresMinimosPermitidos">Tamaño/número mínimos que se puede tener un nombre de persona válido</param>
        ''' <param name="carateresMaximosPermitidos">Tamaño/número máximo de caracteres que se puede tener un nombre de persona válido</param>
        ''' <param name="valoresEmptyPermitidos">Indica si el valor es <see langword="Empty"/> es o no válido.</param>
        ''' <remarks></remarks>
        ''' <historial></historial>
        Public Sub New(carateresMinimosPermitidos As Integer,
                       carateresMaximosPermitidos As Integer,
                       valoresEmptyPermitidos As Boolean)
            ' MyClass.New runs the parameterless constructor first, so the assignments below
            ' overwrite its defaults.
            MyClass.New()

            Me.CarateresMinimosPermitidos = carateresMinimosPermitidos
            Me.CarateresMaximosPermitidos = carateresMaximosPermitidos
            Me.ValoresEmptyPermitidos = valoresEmptyPermitidos
        End Sub

        ''' <summary>
        ''' Constructor de la clase con parámetros donde solo se indica si <see langword="Empty"/> es o no 
        ''' valor permitido.
        ''' </summary>
        ''' <param name="valoresEmptyPermitidos">Indica si el valor es <see langword="Empty"/> es o no válido.</param>
        ''' <remarks></remarks>
        ''' <historial></historial>
        Public Sub New(valoresEmptyPermitidos As Boolean)
            ' Only the empty-text flag changes; the length bounds stay at 3 and 250.
            MyClass.New()

            Me.ValoresEmptyPermitidos = valoresEmptyPermitidos
        End Sub

        ''' <summary>
        ''' Restablece las propiedades de la clase a sus valores por defecto.
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Public Sub Reset()
            Me.CarateresMinimosPermitidos = CARATERES_MINIMOS
            Me.CarateresMaximosPermitidos = CARATERES_MAXIMOS
            Me.ValoresEmptyPermitidos = False
        End Sub

        ''' <summary>
        ''' Regla que se ejecuta para validar el texto de un control.<br/>
        ''' Valida que el nombre de persona (cadena) recibida sea correcto
        ''' </summary>
        ''' <param name="value"></param>
        ''' <param name="cultureInfo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <historial></historial>
        Public Overrides Function Validate(value As Object, cultureInfo As Globalization.CultureInfo) As ValidationResult
            If cultureInfo Is Nothing Then
                cultureInfo = CultureInfo.CurrentCulture
            End If

            ' Nothing is invalid whatever ValoresEmptyPermitidos says; only a zero-length string
            ' can be accepted as empty. Messages written with WriteLine contain a line break after
            ' each line, including the last.
            If value Is Nothing Then
                Using myStrintWriter As New StringWriter(cultureInfo)
                    myStrintWriter.WriteLine("En teoría... el objeto [value] debe contener un objeto [String]")
                    myStrintWriter.WriteLine("y en realidad contiene un valor [Nothing] ")
                    myStrintWriter.Flush()
                    Return New ValidationResult(False, myStrintWriter.ToString)
                End Using
            End If
            ' Crossed bounds are reported before the text is examined, so while the minimum
            ' exceeds the maximum every non-null value is rejected, empty text included.
            If Me.CarateresMinimosPermitidos > Me.CarateresMaximosPermitidos Then
                Using mystringWriter As New StringWriter(CultureInfo.CurrentCulture)
                    mystringWriter.WriteLine("Problema con los tamaños. No son coherentes")
                    mystringWriter.WriteLine("Tamaño mínimo [{0}] caracteres ", Me.CarateresMinimosPermitidos)
                    mystringWriter.WriteLine("Tamaño máximo [{0}] caracteres ", Me.CarateresMaximosPermitidos)
                    mystringWriter.WriteLine("Posiblemente están al revés")
                    mystringWriter.Flush()
                    Return New ValidationResult(False, mystringWriter.ToString)

                End Using
            End If
            Dim InputValue As String
            Try
                ' Non-string values are validated through their text form. For example, the
                ' integer 1234 becomes "1234", which satisfies both the length and the character
                ' rules.
                InputValue = Convert.ToString(value)
            Catch ex As Exception
                Using mystringWriter As New StringWriter(cultureInfo)
                    mystringWriter.WriteLine("Problemas de conversión")
                    mystringWriter.WriteLine("En teoría... el objeto [value] debe contener (en realidad) un objeto [String]")
                    mystringWriter.WriteLine("Problema: {0}", ex.Message)
                    mystringWriter.Flush()
                    Return New ValidationResult(False, mystringWriter.ToString)
                End Using

            End Try
            If InputValue Is Nothing Then
                Return New ValidationResult(False, "El nombre de persona a validar no puede ser una cadena nula (Nothing)")
            End If
            ' Empty text returns early when allowed, skipping the bound and length checks below.
            ' It is accepted even though 0 is under the minimum, and even when the bounds are out
            ' of range.
            If InputValue.Length = 0 Then
                If Me.ValoresEmptyPermitidos Then
                    Return New ValidationResult(True, Nothing)
                Else
                    Return New ValidationResult(False, "El nombre de persona a validar no puede ser una cadena vacia (Empty)")
                End If
            End If
            ' Text made only of whitespace is rejected even when empty values are allowed.
            If InputValue.Trim.Length = 0 Then
                Return New ValidationResult(False, "El nombre de persona a validar no puede ser una cadena de espacios")
            End If
            ' The bounds may be narrowed inside 3..250 but not widened. A minimum below 3 or a
            ' maximum above 250 makes every non-empty input invalid, whatever its content.
            If Me.CarateresMinimosPermitidos < NombrePersonasValidationRule.CARATERES_MINIMOS Then
                Return New ValidationResult(False, "Los caracteres mínimos que puede tener un nombre de persona no pueden " &
                                                   "ser menores que [" & NombrePersonasValidationRule.CARATERES_MINIMOS & "]")
            End If
            If Me.CarateresMaximosPermitidos > NombrePersonasValidationRule.CARATERES_MAXIMOS Then
                Return New ValidationResult(False, "Los caracteres máximos que puede tener un nombre de persona no pueden " &
                                                   "ser mayores de [" & NombrePersonasValidationRule.CARATERES_MAXIMOS & "]")
            End If
            ' Length is measured on the untrimmed text in UTF-16 code units, so surrounding spaces
            ' count. For example, "  Al" has length 4 and meets a minimum of 3.
            If InputValue.Length < Me.CarateresMinimosPermitidos Then
                Using mystringWriter As New StringWriter(CultureInfo.CurrentCulture)
                    mystringWriter.WriteLine("La cadena con el nombre de persona a validar [{0}] ", InputValue)
                    mystringWriter.WriteLine("tiene una longitud de [{0}] caracteres ", InputValue.Length)
                    mystringWriter.WriteLine("que es inferior al mínimo permitido de [{0}] caracteres ", Me.CarateresMinimosPermitidos)
                    mystringWriter.Flush()
                    Return New ValidationResult(False, mystringWriter.ToString)
                End Using
            End If

            If InputValue.Length > Me.CarateresMaximosPermitidos Then
                Using mystringWriter As New StringWriter(CultureInfo.CurrentCulture)
                    mystringWriter.WriteLine("La cadena con el nombre de persona a validar [{0}] ", InputValue)
                    mystringWriter.WriteLine("tiene una longitud de [{0}] caracteres ", InputValue.Length)
                    mystringWriter.WriteLine("que es superior al máximo permitido de [{0}] caracteres ", Me.CarateresMaximosPermitidos)
                    mystringWriter.Flush()
                    Return New ValidationResult(False, mystringWriter.ToString)
                End Using
            End If

            '.. paso 1.- Creo y doy valor la cadena de validación de seguridad del nombre de persona
            Dim MyRegularExpression As Regex
            Try
                ' Every character must belong to the class; the * quantifier would also match
                ' empty text, which is handled above. \w already admits letters, digits and
                ' underscore of any script, so accented letters outside Spanish pass too, and \s
                ' admits tabs and line breaks as well as the space. Example: "García-López (hijo)"
                ' matches, while "O'Brien" and "ana.m" do not.
                Dim patronDeValidacion As String = "^([\(\)\,\w\s\ áéíóúüÁÉÍÓÚÜñÑ_-])*$"
                If String.IsNullOrEmpty(patronDeValidacion) Then
                    Return New ValidationResult(False, "La cadena con la expresión regular de validación no puede ser una cadena nula o vacía")
                End If
                MyRegularExpression = New Regex(patronDeValidacion,
                                                RegexOptions.IgnoreCase)
                Dim resultado As Boolean = MyRegularExpression.IsMatch(InputValue)
                If resultado Then
                    Return New ValidationResult(True, Nothing)
                Else
                    Using mystringWriter As New StringWriter(CultureInfo.CurrentCulture)
                        mystringWriter.WriteLine("La cadena con el nombre de persona a validar [{0}] ", InputValue)
                        mystringWriter.WriteLine("no cumple con criterios mínimos de seguridad ")
                        mystringWriter.WriteLine("ni con la expresión regular de validación ")
                        mystringWriter.WriteLine("y está expuesto a posibles ataques ")
                        mystringWriter.WriteLine("por inyección de HTML y/o SQL ")
                        mystringWriter.WriteLine("")
                        mystringWriter.WriteLine(" Los caracteres PERMITIDOS son: ")
                        mystringWriter.WriteLine("  * Cualquier carácter alfanumérico. ")
                        mystringWriter.WriteLine("  * Vocales acentuadas (solo las españolas). ")
                        mystringWriter.WriteLine("  * La letra eñe [ñ/Ñ]. ")
                        mystringWriter.WriteLine("  * Los paréntesis (). ")
                        mystringWriter.WriteLine("  * La coma [,]. ")
                        mystringWriter.WriteLine("  * Un espacio en blanco. [ ] ")
                        mystringWriter.WriteLine("  * El carácter subrayado [_]. ")
                        mystringWriter.WriteLine("  * El carácter guion [-] (el menos de matemáticas). ")
                        mystringWriter.WriteLine("")
                        mystringWriter.WriteLine(" Los caracteres NO PERMITIDOS son: ")
                        mystringWriter.WriteLine("  * El carácter Arroba [@]. ")
                        mystringWriter.WriteLine("  * El carácter Punto  [.]. ")
                        mystringWriter.WriteLine("  * Los Angulitos  [<>]. ")
                        mystringWriter.WriteLine("  * El carácter Comillas Dobles.    [{0}] ", Chr(34))
                        mystringWriter.WriteLine("  * El carácter Comillas sencillas. ['] ")
                        mystringWriter.Flush()
                        Return New ValidationResult(False, mystringWriter.ToString)
                    End Using
                End If
            Catch ex2 As Exception
                Using mystringWriter As New StringWriter(CultureInfo.CurrentCulture)
                    mystringWriter.WriteLine("El Objeto [nombre de persona] a validar tiene un formato extra�o")
                    mystringWriter.WriteLine(ex2.Message)
                    mystringWriter.Flush()
                    Return New ValidationResult(False, mystringWriter.ToString)
                End Using
            Finally
                ' This runs after the Return statements above; clearing the locals does not change
                ' the result already chosen.
                InputValue = Nothing
                MyRegularExpression = Nothing
            End Try
        End Function

#Region "Metodo Dispose"
        Private _disposedValue As Boolean ' Para detectar llamadas redundantes.

        ''' <summary>
        ''' The class holds no resources, so Dispose only records the flag. Validate does not check
        ''' it.
        ''' </summary>
        Protected Sub Dispose(disposing As Boolean)
            If Not Me._disposedValue Then
                If disposing Then

                End If
            End If
            _disposedValue = True
        End Sub

        ' Visual Basic agregó este código para implementar correctamente el elemento descartable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en el elemento Dispose(disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Namespace
