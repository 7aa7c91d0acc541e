' A WPF user control that works as a simple notepad around an inner text box, ControlLocalTextBox,
' which holds all the text and formatting. The IMyTextBox properties and methods pass through to
' that inner box. Command handlers carry out the file, edit, font, color, date, wrapping,
' spell-check and help actions on it. Font and colors are stored in an XML profile: they are read
' back on Loaded, and written on Unloaded and after an accepted font or color dialog. The inner
' box's ZValueChanged is raised again as this control's own bubbling routed event, and the drag
' handlers write a dropped file path or dropped text into the box.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports Microsoft.Win32
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports Dll_Infraestructura2024.Util.IO
Imports Dll_Infraestructura2024.Util.IO.Printer
Imports System.Windows.Threading
Imports Dll_Infraestructura2024

Public Class Uc_Wpf_TxtBoxMultiLinea2020
    Inherits UserControl
    Implements IMyTextBox

    Public Sub New()

        '' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Restores the saved font and colors when the control enters the visual tree, so they replace
    ''' whatever the XAML set.
    ''' </summary>
    Private Sub Uc_Wpf_TxtBoxMultiLinea2020_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        DeSerializa()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Saves the current look when the control leaves the tree, so changes made while it was shown
    ''' carry over to the next Loaded.
    ''' </summary>
    Private Sub Uc_Wpf_TxtBoxMultiLinea2020_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        Serializa()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Reads the profile, if one exists, and copies each stored font attribute and brush onto the
    ''' inner box. Any exception is swallowed, so a broken or unreadable profile leaves the current
    ''' look unchanged.
    ''' </summary>
    Private Sub DeSerializa()
        Try
            Using zProfile = TextBoxToXml.CreateNew()
                ' The default file name comes from the profile's root node. A named control keeps
                ' that folder but uses its own name, so several instances each keep their own
                ' file: with Name "TxtNotas" the file becomes folder\TxtNotas.xml.
                Dim zNombreFichero As String = zProfile.XMLGetNombreFichero(zProfile.XMLGetNombreNodoRaiz())
                If Not String.IsNullOrWhiteSpace(Me.Name) Then
                    zNombreFichero = String.Format("{0}\{1}.{2}", Path.GetDirectoryName(zNombreFichero), Me.Name, "xml")
                End If
                ' With no saved profile yet, the control keeps its XAML defaults and nothing is
                ' read.
                If File.Exists(zNombreFichero) = False Then
                    Return
                End If
                zProfile.XMLOpenFile(zNombreFichero)
                Me.ControlLocalTextBox.FontFamily = zProfile.ZFontFamily
                Me.ControlLocalTextBox.FontStyle = zProfile.ZFontStyle
                Me.ControlLocalTextBox.FontWeight = zProfile.ZFontWeight
                Me.ControlLocalTextBox.FontStretch = zProfile.ZFontStretch
                Me.ControlLocalTextBox.FontSize = zProfile.ZFontSize
                Me.ControlLocalTextBox.ZBackground = zProfile.ZBackground
                Me.ControlLocalTextBox.Foreground = zProfile.ZForeground
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of DeSerializa: it builds the same file name from the same rule, so reading and
    ''' writing always point at one file per control name. Failures to write are swallowed.
    ''' </summary>
    Private Sub Serializa()
        Try
            Using zProfile = TextBoxToXml.CreateNew()
                Dim zNombreFichero As String = zProfile.XMLGetNombreFichero(zProfile.XMLGetNombreNodoRaiz())
                If Not String.IsNullOrWhiteSpace(Me.Name) Then
                    zNombreFichero = String.Format("{0}\{1}.{2}", Path.GetDirectoryName(zNombreFichero), Me.Name, "xml")
                End If
                zProfile.ZFontFamily = Me.ControlLocalTextBox.FontFamily
                zProfile.ZFontStyle = Me.ControlLocalTextBox.FontStyle
                zProfile.ZFontWeight = Me.ControlLocalTextBox.FontWeight
                zProfile.ZFontStretch = Me.ControlLocalTextBox.FontStretch
                zProfile.ZFontSize = Me.ControlLocalTextBox.FontSize
                zProfile.ZBackground = Me.ControlLocalTextBox.ZBackground
                zProfile.ZForeground = Me.ControlLocalTextBox.Foreground
                ' The file is written only after every attribute is copied, so one save holds a
                ' full snapshot of the look.
                zProfile.XMLSaveFile(zNombreFichero)
            End Using
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds a line of text below the current content. It does nothing if the inner box is absent,
    ''' the new text is null or empty, or the box is read-only, so the read-only flag also blocks
    ''' appends made from code.
    ''' </summary>
    Sub ZAppendLine(paramTextoQueSeAñade As String)
        If Me.ControlLocalTextBox Is Nothing Then
            Return
        End If
        If String.IsNullOrEmpty(paramTextoQueSeAñade) Then
            Return
        End If
        If Me.ControlLocalTextBox.ZIsReadOnly Then
            Return
        End If

        ' Result = old text + newline + new text, written as one whole replacement. For old "a"
        ' and new "b" the box gets "a", a newline, then "b". If the box was empty, the text starts
        ' with a blank line.
        Using zStringWriter As New StringWriter
            zStringWriter.Write(Me.ControlLocalTextBox.ZText)
            zStringWriter.WriteLine()
            zStringWriter.Write(paramTextoQueSeAñade)
            zStringWriter.Flush()
            Me.ControlLocalTextBox.ZText = zStringWriter.ToString
        End Using
    End Sub

    ''' <summary>
    ''' The routed event is registered once per type with the Bubble strategy. The field holds that
    ''' identifier, and the custom event below stores its handlers in the element's own handler
    ''' table.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_TxtBoxMultiLinea2020))
    Public Custom Event ZValueChanged As RoutedEventHandler Implements IMyTextBox.ZValueChanged
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(Uc_Wpf_TxtBoxMultiLinea2020.ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(Uc_Wpf_TxtBoxMultiLinea2020.ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)

        End RaiseEvent
    End Event
    ''' <summary>
    ''' Raises ZValueChanged with this control as the source, so parents see the change as coming
    ''' from the user control, not from the inner box.
    ''' </summary>
    Protected Sub OnValueChanged()
        MyBase.RaiseEvent(New RoutedEventArgs(Uc_Wpf_TxtBoxMultiLinea2020.ZValueChangedEventArgs))
    End Sub

    ''' <summary>
    ''' The inner box's event is marked handled after it is forwarded, so listeners further up get
    ''' only this control's copy of the event.
    ''' </summary>
    Private Sub ControlLocalTextBox_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged
        OnValueChanged()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Reads from an absent inner box return String.Empty, and writes to it are ignored.
    ''' </summary>
    Property ZText As String Implements IMyTextBox.ZText
        Get
            If Me.ControlLocalTextBox Is Nothing Then
                Return String.Empty
            End If
            Return Me.ControlLocalTextBox.ZText
        End Get
        Set(value As String)
            If Me.ControlLocalTextBox Is Nothing Then
                Return
            End If
            Me.ControlLocalTextBox.ZText = value
        End Set
    End Property

    ''' <summary>
    ''' Passes straight through with no check, so it depends on the inner box already being there.
    ''' </summary>
    Property ZSpellCheck As Boolean Implements IMyTextBox.ZSpellCheck
        Get
            Return Me.ControlLocalTextBox.ZSpellCheck
        End Get
        Set(value As Boolean)
            Me.ControlLocalTextBox.ZSpellCheck = value
        End Set
    End Property

    ''' <summary>
    ''' An absent inner box reads as not read-only, and setting the value then has no effect.
    ''' </summary>
    Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
        Get
            If Me.ControlLocalTextBox Is Nothing Then
                Return False
            End If
            Return Me.ControlLocalTextBox.ZIsReadOnly
        End Get
        Set(value As Boolean)
            If Me.ControlLocalTextBox Is Nothing Then
                Return
            End If
            Me.ControlLocalTextBox.ZIsReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' ColorDialog sets the background through this property, and Serializa then reads it back from
    ''' the inner box.
    ''' </summary>
    Property ZBackground As Brush Implements IMyTextBox.ZBackground
        Get
            Return Me.ControlLocalTextBox.ZBackground
        End Get
        Set(value As Brush)
            Me.ControlLocalTextBox.ZBackground = value
        End Set
    End Property

    Property ZForeground As Brush Implements IMyTextBox.ZForeground
        Get
            Return Me.ControlLocalTextBox.ZForeground
        End Get
        Set(value As Brush)
            Me.ControlLocalTextBox.ZForeground = value
        End Set
    End Property

    ''' <summary>
    ''' Setting it replaces the current selection. The insert-date command uses this to put text at
    ''' the caret.
    ''' </summary>
    Property ZSelectedText As String Implements IMyTextBox.ZSelectedText
        Get
            Return Me.ControlLocalTextBox.ZSelectedText
        End Get
        Set(value As String)
            Me.ControlLocalTextBox.ZSelectedText = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns 0 when the inner box is absent, but the setter forwards with no check.
    ''' </summary>
    Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Get
            If Me.ControlLocalTextBox Is Nothing Then
                Return 0
            End If
            Return Me.ControlLocalTextBox.ZSelectionStart
        End Get
        Set(value As Integer)
            Me.ControlLocalTextBox.ZSelectionStart = value
        End Set
    End Property

    Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Get
            If Me.ControlLocalTextBox Is Nothing Then
                Return 0
            End If
            Return Me.ControlLocalTextBox.ZSelectionLength
        End Get
        Set(value As Integer)
            Me.ControlLocalTextBox.ZSelectionLength = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reports NoWrap when the inner box is absent. The two wrapping commands write
    ''' through the inner box directly.
    ''' </summary>
    Property ZTextWrapping As TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            If Me.ControlLocalTextBox Is Nothing Then
                Return TextWrapping.NoWrap
            End If
            Return Me.ControlLocalTextBox.ZTextWrapping
        End Get
        Set(value As TextWrapping)
            Me.ControlLocalTextBox.ZTextWrapping = value
        End Set
    End Property

    Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
        If Me.ControlLocalTextBox Is Nothing Then
            Return
        End If
        Me.ControlLocalTextBox.ZScrollToEnd()
    End Sub


    Sub ZClear() Implements IMyTextBox.ZClear
        If Me.ControlLocalTextBox Is Nothing Then
            Return
        End If
        Me.ControlLocalTextBox.ZClear()
    End Sub

    Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
        Me.ControlLocalTextBox.ZCopyAll()
    End Sub

    Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
        If Me.ControlLocalTextBox Is Nothing Then
            Return
        End If
        Me.ControlLocalTextBox.ZSelectAll()
    End Sub

#Region " XAML permite gestionar los eventos "

#Region " Interface funciones y eventos de la vista "

#Region " comandos Menu ARCHIVO permite gestionar el fichero "

    ''' <summary>
    ''' New only empties the text. It asks no question and keeps font and colors.
    ''' </summary>
    Private Sub FileNewCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZClear()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Always enabled, even when the box is already empty.
    ''' </summary>
    Private Sub FileNewCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Runs only if the user accepts the open dialog. The loader reads the chosen file, and its
    ''' text replaces the whole content. Any failure in the dialog or the read is shown in an error
    ''' message box and the text stays as it was.
    ''' </summary>
    Private Sub FileOpenCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            Using zDialogoOpenPlus As New Dll_Infraestructura2024.Util.NomFic.NombreDeFicheroOpenFileDialog2021
                If zDialogoOpenPlus.ShowDialog = True Then
                    Using zLoadFile As New FileLoadTxtGalvarel2024
                        zLoadFile.ValorEntradaNombreFicheroFI = zDialogoOpenPlus.NombreFicheroFileInfo
                        zLoadFile.ExecuteTrabajo()
                        Me.ControlLocalTextBox.ZText = zLoadFile.ValorSalidaTextoLeidoDelFichero
                    End Using
                End If
            End Using
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        End Try
        e.Handled = True
    End Sub

    Private Sub FileOpenCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Writes the whole current text to the file picked in the save dialog. Cancelling does
    ''' nothing, and errors are reported in a message box.
    ''' </summary>
    Private Sub FileSaveCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            Using zDialogoSave As New Dll_Infraestructura2024.Util.NomFic.NombreDeFicheroSaveFileDialog2021
                If zDialogoSave.ShowDialog = True Then
                    Using zSaveFile As New FileSaveTxtGalvarel2024
                        zSaveFile.ValorEntradaNombreFicheroFI = zDialogoSave.NombreFicheroFileInfo
                        zSaveFile.ValorEntradaTextoQueSeGraba = Me.ControlLocalTextBox.ZText
                        zSaveFile.ExecuteTrabajo()
                    End Using
                End If
            End Using
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        End Try
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Save, print, e-mail, copy-all and select-all are all enabled only while HayTexto finds at
    ''' least one character.
    ''' </summary>
    Private Sub FileSaveCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayTexto()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The text is handed to the print helper as plain text, and that helper shows the print
    ''' dialog. It has no try block, unlike open and save.
    ''' </summary>
    Private Sub FilePrintCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using zPrint As Wpf_ImpresionFlowDocument = Wpf_ImpresionFlowDocument.CreateNew()
            zPrint.TextoParaImprimir = Me.ControlLocalTextBox.ZText
            zPrint.PrintDialog()
        End Using
        e.Handled = True
    End Sub

    Private Sub FilePrintCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayTexto()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The whole current text becomes the message body handed to the mail helper.
    ''' </summary>
    Private Sub FileEnviarEmailCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using zSendCorreo As Dll_Infraestructura2024.Util.Lanzar.WpfSendCorreo = Dll_Infraestructura2024.Util.Lanzar.WpfSendCorreo.CreateNew
            zSendCorreo.TextoQueSeEnviaPorCorreo = Me.ControlLocalTextBox.ZText
            zSendCorreo.SendMensajeCorreoEToGestorCorreos()
        End Using
        e.Handled = True
    End Sub

    Private Sub FileEnviarEmailCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayTexto()
        e.Handled = True
    End Sub

#End Region

#Region "---- Menú EDICIÓN permite acceder a la ventana de las fuentes ----"

    Private Sub EdicionCutCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion03CortarExecute()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Cut and copy are enabled only while some text is selected.
    ''' </summary>
    Private Sub EdicionCutCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayTextoSeleccionado()
        e.Handled = True
    End Sub

    Private Sub EdicionCopyCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion04CopiarExecute()
        e.Handled = True
    End Sub

    Private Sub EdicionCopyCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayTextoSeleccionado()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Selects everything first and then copies all, so the selection stays on the full text
    ''' afterwards.
    ''' </summary>
    Private Sub MenuEdicionCopyAllCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion14SeleccionarTodoExecute()
        Me.ControlLocalTextBox.ZMenuEdicion05CopiarTodoExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCopyAllCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayTexto()
        e.Handled = True
    End Sub

    Private Sub EdicionPasteCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion06PegarExecute()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Paste is always enabled, whatever the clipboard holds.
    ''' </summary>
    Private Sub EdicionPasteCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub EdicionSelectAllCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion14SeleccionarTodoExecute()
        e.Handled = True
    End Sub

    Private Sub EdicionSelectAllCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayTexto()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The dialog starts from the inner box's current family, size, style and weight. The values
    ''' are applied only when it returns True, and FontStretch is never touched. An accepted change
    ''' is saved at once, so it is kept even if Unloaded never runs.
    ''' </summary>
    Private Sub EdicionFontDialogCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim zDialogFuentes As New Dll_Infraestructura2024.Util.WindowFuentesDialog
        zDialogFuentes.ZFontFamily = Me.ControlLocalTextBox.FontFamily
        zDialogFuentes.ZFontSize = Me.ControlLocalTextBox.FontSize
        zDialogFuentes.ZFontStyle = Me.ControlLocalTextBox.FontStyle
        zDialogFuentes.ZFontWeight = Me.ControlLocalTextBox.FontWeight
        If zDialogFuentes.ShowDialog = True Then
            'reasocia fuente
            Me.ControlLocalTextBox.FontFamily = zDialogFuentes.ZFontFamily
            Me.ControlLocalTextBox.FontSize = zDialogFuentes.ZFontSize
            Me.ControlLocalTextBox.FontStyle = zDialogFuentes.ZFontStyle
            Me.ControlLocalTextBox.FontWeight = zDialogFuentes.ZFontWeight
            Serializa()
        End If
        ' Close runs on both paths, accepted or cancelled.
        zDialogFuentes.Close()
        e.Handled = True
    End Sub

    Private Sub EdicionFontDialogCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

#End Region

    ''' <summary>
    ''' Starts the dialog from the current background and foreground. Colors change only if the
    ''' dialog returns True.
    ''' </summary>
    Private Sub EdicionColorDialogCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim zDialogColorTexto As New WindowColorTextoDialog
        zDialogColorTexto.ZTextoBackground = Me.ControlLocalTextBox.ZBackground
        zDialogColorTexto.ZTextoForeground = Me.ControlLocalTextBox.Foreground

        If zDialogColorTexto.ShowDialog = True Then
            Me.ZBackground = zDialogColorTexto.ZTextoBackground
            ' The foreground is set on this user control and on the inner box. Serializa saves the
            ' inner box's Foreground.
            Me.Foreground = zDialogColorTexto.ZTextoForeground

            Me.ZForeground = zDialogColorTexto.ZTextoForeground
            Serializa()
        End If
        zDialogColorTexto.Close()
        e.Handled = True
    End Sub

    Private Sub EdicionColorDialogCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Builds the current local time, with the year padded to four digits and month, day, hour and
    ''' minute to two, as year/month/day hour:minute with a space on each side. Month 3 and minute 5
    ''' appear as 03 and 05.
    ''' </summary>
    Private Sub EdicionInsertarFechaCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim zTextoDataToInsert As String
        Dim ahora As DateTime = System.DateTime.Now
        zTextoDataToInsert = $" {ahora.Year,4:0000}/{ahora.Month,2:00}/{ahora.Day,2:00} {ahora.Hour,2:00}:{ahora.Minute,2:00} "
        ' Assigning to the selected text replaces any selection, or inserts at the caret when
        ' nothing is selected.
        Me.ControlLocalTextBox.ZSelectedText = zTextoDataToInsert
        e.Handled = True
    End Sub

    Private Sub EdicionInsertarFechaCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Toolbar path: it flips the menu item's check itself and then sets the wrapping from the new
    ''' state, so menu and box stay in step.
    ''' </summary>
    Private Sub BotonAjusteDeLineaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.MenuAjusteDeLinea.IsChecked = Not Me.MenuAjusteDeLinea.IsChecked
        If Me.MenuAjusteDeLinea.IsChecked Then
            Me.ControlLocalTextBox.ZTextWrapping = TextWrapping.Wrap
        Else
            Me.ControlLocalTextBox.ZTextWrapping = TextWrapping.NoWrap
        End If
        e.Handled = True
    End Sub

    Private Sub BotonAjusteDeLineaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Menu path: it does not flip the check. It only maps the item's current IsChecked to Wrap or
    ''' NoWrap, and it is the one Executed handler here that leaves e.Handled alone.
    ''' </summary>
    Private Sub BotonMenuItemAjusteDeLineaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        If Me.MenuAjusteDeLinea.IsChecked = True Then
            Me.ControlLocalTextBox.ZTextWrapping = TextWrapping.Wrap
        Else
            Me.ControlLocalTextBox.ZTextWrapping = TextWrapping.NoWrap
        End If
    End Sub

    Private Sub BotonMenuItemAjusteDeLineaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

#Region " Spell checking "
    ''' <summary>
    ''' Toolbar path: it flips both the menu check and the spell-check flag. Each flips on its own,
    ''' so they match only if they matched before.
    ''' </summary>
    Private Sub BotonCorrectorOrtograficoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.MenuItemSpellChecker.IsChecked = Not Me.MenuItemSpellChecker.IsChecked
        Me.ZSpellCheck = Not Me.ZSpellCheck
        e.Handled = True
    End Sub

    Private Sub BotonCorrectorOrtograficoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Menu path: it flips only the spell-check flag and leaves the menu item's check as it is.
    ''' </summary>
    Private Sub BotonMenuItemCorrectorOrtograficoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ZSpellCheck = Not Me.ZSpellCheck
        e.Handled = True
    End Sub

    Private Sub BotonMenuItemCorrectorOrtograficoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

#End Region

    Private Sub AyudaHelpCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        MostrarMensajeAyuda()
        e.Handled = True
    End Sub

    Private Sub AyudaHelpCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

#End Region

    ''' <summary>
    ''' True only when the inner box exists and its text has at least one character.
    ''' </summary>
    Private Function HayTexto() As Boolean
        If Me.ControlLocalTextBox Is Nothing Then
            Return False
        End If
        Dim result As Boolean = False
        If Me.ControlLocalTextBox.ZText.Length > 0 Then
            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' True only when the inner box exists and the current selection is not empty.
    ''' </summary>
    Private Function HayTextoSeleccionado() As Boolean
        If Me.ControlLocalTextBox Is Nothing Then
            Return False
        End If
        Dim result As Boolean = False
        If Me.ControlLocalTextBox.ZSelectedText.Length > 0 Then
            result = True
        End If
        Return result
    End Function

    Private Sub MostrarMensajeAyuda()
        System.Windows.MessageBox.Show("Este control se comporta como un [Block de notas] simplificado", "Ayuda", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)
    End Sub

#End Region

#Region " funciones del interfaces que proporciona el control "


    ''' <summary>
    ''' Permite arrastar a este control un fichero
    ''' </summary>
    ''' <param name="sender">objeto que envia el evento</param>
    ''' <param name="args">Propiedades del evento</param>
    Private Sub EventoPreviewDragOver(sender As Object, args As DragEventArgs)
        ' Marks drag-over as handled, which stops the event from reaching ordinary handlers
        ' further along the route.
        args.Handled = True
    End Sub

    ''' <summary>
    ''' Permite arrastar a este control un fichero
    ''' </summary>
    ''' <param name="sender">objeto que envia el evento</param>
    ''' <param name="args">Propiedades del evento</param>
    Private Sub EventoPreviewDragEnter(sender As Object, args As DragEventArgs)
        ' Shows the copy cursor only when the drag carries a single file path or some text.
        ' Anything else is refused.
        If String.IsNullOrWhiteSpace(GetFicheroArrastrado(args)) Then
            args.Effects = DragDropEffects.None
        Else
            args.Effects = DragDropEffects.Copy
        End If
        args.Handled = True
    End Sub

    ''' <summary>
    ''' Permite arrastar a este control un fichero
    ''' </summary>
    ''' <param name="sender">objeto que envia el evento</param>
    ''' <param name="args">Propiedades del evento</param>
    Private Sub EventoPreviewDrop(sender As Object, args As DragEventArgs)
        ' A dropped file's path, not its content, replaces the whole text. Dropped plain text also
        ' replaces everything.
        Dim zRutaYNombreArchivoArrastrado As String = GetFicheroArrastrado(args)
        If String.IsNullOrWhiteSpace(zRutaYNombreArchivoArrastrado) Then
            args.Effects = DragDropEffects.None
        Else
            Me.ControlLocalTextBox.ZText = zRutaYNombreArchivoArrastrado
        End If
        args.Handled = True
    End Sub

    ''' <summary>
    ''' A file list counts only when it holds exactly one path, so dropping two files gives the
    ''' empty string unless the drag also carries text. Text is the fallback whenever no single file
    ''' was found, and an empty result means nothing usable was dropped.
    ''' </summary>
    Private Function GetFicheroArrastrado(args As DragEventArgs) As String
        Dim zRutaYNombreArchivoArrastrado As String = String.Empty
        If args.Data.GetDataPresent(DataFormats.FileDrop, True) Then
            Dim zFileArray As String() = TryCast(args.Data.GetData(DataFormats.FileDrop, True), String())
            If zFileArray.Length = 1 Then
                zRutaYNombreArchivoArrastrado = zFileArray(0)
            End If
        End If
        If String.IsNullOrWhiteSpace(zRutaYNombreArchivoArrastrado) Then
            If args.Data.GetDataPresent(DataFormats.Text, True) Then
                zRutaYNombreArchivoArrastrado = TryCast(args.Data.GetData(DataFormats.Text, True), String)
            End If
        End If
        Return zRutaYNombreArchivoArrastrado
    End Function

#End Region

End Class
