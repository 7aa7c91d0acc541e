' A WPF user control that wraps an inner text box holding a file path and adds an open-file dialog
' command, a clear command and an error button. It implements IMyTextBox by forwarding each
' property and method to ControlLocalTextBox. The inner text box's TextChanged and ZValueChanged
' are marked handled and raised again as this control's own bubbling routed events. The open
' command raises ZBotonShowDialogPulsadoStarting, shows the dialog seeded from the current text or
' the last chosen name, writes back the chosen path, and then raises
' ZBotonShowDialogPulsadoCompleted. Error state lives in DescripcionDelError and is changed
' through ZSetError and ZResetError, while ZValidate checks the text with a file-name validation
' rule.
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports Dll_Infraestructura2024.Util.NomFic.ValidationRule
Imports Wpf_Dll_Infraestructura2024

Partial Public Class Uc_Wpf_OpenFileDialog2024
    Implements IMyTextBox


    ''' <summary>
    ''' Holds the last path chosen in the dialog and seeds the dialog's FileName. It is cleared at
    ''' the start of each open and by the delete command.
    ''' </summary>
    Private UltimoNombreFicheroSeleccionado As String = String.Empty

    Public Sub New()

        InitializeComponent()

        ' The button is set Hidden here, but ZResetError below sets it Collapsed, so Collapsed is
        ' the state after construction.
        ButtonError.Visibility = Windows.Visibility.Hidden
        ' This must run after InitializeComponent, because ZSpellCheck writes straight to the
        ' inner text box.
        ZSpellCheck = False

        ZResetError()

    End Sub

    Private Sub TextBoxEntraDirectorio_TextChanged(sender As Object, e As TextChangedEventArgs) Handles ControlLocalTextBox.TextChanged

        ' The inner event is marked handled so it stops bubbling, and listeners above see only
        ' ZTextChanged coming from this control.
        OnZTextChanged()
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Registered once per type as a bubbling event. The name string is the one handlers see in
    ''' routed-event metadata.
    ''' </summary>
    Private Shared ReadOnly ZTextChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZTextChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2024))

    ''' <summary>
    ''' The RaiseEvent block is empty, so a VB RaiseEvent statement does nothing. The event fires
    ''' only through OnZTextChanged, which calls UIElement.RaiseEvent.
    ''' </summary>
    Public Shadows Custom Event ZTextChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZTextChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZTextChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZTextChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZTextChangedEventArgs))
    End Sub

    ''' <summary>
    ''' Raised only by the delete command, after the text and the remembered file name have been
    ''' cleared.
    ''' </summary>
    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2024))

    Public Custom Event ZBotonBorrarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonBorrarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonBorrarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZBotonBorrarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs))
    End Sub

    ''' <summary>
    ''' Raised before the dialog is created, so handlers run while the text still holds its old
    ''' value.
    ''' </summary>
    Private Shared ReadOnly ZBotonShowDialogPulsadoStartingEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonShowDialogPulsadoStarting", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2024))

    Public Custom Event ZBotonShowDialogPulsadoStarting As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonShowDialogPulsadoStartingEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonShowDialogPulsadoStartingEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZBotonShowDialogPulsadoStarting()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonShowDialogPulsadoStartingEventArgs))
    End Sub

    ''' <summary>
    ''' Raised after the dialog closes, whether the user confirmed or cancelled.
    ''' </summary>
    Private Shared ReadOnly ZBotonShowDialogPulsadoCompletedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonShowDialogPulsadoCompleted", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2024))

    Public Custom Event ZBotonShowDialogPulsadoCompleted As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonShowDialogPulsadoCompletedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonShowDialogPulsadoCompletedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event


    Protected Sub OnZBotonShowDialogPulsadoCompleted()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonShowDialogPulsadoCompletedEventArgs))
    End Sub

    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2024))

    Public Shadows Custom Event ZValueChanged As RoutedEventHandler Implements IMyTextBox.ZValueChanged
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub


    ''' <summary>
    ''' The inner value-change event is stopped here and raised again from this control, so its
    ''' source becomes the outer control.
    ''' </summary>
    Private Sub ControlLocalTextBox_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged

        e.Handled = True
        OnValueChanged()

    End Sub

    ''' <summary>
    ''' Forwards straight to the inner text box.
    ''' </summary>
    Public Property ZSpellCheck As Boolean Implements IMyTextBox.ZSpellCheck
        Get
            ZSpellCheck = ControlLocalTextBox.ZSpellCheck
        End Get

        Set(value As Boolean)
            ControlLocalTextBox.ZSpellCheck = value
        End Set

    End Property

    Public Property ZText As String Implements IMyTextBox.ZText
        Get
            ' Returns an empty string when there is no inner text box. The setter ignores the
            ' value in that case.
            If ControlLocalTextBox Is Nothing Then
                ZText = String.Empty
            Else
                ZText = ControlLocalTextBox.Text
            End If
        End Get

        Set(value As String)
            If ControlLocalTextBox IsNot Nothing Then
                ControlLocalTextBox.Text = value
            End If
        End Set


    End Property

    Public Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly

        Get
            ' Reports False when there is no inner text box, and the setter then does nothing.
            If ControlLocalTextBox Is Nothing Then
                ZIsReadOnly = False
            Else
                ZIsReadOnly = ControlLocalTextBox.IsReadOnly
            End If

        End Get

        Set(value As Boolean)
            If ControlLocalTextBox IsNot Nothing Then
                ControlLocalTextBox.IsReadOnly = value
            End If
        End Set

    End Property


    Public Property ZBackground As System.Windows.Media.Brush Implements IMyTextBox.ZBackground
        Get
            ' Uses the inner box's plain WPF Background, while ZForeground goes through the inner
            ' control's own ZForeground.
            ZBackground = ControlLocalTextBox.Background
        End Get
        Set(value As System.Windows.Media.Brush)
            ControlLocalTextBox.Background = value
        End Set
    End Property

    Public Property ZForeground As System.Windows.Media.Brush Implements IMyTextBox.ZForeground
        Get
            ZForeground = ControlLocalTextBox.ZForeground
        End Get

        Set(value As System.Windows.Media.Brush)

            ControlLocalTextBox.ZForeground = value
        End Set

    End Property

    Public Property ZSelectedText As String Implements IMyTextBox.ZSelectedText

        Get
            ZSelectedText = ControlLocalTextBox.SelectedText
        End Get

        Set(value As String)
            ' Assigning SelectedText replaces the current selection in the inner text box with the
            ' given string.
            ControlLocalTextBox.SelectedText = value
        End Set


    End Property

    Public Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Get
            ' Reads 0 when there is no inner text box. The setter has no such check.
            If ControlLocalTextBox Is Nothing Then
                ZSelectionStart = 0
            Else
                ZSelectionStart = ControlLocalTextBox.SelectionStart
            End If
        End Get

        Set(value As Integer)
            ControlLocalTextBox.SelectionStart = value
        End Set

    End Property

    Public Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Get
            ' Reads 0 without an inner text box, in the same way as ZSelectionStart.
            If ControlLocalTextBox Is Nothing Then
                ZSelectionLength = 0
            Else
                ZSelectionLength = ControlLocalTextBox.SelectionLength
            End If
        End Get
        Set(value As Integer)
            ControlLocalTextBox.SelectionLength = value
        End Set

    End Property


    Public Property ZTextWrapping As TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            If ControlLocalTextBox Is Nothing Then
                ' Falls back to Wrap when there is no inner text box.
                ZTextWrapping = TextWrapping.Wrap
            Else
                ZTextWrapping = ControlLocalTextBox.ZTextWrapping
            End If
        End Get
        Set(value As TextWrapping)
            ControlLocalTextBox.ZTextWrapping = value
        End Set

    End Property


    Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
        If ControlLocalTextBox IsNot Nothing Then
            ControlLocalTextBox.ScrollToEnd()
        End If
    End Sub


    Public Sub ZClear() Implements IMyTextBox.ZClear
        If ControlLocalTextBox IsNot Nothing Then
            ControlLocalTextBox.Clear()
        End If
    End Sub

    Public Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
        ControlLocalTextBox.ZCopyAll()
    End Sub


    Public Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
        If ControlLocalTextBox IsNot Nothing Then
            ControlLocalTextBox.ZSelectAll()
        End If
    End Sub
    ''' <summary>
    ''' Enables a command whenever the inner text box exists. Setting Handled stops the CanExecute
    ''' query from routing further.
    ''' </summary>
    Private Sub OpcionMenuSiempreSeEjecutaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Enables a command only when the text length is above 0. A text of two spaces has length 2,
    ''' so it enables the command, even though ZIsEmpty reports True for it.
    ''' </summary>
    Private Sub OpcionMenuDebeHaberAlgunTextoEnElTextBox_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        If ControlLocalTextBox Is Nothing _
            Then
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


    ''' <summary>
    ''' Runs in this order: the Starting event, the dialog, the text update on confirm, and then the
    ''' Completed event.
    ''' </summary>
    Private Sub MenuFicheroOpenCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        OnZBotonShowDialogPulsadoStarting()

        ' The filter pattern *.* lists every file. FileName starts as the remembered name, which
        ' the text may replace below.
        Dim OpenFileDialog1 As New Microsoft.Win32.OpenFileDialog With {
            .FileName = UltimoNombreFicheroSeleccionado,
            .Filter = "Todos los ficheros (.*)|*.*"
        }

        ' If the text is blank and the dialog is cancelled, the memory stays empty. The next open
        ' then starts with no file name.
        UltimoNombreFicheroSeleccionado = String.Empty

        ' A non-blank text overrides the remembered name, both in the dialog and in the memory.
        If String.IsNullOrWhiteSpace(ControlLocalTextBox.ZText) = False Then
            OpenFileDialog1.FileName = ControlLocalTextBox.ZText
            UltimoNombreFicheroSeleccionado = ControlLocalTextBox.ZText
        End If

        ' ShowDialog returns a nullable Boolean. Only True, which means the user confirmed, enters
        ' this block, while False or Nothing skip it.
        If (OpenFileDialog1.ShowDialog()) Then

            ControlLocalTextBox.ZText = OpenFileDialog1.FileName

            UltimoNombreFicheroSeleccionado = OpenFileDialog1.FileName

        End If

        OnZBotonShowDialogPulsadoCompleted()

        e.Handled = True

    End Sub

    ''' <summary>
    ''' Clears both the visible text and the remembered name, so the next open dialog starts empty.
    ''' It then notifies listeners.
    ''' </summary>
    Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ControlLocalTextBox.Clear()
        UltimoNombreFicheroSeleccionado = String.Empty

        OnZBotonBorrarPulsado()

        e.Handled = True

    End Sub


    ''' <summary>
    ''' Treats text made only of whitespace as empty.
    ''' </summary>
    Public Function ZIsEmpty() As Boolean

        Return String.IsNullOrWhiteSpace(ZText)

    End Function


#Region "Error"

    ''' <summary>
    ''' Shows DescripcionDelError in a modal box. The tooltip text is only what appears on hover.
    ''' </summary>
    Private Sub ButtonError_Click(sender As Object, e As RoutedEventArgs)

        Dim caption As String = "ERROR"
        MessageBox.Show(DescripcionDelError, caption, MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        e.Handled = True


    End Sub

    Private Property DescripcionDelError As String

    ''' <summary>
    ''' True only when the stored description is non-blank. Calling ZSetError with a blank message
    ''' shows the button, but this property still reads False.
    ''' </summary>
    Public ReadOnly Property ZHayErrores As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(DescripcionDelError)
        End Get
    End Property


    ''' <summary>
    ''' Stores the message, copies it to the button tooltip and makes the button visible. It does
    ''' not check the text or call ZValidate.
    ''' </summary>
    Public Sub ZSetError(mensaje As String)

        DescripcionDelError = mensaje

        ButtonError.ToolTip = mensaje
        ButtonError.Visibility = Windows.Visibility.Visible

    End Sub


    ''' <summary>
    ''' Clears the description, puts back the default tooltip and collapses the button so it takes
    ''' up no layout space.
    ''' </summary>
    Public Sub ZResetError()

        DescripcionDelError = String.Empty
        ButtonError.ToolTip = "[Error] El nombre de fichero tiene algún error [Normalmente esta vacío]"
        ButtonError.Visibility = Windows.Visibility.Collapsed

    End Sub


#End Region

    ''' <summary>
    ''' Returns a failed result when there is no inner text box. Otherwise it runs the file-name
    ''' rule on the text using the current culture. It does not change the error button, so callers
    ''' pass a failed message to ZSetError themselves.
    ''' </summary>
    Public Function ZValidate() As ValidationResult

        If ControlLocalTextBox Is Nothing Then
            Return New ValidationResult(False, "El control (ControlLocalTextBox) tiene un valor NULL")
        End If

        Dim Rslt As ValidationResult

        ' The Using block disposes the rule instance right after the single validation.
        Using CuVa As New StringConvertToFileInfoValidationRule
            Rslt = CuVa.Validate(ControlLocalTextBox.ZText, Globalization.CultureInfo.CurrentCulture)
        End Using

        Return Rslt

    End Function

    ''' <summary>
    ''' Runs ZValidate again on each read, so the value follows the current text and ignores any
    ''' error set through ZSetError.
    ''' </summary>
    Public ReadOnly Property ZIsValid As Boolean

        Get
            Return ZValidate.IsValid
        End Get

    End Property

End Class
