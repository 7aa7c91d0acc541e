' A notepad-like editor control that wraps an inner text box (ControlLocalTextBox) and adds file,
' edit, format, tools and help menus driven by WPF command bindings. The constructor builds a
' file-menu helper bound to the inner box, restores menu check marks and word wrap from an INI
' file, then restores font and colours from an XML file. Most public members forward to the inner
' box, and many first check that it exists. Changes in the inner box are re-raised as this
' control's own bubbling ZValueChanged, and the Archivo header gets a leading asterisk while text
' is unsaved. Menu toggles write the INI at once, the font and colour dialogs write the XML, and
' unloading writes the INI again.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports Dll_Infraestructura2024
Imports Dll_Infraestructura2024.Util
Imports Dll_Infraestructura2024.Util.Ini

''' <summary>
''' Implements IMyTextBox by forwarding to the inner text box, so callers can use this control and
''' the inner one through the same members.
''' </summary>
Public Class Uc_Wpf_TxtBoxMultiLinea2021
    Implements IMyTextBox

    Public Sub New()

        ' Llamada necesaria al diseñador.
        InitializeComponent()

        ' InitializeComponent must run first so that ControlLocalTextBox exists. The cast requires
        ' the inner control to be a System.Windows.Controls.TextBox or a subclass. Every file
        ' command and ZNombreFicheroFileInfo go through ObjMenuArchivo, so it must be set before
        ' any of them can run.
        Me.ObjMenuArchivo = New Dll_Infraestructura2024.Util.IO.Wpf_TextBox_MenuArchivo(CType(Me.ControlLocalTextBox, System.Windows.Controls.TextBox))

        ' Leer datos Ini y Xml
        LeerDatosVentanaDeIni()
        ' The XML is read after the INI, so font and colours are applied last. When no XML file
        ' exists yet, the control keeps its XAML defaults.
        DeSerializaTextBoxToXml()
    End Sub

    ''' <summary>
    ''' Gives the same result as ZText, but it is not part of IMyTextBox. Without an inner box it
    ''' returns String.Empty, and assignments are ignored.
    ''' </summary>
    Public Property ZTextoDelControl As String
        Get
            If ControlLocalTextBox Is Nothing Then Return String.Empty
            Return ControlLocalTextBox.ZText
        End Get
        Set(value As String)
            If ControlLocalTextBox Is Nothing Then Return
            ControlLocalTextBox.ZText = value
        End Set
    End Property

    Public Sub ZAppendLine(paramTextoQueSeAñade As String)
        If ControlLocalTextBox Is Nothing Then Return
        ControlLocalTextBox.ZAppendLine(paramTextoQueSeAñade)
    End Sub

    ''' <summary>
    ''' The custom event stores handlers on the shared routed event registered at the bottom of the
    ''' class with Bubble strategy, so handlers attached here and handlers in ancestor elements both
    ''' receive it. Raising it goes through OnValueChanged, not RaiseEvent.
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler Implements IMyTextBox.ZValueChanged
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Raises the routed event with this control as source. Outer listeners therefore see the
    ''' wrapper as the sender, not the inner box.
    ''' </summary>
    Protected Sub OnValueChanged()
        MyBase.RaiseEvent(New System.Windows.RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

    ''' <summary>
    ''' Chr(42) is '*' and Chr(32) is a space, so the header switches between "*Archivo " and "
    ''' Archivo " and keeps the same width. Setting Handled stops the inner event from bubbling
    ''' further, so ancestors get only the event raised by OnValueChanged.
    ''' </summary>
    Private Sub ControlLocalTextBox_ZValueChanged(sender As Object, e As System.Windows.RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged
        If ControlLocalTextBox.ZMenuArchivo00HayTextoPendienteDeGrabar Then
            Me.MenuArchivo.Header = $"{Chr(42)}Archivo "
        Else
            Me.MenuArchivo.Header = $"{Chr(32)}Archivo "
        End If

        OnValueChanged()
        e.Handled = True
    End Sub

    Public Property ZSpellCheck As Boolean Implements IMyTextBox.ZSpellCheck
        Get
            Return ControlLocalTextBox.ZSpellCheck
        End Get
        Set(value As Boolean)
            ControlLocalTextBox.ZSpellCheck = value
        End Set
    End Property

    Public Property ZText As String Implements IMyTextBox.ZText
        Get
            If ControlLocalTextBox Is Nothing Then Return String.Empty
            Return ControlLocalTextBox.ZText
        End Get
        Set(value As String)
            If ControlLocalTextBox Is Nothing Then Return
            ControlLocalTextBox.ZText = value
        End Set
    End Property

    ''' <summary>
    ''' Without an inner box, the getter reports False (editable) and assignments are ignored.
    ''' </summary>
    Public Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
        Get
            If ControlLocalTextBox Is Nothing Then Return False
            Return ControlLocalTextBox.ZIsReadOnly
        End Get
        Set(value As Boolean)
            If ControlLocalTextBox Is Nothing Then Return
            ControlLocalTextBox.ZIsReadOnly = value
        End Set
    End Property

    Public Property ZBackground As System.Windows.Media.Brush Implements IMyTextBox.ZBackground
        Get
            Return ControlLocalTextBox.ZBackground
        End Get
        Set(value As System.Windows.Media.Brush)
            ControlLocalTextBox.ZBackground = value
        End Set
    End Property

    Public Property ZForeground As System.Windows.Media.Brush Implements IMyTextBox.ZForeground
        Get
            Return ControlLocalTextBox.ZForeground
        End Get
        Set(value As System.Windows.Media.Brush)
            ControlLocalTextBox.ZForeground = value
        End Set
    End Property

    Public Property ZSelectedText As String Implements IMyTextBox.ZSelectedText
        Get
            Return ControlLocalTextBox.ZSelectedText
        End Get
        Set(value As String)
            ControlLocalTextBox.ZSelectedText = value
        End Set
    End Property

    ''' <summary>
    ''' Without an inner box the getter returns 0. The setter forwards directly.
    ''' </summary>
    Public Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Get
            If ControlLocalTextBox Is Nothing Then Return 0
            Return ControlLocalTextBox.ZSelectionStart
        End Get
        Set(value As Integer)
            ControlLocalTextBox.ZSelectionStart = value
        End Set
    End Property

    Public Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Get
            If ControlLocalTextBox Is Nothing Then Return 0
            Return ControlLocalTextBox.ZSelectionLength
        End Get
        Set(value As Integer)
            ControlLocalTextBox.ZSelectionLength = value
        End Set
    End Property

    ''' <summary>
    ''' Without an inner box the getter reports NoWrap.
    ''' </summary>
    Public Property ZTextWrapping As System.Windows.TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            If ControlLocalTextBox Is Nothing Then Return System.Windows.TextWrapping.NoWrap
            Return ControlLocalTextBox.ZTextWrapping
        End Get
        Set(value As System.Windows.TextWrapping)
            ControlLocalTextBox.ZTextWrapping = value
        End Set
    End Property

    Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
        If ControlLocalTextBox Is Nothing Then Return
        ControlLocalTextBox.ZScrollToEnd()
    End Sub


    Public Sub ZClear() Implements IMyTextBox.ZClear
        If ControlLocalTextBox Is Nothing Then Return
        ControlLocalTextBox.ZClear()
    End Sub

    Public Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
        ControlLocalTextBox.ZCopyAll()
    End Sub

    Public Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
        If ControlLocalTextBox Is Nothing Then Return
        ControlLocalTextBox.ZSelectAll()
    End Sub


    ''' <summary>
    ''' Persists the current menu check states every time the control leaves the visual tree. An INI
    ''' write failure raises an exception from this handler.
    ''' </summary>
    Private Sub Uc_TextoOriginal_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        GuardarDatosVentanaEnIni()
    End Sub

    ''' <summary>
    ''' Restores menu check marks from the INI file and applies their effects to the inner text box.
    ''' Any failure is wrapped and rethrown, so it propagates out of the constructor.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try
            ' GetCurrentMethod.Module.Name is the file name of the module that holds this class,
            ' so the INI file is named after that module without its extension. The section is the
            ' class name, which gives the same file and section here and in
            ' GuardarDatosVentanaEnIni.
            Dim NombreFicheroIni As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
            Dim NombreDeLaSeccion As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name

            ' The Using block disposes the IniFile when reading ends, including when an exception
            ' occurs.
            Using IniFileVb = New Dll_Infraestructura2024.Util.Ini.IniFile(NombreFicheroIni)
                'AQUI DETERMINAMOS QUE SE LEE
                MenuArchivoMostarBarraBotones.IsChecked = IniFileVb.GetBoolean(NombreDeLaSeccion, "MenuArchivoMostarBarraBotones", False)
                MenuEdicionMostarBarraBotones.IsChecked = IniFileVb.GetBoolean(NombreDeLaSeccion, "MenuEdicionMostarBarraBotones", False)

                ' The Formato item and the context-menu item read the same key, so they start in
                ' step. The default True means a missing key turns word wrap on.
                MenuFormatoAjusteDeLinea.IsChecked = IniFileVb.GetBoolean(NombreDeLaSeccion, "MenuFormatoAjusteDeLinea", True)
                MenuAjusteDeLinea.IsChecked = IniFileVb.GetBoolean(NombreDeLaSeccion, "MenuFormatoAjusteDeLinea", True)
                ' IsChecked is a nullable Boolean, and a Nothing value takes the Else branch,
                ' giving NoWrap.
                If MenuFormatoAjusteDeLinea.IsChecked Then
                    ControlLocalTextBox.ZTextWrapping = System.Windows.TextWrapping.Wrap
                Else
                    ControlLocalTextBox.ZTextWrapping = System.Windows.TextWrapping.NoWrap
                End If

                ' Both spell-check items read the same key, with a default of off. The inner box's
                ' spell check then follows the Formato item.
                MenuFormatoItemSpellChecker.IsChecked = IniFileVb.GetBoolean(NombreDeLaSeccion, "MenuFormatoSpellChecker", False)
                MenuItemSpellChecker.IsChecked = IniFileVb.GetBoolean(NombreDeLaSeccion, "MenuFormatoSpellChecker", False)
                ControlLocalTextBox.ZSpellCheck = MenuFormatoItemSpellChecker.IsChecked

            End Using
        Catch ex As Exception
            ' Builds a message framed by "---" and " /Eof" around the original message, and keeps
            ' the original exception as InnerException for callers that need the stack.
            Using sw = New System.IO.StringWriter
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Writes the four menu states to the same file and section as LeerDatosVentanaDeIni. It runs
    ''' on unload and from each toggle handler, so the INI is always current after a toggle.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim NombreFicheroIni As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
            Dim NombreDeLaSeccion As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name

            Using IniFileVb = New Dll_Infraestructura2024.Util.Ini.IniFile(NombreFicheroIni)
                ' Each item is checked for Nothing before writing, so a missing menu item just
                ' skips its key and the other keys are still written.
                If MenuArchivoMostarBarraBotones IsNot Nothing Then
                    IniFileVb.WriteValue(NombreDeLaSeccion, "MenuArchivoMostarBarraBotones", MenuArchivoMostarBarraBotones.IsChecked)
                End If

                If MenuEdicionMostarBarraBotones IsNot Nothing Then
                    IniFileVb.WriteValue(NombreDeLaSeccion, "MenuEdicionMostarBarraBotones", MenuEdicionMostarBarraBotones.IsChecked)
                End If

                If MenuFormatoAjusteDeLinea IsNot Nothing Then
                    ' Only the Formato item is saved for word wrap, and both items are restored
                    ' from this key.
                    IniFileVb.WriteValue(NombreDeLaSeccion, "MenuFormatoAjusteDeLinea", MenuFormatoAjusteDeLinea.IsChecked)
                End If

                If MenuFormatoItemSpellChecker IsNot Nothing Then
                    IniFileVb.WriteValue(NombreDeLaSeccion, "MenuFormatoSpellChecker", MenuFormatoItemSpellChecker.IsChecked)
                End If

                ' Flush is called before the Using block disposes the file, so the written values
                ' are committed first.
                IniFileVb.Flush()
            End Using
        Catch ex As Exception
            ' Same framing as the read path, with the original exception kept as InnerException.
            Using sw = New System.IO.StringWriter
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
    End Sub

#Region "CommandBinding para EditionMenu"
    ''' <summary>
    ''' True only for a non-empty selection. When keyboard focus is already inside this control,
    ''' it also moves it into the text box. Because CanExecute handlers run on every command
    ''' requery, any handler that uses this pulls focus back often within this control.
    ''' </summary>
    Private Function Auxiliar_HayAlgunTextoSeleccionado() As Boolean
        If Me.ControlLocalTextBox Is Nothing Then Return False

        If Not Me.ControlLocalTextBox.IsFocused AndAlso Me.IsKeyboardFocusWithin Then Me.ControlLocalTextBox.Focus()

        ' A caret with no selection has length 0, so the function returns False.
        If ControlLocalTextBox.ZSelectionLength > 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Enables commands such as cut, copy and delete only while text is selected. Through the
    ''' helper, this also pulls focus into the inner box.
    ''' </summary>
    Private Sub OpcionMenuSiTieneQueHaberTextoSeleccionadoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Auxiliar_HayAlgunTextoSeleccionado()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The inverse case: enabled only while nothing is selected. Focus moves in the same way as in
    ''' the handler above.
    ''' </summary>
    Private Sub OpcionMenuNoPuedeHaberTextoSeleccionadoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Not Auxiliar_HayAlgunTextoSeleccionado()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Enabled whenever the inner box exists. It does not depend on the text or the selection.
    ''' </summary>
    Private Sub OpcionMenuSiempreSeEjecutaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If Me.ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Enabled only when the inner box holds at least one character. For example, an empty document
    ''' disables the commands bound here.
    ''' </summary>
    Private Sub OpcionMenuDebeHaberAlgunTextoEnElTextBox_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If Me.ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
        Else
            If ControlLocalTextBox.ZText.Length > 0 Then
                e.CanExecute = True
            Else
                e.CanExecute = False
            End If
        End If
        e.Handled = True
    End Sub


#Region "Menu Archivo Comando"
    ''' <summary>
    ''' Owns the file operations (new, open, insert, save, save as, print, email) and the
    ''' pending-save flag for the inner text box. It is created in the constructor.
    ''' </summary>
    Private WithEvents ObjMenuArchivo As Dll_Infraestructura2024.Util.IO.Wpf_TextBox_MenuArchivo

    ''' <summary>
    ''' Forwards to the helper's current file, so it can be read or set only after the constructor
    ''' has run.
    ''' </summary>
    Public Property ZNombreFicheroFileInfo As System.IO.FileInfo
        Get
            Return ObjMenuArchivo.NombreFicheroFI
        End Get
        Set(value As System.IO.FileInfo)
            ObjMenuArchivo.NombreFicheroFI = value
        End Set
    End Property


    Private Sub MenuFicheroNewCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ObjMenuArchivo.FileNew()
        e.Handled = True
    End Sub

    Private Sub MenuFicheroInsertarTextoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ObjMenuArchivo.FileInsertarFichero()
        e.Handled = True
    End Sub

    Private Sub MenuFicheroOpenCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ObjMenuArchivo.FileOpen()
        e.Handled = True
    End Sub


    Private Sub MenuFicheroSaveCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ObjMenuArchivo.FileSave()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' CanExecute runs on every command requery, and this handler also refreshes the Archivo header
    ''' from the same PendienteDeGrabar flag. The header mark and Save's enabled state therefore
    ''' always agree.
    ''' </summary>
    Private Sub MenuFicheroSaveCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If Me.ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
            Return
        End If

        If ObjMenuArchivo.PendienteDeGrabar Then
            Me.MenuArchivo.Header = $"{Chr(42)}Archivo "
        Else
            Me.MenuArchivo.Header = $"{Chr(32)}Archivo "
        End If

        ' Save is enabled only when the helper reports unsaved changes.
        e.CanExecute = ObjMenuArchivo.PendienteDeGrabar
    End Sub

    Private Sub MenuFicheroSaveAsCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ObjMenuArchivo.FileSaveAs()
        e.Handled = True
    End Sub

    Private Sub MenuFicheroLoadAsSoapCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        System.Media.SystemSounds.Beep.Play()
        e.Handled = True
    End Sub

    Private Sub MenuFicheroSaveAsSoapCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        System.Media.SystemSounds.Beep.Play()
        e.Handled = True
    End Sub

    Private Sub MenuFicheroPrintCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ObjMenuArchivo.FilePrint()
        e.Handled = True
    End Sub

    Private Sub MenuFicheroEnviarEmailCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ObjMenuArchivo.FileSendEmail()
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Assigning the value the item already has does not raise Checked or Unchecked again, so the
    ''' handler does not loop. The INI is saved immediately.
    ''' </summary>
    Private Sub MenuArchivoMostarBarraBotones_Unchecked(sender As Object, e As RoutedEventArgs)
        MenuArchivoMostarBarraBotones.IsChecked = False
        GuardarDatosVentanaEnIni()
        e.Handled = True
    End Sub

    Private Sub MenuArchivoMostarBarraBotones_Checked(sender As Object, e As RoutedEventArgs)
        MenuArchivoMostarBarraBotones.IsChecked = True
        GuardarDatosVentanaEnIni()
        e.Handled = True
    End Sub


#End Region
#Region "Menu Edicion Comando"
    ''' <summary>
    ''' Each edit command forwards to the matching ZMenuEdicion method of the inner text box and
    ''' marks the command handled, so no outer binding runs it as well.
    ''' </summary>
    Private Sub MenuEdicionUndoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion01DeshacerExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionRedoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion02RehacerExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCutCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion03CortarExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCopyCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion04CopiarExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCopyAllCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion05CopiarTodoExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionSelectAllCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion14SeleccionarTodoExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionQuitarSeleccionCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion15QuitarLaSeleccionExecute()
        e.Handled = True
    End Sub


    Private Sub MenuEdicionPasteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion06PegarExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion07EliminarExecute()
        e.Handled = True
    End Sub


    Private Sub MenuEdicionBuscarEnGoogleCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion08BuscarEnBingExecute()
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Same pattern as the Archivo toolbar toggle: keep the check state and persist it at once.
    ''' </summary>
    Private Sub MenuEdicionMostarBarraBotones_Unchecked(sender As Object, e As RoutedEventArgs)
        MenuEdicionMostarBarraBotones.IsChecked = False
        GuardarDatosVentanaEnIni()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionMostarBarraBotones_Checked(sender As Object, e As RoutedEventArgs)
        MenuEdicionMostarBarraBotones.IsChecked = True
        GuardarDatosVentanaEnIni()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionFindCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion09BuscarExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionBuscarSiguienteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion10BuscarSiguienteExecute()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The inner text box decides whether a find-next can run.
    ''' </summary>
    Private Sub MenuEdicionBuscarSiguienteCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.ControlLocalTextBox.ZMenuEdicion13AuxiliarSeEjecutaBuscarSiguiente()
        e.Handled = True
    End Sub


    Private Sub MenuEdicionBuscarAnteriorCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion11BuscarAnteriorExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionBuscarAnteriorCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.ControlLocalTextBox.ZMenuEdicion13AuxiliarSeEjecutaBuscarSiguiente()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionReplaceCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        e.Handled = True
    End Sub

    Private Sub MenuEdicionReplaceCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.ControlLocalTextBox.ZMenuEdicion13AuxiliarSeEjecutaReemplazar()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionReemplazarTodoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion13ReemplazarTodoExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionReemplazarTodoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.ControlLocalTextBox.ZMenuEdicion13AuxiliarSeEjecutaReemplazar()
        e.Handled = True
    End Sub

#End Region
#Region "Menu Ventana Comando"
    ''' <summary>
    ''' The toolbar button toggles the Formato item itself, copies the result to the context-menu
    ''' item, applies the wrap mode, and persists. For example, when the item is checked, clicking
    ''' gives NoWrap and writes False.
    ''' </summary>
    Private Sub BotonAjusteDeLineaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        MenuFormatoAjusteDeLinea.IsChecked = Not MenuFormatoAjusteDeLinea.IsChecked

        MenuAjusteDeLinea.IsChecked = MenuFormatoAjusteDeLinea.IsChecked
        If MenuFormatoAjusteDeLinea.IsChecked Then
            ControlLocalTextBox.ZTextWrapping = System.Windows.TextWrapping.Wrap
        Else
            ControlLocalTextBox.ZTextWrapping = System.Windows.TextWrapping.NoWrap
        End If
        GuardarDatosVentanaEnIni()
        e.Handled = True
    End Sub

    Private Sub BotonAjusteDeLineaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Unlike the button, this handler does not toggle. It takes the Formato item's current state
    ''' as the source, mirrors it to the context-menu item, applies it, and persists.
    ''' </summary>
    Private Sub MenuItemAjusteDeLineaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        MenuAjusteDeLinea.IsChecked = MenuFormatoAjusteDeLinea.IsChecked

        If MenuFormatoAjusteDeLinea.IsChecked Then
            ControlLocalTextBox.ZTextWrapping = System.Windows.TextWrapping.Wrap
        Else
            ControlLocalTextBox.ZTextWrapping = System.Windows.TextWrapping.NoWrap
        End If
        GuardarDatosVentanaEnIni()
        e.Handled = True
    End Sub

    Private Sub MenuItemAjusteDeLineaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub



    ''' <summary>
    ''' Inverts the Formato check mark and mirrors it to the context-menu item. It then inverts
    ''' ZSpellCheck from its own current value, which forwards to the inner box. Unlike the
    ''' word-wrap button, this handler does not write the INI.
    ''' </summary>
    Private Sub BotonCorrectorOrtograficoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        MenuFormatoItemSpellChecker.IsChecked = Not MenuFormatoItemSpellChecker.IsChecked

        MenuItemSpellChecker.IsChecked = MenuFormatoItemSpellChecker.IsChecked

        ZSpellCheck = Not ZSpellCheck
        e.Handled = True
    End Sub

    Private Sub BotonCorrectorOrtograficoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Copies the Formato item's state to the context-menu item and inverts ZSpellCheck from its
    ''' current value.
    ''' </summary>
    Private Sub MenuItemCorrectorOrtograficoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        MenuItemSpellChecker.IsChecked = MenuFormatoItemSpellChecker.IsChecked
        ZSpellCheck = Not ZSpellCheck
        e.Handled = True
    End Sub

    Private Sub MenuItemCorrectorOrtograficoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Seeds the dialog with the current font and applies the result only when ShowDialog returns
    ''' True; False or Nothing keeps the current font. Accepted changes are then saved to XML.
    ''' </summary>
    Private Sub MenuVerModificarFuenteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim ObjWindowFuentesDialog = New Dll_Infraestructura2024.Util.WindowFuentesDialog
        ObjWindowFuentesDialog.ZFontFamily = ControlLocalTextBox.FontFamily
        ObjWindowFuentesDialog.ZFontSize = ControlLocalTextBox.FontSize
        ObjWindowFuentesDialog.ZFontStyle = ControlLocalTextBox.FontStyle
        ObjWindowFuentesDialog.ZFontWeight = ControlLocalTextBox.FontWeight

        If ObjWindowFuentesDialog.ShowDialog = True Then
            ControlLocalTextBox.FontFamily = ObjWindowFuentesDialog.ZFontFamily
            ControlLocalTextBox.FontSize = ObjWindowFuentesDialog.ZFontSize
            ControlLocalTextBox.FontStyle = ObjWindowFuentesDialog.ZFontStyle
            ControlLocalTextBox.FontWeight = ObjWindowFuentesDialog.ZFontWeight
            SerializaTextBoxToXml()
        End If
        ObjWindowFuentesDialog.Close()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Background goes through ZBackground, while foreground is read and written on the inner box's
    ''' Foreground directly. Accepted colours are saved to XML together with the font.
    ''' </summary>
    Private Sub MenuVerModificarColorCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim ObjFormulari = New WindowColorTextoDialog
        ObjFormulari.ZTextoBackground = ControlLocalTextBox.ZBackground
        ObjFormulari.ZTextoForeground = ControlLocalTextBox.Foreground

        If ObjFormulari.ShowDialog = True Then
            ControlLocalTextBox.ZBackground = ObjFormulari.ZTextoBackground
            ControlLocalTextBox.Foreground = ObjFormulari.ZTextoForeground
            SerializaTextBoxToXml()
        End If
        ObjFormulari.Close()
        e.Handled = True
    End Sub

#Region "Deserializar - Serializar desde XML"


    ''' <summary>
    ''' Reads the file named after "Control" plus the class name, for example
    ''' "ControlUc_Wpf_TxtBoxMultiLinea2021", as resolved by XMLGetNombreFichero. Any exception is
    ''' discarded, and properties applied before a failure stay applied.
    ''' </summary>
    Private Sub DeSerializaTextBoxToXml()
        Try
            Using ObjSerializa = TextBoxToXml.CreateNew()
                Dim FicheroXml As String = ObjSerializa.XMLGetNombreFichero($"Control{System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name}")
                ' Exit Sub inside the Using block still disposes ObjSerializa.
                If Not System.IO.File.Exists(FicheroXml) Then Exit Sub

                ObjSerializa.XMLOpenFile(FicheroXml)

                ControlLocalTextBox.FontFamily = ObjSerializa.ZFontFamily
                ControlLocalTextBox.FontStyle = ObjSerializa.ZFontStyle
                ControlLocalTextBox.FontWeight = ObjSerializa.ZFontWeight
                ' FontStretch is restored here even though the font dialog never edits it. It
                ' keeps whatever value was last serialized.
                ControlLocalTextBox.FontStretch = ObjSerializa.ZFontStretch
                ControlLocalTextBox.FontSize = ObjSerializa.ZFontSize
                ControlLocalTextBox.ZBackground = ObjSerializa.ZBackground
                ControlLocalTextBox.Foreground = ObjSerializa.ZForeground
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes all seven appearance values under the same file name used by DeSerializaTextBoxToXml,
    ''' so the next construction reads them back. Exceptions are discarded, so a failed save leaves
    ''' the previous file in place.
    ''' </summary>
    Private Sub SerializaTextBoxToXml()
        Try
            Using ObjSerializa = TextBoxToXml.CreateNew()
                Dim FicheroXml As String = ObjSerializa.XMLGetNombreFichero($"Control{System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name}")

                ObjSerializa.ZFontFamily = ControlLocalTextBox.FontFamily
                ObjSerializa.ZFontStyle = ControlLocalTextBox.FontStyle
                ObjSerializa.ZFontWeight = ControlLocalTextBox.FontWeight
                ObjSerializa.ZFontStretch = ControlLocalTextBox.FontStretch
                ObjSerializa.ZFontSize = ControlLocalTextBox.FontSize
                ObjSerializa.ZBackground = ControlLocalTextBox.ZBackground
                ObjSerializa.ZForeground = ControlLocalTextBox.Foreground

                ObjSerializa.XMLSaveFile(FicheroXml)
            End Using
        Catch ex As Exception
        End Try
    End Sub
#End Region
#End Region
#Region "Menu Herramientas Comando"

    ''' <summary>
    ''' Tool commands delegate to shared helpers in WpfMenuMisHerramientas. They need nothing from
    ''' this control except the text passed to the word count.
    ''' </summary>
    Private Sub MenuHerramientasCalculadoraCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Menus.WpfMenuMisHerramientas.AccionMenuHerramientasCalculadora()
        e.Handled = True
    End Sub

    Private Sub MenuHerramientasNotepadCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Menus.WpfMenuMisHerramientas.AccionMenuHerramientasBlokDeNotas()
        e.Handled = True
    End Sub

    Private Sub MenuHerramientasNavegadorCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Menus.WpfMenuMisHerramientas.AccionMenuHerramientasNavegador()
        e.Handled = True
    End Sub

    Private Sub MenuHerramientasOpcionesCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Menus.WpfMenuMisHerramientas.AccionMenuHerramientasOpciones()
        e.Handled = True
    End Sub

    Private Sub MenuHerramientasContarPalabrasCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Passes the whole text of the inner box, not just the selection.
        Menus.WpfMenuMisHerramientas.AccionMenuHerramientasContarPalabras(ControlLocalTextBox.ZText)
        e.Handled = True
    End Sub

#End Region
#Region "Menu Ayuda Comando"
    Private Sub AyudaHelpCommandBindingCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        MostrarMensajeAyuda()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Shows a modal information box with a single OK button, which is also the default.
    ''' </summary>
    Private Sub MostrarMensajeAyuda()
        Dim Titulo As String = "Ayuda"
        Dim Mensaje As String = "Este control se comporta como un [Block de notas] simplificado"
        Dim Botones As System.Windows.MessageBoxButton = System.Windows.MessageBoxButton.OK
        Dim Imagen As System.Windows.MessageBoxImage = System.Windows.MessageBoxImage.Information
        Dim BotonPorDefecto As System.Windows.MessageBoxResult = System.Windows.MessageBoxResult.OK
        Dim OpcionesMensaje As System.Windows.MessageBoxOptions = System.Windows.MessageBoxOptions.None

        System.Windows.MessageBox.Show(Mensaje, Titulo, Botones, Imagen, BotonPorDefecto, OpcionesMensaje)
    End Sub

#End Region


#End Region

    ' Registrar el evento ZValueChanged
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_TxtBoxMultiLinea2021))
End Class
