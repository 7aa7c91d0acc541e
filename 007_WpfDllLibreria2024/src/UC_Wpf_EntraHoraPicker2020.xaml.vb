' A WPF time picker keeps hour, minute and second in three integer fields and shows them in three
' text boxes with up and down buttons. Buttons, property setters and ZDateTime change the fields
' and then rewrite all three boxes through EscribirLaHora. Typed in-range numbers update a field
' directly, while out-of-range numbers go through the property setters, which reset them to 0 and
' rewrite the boxes. Each accepted change raises ZTextChanged. ZDateTime joins the fields with
' today's date.
Imports System.Windows
Imports System.Windows.Controls

<Serializable()>
Friend Class UC_Wpf_EntraHoraPicker2020

    ''' <summary>
    ''' These three fields, not the box texts, are what the getters, ToString and ZDateTime read.
    ''' </summary>
    Private campoHora As Integer
    Private campoMinuto As Integer
    Private campoSegundo As Integer

    Public Sub New()
        ' Llamada necesaria para admitir el Diseñador.
        InitializeComponent()

        ' Función de arranque:
        campoHora = DateTime.Now.Hour
        campoMinuto = DateTime.Now.Minute
        campoSegundo = DateTime.Now.Second
        EscribirLaHora()
    End Sub

    <NonSerialized()>
    Public Event ZTextChanged As EventHandler(Of EventArgs)

    ''' <summary>
    ''' This overload forwards the TextChangedEventArgs as plain EventArgs, with the caller's
    ''' sender.
    ''' </summary>
    Protected Sub OnTextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        RaiseEvent ZTextChanged(sender, e)
    End Sub

    Protected Sub OnTextChanged()
        RaiseEvent ZTextChanged(Me, New EventArgs)
    End Sub

    Private Sub TextBoxHora_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Non-numeric text such as an empty box leaves the field unchanged and raises nothing.
        If IsNumeric(TextBoxHora.Text) Then
            Dim valorHora As Integer = TextBoxHora.Text
            If valorHora >= 0 AndAlso valorHora <= 23 Then
                ' In-range values are kept as typed so the caret stays in place.
                campoHora = valorHora
                OnTextChanged()
            Else
                ' Out-of-range input goes through the setter, so typing 25 becomes 0 and the box
                ' is rewritten as "00".
                ZHora = valorHora
            End If
        End If
    End Sub

    Private Sub TextBoxMinuto_TextChanged(sender As Object, e As TextChangedEventArgs)
        If IsNumeric(TextBoxMinuto.Text) Then
            Dim valorMinuto As Integer = TextBoxMinuto.Text
            If valorMinuto >= 0 AndAlso valorMinuto <= 59 Then
                campoMinuto = valorMinuto
                OnTextChanged()
            Else
                ZMinuto = valorMinuto
            End If
        End If
    End Sub

    Private Sub TextBoxSegundo_TextChanged(sender As Object, e As TextChangedEventArgs)
        If IsNumeric(TextBoxSegundo.Text) Then
            Dim valorSegundo As Integer = TextBoxSegundo.Text
            If valorSegundo >= 0 AndAlso valorSegundo <= 59 Then
                campoSegundo = valorSegundo
                OnTextChanged()
            Else
                ZSegundo = valorSegundo
            End If
        End If
    End Sub

    Private Sub ButtonHoraArriba_Click(sender As Object, e As RoutedEventArgs)
        ' The value wraps around, so 23 plus one gives 24, which becomes 0.
        campoHora += 1
        If campoHora > 23 Then campoHora = 0
        EscribirLaHora()
        ' Marking the routed event handled stops it from bubbling to parent elements.
        e.Handled = True
    End Sub

    Private Sub ButtonHoraAbajo_Click(sender As Object, e As RoutedEventArgs)
        campoHora -= 1
        If campoHora < 0 Then campoHora = 23
        EscribirLaHora()
        e.Handled = True
    End Sub

    Private Sub ButtonMinutoArriba_Click(sender As Object, e As RoutedEventArgs)
        campoMinuto += 1
        If campoMinuto > 59 Then campoMinuto = 0
        EscribirLaHora()
        e.Handled = True
    End Sub

    Private Sub ButtonMinutoAbajo_Click(sender As Object, e As RoutedEventArgs)
        campoMinuto -= 1
        If campoMinuto < 0 Then campoMinuto = 59
        EscribirLaHora()
        e.Handled = True
    End Sub

    Private Sub ButtonSegundoArriba_Click(sender As Object, e As RoutedEventArgs)
        campoSegundo += 1
        If campoSegundo > 59 Then campoSegundo = 0
        EscribirLaHora()
        e.Handled = True
    End Sub

    Private Sub ButtonSegundoAbajo_Click(sender As Object, e As RoutedEventArgs)
        campoSegundo -= 1
        If campoSegundo < 0 Then campoSegundo = 59
        EscribirLaHora()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Checking all three boxes lets this run before they all exist. Writing the boxes re-enters
    ''' the TextChanged handlers, which keep the in-range values without writing the boxes again.
    ''' </summary>
    Private Sub EscribirLaHora()
        If TextBoxHora IsNot Nothing AndAlso TextBoxMinuto IsNot Nothing AndAlso TextBoxSegundo IsNot Nothing Then
            ' The format pads to two digits, so 7 is shown as "07".
            TextBoxHora.Text = String.Format("{0,2:00}", campoHora)
            TextBoxMinuto.Text = String.Format("{0,2:00}", campoMinuto)
            TextBoxSegundo.Text = String.Format("{0,2:00}", campoSegundo)
            OnTextChanged()
        End If
    End Sub

    Public Property ZHora As Integer
        Get
            Return campoHora
        End Get
        Set(ByVal value As Integer)
            ' Both negative and too-large values become 0 rather than being clamped, so -5 and 24
            ' both give 0.
            If value < 0 Then value = 0
            If value > 23 Then value = 0
            campoHora = value
            EscribirLaHora()
        End Set
    End Property

    Public Property ZMinuto As Integer
        Get
            Return campoMinuto
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then value = 0
            If value > 59 Then value = 0
            campoMinuto = value
            EscribirLaHora()
        End Set
    End Property

    Public Property ZSegundo As Integer
        Get
            Return campoSegundo
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then value = 0
            If value > 59 Then value = 0
            campoSegundo = value
            EscribirLaHora()
        End Set
    End Property

    Public Property ZDateTime As DateTime
        Get
            ' The date part is always today at the moment of reading, so a time set yesterday
            ' reads back with today's date.
            Dim hoy As DateTime = DateTime.Today
            Return New DateTime(hoy.Year, hoy.Month,
                                hoy.Day, campoHora, campoMinuto,
                                campoSegundo)
        End Get
        Set(value As DateTime)
            ' Only the time of day is kept, and the date of the assigned value is discarded.
            campoHora = value.Hour
            campoMinuto = value.Minute
            campoSegundo = value.Second
            EscribirLaHora()
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' A value of 9, 5 and 30 gives "09:05:30".
        Return String.Format("{0,2:00}:{1,2:00}:{2,2:00}", campoHora, campoMinuto, campoSegundo)

    End Function

End Class
