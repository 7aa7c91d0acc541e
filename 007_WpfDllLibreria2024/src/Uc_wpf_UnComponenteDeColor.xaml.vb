' Edits one colour channel through a hex text box and a scroll bar that are kept in step: typing
' hex updates the slider, and moving the slider rewrites the hex. A semaphore field stops each
' handler's writes from re-running the other's logic, and a bubbling ZValueChanged is raised once
' the text has been normalised. ZColorTestigo marks which channel the editor stands for by
' colouring a witness box.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media

Class Uc_Wpf_UnComponenteDeColor
    Inherits UserControl

    ''' <summary>
    ''' Bubbling, so a containing control can handle changes from several editors under one name.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_UnComponenteDeColor))

    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnValueChanged()
        MyBase.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

    ''' <summary>
    ''' False while the text handler is rewriting the box and the slider, so the nested TextChanged
    ''' and ValueChanged calls it causes do nothing.
    ''' </summary>
    Private semaforoPuedoEjecutarEventoTextChanged As Boolean = True


    Private Sub TextBoxHexadecimal_TextChanged(sender As Object, e As TextChangedEventArgs)
        '[On vs Off]  TextChanged / ValueChanged (siono dará error de StackOverflow)
        'Salvaguarda: Es necesario controlar dentro de éste objeto su envío de Mensaje [  ...ToolTip ], NO EN EL USUARIO CONTROL.
        If TextBoxHexadecimal Is Nothing Then Return
        If TextBoxHexadecimal Is Nothing Then Return
        If Uc_ScrollBar Is Nothing Then Return
        If semaforoPuedoEjecutarEventoTextChanged Then
            semaforoPuedoEjecutarEventoTextChanged = False
            ' The converter parses whatever was typed; its normalised hex, decimal value and
            ' tooltip message drive the other elements.
            Dim ColorConvertido As New Dll_Infraestructura2024.Util.Converter.ColorHexadecimalDecimalEstructura(TextBoxHexadecimal.Text)
            '[On vs Off]  TextChanged / ValueChanged (siono dará error de StackOverflow)
            TextBoxHexadecimal.Text = ColorConvertido.ZValueHexadecimal
            TextBoxTestigoColor.Text = ColorConvertido.ZValueNumeroDouble
            'Salvaguarda: Es necesario controlar dentro de éste objeto su envío de Mensaje [  ...ToolTip ], NO EN EL USUARIO CONTROL.
            TextBoxHexadecimal.ToolTip = ColorConvertido.ZMensajeToolTip
            ' The slider handler also sees the flag off, so it does not write the text again.
            Uc_ScrollBar.Value = Convert.ToDouble(ColorConvertido.ZValueNumeroDouble)
            ' Raised only after the text, the witness and the slider agree, so listeners read
            ' consistent values.
            OnValueChanged()
            e.Handled = True
            semaforoPuedoEjecutarEventoTextChanged = True
        End If
    End Sub
    Private Sub Uc_ScrollBar_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        If TextBoxHexadecimal Is Nothing Then Return
        ' When this runs from a slider move, the text write re-enters the text handler, which
        ' normalises the text, sets the slider again and raises ZValueChanged, so it is not raised
        ' here a second time. With an unchanged value the slider raises no further ValueChanged.
        If semaforoPuedoEjecutarEventoTextChanged Then
            Using ConvertidorDecimalHexadecimal As New Dll_Infraestructura2024.Util.Converter.DecimalToHexadecimalConverter
                Dim valor As Decimal = Convert.ToDecimal(Uc_ScrollBar.Value)
                ' Clamped to the byte range before conversion, so 300 becomes 255.
                If valor < 0 Then valor = 0
                If valor > 255 Then valor = 255
                TextBoxHexadecimal.Text = ConvertidorDecimalHexadecimal.Convert(valor)
            End Using
            semaforoPuedoEjecutarEventoTextChanged = True
            e.Handled = True
        End If
    End Sub

    Enum EColoresRgb
        Trasparencia
        Rojo
        Verde
        Azul
    End Enum
    ''' <summary>
    ''' Reads the channel back from the witness background: blue, red and green map to their
    ''' channels, and any other colour or a non-solid brush maps to Trasparencia.
    ''' </summary>
    Property ZColorTestigo As EColoresRgb
        Get
            Dim BrochaTestigo As SolidColorBrush = TryCast(TextBoxTestigoColor.Background, SolidColorBrush)
            If BrochaTestigo Is Nothing Then Return EColoresRgb.Trasparencia
            If Equals(BrochaTestigo.Color, Colors.Blue) Then
                Return EColoresRgb.Azul
            ElseIf Equals(BrochaTestigo.Color, Colors.Red) Then
                Return EColoresRgb.Rojo
            ElseIf Equals(BrochaTestigo.Color, Colors.Green) Then
                Return EColoresRgb.Verde
            End If
            Return EColoresRgb.Trasparencia
        End Get
        Set(ByVal valor As EColoresRgb)
            Select Case valor
                Case EColoresRgb.Azul
                    Dim ColorCodigoAzul As Color = Colors.Blue
                    Dim BrochaAzul As New SolidColorBrush(ColorCodigoAzul)
                    TextBoxTestigoColor.Background = BrochaAzul
                    BrochaAzul = New SolidColorBrush(Colors.Yellow)
                    TextBoxTestigoColor.Foreground = BrochaAzul
                Case EColoresRgb.Rojo
                    Dim ColorCodigoRojo As Color = Colors.Red
                    Dim BrochaRojo As New SolidColorBrush(ColorCodigoRojo)
                    TextBoxTestigoColor.Background = BrochaRojo
                    BrochaRojo = New SolidColorBrush(Colors.Black)
                    TextBoxTestigoColor.Foreground = BrochaRojo
                Case EColoresRgb.Verde
                    Dim ColorCodigoVerde As Color = Colors.Green
                    Dim BrochaVerde As New SolidColorBrush(ColorCodigoVerde)
                    TextBoxTestigoColor.Background = BrochaVerde
                    BrochaVerde = New SolidColorBrush(Colors.Azure)
                    TextBoxTestigoColor.Foreground = BrochaVerde
                Case Else
                    ' The alpha editor starts fully opaque: moving the scroll bar to 255 flows
                    ' through the slider handler into the hex text.
                    ZValueNumeroDouble = 255
                    Dim BrochaTrasparente As SolidColorBrush = SystemColors.ControlBrush
                    TextBoxTestigoColor.Background = BrochaTrasparente
                    BrochaTrasparente = New SolidColorBrush(Colors.Black)
                    TextBoxTestigoColor.Foreground = BrochaTrasparente
            End Select
        End Set
    End Property

    ''' <summary>
    ''' The scroll bar is the single store of the numeric value; setting a different value starts
    ''' the slider-to-text cascade.
    ''' </summary>
    Public Property ZValueNumeroDouble As Double
        Get
            Return Uc_ScrollBar.Value
        End Get
        Set(value As Double)
            Uc_ScrollBar.Value = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this runs the text handler, which normalises the text and moves the slider.
    ''' </summary>
    Property ZValueHexadecimal As String
        Get
            Return TextBoxHexadecimal.Text
        End Get
        Set(value As String)
            TextBoxHexadecimal.Text = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        ' Starts the channel at zero in both the text and the slider.
        TextBoxHexadecimal.Text = "0"
        Uc_ScrollBar.Value = 0
        TextBoxTestigoColor.Text = "0"
    End Sub
End Class
