' Implements an integer spin control: a text box, textBoxNumero, shows the ZValue dependency
' property, and typing, the mouse wheel or the move commands change that value. Typed text goes
' through ZText, which accepts it only if Validate finds a whole number between ZMinimum and
' ZMaximum, and ZValue's callback then writes the number back into the text box. Setting ZValue
' through its CLR property raises the bubbling ZValueChanged, and one-step changes also raise
' ZIncreaseClicked or ZDecreaseClicked. Only IsValid() without arguments paints the box and sets
' the tooltip; the other checks have no visible effect.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls
Imports System.Windows.Input

Partial Public Class UC_Wpf_UpDown2020
    Inherits System.Windows.Controls.UserControl


    ''' <summary>
    ''' --------------------------------------------------------------------------------
    ''' Definiendo los EVENTOS englobados en un Routed Event
    ''' El tipo EventHandler
    '''  
    ''' </summary>

    Public Shadows Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            ' Handlers live in the routed-event store, so the empty RaiseEvent block is never used
            ' and OnValueChanged raises the event instead.
            MyBase.AddHandler(UC_Wpf_UpDown2020.ZValueChangedEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(UC_Wpf_UpDown2020.ZValueChangedEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)


        End RaiseEvent
    End Event
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent =
                EventManager.RegisterRoutedEvent("ZValueChanged",
                                          RoutingStrategy.Bubble,
                                           GetType(RoutedEventHandler),
                                           GetType(UC_Wpf_UpDown2020)
                                           )

    ''' <summary>
    ''' --------------------------------------------------------------------------------
    ''' ESTE CUSTOM EVENT SE EJECUTA SOLO SI HAY UN PADRE QUE CAPTURE EL EVENTO
    ''' COMO EN BUBBLING
    ''' --------------------------------------------------------------------------------
    ''' </summary>
    Protected Sub OnValueChanged()
        MyBase.RaiseEvent(New RoutedEventArgs(UC_Wpf_UpDown2020.ZValueChangedEventArgs))
        Return
    End Sub

    ''' <summary>
    ''' Within this class, this event is raised only by SumarUnaUnidad after a successful step up.
    ''' </summary>
    Public Custom Event ZIncreaseClicked As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(UC_Wpf_UpDown2020.ZIncreaseClickedEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(UC_Wpf_UpDown2020.ZIncreaseClickedEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)


        End RaiseEvent
    End Event
    Private Shared ReadOnly ZIncreaseClickedEventArgs As RoutedEvent =
                EventManager.RegisterRoutedEvent("ZIncreaseClicked",
                                          RoutingStrategy.Bubble,
                                           GetType(RoutedEventHandler),
                                           GetType(UC_Wpf_UpDown2020)
                                           )

    Protected Sub OnIncreaseClicked()
        MyBase.RaiseEvent(New RoutedEventArgs(UC_Wpf_UpDown2020.ZIncreaseClickedEventArgs))
        Return
    End Sub

    ''' <summary>
    ''' Within this class, this event is raised only by RestarUnaUnidad after a successful step
    ''' down.
    ''' </summary>
    Public Custom Event ZDecreaseClicked As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(UC_Wpf_UpDown2020.ZDecreaseClickedEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(UC_Wpf_UpDown2020.ZDecreaseClickedEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)


        End RaiseEvent
    End Event
    Private Shared ReadOnly ZDecreaseClickedEventArgs As RoutedEvent =
                EventManager.RegisterRoutedEvent("ZDecreaseClicked",
                                          RoutingStrategy.Bubble,
                                           GetType(RoutedEventHandler),
                                           GetType(UC_Wpf_UpDown2020)
                                           )

    Protected Sub OnDecreaseClicked()
        MyBase.RaiseEvent(New RoutedEventArgs(UC_Wpf_UpDown2020.ZDecreaseClickedEventArgs))

    End Sub
    ''' <summary>
    ''' InitializeComponent creates textBoxNumero, which the validation and wheel code read.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    Private Sub Value_TextChanged(sender As Object, e As TextChangedEventArgs)
        Dim mObjTextBox = TryCast(sender, TextBox)
        ' Routes typed text through ZText, so text that fails Validate leaves ZValue unchanged
        ' while the box keeps showing it: with limits 1 to 10, typing "12" changes nothing, while
        ' "7" sets ZValue to 7.
        Me.ZText = mObjTextBox.Text
        e.Handled = True
    End Sub


    Private Sub Value_MouseWheel(ByVal sender As Object, ByVal e As MouseWheelEventArgs) Handles Me.MouseWheel
        ' Acts only while the current text is valid and then marks the event handled; a positive
        ' Delta (wheel forward) steps down by one, a negative Delta steps up, and 0 changes
        ' nothing.
        If Me.IsValid(textBoxNumero.Text) Then
            If e.Delta > 0 Then
                RestarUnaUnidad()
            End If
            If e.Delta < 0 Then
                SumarUnaUnidad()
            End If
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The getter reports ZValue as text rather than the box contents, and returns empty until
    ''' textBoxNumero exists; the setter drops any string that Validate rejects.
    ''' </summary>
    Private Property ZText() As String
        Get
            If textBoxNumero Is Nothing Then
                Return String.Empty
            End If
            Return Me.ZValue.ToString()
        End Get
        Set(value As String)
            If Me.IsValid(value) Then
                ' This is the same string that Integer.TryParse already accepted in Validate, so
                ' it converts to the same number.
                Me.ZValue = Convert.ToInt32(value)
            End If

        End Set
    End Property


    Public Property ZValue() As Integer

        Get
            Return CInt(GetValue(ZValueProperty))
        End Get

        Set(ByVal value As Integer)
            ' The callback runs only when the value actually changes, but ZValueChanged is raised
            ' on every call through this setter; bindings or styles that set ZValueProperty
            ' directly skip this wrapper and raise nothing.
            SetValue(ZValueProperty, value)
            Me.OnValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' The default is 0 and there is no coercion, so code or a binding can still store a value
    ''' outside ZMinimum to ZMaximum.
    ''' </summary>
    Public Shared ReadOnly ZValueProperty As DependencyProperty =
        DependencyProperty.Register("ZValue", GetType(Integer),
            GetType(UC_Wpf_UpDown2020), New PropertyMetadata(0,
                 New PropertyChangedCallback(AddressOf OnSomeTextPropertyChanged)))
    Private Shared Sub OnSomeTextPropertyChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)

        Dim mUc_Wpf_UpDown2020 As UC_Wpf_UpDown2020 = TryCast(target, UC_Wpf_UpDown2020)
        Dim mstrValorNuevoPropiedadClr = e.NewValue.ToString

        ' Keeps the box in step with ZValue; for example, -5 is shown as "-5".
        mUc_Wpf_UpDown2020.textBoxNumero.Text = mstrValorNuevoPropiedadClr
    End Sub


    Public Property ZMinimum() As Integer
        Get
            Return CInt(GetValue(UC_Wpf_UpDown2020.ZMinimumProperty))
        End Get

        Set(ByVal value As Integer)
            SetValue(UC_Wpf_UpDown2020.ZMinimumProperty, value)
        End Set
    End Property

    Public Property ZMaximum() As Integer
        Get
            Return CInt(GetValue(UC_Wpf_UpDown2020.ZMaximumProperty))
        End Get
        Set(ByVal value As Integer)
            SetValue(UC_Wpf_UpDown2020.ZMaximumProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' With ZMinimum at Int32.MinValue and ZMaximum at Int32.MaxValue by default, the control is
    ''' unbounded; neither limit has a callback, so changing one does not re-check or clamp the
    ''' current ZValue.
    ''' </summary>
    Public Shared ReadOnly ZMinimumProperty As DependencyProperty =
        DependencyProperty.Register("ZMinimum",
            GetType(Integer), GetType(UC_Wpf_UpDown2020),
            New UIPropertyMetadata(Int32.MinValue))

    Public Shared ReadOnly ZMaximumProperty As DependencyProperty =
        DependencyProperty.Register("ZMaximum",
            GetType(Integer), GetType(UC_Wpf_UpDown2020),
            New UIPropertyMetadata(Int32.MaxValue))


    Private Sub SumarUnaUnidad()
        ' Because ZValue < ZMaximum is checked first, adding 1 cannot overflow even at the default
        ' maximum; with ZMaximum 10, 9 becomes 10 and raises ZValueChanged then ZIncreaseClicked,
        ' while 10 stays 10 with no event.
        If ZValue < ZMaximum Then
            ZValue += 1
            Me.OnIncreaseClicked()
        End If
    End Sub
    Private Sub RestarUnaUnidad()
        ' Mirrors SumarUnaUnidad: it steps down only while above ZMinimum and raises ZValueChanged
        ' before ZDecreaseClicked.
        If ZValue > ZMinimum Then
            ZValue -= 1
            Me.OnDecreaseClicked()

        End If
    End Sub


    Private Sub MoveUpCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.SumarUnaUnidad()
    End Sub

    Private Sub MoveUpCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Both commands depend only on the text being valid, so at a limit they stay enabled while
        ' Executed changes nothing.
        e.CanExecute = Me.IsValid(textBoxNumero.Text)
    End Sub

    Private Sub MoveDownCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.RestarUnaUnidad()
    End Sub

    Private Sub MoveDownCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.IsValid(textBoxNumero.Text)
    End Sub


    Friend Function Validate() As ValidationResult
        Return Validate(Me.textBoxNumero.Text)
    End Function

    ''' <summary>
    ''' Checks run in a fixed order and the first failure is returned: blank, not an Int32, above
    ''' ZMaximum, below ZMinimum. With limits 1 to 10, "" fails as blank, "abc" and "99999999999"
    ''' fail as not numbers, "12" is above the maximum, "0" is below the minimum, and "5" passes
    ''' with Nothing as ErrorContent.
    ''' </summary>
    Friend Function Validate(paramNumeroAExaminar As String) As ValidationResult
        Dim mValidationResult As ValidationResult = New ValidationResult(True, Nothing)
        Dim resultado As Integer = 0

        If (String.IsNullOrWhiteSpace(paramNumeroAExaminar)) Then
            mValidationResult = New ValidationResult(False, "¡¡ ATENCIÓN !! no hay ningún numero escrito")
            Return mValidationResult
        End If


        If mValidationResult.IsValid Then

            If Not Integer.TryParse(paramNumeroAExaminar, resultado) Then
                mValidationResult = New ValidationResult(False,
                                                         $"¡¡ ATENCIÓN !! el valor [{paramNumeroAExaminar}] No es un número valido")
                Return mValidationResult
            End If

        End If
        If mValidationResult.IsValid Then

            If resultado > Me.ZMaximum Then
                mValidationResult = New ValidationResult(False,
                                                        $"¡¡ ATENCIÓN !! El número supera el valor máximo [{Me.ZMaximum}] permitido")
                Return mValidationResult
            End If
        End If
        If mValidationResult.IsValid Then
            If resultado < Me.ZMinimum Then
                mValidationResult = New ValidationResult(False,
                                                       $"¡¡ ATENCIÓN !! El número no alcanza el valor mínimo [{Me.ZMinimum}] permitido")
                Return mValidationResult
            End If
            Return mValidationResult
        End If


        Return mValidationResult
    End Function


    ''' <summary>
    ''' --------------------------------------------------------------------------------
    ''' Funció llamada cuando el usuario aprieta algun botón
    ''' --------------------------------------------------------------------------------
    ''' </summary>
    ''' <returns></returns>
    Public Function IsValid() As Boolean
        ' -----------------------------------------------------------------------------------
        ' en mValidationResult esta todo el estado de las validaciones.
        ' -----------------------------------------------------------------------------------
        Dim mValidationResult As ValidationResult = New ValidationResult(True, Nothing)
        mValidationResult = Validate(Me.textBoxNumero.Text)

        '' si no hay errores ponemos blanco
        '' si hay errores ponemos orange
        ' en la caja de textos.

        Dim mCajaTextosColor As SolidColorBrush
        ' A valid value paints the box white and clears the control's tooltip; an invalid one
        ' paints it orange and puts the error message in the tooltip.
        If mValidationResult.IsValid = True Then
            mCajaTextosColor = New SolidColorBrush(Colors.White)
            Me.ToolTip = String.Empty
        Else
            mCajaTextosColor = New SolidColorBrush(Colors.Orange)
            Me.ToolTip = Convert.ToString(mValidationResult.ErrorContent)
        End If
        Me.textBoxNumero.Background = mCajaTextosColor
        Return mValidationResult.IsValid
    End Function

    ''' <summary>
    ''' Runs the same check without touching colour or tooltip; the wheel, the command guards and
    ''' ZText use this overload.
    ''' </summary>
    Public Function IsValid(paramNumeroAExaminar As String) As Boolean
        Return Validate(paramNumeroAExaminar).IsValid
    End Function

End Class
