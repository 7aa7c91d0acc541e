' Wraps an inner single-line text box, ControlLocalTextBox, in a user control that exposes it
' through IMyTextBox, with an optional title and a bindable background. Text flows both ways.
' Setting the ZText dependency property copies the value into the inner box, and edits in the
' inner box copy its Text back into ZText and raise this control's bubbling ZValueChanged routed
' event. Inner events are marked handled once re-raised, so ancestors see the change as coming
' from this control. Most Z members forward straight to the inner box, and several return a fixed
' fallback while it does not exist yet.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls
Imports System.Windows.Input

Partial Public Class Uc_Wpf_TxtBoxUnaLinea2020 : Inherits System.Windows.Controls.UserControl : Implements IMyTextBox

    ''' <summary>
    ''' Handlers are kept in WPF's routed-event store rather than a delegate field, so the empty
    ''' RaiseEvent block does nothing and the event fires only through OnValueChanged.
    ''' </summary>
    Public Shadows Custom Event ZValueChanged As RoutedEventHandler Implements IMyTextBox.ZValueChanged
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(Uc_Wpf_TxtBoxUnaLinea2020.ZValueChangedEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(Uc_Wpf_TxtBoxUnaLinea2020.ZValueChangedEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' With Bubble routing, the event travels up through each ancestor after this control raises
    ''' it, until one of them marks it handled.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent =
                EventManager.RegisterRoutedEvent(
                           "ZValueChanged",
                           RoutingStrategy.Bubble,
                           GetType(RoutedEventHandler),
                           GetType(Uc_Wpf_TxtBoxUnaLinea2020))
    ''' <summary>
    ''' The default is String.Empty, and each change of value, whether from code, a binding or the
    ''' inner box, runs OnZTextPropertyChanged.
    ''' </summary>
    Public Shared ReadOnly ZTextProperty As DependencyProperty = DependencyProperty.Register(
                             "ZText",
                             GetType(System.String),
                             GetType(Uc_Wpf_TxtBoxUnaLinea2020),
                             New PropertyMetadata(String.Empty, New PropertyChangedCallback(AddressOf OnZTextPropertyChanged)))

    ''' <summary>
    ''' --------------------------------------------------------------------------------
    ''' ESTE CUSTOM EVENT SE EJECUTA SOLO SI HAY UN PADRE QUE CAPTURE EL EVENTO
    ''' COMO EN BUBBLING
    ''' --------------------------------------------------------------------------------
    ''' </summary>
    Protected Sub OnValueChanged()
        MyBase.RaiseEvent(New RoutedEventArgs(Uc_Wpf_TxtBoxUnaLinea2020.ZValueChangedEventArgs))
    End Sub

    Public Shadows Property ZText As String Implements IMyTextBox.ZText
        Get
            ' Convert.ToString turns a Nothing value into an empty string, so this getter never
            ' returns Nothing.
            Return Convert.ToString(GetValue(ZTextProperty))
        End Get
        Set(value As String)
            Me.SetValue(ZTextProperty, value)
        End Set
    End Property

    Private Shared Sub OnZTextPropertyChanged(ByVal target As DependencyObject, e As DependencyPropertyChangedEventArgs)

        Dim aux As Uc_Wpf_TxtBoxUnaLinea2020 = TryCast(target, Uc_Wpf_TxtBoxUnaLinea2020)
        ' The copy is skipped when the new value is Nothing, when the target is another type, or
        ' before the inner box exists; in those cases the inner text stays as it was.
        If e.NewValue IsNot Nothing AndAlso aux IsNot Nothing AndAlso aux.ControlLocalTextBox IsNot Nothing Then
            aux.ControlLocalTextBox.Text = e.NewValue.ToString()

        End If
        Return
    End Sub

    ''' <summary>
    ''' ZText is updated before re-raising, so handlers of this control's event read the current
    ''' text; Handled stops the inner event from bubbling further.
    ''' </summary>
    Private Sub TextBoxNombreDirectorioCopia_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged
        ' -----------------------------------------------------------------------------------
        ' creamos lo que llamo event a traves del netering
        ' -----------------------------------------------------------------------------------
        ZText = ControlLocalTextBox.Text
        OnValueChanged()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Re-raises the inner box's change as this control's own ZValueChanged without touching ZText.
    ''' </summary>
    Private Sub ControlLocalTextBox_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged
        OnValueChanged()
        e.Handled = True
    End Sub

    Private Sub ControlLocalTextBox_TextChanged(sender As Object, e As TextChangedEventArgs) Handles ControlLocalTextBox.TextChanged
        ' Each edit updates ZText, whose callback writes the same string back to the inner box,
        ' and then raises ZValueChanged; Handled keeps TextChanged from bubbling past this
        ' control.
        ZText = ControlLocalTextBox.Text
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

    Public Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
        Get
            ' Returns False while the inner box does not exist, and the setter then ignores the
            ' value, so the setting is not remembered for later.
            If ControlLocalTextBox Is Nothing Then
                Return False
            Else
                Return ControlLocalTextBox.ZIsReadOnly
            End If
        End Get
        Set(value As Boolean)
            If ControlLocalTextBox IsNot Nothing Then
                ControlLocalTextBox.ZIsReadOnly = value
            End If

        End Set
    End Property

    Public Property ZBackground As Brush Implements IMyTextBox.ZBackground
        Get
            Return ControlLocalTextBox.ZBackground
        End Get
        Set(value As Brush)
            ControlLocalTextBox.ZBackground = value
        End Set
    End Property

    Public Property ZForeground As Brush Implements IMyTextBox.ZForeground
        Get
            Return ControlLocalTextBox.ZForeground
        End Get
        Set(value As Brush)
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

    Public Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Get
            ' Reads 0 while the inner box does not exist.
            If ControlLocalTextBox Is Nothing Then
                Return 0
            Else
                Return ControlLocalTextBox.ZSelectionStart
            End If

        End Get
        Set(value As Integer)
            ControlLocalTextBox.ZSelectionStart = value
        End Set
    End Property

    Public Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Get
            If ControlLocalTextBox Is Nothing Then
                Return 0
            Else
                Return ControlLocalTextBox.ZSelectionLength
            End If
        End Get
        Set(value As Integer)
            ControlLocalTextBox.ZSelectionLength = value
        End Set
    End Property

    Public Property ZTextWrapping As TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            ' Reports NoWrap while the inner box does not exist.
            If ControlLocalTextBox Is Nothing Then
                Return TextWrapping.NoWrap
            Else
                Return ControlLocalTextBox.ZTextWrapping
            End If
        End Get
        Set(value As TextWrapping)
            ControlLocalTextBox.ZTextWrapping = value
        End Set
    End Property

    Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
        If ControlLocalTextBox IsNot Nothing Then
            ControlLocalTextBox.ZScrollToEnd()
        End If


    End Sub

    Public Sub ZClear() Implements IMyTextBox.ZClear
        If ControlLocalTextBox IsNot Nothing Then
            ControlLocalTextBox.ZClear()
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
    ''' Título que se muestra encima de la caja de texto; sin título no se muestra.
    ''' </summary>
    Public Property ZTitulo As String
        Get
            Return Me.TextBlockTitulo.Text
        End Get
        Set(value As String)
            Me.TextBlockTitulo.Text = value
            ' Empty or Nothing collapses the title so it takes no layout space: "" gives Collapsed
            ' and "Nombre" gives Visible.
            Me.TextBlockTitulo.Visibility = If(String.IsNullOrEmpty(value), Visibility.Collapsed, Visibility.Visible)
        End Set
    End Property

    ''' <summary>
    ''' Color de fondo de la caja de texto, el de ZBackground (DependencyProperty para poder usar DynamicResource).
    ''' </summary>
    Public Property ZColorFondo As Brush
        Get
            Return CType(GetValue(ZColorFondoProperty), Brush)
        End Get
        Set(value As Brush)
            SetValue(ZColorFondoProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The callback forwards each new brush to ZBackground and so to the inner box, which lets a
    ''' DynamicResource change reach it; the getter returns the stored dependency value, which can
    ''' differ if ZBackground is set directly.
    ''' </summary>
    Public Shared ReadOnly ZColorFondoProperty As DependencyProperty =
        DependencyProperty.Register("ZColorFondo", GetType(Brush), GetType(Uc_Wpf_TxtBoxUnaLinea2020),
        New PropertyMetadata(Nothing, Sub(target, e) DirectCast(target, Uc_Wpf_TxtBoxUnaLinea2020).ZBackground = CType(e.NewValue, Brush)))

    Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZMenuEdicion07EliminarExecute()
        Return
    End Sub

    Private Sub MenuEdicionDeleteCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Delete is enabled only while the inner box exists and holds text: "" gives False and "a"
        ' gives True.
        If ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
            Return
        End If
        If ControlLocalTextBox.Text.Length > 0 Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If

        Return
    End Sub
End Class
