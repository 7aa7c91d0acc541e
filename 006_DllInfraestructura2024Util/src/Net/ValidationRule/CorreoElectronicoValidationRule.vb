#Region " Imports "
Imports System.Windows.Controls
#End Region

Namespace Net.ValidationRule

    ''' <summary> Validar la sintáxis de una dirección de correo electrónico <b>Email</b> </summary>
    ''' <remarks>
    ''' 
    '''   Normas para ver que no hay lios con los dominios...
    '''   
    '''   Debe de tener al menos un (1) punto "."
    '''   
    '''   ---------------------------------------------------------------
    '''   ---------------------------------------------------------------
    '''   | Punto | Todas las partes (¡¡obligatorias!!) entre puntos "."
    '''   ---------------------------------------------------------------
    '''   |   1   | De dos (2) a cuatro (4) caracteres (sólo Dominio)   |
    '''   ---------------------------------------------------------------
    '''   |   2   | Al menos dos (2) caracteres mínimos                 |
    '''   ---------------------------------------------------------------
    ''' 
    ''' </remarks>
    Public NotInheritable Class CorreoElectronicoValidationRule
        Inherits System.Windows.Controls.ValidationRule
        Implements IDisposable

#Region " Miembros de Instancia "

        ''' <summary> CONSTANTE. Número mínimo de caracteres que tiene que tener una cadena para ser válida </summary>
        Private Const CARATERES_MINIMOS As Integer = 8

        ''' <summary> CONSTANTE. Número máximo de caracteres que tiene que tener una cadena para ser válida </summary>
        Private Const CARATERES_MAXIMOS As Integer = 250

        ''' <summary> Número mínimo de caracteres que tiene que tener una cadena para ser considerada válida </summary>
        Public Property CarateresMinimosPermitidos As Integer

        ''' <summary> Número máximo de caracteres que tiene que tener una cadena para ser considerada válida </summary>
        Public Property CarateresMaximosPermitidos As Integer

#End Region

#Region " Constructores "

        ''' <summary> Constructor por defecto. Instancia la clase </summary>
        ''' <remarks> Establece valores por defecto </remarks>
        Public Sub New()

            ' Starts from the defaults of 8 and 250 characters. Validate rejects any later setting
            ' that goes below 8 or above 250.
            MyBase.New() : Me.Reset()

        End Sub

        ''' <summary> Constructor para instanciar la clase con números concretos de caracteres mínimos y máximos </summary>
        ''' <param name="carateresMinimosPermitidos">Número mínimo de caracteres que tiene que tener una cadena para ser considerada válida</param>
        ''' <param name="carateresMaximosPermitidos">Número máximo de caracteres que tiene que tener una cadena para ser considerada válida</param>
        ''' <remarks>Los "tamaños" están expresados en caracteres Unicode</remarks>
        Public Sub New(ByVal carateresMinimosPermitidos As Integer, _
                       ByVal carateresMaximosPermitidos As Integer)

            ' MyClass.New() must run first because it calls Reset, which would overwrite arguments
            ' assigned before it. The arguments are not checked here. A minimum below 8, a maximum
            ' above 250, or a minimum above the maximum makes every Validate call fail instead.
            MyClass.New() : Me.CarateresMinimosPermitidos = carateresMinimosPermitidos : Me.CarateresMaximosPermitidos = carateresMaximosPermitidos
            Return

        End Sub

#End Region

#Region " Miembros de Instancia "

        ''' <summary> Inicializar automáticamente los valores de la clase </summary>
        ''' <remarks> Deja los valores por defecto </remarks>
        Public Sub Reset()

            ' This is also the only way to make the rule accept input again after Dispose, which
            ' zeroes both limits. IsDisposed stays True.
            Me.CarateresMinimosPermitidos = CorreoElectronicoValidationRule.CARATERES_MINIMOS
            Me.CarateresMaximosPermitidos = CorreoElectronicoValidationRule.CARATERES_MAXIMOS
            Return

        End Sub

        ''' <summary> Validar una cadena de caracteres para ver si continene una dirección de correo válida </summary>
        ''' <param name="value">El objeto a inspeccionar.</param>
        ''' <param name="cultureInfo">El objeto Cultura a inspeccionar.</param>
        ''' <returns>Devuelve una instancia válida de ValidationResult.</returns>
        ''' <remarks> </remarks>
        Public Overrides Function Validate(ByVal value As System.Object, _
                                           ByVal cultureInfo As System.Globalization.CultureInfo) As System.Windows.Controls.ValidationResult

            '
            ' Utilizar, si no se indica otra cultura, la que por defecto posea el servidor o thread en ejecución
            '
            If (cultureInfo Is Nothing) Then cultureInfo = System.Globalization.CultureInfo.CurrentCulture

            '
            ' El objeto value debe de ser una cadena de caracteres
            '
            If (value Is Nothing) Then

                ' The Return inside Using reads sw.ToString before the writer is disposed, so the
                ' full message is returned.
                Using sw As New System.IO.StringWriter(cultureInfo)

                    sw.WriteLine("En teoría... el objeto [value] debe contener un objeto [String]")
                    sw.WriteLine("y en realidad contiene un valor [Nothing] ")
                    sw.Flush()

                    Return New ValidationResult(False, sw.ToString)

                End Using

            End If

            '
            ' Intentar convertir la entrada en una cadena. Si no es posible salir de la función
            '
            Dim cadenaAValidar As String
            ' Any conversion exception becomes a failed result and never escapes into the binding
            ' that called Validate.
            Try

                cadenaAValidar = Convert.ToString(value)

            Catch ex As Exception

                Using sw As New System.IO.StringWriter(cultureInfo)

                    sw.WriteLine("Problemas de conversión")
                    sw.WriteLine("En teoría... el objeto [value] debe contener (en realidad) un objeto [String]")
                    sw.WriteLine("Problema: {0}", ex.Message)
                    sw.Flush()
                    Return New ValidationResult(False, sw.ToString)

                End Using

            End Try

            '
            ' Validar que el Número mínimo de carácteres permitidos
            '      no sea mayor que el Número máximo de carácteres permitidos
            '
            If (Me.CarateresMinimosPermitidos > Me.CarateresMaximosPermitidos) Then

                ' This runs before the input is examined. Inverted limits (for example minimum 20
                ' and maximum 10) therefore fail every value with this message, whatever is typed.
                Using sw As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)

                    sw.WriteLine("Problema con los tamaños. No son coherentes")
                    sw.WriteLine("Tamaño mínimo [{0}] caracteres ", Me.CarateresMinimosPermitidos)
                    sw.WriteLine("Tamaño máximo [{0}] caracteres ", Me.CarateresMaximosPermitidos)
                    sw.WriteLine("Posiblemente están al revés")
                    sw.Flush()
                    Return New ValidationResult(False, sw.ToString)

                End Using

            End If

            '
            ' Comprobar que no es nulo/vacío/compuesto tan sólo de espacios
            '
            If (cadenaAValidar Is Nothing) Then Return New ValidationResult(False, "La dirección de correo a validar no puede ser una cadena nula (Nothing)")
            ' Empty is tested before Trim so that an empty string and a string of only spaces get
            ' different messages.
            If (cadenaAValidar.Length = 0) Then Return New ValidationResult(False, "La dirección de correo a validar no puede ser una cadena vacía (Empty)")
            If (cadenaAValidar.Trim.Length = 0) Then Return New ValidationResult(False, "La dirección de correo a validar no puede ser una cadena de espacios")

            '
            ' Verificar que el número mínimo de caracteres permitidos es correcto
            '
            If (Me.CarateresMinimosPermitidos < CorreoElectronicoValidationRule.CARATERES_MINIMOS) Then
                ' Per-instance limits may only narrow the fixed range. The minimum can rise above
                ' 8 and the maximum can drop below 250, never the other way. After Dispose both
                ' limits are 0, so every input stops here.
                Return New ValidationResult(False, "Los caracteres mínimos que tiene que tener La dirección de correo no pueden ser menores que [" & CorreoElectronicoValidationRule.CARATERES_MINIMOS & "]")
            End If

            '
            ' Verificar que el número máximo de caracteres permitidos es correcto
            '
            If (Me.CarateresMaximosPermitidos > CorreoElectronicoValidationRule.CARATERES_MAXIMOS) Then
                Return New ValidationResult(False, "Los caracteres máximos que tiene que tener La dirección de correo no pueden ser mayores de [" & CorreoElectronicoValidationRule.CARATERES_MAXIMOS & "]")
            End If

            '
            ' Verificar que la longitud mínima requerida para la cadena a compararse cumple con el mínimo exigido
            '
            If (cadenaAValidar.Length < Me.CarateresMinimosPermitidos) Then

                Using sw As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)

                    sw.WriteLine("La cadena con la dirección de correo a validar [{0}] ", cadenaAValidar)
                    sw.WriteLine("tiene una longitud de [{0}] caracteres ", cadenaAValidar.Length)
                    sw.WriteLine("que es inferior al mínimo permitido de [{0}] caracteres ", Me.CarateresMinimosPermitidos)
                    sw.Flush()
                    Return New ValidationResult(False, sw.ToString)

                End Using

            End If

            '
            ' Verificar que la longitud máxima de la cadena no supera el máximo consentido
            '
            If (cadenaAValidar.Length > Me.CarateresMaximosPermitidos) Then

                Using sw As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)

                    sw.WriteLine("La cadena con la dirección de correo a validar [{0}] ", cadenaAValidar)
                    sw.WriteLine("tiene una longitud de [{0}] caracteres ", cadenaAValidar.Length)
                    sw.WriteLine("que es superior al máximo permitido de [{0}] caracteres ", Me.CarateresMaximosPermitidos)
                    sw.Flush()
                    Return New ValidationResult(False, sw.ToString)

                End Using

            End If

            Dim expresionRegularRegex As System.Text.RegularExpressions.Regex
            Dim resultadoExpresionRegular As Boolean

            '
            ' Expresión regular.
            '
            '      <http://www.ietf.org/rfc/rfc0822.txt>
            '      http://regxlib.com/Search.aspx?k=mail&c=-1&m=-1&ps=20
            '      http://msdn.microsoft.com/es-es/library/system.text.regularexpressions.regex.aspx
            '
            Try
                Const EXPRESION_REGULAR_VALIDAR_EMAIL As String = "\A(mailto:)?([\w\-]{2,})(\.[\w\-]{2,})*@([\w\-]{2,}\.){1,}(\w{2,4})\Z"
                If String.IsNullOrEmpty(EXPRESION_REGULAR_VALIDAR_EMAIL) Then Return New ValidationResult(False, "La cadena con la expresión regular de validación no puede ser una cadena nula o vacía")

                ' IgnoreCase makes "MAILTO:" match as well as "mailto:".
                expresionRegularRegex = New System.Text.RegularExpressions.Regex(EXPRESION_REGULAR_VALIDAR_EMAIL, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                resultadoExpresionRegular = expresionRegularRegex.IsMatch(cadenaAValidar)
                If (resultadoExpresionRegular) Then

                    '
                    ' Expresión regular CORRECTA - Es una dirección de CORREO VÁLIDO
                    '
                    Return New ValidationResult(True, Nothing)

                Else

                    '
                    ' Expresión regular INCORRECTA - NO es una dirección de CORREO VÁLIDO
                    '
                    Using sw As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)

                        sw.WriteLine("La cadena con la dirección de correo a validar (Email) ")
                        sw.WriteLine("[{0}] ", cadenaAValidar)
                        sw.WriteLine("no cumple con la expresión regular de validación ")
                        sw.WriteLine("y está expuesto a posibles ataques ")
                        sw.WriteLine("por inyección de HTML y/o SQL")
                        sw.WriteLine("")
                        sw.WriteLine("El formato de correo analizado es:")
                        sw.WriteLine("mailto:nombreAA.nombreBB@servidor.departamento.compañia.dominio")
                        sw.WriteLine(" A) Los caracteres PERMITIDOS son:")
                        sw.WriteLine("  * Cualquier carácter alfanumérico")
                        sw.WriteLine("  * Vocales acentuadas y la letra (ñ)")
                        sw.WriteLine("  * El carácter de subrayado (_)")
                        sw.WriteLine("  * El carácter signo menos (-)")
                        sw.WriteLine("")
                        sw.WriteLine(" B) ATENCIÓN ¡¡NO!! ESTÁN PERMITIDOS:")
                        sw.WriteLine("  * el carácter espacio")
                        sw.WriteLine("")
                        sw.WriteLine(" C) RESTRICCIONES  ")
                        sw.WriteLine("   * Debes escribirla de forma: mailto:nombreAA.nombreBB@servidor.departamento.compañia.dominio")
                        sw.WriteLine("   * [mailto:]........- No es obligatorio - Exactamente la cadena [mailto:] en minúsculas")
                        sw.WriteLine("   * [nombreAA].......- Obligatorio.......- Tres (3) caracteres como mínimo")
                        sw.WriteLine("   * [nombreBB].......- No es obligatorio - Tres (3) caracteres como mínimo")
                        sw.WriteLine("   * [@]..............- Obligatorio")
                        sw.WriteLine("   * [servidor].......- Obligatorio.......- Dos (2) caracteres como mínimo")
                        sw.WriteLine("   * [departamento]...- No es obligatorio - Dos (2) caracteres como mínimo")
                        sw.WriteLine("   * [compañía].......- No es obligatorio - Dos (2) caracteres como mínimo")
                        sw.WriteLine("   * [dominio]........- Obligatorio.......- De dos (2) a cuatro (4) caracteres")
                        sw.Flush()
                        Return New ValidationResult(False, sw.ToString)

                    End Using

                End If

            Catch ex As Exception

                ' Exceptions raised while building or running the expression become a failed
                ' result carrying the exception message instead of propagating.
                Using sw As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)

                    sw.WriteLine("La dirección de correo a validar tiene un formato extraño")
                    sw.WriteLine(ex.Message)
                    sw.Flush()
                    Return New ValidationResult(False, sw.ToString)

                End Using

            Finally

                ' This runs after the Return statements above. The ValidationResult is already
                ' built, so clearing the locals does not change what is returned.
                cadenaAValidar = Nothing : expresionRegularRegex = Nothing

            End Try

            Return New ValidationResult(True, Nothing)

        End Function

#End Region

#Region "IDisposable Support"

        ''' <summary>
        ''' Only Dispose(True) sets this.
        ''' </summary>
        Private campoDisposedValue As Boolean ' Detectar llamadas redundantes

        ''' <summary> Devuelve el estado del objeto </summary>
        ''' <returns>Estado del objeto</returns>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary> Liberar recursos </summary>
        ''' <param name="paramQuienMeLLama">Indicar que el dispose del campo va a ser liberado desde este módulo</param>
        Protected Sub Dispose(ByVal paramQuienMeLLama As Boolean)

            ' A second Dispose does nothing.
            If MyClass.campoDisposedValue Then Return ' nada

            If paramQuienMeLLama Then

                ' Assigning Nothing to an Integer property stores 0. With a minimum of 0, which is
                ' below 8, Validate rejects every input until Reset is called.
                MyClass.campoDisposedValue = True

                '
                ' Establecer los elementos a sus valores por defecto
                '
                MyClass.CarateresMinimosPermitidos = Nothing
                MyClass.CarateresMaximosPermitidos = Nothing

            End If

        End Sub

        ''' <summary>
        ''' Libera los recursos.
        ''' </summary>
        ''' <remarks> </remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            '
            ' No cambiar el código. Colocar el código de limpieza en Dispose(Boolean disposing).
            '
            Me.Dispose(True) ' Liberar los recursos

            ' Suprimir el código de limpieza en el finalizador.
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
