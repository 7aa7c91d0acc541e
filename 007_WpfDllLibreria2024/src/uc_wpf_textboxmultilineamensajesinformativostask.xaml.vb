' A WPF user control that reports a long-running task through a multiline message box, a progress
' bar with percentage, and two text boxes for remaining items and remaining time. Most members
' forward to the inner ControlTextBoxMultilinea. The ZText dependency property copies its value
' into that box through a change callback. ZActualizaDatos takes a PorcentajeRealizadoEventArgs
' and updates all four parts at once, ZActualizaDatosProcesoTerminado shows the finished state,
' and ZClear resets them. Members without a null check expect the XAML child controls to exist
' already.
Imports Dll_Infraestructura2024
Imports Dll_Infraestructura2024.Util.Numeros


Public Class Uc_Wpf_TextBoxMultilineaMensajesInformativosTask

    ''' <summary>
    ''' Define una propiedad de tipo 'texto' (STRING) y usa ZText para obtener / poner el valor de la propiedad
    ''' </summary>
    ''' <remarks>Para poder poner el valor debe invocarse la llamada al UI porque es quién lo representa</remarks>
    Public Shared ReadOnly ZTextProperty As DependencyProperty = DependencyProperty.Register("ZText",
            GetType(String),
            GetType(Uc_Wpf_TextBoxMultilineaMensajesInformativosTask),
            New PropertyMetadata(String.Empty, AddressOf OnZTextPropertyChanged))


    ''' <summary>
    ''' Runs after XAML attributes are applied, so any ZSpellCheck value set in markup is
    ''' overwritten with False once the control loads.
    ''' </summary>
    Private Sub Uc_Wpf_TextBoxMultilineaMensajesInformativosTask_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ControlTextBoxMultilinea.ZSpellCheck = False
    End Sub

    Public Property ZSpellCheck As Boolean
        Get
            Return ControlTextBoxMultilinea.ZSpellCheck
        End Get
        Set(value As Boolean)
            ControlTextBoxMultilinea.ZSpellCheck = value
        End Set
    End Property

    ''' <summary>
    ''' The brackets are needed because Select is a Visual Basic keyword; the call forwards start
    ''' and length unchanged to the inner box.
    ''' </summary>
    Public Sub [Select](paramStart As Integer, paramLength As Integer)

        ControlTextBoxMultilinea.Select(paramStart, paramLength)

    End Sub

    Public Property ZSelectedText As String
        Get
            ' The selection getters return empty text or 0 when the inner box does not exist yet,
            ' but the setters dereference it without checking.
            Return If(ControlTextBoxMultilinea Is Nothing, String.Empty, ControlTextBoxMultilinea.SelectedText)
        End Get
        Set(value As String)
            ControlTextBoxMultilinea.SelectedText = value
        End Set
    End Property

    Public Property ZSelectionStart As Integer
        Get
            Return If(ControlTextBoxMultilinea Is Nothing, 0, ControlTextBoxMultilinea.SelectionStart)
        End Get
        Set(value As Integer)
            ControlTextBoxMultilinea.SelectionStart = value
        End Set
    End Property

    Public Property ZSelectionLength As Integer
        Get
            Return If(ControlTextBoxMultilinea Is Nothing, 0, ControlTextBoxMultilinea.SelectionLength)
        End Get
        Set(value As Integer)
            ControlTextBoxMultilinea.SelectionLength = value
        End Set
    End Property

    ''' <summary>
    ''' Does nothing if the inner box has not been created, instead of throwing.
    ''' </summary>
    Public Sub ZPonerElCursorAlFinalDelTexto()
        If ControlTextBoxMultilinea Is Nothing Then Exit Sub
        ControlTextBoxMultilinea.ZScrollToEnd()
    End Sub

    Public Sub ZAppendLine(paramTextoQueSeAñade As String)
        ControlTextBoxMultilinea.ZAppendLine(paramTextoQueSeAñade)
    End Sub




    ''' <summary>
    ''' Añade un texto en la línea actual
    ''' </summary>

    Public Sub ZWrite(paramTextoQueSeAñade As String)
        ControlTextBoxMultilinea.ZWrite(paramTextoQueSeAñade)
    End Sub
    Public Sub ZWriteLine(paramTextoQueSeAñade As String)
        ControlTextBoxMultilinea.ZWriteLine(paramTextoQueSeAñade)
    End Sub


    ''' <summary>
    ''' Convert.ToString turns a Nothing value into an empty string. The setter goes through
    ''' Dispatcher.Invoke, so a worker thread can call it; the worker blocks until the UI thread has
    ''' applied the value.
    ''' </summary>
    Public Property ZText As String
        Get
            Return Convert.ToString(GetValue(ZTextProperty))
        End Get
        Set(value As String)
            Dispatcher.Invoke(Sub() SetValue(ZTextProperty, value))
        End Set
    End Property

    Private Shared Sub OnZTextPropertyChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim myControlTextBoxMultilinea As Uc_Wpf_TextBoxMultilineaMensajesInformativosTask = TryCast(target, Uc_Wpf_TextBoxMultilineaMensajesInformativosTask)
        ' A Nothing value is ignored, so setting ZText to Nothing leaves the box's previous text
        ' on screen. A target that is not this control type is ignored the same way.
        If e.NewValue Is Nothing OrElse myControlTextBoxMultilinea Is Nothing OrElse myControlTextBoxMultilinea.ControlTextBoxMultilinea Is Nothing Then Exit Sub
        myControlTextBoxMultilinea.ControlTextBoxMultilinea.Text = e.NewValue.ToString()
    End Sub


    ''' <summary>
    ''' Lo que devuelve o pone en el control <see cref="MyTextBox" />
    ''' </summary>

    Public Property ZTextoInformes As String
        Get
            ' Reads the inner box's own ZText, not the dependency property, so it can differ from
            ' ZText after the user edits. The setter marshals to the UI thread like ZText but does
            ' not check for Nothing.
            Return If(ControlTextBoxMultilinea Is Nothing, String.Empty, ControlTextBoxMultilinea.ZText)
        End Get
        Set(value As String)
            Dispatcher.Invoke(Sub() ControlTextBoxMultilinea.ZText = value)
        End Set
    End Property

    ''' <summary>
    ''' Devuelve o permite poner la opción IsReadOnly en el control <see cref="ControlTextBoxMultilinea" />
    ''' </summary>
    ''' <returns><c>true</c> sólo lectura / <c>false</c> se puede modificar</returns>

    Public Property ZIsReadOnly As Boolean
        Get
            Return If(ControlTextBoxMultilinea Is Nothing, False, ControlTextBoxMultilinea.IsReadOnly)
        End Get
        Set(value As Boolean)
            If ControlTextBoxMultilinea Is Nothing Then Exit Property
            ControlTextBoxMultilinea.IsReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' Changes only the message box background; ZBackground also colours the progress bar and both
    ''' counters.
    ''' </summary>
    Public Property ZTextoInformesBackground As Media.Brush
        Get
            Return ControlTextBoxMultilinea.ZBackground
        End Get
        Set(value As Media.Brush)
            ControlTextBoxMultilinea.ZBackground = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reads only the message box, so it does not show colours set directly on the other
    ''' three controls.
    ''' </summary>
    Public Property ZBackground As Media.Brush
        Get
            Return ControlTextBoxMultilinea.ZBackground
        End Get
        Set(value As Media.Brush)
            Me.ControlTextBoxMultilinea.ZBackground = value
            Me.ControlProgressBarConPorcentaje.ZBackground = value
            Me.TextBoxElementosRestantes.Background = value
            Me.TextBoxTiempoRestante.Background = value
        End Set
    End Property

    ''' <summary>
    ''' Título que se muestra encima de los mensajes; sin título no se muestra.
    ''' </summary>
    Public Property ZTitulo As String
        Get
            Return Me.TextBlockTitulo.Text
        End Get
        Set(value As String)
            Me.TextBlockTitulo.Text = value
            ' Null or empty text collapses the title so it takes no layout space. Whitespace-only
            ' text still shows the title row.
            Me.TextBlockTitulo.Visibility = If(String.IsNullOrEmpty(value), Visibility.Collapsed, Visibility.Visible)
        End Set
    End Property

    ''' <summary>
    ''' Color de fondo, el de ZBackground.
    ''' </summary>
    Public Property ZColorFondo As Media.Brush
        Get
            ' Alias of ZBackground, so it paints the same four controls.
            Return Me.ZBackground
        End Get
        Set(value As Media.Brush)
            Me.ZBackground = value
        End Set
    End Property

    ''' <summary>
    ''' Color del texto de los mensajes.
    ''' </summary>
    Public Property ZColorForeGround As Media.Brush
        Get
            Return ControlTextBoxMultilinea.ZForeground
        End Get
        Set(value As Media.Brush)
            ControlTextBoxMultilinea.ZForeground = value
        End Set
    End Property

    ''' <summary>
    ''' Con True se muestra en la esquina inferior derecha de los mensajes un asa para cambiar el tamaño del control con el ratón.
    ''' </summary>
    Public Property RedimensionableConRaton As Boolean
        Get
            ' Reports True only for Visible; a thumb set to Hidden from outside reads as False.
            Return Me.ThumbRedimensionar.Visibility = Visibility.Visible
        End Get
        Set(value As Boolean)
            Me.ThumbRedimensionar.Visibility = If(value, Visibility.Visible, Visibility.Collapsed)
        End Set
    End Property

    ''' <summary>
    ''' DragDelta gives the change since the previous event, so it is added to the current actual
    ''' size. Example: ActualWidth 300 and HorizontalChange -50 give 250, and MinWidth stops any
    ''' further shrinking.
    ''' </summary>
    Private Sub ThumbRedimensionar_DragDelta(sender As Object, e As System.Windows.Controls.Primitives.DragDeltaEventArgs)
        Me.Width = Math.Max(Me.MinWidth, Me.ActualWidth + e.HorizontalChange)
        Me.Height = Math.Max(Me.MinHeight, Me.ActualHeight + e.VerticalChange)
    End Sub

    ''' <summary>
    ''' Despite its name, this calls ZWriteLine, not ZAppendLine.
    ''' </summary>
    Public Sub ZTextoInformesAppendLine(paramTextoQueSeAñade As String)
        ControlTextBoxMultilinea.ZWriteLine(paramTextoQueSeAñade)
    End Sub
    Public Sub ZWriteEntryInfo(paramTextoQueSeAñade As String)
        ControlTextBoxMultilinea.ZWriteEntryInfo(paramTextoQueSeAñade)
    End Sub

    Public Sub ZWriteEntryWarning(paramTextoQueSeAñade As String)
        ControlTextBoxMultilinea.ZWriteEntryWarning(paramTextoQueSeAñade)
    End Sub

    Public Sub ZWriteEntryError(paramTextoQueSeAñade As String)
        ControlTextBoxMultilinea.ZWriteEntryError(paramTextoQueSeAñade)
    End Sub

    Public Sub ZClearErrror()
        ControlTextBoxMultilinea.ZClearErrror()
    End Sub

    Public Property ZProgressBarValueString As String
        Get
            ' CStr and CDbl use the current culture. A non-numeric string makes CDbl throw
            ' InvalidCastException, and "50" sets the bar to 50.
            Return CStr(Me.ControlProgressBarConPorcentaje.Value)
        End Get
        Set(value As String)
            Me.ControlProgressBarConPorcentaje.Value = CDbl(value)
        End Set
    End Property

    Public Property ZTextBoxElementosRestantes As String
        Get
            Return Me.TextBoxElementosRestantes.Text
        End Get
        Set(paramTexto As String)
            Me.TextBoxElementosRestantes.Text = paramTexto
        End Set
    End Property

    Public Property ZTextBoxTiempoRestante As String
        Get
            Return Me.TextBoxTiempoRestante.Text
        End Get
        Set(paramTexto As String)
            Me.TextBoxTiempoRestante.Text = paramTexto
        End Set
    End Property

    ''' <summary>
    ''' Resets messages, progress, counters and backgrounds to white. The progress bar background is
    ''' left unchanged, unlike in ZBackground.
    ''' </summary>
    Public Sub ZClear()
        Me.ControlTextBoxMultilinea.ZClear()
        Me.ControlProgressBarConPorcentaje.Value = 0
        Me.TextBoxElementosRestantes.Clear()
        Me.TextBoxTiempoRestante.Clear()
        Me.ControlTextBoxMultilinea.ZBackground = Windows.Media.Brushes.White
        ' BackgroundProperty resolves to the inherited Control.BackgroundProperty, so this matches
        ' assigning TextBox.Background.
        Me.TextBoxElementosRestantes.SetValue(BackgroundProperty, Windows.Media.Brushes.White)
        Me.TextBoxTiempoRestante.SetValue(BackgroundProperty, Windows.Media.Brushes.White)
    End Sub


    ''' <summary>
    ''' Unlike ZText, this touches the controls directly without Dispatcher.Invoke, so it must be
    ''' called on the UI thread.
    ''' </summary>
    Public Sub ZActualizaDatos(paramDatos As PorcentajeRealizadoEventArgs)
        ' Null or disposed arguments are ignored, so a late report after disposal changes nothing.
        If paramDatos Is Nothing OrElse paramDatos.IsDisposed Then Exit Sub

        'Saco el mensaje de identificación------------------------------------------
        If Not String.IsNullOrWhiteSpace(paramDatos.Identificador) Then
            ' The identifier is logged only when it has visible text, and the box scrolls so the
            ' newest entry stays in view.
            Me.ControlTextBoxMultilinea.ZWriteEntryInfo(String.Format("{0}", paramDatos.Identificador))
            Me.ControlTextBoxMultilinea.ZScrollToEnd()
        End If

        'Actualizo el %--------------------------------------------------------------
        Me.ControlProgressBarConPorcentaje.Value = CDbl(paramDatos.ProcentajeRealizado)

        'Indico el número de ficheros restantes
        Me.TextBoxElementosRestantes.Text = String.Format("{0,5}", paramDatos.ValorParcialNoRealizado)

        'Indico el tiempo restante
        Me.TextBoxTiempoRestante.Text = paramDatos.TiempoRestanteParaAcabarToString()
    End Sub
    ''' <summary>
    ''' Call this once the task ends. It logs a message, fills the bar and zeroes the remaining
    ''' count.
    ''' </summary>
    Public Sub ZActualizaDatosProcesoTerminado(Optional paramTexto As String = Nothing)

        'Saco el mensaje de identificación------------------------------------------
        If String.IsNullOrWhiteSpace(paramTexto) Then
            ' Null or whitespace text falls back to the fixed message "Terminado".
            Me.ControlTextBoxMultilinea.ZWriteEntryInfo(String.Format("{0}", "Terminado"))
        Else
            Me.ControlTextBoxMultilinea.ZWriteEntryInfo(String.Format("{0}", paramTexto))
        End If
        Me.ControlTextBoxMultilinea.ZScrollToEnd()

        'Actualizo el %-------------------------------------------------------------------
        Me.ControlProgressBarConPorcentaje.Value = 100

        'Indico el número de ficheros restantes
        Me.TextBoxElementosRestantes.Text = String.Format("{0,5}", 0)

        'Indico el tiempo restante
        Me.TextBoxTiempoRestante.Clear()
    End Sub

    ''' <summary>
    ''' A double-click opens a modal viewer with the full text of the message box. ShowDialog blocks
    ''' until the user closes the viewer, and then the window is closed explicitly.
    ''' </summary>
    Private Sub DobleClickMostrarVisorTexto(sender As Object, e As MouseButtonEventArgs) Handles ControlTextBoxMultilinea.MouseDoubleClick
        Dim myWindow As New WindowsVisorDeUnTextoDialog With {.ZText = ControlTextBoxMultilinea.ZText()}
        myWindow.ShowDialog()
        myWindow.Close()
    End Sub


End Class
