' Dialog where the user enters a start and an arrival address, chooses absolute or relative
' output, and gets a generated URI back through its public properties. On Initialized it restores
' its size, position, state and visibility from an XML INI block, and on Closing it writes them
' back. The two address fields are checked by Validate before Generar can run, and two dirty flags
' keep Aceptar disabled after any edit until Generar is run again. The same field values move as
' one UnaUriVO through Open, Save, Copiar and Pegar, via ZToUnaUriVO and ZFromUnaUriVO.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Ini
Imports Wpf_Dll_Libreria_2024.LayerModelo
Imports Wpf_Dll_Libreria_2024.Util

Partial Public Class WindowEntraUriDialog

    ''' <summary>
    ''' Key names written under this window's section of the INI file; both LeerDatosVentanaDeIni
    ''' and GuardarDatosVentanaEnIni use them, so renaming one orphans any values already stored.
    ''' </summary>
    Const CADENA_WIN_LEFT As String = NameOf(Window.Left)
    Const CADENA_WIN_TOP As String = NameOf(Window.Top)
    Const CADENA_WIN_WIDTH As String = NameOf(Window.Width)
    Const CADENA_WIN_HEIGHT As String = NameOf(Window.Height)
    Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Const CADENA_WIN_WINDOW_STATE As String = NameOf(Window.WindowState)
    Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' Fallback geometry written only when the window is not Normal and RestoreBounds holds an
    ''' infinite value; reading uses its own default of 450 for both width and height instead.
    ''' </summary>
    Const VALOR_WIN_LEFT As Integer = 20
    Const VALOR_WIN_TOP As Integer = 20
    Const VALOR_WIN_WIDTH As Integer = 700
    Const VALOR_WIN_HEIGHT As Integer = 400

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.


    End Sub

    ''' <summary>
    ''' Runs the field setup first and then applies the saved geometry, so stored values are in
    ''' place before the window is first shown.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Me.InicializacionCamposFormulario()

        Me.LeerDatosVentanaDeIni()

    End Sub

    ''' <summary>
    ''' Saving here rather than after Close means the window's Left, Top, WindowState and
    ''' RestoreBounds are still the live values.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Me.GuardarDatosVentanaEnIni()

    End Sub

    Private Sub InicializacionCamposFormulario()
    End Sub

    ''' <summary>
    ''' The INI block is the module file name without extension (a module "Lib.dll" gives block
    ''' "Lib") and the section key is this class's name, so every window type in the same assembly
    ''' keeps its own section in one shared file.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try
            Dim blockName As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim keyWindow As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using ini As New IniFileXml(blockName)

                ' A saved Left of 0 or less, or a window meant to centre on its owner, skips both
                ' Left and Top so the startup location from XAML applies; a window last placed at
                ' a negative Left, as on a monitor to the left, is therefore not repositioned.
                If ini.GetDouble(keyWindow, CADENA_WIN_LEFT, 0) > 0 AndAlso Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner Then

                    Me.Left = ini.GetDouble(keyWindow, CADENA_WIN_LEFT, 0)
                    Me.Top = ini.GetDouble(keyWindow, CADENA_WIN_TOP, 0)

                End If

                Me.Width = ini.GetDouble(keyWindow, CADENA_WIN_WIDTH, 450)
                Me.Height = ini.GetDouble(keyWindow, CADENA_WIN_HEIGHT, 450)
                Me.Topmost = ini.GetBoolean(keyWindow, CADENA_WIN_TOP_MOST, False)
                ' Stored as the integer value of WindowState: 0 Normal, 1 Minimized, 2 Maximized.
                ' A saved 1 is turned into Normal so the dialog never opens minimized; 0 is also
                ' the default when the key is missing.
                Dim estadoGuardado As WindowState = CType(ini.GetInt32(keyWindow, CADENA_WIN_WINDOW_STATE, 0), WindowState)
                Me.WindowState = If(estadoGuardado = WindowState.Minimized, WindowState.Normal, estadoGuardado)
                ' Integer value of Visibility, where 0 is Visible, 1 Hidden and 2 Collapsed; a
                ' missing key gives 0, so a first run shows the window.
                Me.Visibility = CType(ini.GetInt32(keyWindow, CADENA_WIN_WINDOW_VISIBILITY, 0), Visibility)

            End Using

        Catch ex As Exception

            ' Any failure while reading is turned into a multi-line diagnostic text with local
            ' time, module, class and method name and the original message, then rethrown with the
            ' original exception as inner exception, so it leaves the Initialized handler.
            Dim mensaje As String

            Using sw = New StringWriter(Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name,
                                                    MethodBase.GetCurrentMethod().DeclaringType.Name,
                                                    MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If

                    sw.WriteLine("Message: [{0}]", ex.Message)

                End If

                sw.WriteLine("/ Eof")
                sw.Flush()
                mensaje = sw.ToString()

            End Using

            ' Rethrowing here means a corrupt or unreadable INI value stops the window from
            ' initialising rather than being silently ignored.
            Throw New InvalidOperationException(mensaje, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Mirrors LeerDatosVentanaDeIni with the same block and section key, so whatever is written
    ''' here is what the next opening of this dialog reads.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim blockName As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim keyWindow As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using ini As New IniFileXml(blockName)

                ' Only in Normal state are Left, Top, Width and Height the size the user chose;
                ' when maximized or minimized they describe the current state, so RestoreBounds is
                ' used instead.
                If Me.WindowState = WindowState.Normal Then

                    ini.WriteValue(keyWindow, CADENA_WIN_LEFT, Me.Left)
                    ini.WriteValue(keyWindow, CADENA_WIN_TOP, Me.Top)
                    ini.WriteValue(keyWindow, CADENA_WIN_WIDTH, Me.Width)
                    ini.WriteValue(keyWindow, CADENA_WIN_HEIGHT, Me.Height)

                Else
                    ' RestoreBounds is Rect.Empty, whose members are infinite, when no normal
                    ' bounds are known; each of the four values falls back to its own constant, so
                    ' a partly infinite rect still saves its finite parts.
                    If Double.IsInfinity(Me.RestoreBounds.Left) Then
                        ini.WriteValue(keyWindow, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        ini.WriteValue(keyWindow, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    If Double.IsInfinity(Me.RestoreBounds.Top) Then
                        ini.WriteValue(keyWindow, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        ini.WriteValue(keyWindow, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If
                    If Double.IsInfinity(Me.RestoreBounds.Width) Then
                        ini.WriteValue(keyWindow, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        ini.WriteValue(keyWindow, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    If Double.IsInfinity(Me.RestoreBounds.Height) Then
                        ini.WriteValue(keyWindow, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        ini.WriteValue(keyWindow, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If

                End If
                ini.WriteValue(keyWindow, CADENA_WIN_TOP_MOST, Me.Topmost)
                ' Saved as an integer so LeerDatosVentanaDeIni can cast it back; a Maximized
                ' window stores 2 and reopens maximized, while a Minimized one stores 1 and
                ' reopens Normal.
                Dim numero As Integer = Me.WindowState
                ini.WriteValue(keyWindow, CADENA_WIN_WINDOW_STATE, numero)

                numero = CType(Me.Visibility, Integer)
                ini.WriteValue(keyWindow, CADENA_WIN_WINDOW_VISIBILITY, numero)

                ' Flush is called before the Using block ends so the values are written out
                ' explicitly rather than depending on disposal.
                ini.Flush()

            End Using

        Catch ex As Exception
            ' Same diagnostic format as the read path, but its text names the writing step; the
            ' exception leaves the Closing handler.
            Dim mensaje As String

            Using sw = New StringWriter(Globalization.CultureInfo.CurrentCulture)

                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name,
                             MethodBase.GetCurrentMethod().DeclaringType.Name,
                             MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If

                    sw.WriteLine("Message: [{0}]", ex.Message)

                End If

                sw.WriteLine("/ Eof")
                sw.Flush()

                mensaje = sw.ToString()

            End Using

            Throw New InvalidOperationException(mensaje, ex)
        End Try


    End Sub

    ''' <summary>
    ''' The combo's selected item must be a string spelled exactly like an ETipoDireccion member,
    ''' because Enum.Parse is case-sensitive here and any other text throws; with nothing selected
    ''' the getter answers Relativa.
    ''' </summary>
    Public Property ZTipoDireccionQueSeGenera As ETipoDireccion
        Get
            Dim textoEnum As String = CType(Me.ComboBoxAbsolutaRelativa.SelectedItem, String)
            If textoEnum Is Nothing Then
                Return ETipoDireccion.Relativa

            Else
                Dim objEnum As ETipoDireccion
                objEnum = CType(System.Enum.Parse(objEnum.GetType(), textoEnum), ETipoDireccion)
                Return objEnum

            End If

        End Get
        Set(value As ETipoDireccion)
            ' Maps by the lower-cased member name, so Absoluta selects index 0 and every other
            ' member selects index 1; this assumes the combo lists Absoluta first and Relativa
            ' second.
            If value.ToString.ToLower.Trim() = "absoluta" Then
                Me.ComboBoxAbsolutaRelativa.SelectedIndex = 0

            Else
                Me.ComboBoxAbsolutaRelativa.SelectedIndex = 1

            End If

        End Set
    End Property

    ''' <summary>
    ''' Holds the start address to bring back when the user switches from Absoluta back to Relativa;
    ''' it is also set by the ZDireccionSalida setter.
    ''' </summary>
    Friend Property ZUltimaDireccionSalidaUsada As String = String.Empty

    ''' <summary>
    ''' Reads and writes go to the ZText of the start-address control, and the getter gives an empty
    ''' string while that control does not exist yet.
    ''' </summary>
    Public Property ZDireccionSalida As String
        Get
            If Me.UcTxtDireccionSalida Is Nothing Then
                Return String.Empty
            Else
                Return Me.UcTxtDireccionSalida.ZText
            End If

        End Get
        Set(value As String)
            If Me.UcTxtDireccionSalida IsNot Nothing Then
                Me.UcTxtDireccionSalida.ZText = value

                ' Only values longer than one character are remembered, so clearing the field, as
                ' the Absoluta switch and Reset do, keeps the earlier address; for example ""
                ' leaves the last value untouched, while "C:\a" replaces it.
                If value.Length > 1 Then
                    Me.ZUltimaDireccionSalidaUsada = value

                End If

            End If

        End Set
    End Property

    ''' <summary>
    ''' Arrival address, read from and written to the ZText of its control; an empty string is
    ''' returned while the control is missing.
    ''' </summary>
    Public Property ZDireccionllegada As String
        Get
            If Me.UcTxtDireccionllegada Is Nothing Then
                Return String.Empty
            Else
                Return Me.UcTxtDireccionllegada.ZText
            End If

        End Get
        Set(value As String)
            If Me.UcTxtDireccionllegada IsNot Nothing Then
                Me.UcTxtDireccionllegada.ZText = value
            End If

        End Set
    End Property

    ''' <summary>
    ''' Text of the result box; the setter is Friend, so code outside this assembly can read the
    ''' generated URI but cannot set it.
    ''' </summary>
    Public Property ZUriGenerada As String
        Get
            If Me.UcTextBoxUriGenerada Is Nothing Then
                Return String.Empty
            Else
                Return Me.UcTextBoxUriGenerada.Text
            End If

        End Get
        Friend Set(value As String)
            If Me.UcTextBoxUriGenerada IsNot Nothing Then
                Me.UcTextBoxUriGenerada.Text = value
            End If

        End Set
    End Property

    ''' <summary>
    ''' Marks the event handled after applying the new mode, so it does not travel further up the
    ''' element tree.
    ''' </summary>
    Private Sub ComboBoxAbsolutaRelativa_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ComboBoxAbsolutaRelativa.SelectionChanged
        Me.ProcesoComboSeleccionChanged()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Applies the selected mode to the form: it parses the combo text to ETipoDireccion, writes it
    ''' back through ZTipoDireccionQueSeGenera, and then shows or hides the start-address field.
    ''' </summary>
    Private Sub ProcesoComboSeleccionChanged()

        If Me.ComboBoxAbsolutaRelativa IsNot Nothing Then
            Dim textoEnum As String = CType(Me.ComboBoxAbsolutaRelativa.SelectedItem, String)
            If textoEnum IsNot Nothing Then

                Dim objEnum As ETipoDireccion

                ' https://stackoverflow.com/questions/751477/how-to-convert-a-string-to-an-enum-in-c-sharp'
                objEnum = CType(System.Enum.Parse(objEnum.GetType(), textoEnum), ETipoDireccion)

                Me.ZTipoDireccionQueSeGenera = objEnum

                Select Case objEnum
                    ' In Absoluta mode the current start address is saved and then cleared, and
                    ' its group is disabled and hidden. The flags are set last, so their final
                    ' values hold whatever the clearing triggered: the arrival flag stays True, so
                    ' Aceptar stays disabled until Generar runs again.
                    Case ETipoDireccion.Absoluta
                        Me.ZUltimaDireccionSalidaUsada = Me.ZDireccionSalida
                        Me.ZDireccionSalida = String.Empty
                        Me.GroupBoxDireccionSalida.IsEnabled = False
                        Me.UcTxtDireccionSalida.Visibility = Visibility.Hidden
                        Me.campoTxtDireccionSalidaChanged = False
                        Me.campoTxtDireccionLlegadaChanged = True

                    ' Brings back the address remembered when Absoluta was chosen, or the last one
                    ' longer than one character that was set.
                    Case ETipoDireccion.Relativa
                        Me.ZDireccionSalida = Me.ZUltimaDireccionSalidaUsada
                        Me.GroupBoxDireccionSalida.IsEnabled = True
                        Me.UcTxtDireccionSalida.Visibility = Visibility.Visible
                    ' Reached only for an ETipoDireccion member that has neither case above; it
                    ' throws InvalidEnumArgumentException carrying a diagnostic text with UTC
                    ' time, method and the unhandled value.
                    Case Else
                        Using sw As New StringWriter(Globalization.CultureInfo.CurrentCulture)
                            sw.WriteLine()
                            sw.WriteLine(New String("-"c, 50))
                            sw.WriteLine("### ERROR ### ")
                            sw.WriteLine("Hora (UTC) = " + DateTime.UtcNow.ToString("u", System.Globalization.CultureInfo.CurrentCulture))
                            sw.WriteLine("Nombre del ensamblado       [{0}] ", MethodBase.GetCurrentMethod().Module.Name)
                            sw.WriteLine("Nombre de la clase          [{0}] ", MethodBase.GetCurrentMethod().DeclaringType.Name)
                            sw.WriteLine("Nombre de la función        [{0}] ", MethodBase.GetCurrentMethod().Name)
                            sw.WriteLine("Nombre de la enumeración    [{0}] ", "ETipoDireccion")
                            sw.WriteLine("Valor constante enumerada   [{0}] ", objEnum)
                            sw.WriteLine("¡¡¡ OJITO !!! Este error (normalmente) se produce  ")
                            sw.WriteLine("porque se a modificado la enumeración y no se han   ")
                            sw.WriteLine("modificado los valores en la función que la utiliza")
                            sw.WriteLine(New String("-"c, 50))
                            sw.Flush()
                            sw.Flush()
                            Throw New System.ComponentModel.InvalidEnumArgumentException(sw.ToString())
                        End Using
                End Select

            End If
        End If

    End Sub

    ''' <summary>
    ''' Any edit of the start address marks the generated URI as stale;
    ''' AceptarCommandBinding_CanExecute refuses while this flag is True.
    ''' </summary>
    Private Sub UcTxtDireccionSalida_ZTextChanged(sender As Object, e As RoutedEventArgs) Handles UcTxtDireccionSalida.ZTextChanged
        Me.campoTxtDireccionSalidaChanged = True
    End Sub

    ''' <summary>
    ''' Same stale marker for the arrival address; only GenerarCommandBinding_Executed clears it.
    ''' </summary>
    Private Sub UcTxtDireccionllegada_ZTextChanged(sender As Object, e As RoutedEventArgs) Handles UcTxtDireccionllegada.ZTextChanged
        Me.campoTxtDireccionLlegadaChanged = True
    End Sub

    ''' <summary>
    ''' New command: empties the three text fields through Reset, while the combo mode and the
    ''' remembered start address stay as they are.
    ''' </summary>
    Private Sub NewCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.Reset()
        e.Handled = True
    End Sub

    Private Sub NewCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Open command: a fresh UnaUriVO is filled by its own open-file dialog and copied into the
    ''' form by ZFromUnaUriVO before the Using block disposes it.
    ''' </summary>
    Private Sub OpenCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Using unaVO As UnaUriVO = UnaUriVO.CreateNew()
            unaVO.XMLOpenFileDialog()
            Me.ZFromUnaUriVO(unaVO)
        End Using
        e.Handled = True
    End Sub

    Private Sub OpenCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Save command: takes a snapshot of the form as an UnaUriVO and lets it run its own save-file
    ''' dialog; the VO is disposed afterwards.
    ''' </summary>
    Private Sub SaveCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Using unaVO As UnaUriVO = Me.ZToUnaUriVO()
            unaVO.XMLSaveFileDialog()
        End Using
        e.Handled = True
    End Sub

    Private Sub SaveCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub BarraBotonesCopiarCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.AccionBoton_Copiar()
        e.Handled = True
    End Sub

    Private Sub BarraBotonesCopiarCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub BarraBotonesPegarCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.AccionBoton_Pegar()
        e.Handled = True
    End Sub

    Private Sub BarraBotonesPegarCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Shows the help window modally, owned by and centred on this dialog, so this dialog is
    ''' blocked until help closes.
    ''' </summary>
    Private Sub HelpCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Dim help As New WindowAyudaWindowEntraUriDialog()
        help.Owner = Me
        help.WindowStartupLocation = WindowStartupLocation.CenterOwner
        help.ShowDialog()

        e.Handled = True
    End Sub

    Private Sub HelpCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Dirty flags that are True when an address changed after the last Generar; together they gate
    ''' the Aceptar command.
    ''' </summary>
    Private campoTxtDireccionSalidaChanged As Boolean
    Private campoTxtDireccionLlegadaChanged As Boolean

    ''' <summary>
    ''' Clears both flags before generating so Aceptar can be enabled by the new result. In Absoluta
    ''' mode the start address passed to UtilUnaUri.MakeRelativa is the empty string left by the
    ''' mode switch.
    ''' </summary>
    Private Sub GenerarCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        campoTxtDireccionSalidaChanged = False
        campoTxtDireccionLlegadaChanged = False
        ZUriGenerada = UtilUnaUri.MakeRelativa(ZDireccionSalida, ZDireccionllegada)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Validate runs each time WPF asks whether Generar can execute, so its error markers on the
    ''' address fields are set or cleared as the user types.
    ''' </summary>
    Private Sub GenerarCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = Me.Validate
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Setting DialogResult gives the caller of ShowDialog its True answer; in WPF this throws if
    ''' the window was not opened with ShowDialog.
    ''' </summary>
    Private Sub AceptarCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.DialogResult = True
        Me.Hide()
        Me.Close()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Aceptar needs a non-empty generated URI and no address edit since the last Generar. For
    ''' example, generating and then typing one character in the arrival field turns the arrival
    ''' flag on and Aceptar off again.
    ''' </summary>
    Private Sub AceptarCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        Dim condicion As Boolean = False
        If Me.UcTextBoxUriGenerada IsNot Nothing Then
            If Me.UcTextBoxUriGenerada.Text.Length > 0 Then
                condicion = True
            End If
        End If
        If campoTxtDireccionSalidaChanged Then condicion = False
        If campoTxtDireccionLlegadaChanged Then condicion = False

        e.CanExecute = condicion
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Same closing sequence as Aceptar, but the ShowDialog caller receives False.
    ''' </summary>
    Private Sub CancelarCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.DialogResult = False
        Me.Hide()
        Me.Close()
        e.Handled = True
    End Sub

    Private Sub CancelarCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Cut, copy, select-all and delete act only on the generated-URI box, and each is enabled only
    ''' while that box holds text.
    ''' </summary>
    Private Sub CutCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.UcTextBoxUriGenerada.Cut()
        e.Handled = True
    End Sub

    Private Sub CutCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = Me.AuxValidacionElTextBoxTieneTexto
        e.Handled = True
    End Sub

    Private Sub CopyCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.UcTextBoxUriGenerada.Copy()
        e.Handled = True
    End Sub

    Private Sub CopyCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = Me.AuxValidacionElTextBoxTieneTexto
        e.Handled = True
    End Sub

    Private Sub Copiar_TodoCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.UcTextBoxUriGenerada.SelectAll()
        Me.UcTextBoxUriGenerada.Copy()
        e.Handled = True
    End Sub

    Private Sub Copiar_TodoCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = Me.AuxValidacionElTextBoxTieneTexto
        e.Handled = True
    End Sub

    Private Sub PasteCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.UcTextBoxUriGenerada.Paste()
        e.Handled = True
    End Sub

    Private Sub PasteCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = Me.AuxValidacionElTextBoxTieneTexto
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Clear empties the box, and Text is then set to the empty string as well.
    ''' </summary>
    Private Sub DeleteCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.UcTextBoxUriGenerada.Clear()
        Me.UcTextBoxUriGenerada.Text = String.Empty
        e.Handled = True
    End Sub

    Private Sub DeleteCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = Me.AuxValidacionElTextBoxTieneTexto
        e.Handled = True
    End Sub

    Private Sub SelectAllCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.UcTextBoxUriGenerada.SelectAll()
        e.Handled = True
    End Sub

    Private Sub SelectAllCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = Me.AuxValidacionElTextBoxTieneTexto
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Shared CanExecute test: True only when the result box exists and its text length is above
    ''' zero.
    ''' </summary>
    Private Function AuxValidacionElTextBoxTieneTexto() As Boolean
        Dim condicion As Boolean = False
        If Me.UcTextBoxUriGenerada IsNot Nothing Then
            If Me.UcTextBoxUriGenerada.Text.Length > 0 Then
                condicion = True
            End If
        End If
        Return condicion
    End Function

    ''' <summary>
    ''' The ZDireccionSalida setter keeps the last remembered start address, because an empty value
    ''' is not longer than one character, so switching to Absoluta and back can still restore it.
    ''' </summary>
    Private Sub Reset()
        Me.ZDireccionSalida = String.Empty
        Me.ZDireccionllegada = String.Empty
        Me.ZUriGenerada = String.Empty

    End Sub

    Private Function Validate() As Boolean
        '1º Validación del contenido: Si en el campo 'llegada' hay nulo== no es valido
        '2º Validación del contenido: Si el campo de 'salida' =null o vacio => no es valido

        Dim ret As Boolean = False

        If Me.UcTxtDireccionllegada Is Nothing Then
            ret = True

        ElseIf Me.UcTxtDireccionSalida Is Nothing Then
            ret = True

        ElseIf Me.UcTextBoxUriGenerada Is Nothing Then
            ret = True

        ElseIf Me.ComboBoxAbsolutaRelativa Is Nothing Then
            ret = True

        Else
            Dim resultadoValidacion As Boolean = True
            If String.IsNullOrWhiteSpace(ZDireccionllegada) Then
                resultadoValidacion = False
                Me.UcTxtDireccionllegada.ZSetError("No se permiten cadenas NULL, Empty, o WhiteSpace")
            Else
                Try
                    Me.UcTxtDireccionllegada.ZResetError()
                    Dim uriLlegada As Uri = New Uri(ZDireccionllegada)

                Catch ex As Exception
                    resultadoValidacion = False
                    Me.UcTxtDireccionllegada.ZSetError(ex.Message)

                End Try
            End If

            ' The start address is checked only for Relativa; in Absoluta mode it is hidden and
            ' empty, so checking it would always fail.
            Select Case ZTipoDireccionQueSeGenera

                Case ETipoDireccion.Relativa
                    If String.IsNullOrWhiteSpace(ZDireccionSalida) Then
                        resultadoValidacion = False
                        Me.UcTxtDireccionSalida.ZSetError("No se permiten cadenas NULL, Empty, o WhiteSpace")
                    Else
                        Try
                            Me.UcTxtDireccionSalida.ZResetError()
                            Dim uriSalida As Uri = New Uri(ZDireccionSalida)

                        Catch ex As Exception
                            resultadoValidacion = False
                            Me.UcTxtDireccionSalida.ZSetError(ex.Message)

                        End Try
                    End If
            End Select

            ret = resultadoValidacion

        End If

        Return ret

    End Function

    ''' <summary>
    ''' Puts the form's data on the clipboard under a custom format named after UnaUriVO;
    ''' GetDataFormat registers that name if it is not yet known. Nothing is copied when the VO
    ''' reports itself empty.
    ''' </summary>
    Protected Sub AccionBoton_Copiar()
        Dim format As DataFormat
        format = DataFormats.GetDataFormat(NameOf(UnaUriVO))

        Dim valor As UnaUriVO
        valor = Me.ZToUnaUriVO()

        If Not valor.IsEmpty Then
            Clipboard.SetDataObject(New DataObject(format.Name, valor))
        End If

    End Sub

    ''' <summary>
    ''' Reads back only data stored under the same custom format name, so plain text on the
    ''' clipboard is ignored; data under that name is cast directly to UnaUriVO, and any other type
    ''' there throws.
    ''' </summary>
    Protected Sub AccionBoton_Pegar()
        Dim format As DataFormat
        format = DataFormats.GetDataFormat(NameOf(UnaUriVO))

        If Clipboard.ContainsData(format.Name) Then

            Dim valor As UnaUriVO
            valor = DirectCast(Clipboard.GetData(format.Name), UnaUriVO)
            Me.ZFromUnaUriVO(valor)

        End If

    End Sub


    ''' <summary>
    ''' Does nothing for Nothing. The mode is set first because changing the combo selection runs
    ''' ProcesoComboSeleccionChanged, which clears or restores the start address; assigning the
    ''' start address afterwards makes the VO's value win.
    ''' </summary>
    Public Sub ZFromUnaUriVO(pObjVO As UnaUriVO)
        If pObjVO IsNot Nothing Then
            Me.ZTipoDireccionQueSeGenera = pObjVO.ZTipoDireccionQueSeGenera
            Me.ZDireccionSalida = pObjVO.ZDireccionSalida
            Me.ZDireccionllegada = pObjVO.ZDireccionLlegada
            Me.ZUriGenerada = pObjVO.ZUriGenerada

        End If

    End Sub

    ''' <summary>
    ''' Builds a new UnaUriVO holding the current mode and all three text fields; Save and Copiar
    ''' both use it, and the Save command disposes it after use.
    ''' </summary>
    Public Function ZToUnaUriVO() As UnaUriVO
        Dim VO As UnaUriVO = UnaUriVO.CreateNew
        VO.ZDireccionSalida = Me.ZDireccionSalida
        VO.ZDireccionLlegada = Me.ZDireccionllegada
        VO.ZUriGenerada = Me.ZUriGenerada
        VO.ZTipoDireccionQueSeGenera = Me.ZTipoDireccionQueSeGenera
        Return VO

    End Function
End Class
