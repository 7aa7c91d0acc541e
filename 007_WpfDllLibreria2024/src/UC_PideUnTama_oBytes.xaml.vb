' Lets the user type a size, pick a unit (bytes, kilo, mega or giga) and keeps that size converted
' to bytes in campoValor. Each change raises the bubbling ZValueChanged routed event. Any text
' change or unit check runs AccionOperacionCalculoValor, which gets the factor of the checked
' button from CalculoValorMultilicador and the text times that factor from CalculoValorEnBytes,
' then stores the result through SetCampoValor. Zero, blank or unparsable input leaves the value
' at 0 and switches the unit back to bytes. ZValor and ZReset only write the controls, so the
' recalculation and the event come from the TextChanged that follows.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls

Friend Class UC_PideUnTamañoBytes
    Inherits UserControl

#Region "CAMPOS DE LA CLASE "

    Private Const ZERO_LONG As Long = 0L

    Private campoValor As Long

    ''' <summary>
    ''' Registered once for the class; the bubbling strategy lets an ancestor element in the hosting
    ''' window handle ZValueChanged without subscribing to this control directly.
    ''' </summary>
    Private Shared ReadOnly ValueChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_PideUnTamañoBytes))

#End Region

#Region "CONSTRUCTOR/FINALIZAR "

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

    End Sub

#End Region

#Region "EVENTOS DE LA CLASE "

    ''' <summary>
    ''' Subscriptions go to the routed event store, so handlers can also be attached from XAML; the
    ''' RaiseEvent block is empty, and the event is actually fired by OnValueChanged.
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ValueChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ValueChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(ValueChangedEvent))
    End Sub

#End Region

#Region "METODOS PUBLICOS DE LA CLASE "

    Public Property ZTextoCabecera As String
        Get
            If GroupBoxTextoCabecera Is Nothing Then
                Return String.Empty
            Else
                Return CStr(GroupBoxTextoCabecera.Header)
            End If
        End Get
        Set(value As String)
            GroupBoxTextoCabecera.Header = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the last computed byte count. The setter checks the bytes button before
    ''' writing the text so the TextChanged recalculation uses a multiplier of 1; for example ZValor
    ''' = 2048 shows "2048", recomputes 2048 bytes and raises ZValueChanged.
    ''' </summary>
    Public Property ZValor As Long
        Get
            Return campoValor
        End Get
        Set(value As Long)
            radioButtonBytes.IsChecked = True
            campoValor = value
            TextBoxTamaño.Text = CStr(value)
        End Set
    End Property

    ''' <summary>
    ''' Every recalculated value goes through here so storing it and raising ZValueChanged always
    ''' happen together, even when the value has not changed.
    ''' </summary>
    Private WriteOnly Property SetCampoValor As Long
        Set(value As Long)
            campoValor = value
            OnValueChanged()
        End Set
    End Property

    ''' <summary>
    ''' Only writes the text; the TextChanged handler then parses 0, checks bytes, stores 0 and
    ''' raises ZValueChanged.
    ''' </summary>
    Friend Sub ZReset()
        TextBoxTamaño.Text = "0"
    End Sub

    Public ReadOnly Property ZText As String
        Get
            Return TextBoxTamaño.Text
        End Get
    End Property

    Public ReadOnly Property RadioButtonBytesIsCheched As Boolean
        Get
            If radioButtonBytes Is Nothing Then
                Return False
            Else
                Return radioButtonBytes.IsChecked.Value
            End If
        End Get
    End Property

    Public ReadOnly Property RadioButtonKiloBIsCheched As Boolean
        Get
            If radioButtonKiloB Is Nothing Then
                Return False
            Else
                Return radioButtonKiloB.IsChecked.Value
            End If
        End Get
    End Property

    Public ReadOnly Property RadioButtonMegaBIsCheched As Boolean
        Get
            If radioButtonMegaB Is Nothing Then
                Return False
            Else
                Return radioButtonMegaB.IsChecked.Value
            End If
        End Get
    End Property

    Public ReadOnly Property RadioButtonGigaBIsCheched As Boolean
        Get
            If radioButtonGigaB Is Nothing Then
                Return False
            Else
                Return radioButtonGigaB.IsChecked.Value
            End If
        End Get
    End Property

#End Region

#Region "METODOS PRIVADOS DE LA CLASE"

    ''' <summary>
    ''' The Is Nothing guards in these handlers cover a handler running before the named control
    ''' field has been assigned, as can happen while InitializeComponent loads the XAML; Handled
    ''' stops the event bubbling further up.
    ''' </summary>
    Private Sub RadioButtonBytes_Checked(sender As Object, e As RoutedEventArgs) Handles radioButtonBytes.Checked
        If radioButtonBytes IsNot Nothing Then
            AccionOperacionCalculoValor()
            e.Handled = True
        End If
    End Sub

    Private Sub RadioButtonKiloB_Checked(sender As Object, e As RoutedEventArgs) Handles radioButtonKiloB.Checked
        If radioButtonKiloB IsNot Nothing Then
            AccionOperacionCalculoValor()
            e.Handled = True
        End If
    End Sub

    Private Sub RadioButtonMegaB_Checked(sender As Object, e As RoutedEventArgs) Handles radioButtonMegaB.Checked
        If radioButtonMegaB IsNot Nothing Then
            AccionOperacionCalculoValor()
            e.Handled = True
        End If
    End Sub

    Private Sub RadioButtonGigaB_Checked(sender As Object, e As RoutedEventArgs) Handles radioButtonGigaB.Checked
        If radioButtonGigaB IsNot Nothing Then
            AccionOperacionCalculoValor()
            e.Handled = True
        End If
    End Sub

    Private Sub TextBoxTamaño_TextChanged(sender As Object, e As RoutedEventArgs) Handles TextBoxTamaño.TextChanged
        If radioButtonBytes IsNot Nothing AndAlso TextBoxTamaño IsNot Nothing Then
            AccionOperacionCalculoValor()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A zero result forces the bytes button on, which can re-enter this method through
    ''' RadioButtonBytes_Checked; both paths end with a stored value of 0.
    ''' </summary>
    Private Sub AccionOperacionCalculoValor()
        If radioButtonBytes IsNot Nothing Then
            Dim valorEnBytes As Long = CalculoValorEnBytes()
            If valorEnBytes = ZERO_LONG Then
                radioButtonBytes.IsChecked = True
                SetCampoValor = ZERO_LONG
            Else
                SetCampoValor = valorEnBytes
            End If
        End If
    End Sub

    ''' <summary>
    ''' Later checks override earlier ones, so if several buttons were checked the smallest unit
    ''' wins; with none checked the result stays 0 and CalculoValorEnBytes returns 0 without
    ''' parsing. The factors are the powers 1024, 1024^2 and 1024^3.
    ''' </summary>
    Private Function CalculoValorMultilicador() As Long
        Dim multiplicador As Long = ZERO_LONG
        If RadioButtonGigaBIsCheched Then
            multiplicador = 1073741824L
        End If
        If RadioButtonMegaBIsCheched Then
            multiplicador = 1048576L
        End If
        If RadioButtonKiloBIsCheched Then
            multiplicador = 1024L
        End If
        If RadioButtonBytesIsCheched Then
            multiplicador = 1L
        End If
        Return multiplicador
    End Function

    Private Function CalculoValorEnBytes() As Long
        Dim valor As Long = ZERO_LONG
        Dim multiplicador As Long = CalculoValorMultilicador()
        If multiplicador > ZERO_LONG AndAlso TextBoxTamaño IsNot Nothing Then
            Try
                ' Blank text counts as 0 and leaves the previous tooltip unchanged.
                If String.IsNullOrWhiteSpace(TextBoxTamaño.Text) Then
                    Return ZERO_LONG
                End If
                ' Parsed with the current culture and multiplied in overflow-checked Long
                ' arithmetic: "5" with kilo checked gives 5 * 1024 = 5120, while "9000000000" with
                ' giga overflows and lands in the OverflowException branch. Negative input such as
                ' "-1" is accepted and gives a negative byte count.
                valor = Convert.ToInt64(TextBoxTamaño.Text, CultureInfo.CurrentCulture) * multiplicador
                TextBoxTamaño.ToolTip = String.Format("El valor que devolverá este control es de [{0}] Bytes", valor)
            Catch ex As OverflowException
                ' Resetting the text raises TextChanged again, which re-enters the calculation
                ' with "0" and stores 0.
                TextBoxTamaño.Text = "0"
                valor = ZERO_LONG
                TextBoxTamaño.ToolTip = "[OverflowException] - Error por desbordamiento "
            Catch ex As Exception
                ' Any other parse failure, such as letters in the text, is handled the same way
                ' but shows the exception message in the tooltip.
                TextBoxTamaño.Text = "0"
                valor = ZERO_LONG
                TextBoxTamaño.ToolTip = String.Format("[Exception] - {0} ", ex.Message)
            End Try
        End If
        Return valor
    End Function

#End Region

End Class
