' Builds a plain-text report by running a HostSmtpValidationRule over fixed host-name cases and
' recording whether each outcome matched what the case expects. One rule instance is reused for
' every case. It is first given length limits of 10 and 20, then inverted limits, and is then
' Reset before the acceptance and rejection cases, so the order of the blocks matters. Each case
' calls Validate with the current culture and writes a "Probando" label without a line break. It
' then writes either "... Ok" or a "----" line followed by "Error - " and the value. Failures are
' written into the returned text rather than thrown, so a failing case does not stop the run.
Imports System
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.GenericType
Imports Dll_Infraestructura2024.Util.Net.Mime
Imports System.Globalization


Namespace Net.ValidationRule
''' <summary>
''' Test de la clase
''' <see cref="HostSmtpValidationRule"></see>
''' </summary>
Friend NotInheritable Class HostSmtpValidationRuleTest

    ''' <summary>
    ''' The constructor is private and empty, and the class has no fields, so all state lives in the
    ''' locals of Test.
    ''' </summary>
    Private Sub New()

    End Sub
    ''' <summary>
    ''' Test 
    ''' </summary>
    ''' <returns></returns>
    Private Function Test() As String

        ' The writer formats with the current culture, which only affects the "{0}" placeholders,
        ' filled here with strings. Everything written is returned as one string at the end.
        Using aStrWriter As StringWriter = New StringWriter(System.Globalization.CultureInfo.CurrentCulture)

            aStrWriter.WriteLine("")
            aStrWriter.WriteLine("Test datos internos")
            ' The rule is created once and disposed when this block ends. Every case below reuses
            ' it, so limits set by one block carry into the next until they are changed or Reset
            ' is called.
            Using miHostsmtpValidationRule As HostSmtpValidationRule = New HostSmtpValidationRule()
                ' With a minimum of 10 and a maximum of 20, "aa.aa.es" (8 characters) falls below
                ' the range. "host.uno.dos.tres.cuatro.es" (27 characters) falls above it. Both
                ' cases therefore expect IsValid to be False.
                miHostsmtpValidationRule.CarateresMinimosPermitidos = 10
                miHostsmtpValidationRule.CarateresMaximosPermitidos = 20
                Dim resultadoValidacion As ValidationResult
                Dim campoATestear As String

                '	Probando mínimo
                campoATestear = "aa.aa.es"
                ' Validate receives the string as an Object plus a culture. Only the IsValid flag
                ' of the result is checked here; its ErrorContent is never read.
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando: clase tamaño mínimo")
                ' In a case that expects rejection, IsValid True is the failure, so "Error" is
                ' printed when the rule accepts the value. The acceptance blocks further down
                ' invert this test.
                If (resultadoValidacion.IsValid) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("... Ok")
                End If

                '	Probando máximo
                campoATestear = "host.uno.dos.tres.cuatro.es"
                ' At 27 characters this host exceeds the maximum of 20 set above, so rejection is
                ' expected.
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando: clase tamaño máximo")
                If (resultadoValidacion.IsValid) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("... Ok")
                End If


                ' Probando tamaños
                miHostsmtpValidationRule.CarateresMinimosPermitidos = 20
                ' A minimum of 20 with a maximum of 10 leaves no allowed length at all, so
                ' "aa.aa.es" is expected to be rejected whatever reason the rule gives.
                miHostsmtpValidationRule.CarateresMaximosPermitidos = 10
                campoATestear = "aa.aa.es"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando: clase tamaños  máximo > mínimo")
                If (resultadoValidacion.IsValid) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("... Ok")
                End If
                ' Reset runs before the acceptance cases, so those cases use whatever limits Reset
                ' leaves, not the inverted 20 and 10 just set. The 38-character host further down
                ' is expected to pass under those limits, even though it is longer than the
                ' earlier maximum of 20.
                miHostsmtpValidationRule.Reset()

                '-- TEST si permitidas
                aStrWriter.WriteLine("")
                aStrWriter.WriteLine("Test SI permitidas")
                campoATestear = "smtp.gmail.com"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando:[{0}] ", campoATestear)
                ' In the acceptance cases IsValid False is the failure, so "Error" is printed when
                ' the rule rejects the host.
                If (resultadoValidacion.IsValid = False) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("... Ok")
                End If

                ' "Smtp" here and "SMTP" next repeat the same host with different casing, so the
                ' test expects the prefix to be accepted regardless of case.
                campoATestear = "Smtp.gmail.com"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando:[{0}] ", campoATestear)
                If (resultadoValidacion.IsValid = False) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("... Ok")
                End If

                campoATestear = "SMTP.gmail.com"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando:[{0}] ", campoATestear)
                If (resultadoValidacion.IsValid = False) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("... Ok")
                End If

                ' The test also expects pop3 and imap hosts to be accepted, so acceptance is not
                ' tied to an smtp prefix.
                campoATestear = "pop3.gmail.com"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando:[{0}] ", campoATestear)
                If (resultadoValidacion.IsValid = False) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("... Ok")
                End If

                campoATestear = "imap.gmail.com"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando:[{0}] ", campoATestear)
                If (resultadoValidacion.IsValid = False) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("... Ok")
                End If


                ' A host followed by ":465:1" is expected to be valid, so colon-separated suffixes
                ' after the name have to pass the rule.
                campoATestear = "smtp.gmail.com:465:1"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando:[{0}] ", campoATestear)
                If (resultadoValidacion.IsValid = False) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("... Ok")
                End If


                ' Hosts with five labels are expected to be valid. Together with the "Smtp"
                ' variant below, this checks casing and depth at the same time.
                campoATestear = "smtp.gmail.uno.dos.com"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando:[{0}] ", campoATestear)
                If (resultadoValidacion.IsValid = False) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("... Ok")
                End If

                campoATestear = "Smtp.gmail.uno.dos.com"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando:[{0}] ", campoATestear)
                If (resultadoValidacion.IsValid = False) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("... Ok")
                End If


                ' Unlike the other blocks, the label is written before Validate is called; the
                ' output is the same because nothing is written in between. A digit in "garcia1"
                ' and an underscore in "garcia_2" are both expected to be accepted.
                campoATestear = "pop3.luis.garcia.garcia1.garcia_2.name"
                aStrWriter.Write("Probando:[{0}] ", campoATestear)
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                If (resultadoValidacion.IsValid = False) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("... Ok")
                End If

                ' Accented vowels are expected to be valid. The five vowel cases write their
                ' "...[x] Ok" markers with Write on one shared line, and only the last one (ú)
                ' ends the line with WriteLine. A failure in the middle therefore breaks that line
                ' with "----".
                campoATestear = "smtp.aáa.es"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando: vocal acentuadas )")
                If (resultadoValidacion.IsValid = False) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.Write("...[á] Ok")
                End If

                campoATestear = "smtp.aéa.aa.es"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                If (resultadoValidacion.IsValid = False) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.Write("...[é] Ok")
                End If

                campoATestear = "smtp.aía.aa.es"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                If (resultadoValidacion.IsValid = False) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.Write("...[í] Ok")
                End If

                campoATestear = "smtp.aóa.aa.es"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                If (resultadoValidacion.IsValid = False) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.Write("...[ó] Ok")
                End If

                campoATestear = "smtp.aúa.aa.es"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                If (resultadoValidacion.IsValid = False) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("...[ú] Ok")
                End If

                ' The same one-line pattern is used for ñ and Ñ: the label and the lowercase
                ' marker use Write, and the uppercase case closes the line.
                campoATestear = "smtp.aña.sa.es"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando: letra ñ )")
                If (resultadoValidacion.IsValid = False) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.Write("...[ñ] Ok")
                End If

                campoATestear = "smtp.aÑa.aa.es"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                If (resultadoValidacion.IsValid = False) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("...[Ñ] Ok")
                End If

                '---------------------------------------------------------------------------
                ' caracteres prohibidos
                aStrWriter.WriteLine("")
                ' From here on every case expects rejection, so IsValid True is reported as
                ' "Error".
                aStrWriter.WriteLine("Test NO permitidas")
                ' "smtp.a.aa.es" is 12 characters long, which is above the earlier minimum of 10.
                ' Its expected rejection as too short therefore relies on how the rule judges size
                ' after Reset.
                campoATestear = "smtp.a.aa.es"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando: tamaño menor del permitido")
                If (resultadoValidacion.IsValid) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("... Ok")
                End If

                ' A space, a comma and a hyphen inside a label are each expected to be rejected.
                ' Note that a hyphen is rejected here while an underscore was accepted above.
                campoATestear = "smtp.a a.aa.es"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando: espacios")
                If (resultadoValidacion.IsValid) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("... Ok")
                End If

                campoATestear = "smtp.a,a.aa.es"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando: comas")
                If (resultadoValidacion.IsValid) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("... Ok")
                End If

                campoATestear = "smtp.a-a.aa.es"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando: guiones ")
                If (resultadoValidacion.IsValid) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("... Ok")
                End If

                ' Parentheses and angle brackets follow the one-line pattern: the marker for the
                ' opening character uses Write, and the marker for the closing character ends the
                ' line.
                campoATestear = "smtp.a(a.aa.es"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando: paréntesis")
                If (resultadoValidacion.IsValid) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.Write("...[(] Ok")
                End If

                campoATestear = "smtp.a)a.aa.es"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                If (resultadoValidacion.IsValid) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("...[)] Ok")
                End If


                campoATestear = "smtp.a<a.aa.es"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                aStrWriter.Write("Probando: angulitos")
                If (resultadoValidacion.IsValid) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.Write("...[<] Ok")
                End If

                campoATestear = "smtp.a>a.aa.es"
                resultadoValidacion = miHostsmtpValidationRule.Validate(campoATestear, System.Globalization.CultureInfo.CurrentCulture)
                If (resultadoValidacion.IsValid) Then
                    aStrWriter.WriteLine("----")
                    aStrWriter.WriteLine("Error - {0}", campoATestear)
                    aStrWriter.WriteLine("")
                Else
                    aStrWriter.WriteLine("...[>] Ok")
                End If
            End Using
            ' Flush is called after the rule has been disposed. ToString then returns everything
            ' written, including every "Error" line.
            aStrWriter.Flush()
            Return (aStrWriter.ToString)
        End Using
    End Function

End Class

End Namespace
