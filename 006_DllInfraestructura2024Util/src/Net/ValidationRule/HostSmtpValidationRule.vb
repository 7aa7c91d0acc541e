#Region " Imports "
Imports System.Windows.Controls
#End Region

Namespace Net.ValidationRule

    ''' <summary> Validar Los Host SMTP </summary>
    Public Class HostSmtpValidationRule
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

            ' MyClass.New() must run first because its Reset would overwrite arguments assigned
            ' before it. Out-of-range or inverted arguments are not refused here; they make every
            ' Validate call fail.
            MyClass.New() : Me.CarateresMinimosPermitidos = carateresMinimosPermitidos : Me.CarateresMaximosPermitidos = carateresMaximosPermitidos
            Return

        End Sub

#End Region

#Region " Miembros de Instancia "

        ''' <summary> Inicializar automáticamente los valores de la clase </summary>
        ''' <remarks> Deja los valores por defecto </remarks>
        Public Sub Reset()

            ' Restores the only limits that pass the range checks in Validate without further
            ' adjustment.
            Me.CarateresMinimosPermitidos = HostSmtpValidationRule.CARATERES_MINIMOS
            Me.CarateresMaximosPermitidos = HostSmtpValidationRule.CARATERES_MAXIMOS
            Return

        End Sub

        ''' <summary> Validar un Host SMTP </summary>
        ''' <param name="value">El objeto a inspeccionar.</param>
        ''' <param name="cultureInfo">El objeto Cultura a inspeccionar.</param>
        ''' <returns>Devuelve una instancia válida de ValidationResult.</returns>
        Public Overrides Function Validate(ByVal value As System.Object, ByVal cultureInfo As System.Globalization.CultureInfo) As System.Windows.Controls.ValidationResult

            '
            ' Utilizar, si no se indica otra cultura, la que por defecto posea el servidor o thread en ejecución
            '
            If (cultureInfo Is Nothing) Then cultureInfo = System.Globalization.CultureInfo.CurrentCulture

            '
            ' El objeto value debe de ser una cadena de caracteres
            '
            If (value Is Nothing) Then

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
            Try

                ' A conversion exception is reported as a failed result rather than thrown into
                ' the binding.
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

                ' This runs before the input is examined, so inverted limits (minimum 20 and
                ' maximum 10) fail every value.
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
            If (cadenaAValidar Is Nothing) Then Return New ValidationResult(False, "El Host SMTP a validar no puede ser una cadena nula (Nothing)")
            ' Empty is tested before Trim so that empty text and text of only spaces get separate
            ' messages.
            If (cadenaAValidar.Length = 0) Then Return New ValidationResult(False, "El Host SMTP a validar no puede ser una cadena vacía (Empty)")
            If (cadenaAValidar.Trim.Length = 0) Then Return New ValidationResult(False, "El Host SMTP a validar no puede ser una cadena de espacios")

            '
            ' Verificar que el número mínimo de caracteres permitidos es correcto
            '
            If (Me.CarateresMinimosPermitidos < HostSmtpValidationRule.CARATERES_MINIMOS) Then
                ' The minimum may only be raised above 8 and the maximum only lowered below 250.
                ' Anything else fails every input at this point.
                Return New ValidationResult(False, "Los caracteres mínimos que tiene que tener El Host SMTP no pueden ser menores que [" & HostSmtpValidationRule.CARATERES_MINIMOS & "]")
            End If

            '
            ' Verificar que el número máximo de caracteres permitidos es correcto
            '
            If (Me.CarateresMaximosPermitidos > HostSmtpValidationRule.CARATERES_MAXIMOS) Then
                Return New ValidationResult(False, "Los caracteres máximos que tiene que tener El Host SMTP no pueden ser mayores de [" & HostSmtpValidationRule.CARATERES_MAXIMOS & "]")
            End If

            '
            ' Verificar que la longitud mínima requerida para la cadena a compararse cumple con el mínimo exigido
            '
            If (cadenaAValidar.Length < Me.CarateresMinimosPermitidos) Then

                ' Length is measured on the untrimmed text in UTF-16 characters. With the default
                ' minimum, "smtp.es" (7 characters) fails here.
                Using sw As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)

                    sw.WriteLine("La cadena con El Host SMTP  a validar [{0}] ", cadenaAValidar)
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

                    sw.WriteLine("La cadena con El Host SMTP  a validar [{0}] ", cadenaAValidar)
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
            '      <http://msdn.microsoft.com/es-es/library/system.text.regularexpressions.regex.aspx>
            '      http://regxlib.com/Search.aspx?k=host+smtp&c=-1&m=-1&ps=20
            '
            Try
                ' The first label must be exactly smtp, pop3 or imap. Any middle labels need at
                ' least 3 word characters or hyphens, and the last label needs 2 or more. The optional
                ' suffix is a colon and 1 to 5 digits, optionally followed by a colon and exactly 1 digit. Examples:
                ' "smtp.gmail.com:465:1" and "smtp.gmail.com:587" match. "mail.gmail.com" fails on the first label,
                ' and "smtp.ab.com" fails because "ab" is too short for a middle label.
                Const EXPRESION_REGULAR_VALIDAR_SMTP_HOST As String = "\A(smtp|pop3|imap)(\.[\w-]{3,})*(\.)(\w{2,})(:[0-9]{1,5}(:[0-9]{1})?)?\Z"
                If String.IsNullOrEmpty(EXPRESION_REGULAR_VALIDAR_SMTP_HOST) Then Return New ValidationResult(False, "La cadena con la expresión regular de validación no puede ser una cadena nula o vacía")

                ' IgnoreCase makes "SMTP.Gmail.COM" match as well.
                expresionRegularRegex = New System.Text.RegularExpressions.Regex(EXPRESION_REGULAR_VALIDAR_SMTP_HOST, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                resultadoExpresionRegular = expresionRegularRegex.IsMatch(cadenaAValidar)
                If (resultadoExpresionRegular) Then

                    '
                    ' Expresión regular CORRECTA - Es un Host VÁLIDO
                    '
                    Return New ValidationResult(True, Nothing)

                Else

                    '
                    ' Expresión regular INCORRECTA - NO es un Host VÁLIDO
                    '
                    Using sw As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)

                        sw.WriteLine("La cadena con un Host SMTP a validar")
                        sw.WriteLine("[{0}] ", cadenaAValidar)
                        sw.WriteLine("no cumple con la expresión regular de validación ")
                        sw.WriteLine("y está expuesto a posibles ataques ")
                        sw.WriteLine("por inyección de HTML y/o SQL")
                        sw.WriteLine("")
                        sw.WriteLine("El formato de correo analizado es:")
                        sw.WriteLine("smtp.gmail.com:465:1")
                        sw.WriteLine("imap.gmail.com:993:1")
                        sw.WriteLine("pop3.gmail.com")
                        sw.WriteLine("smtp.gmail.otroSubdominio.com.dominio")
                        sw.WriteLine(" A) Los caracteres PERMITIDOS son:")
                        sw.WriteLine("  * Cualquier carácter alfanumérico")
                        sw.WriteLine("  * Vocales acentuadas y la letra ñ")
                        sw.WriteLine("  * El carácter de subrayado")
                        sw.WriteLine("")
                        sw.WriteLine(" B) ATENCIÓN ¡¡NO!! ESTÁN PERMITIDOS:")
                        sw.WriteLine("  * el carácter espacio")
                        sw.WriteLine("")
                        sw.Flush()
                        Return New ValidationResult(False, sw.ToString)

                    End Using

                End If

            Catch ex As Exception

                ' Exceptions raised while building or matching the expression become a failed
                ' result with the exception message.
                Using sw As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)

                    sw.WriteLine("La dirección del Host smtp|pop3|imap tiene un formato extraño")
                    sw.WriteLine(ex.Message)
                    sw.Flush()
                    Return New ValidationResult(False, sw.ToString)

                End Using

            Finally

                ' This runs after the Return statements above, so clearing the locals does not
                ' affect the result already returned.
                cadenaAValidar = Nothing : expresionRegularRegex = Nothing

            End Try

            Return New ValidationResult(True, Nothing)

        End Function

#End Region

#Region "IDisposable Support"

        Private _disposedValue As Boolean ' Detectar llamadas redundantes

        Protected Sub Dispose(ByVal disposing As Boolean)

            ' There is nothing to release. Disposing only sets the flag and leaves both limits
            ' unchanged, so Validate keeps working after Dispose.
            If Not Me._disposedValue Then

                If disposing Then

                End If

            End If

            ' The flag is set on every call, whatever the value of disposing.
            Me._disposedValue = True

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            '
            ' No cambiar el código. Colocar el código de limpieza en Dispose(Boolean disposing).
            '
            Dispose(True) ' Liberar los recursos

            ' Suprimir el código de limpieza en el finalizador.
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
