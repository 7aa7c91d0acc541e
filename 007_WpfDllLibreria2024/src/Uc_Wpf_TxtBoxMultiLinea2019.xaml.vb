Imports System.Windows.Controls.Primitives
Imports System.Windows
Imports System.Windows.Media

''' <summary>
''' Control de Textbox MultiLinea
''' </summary>
Public Class Uc_Wpf_TxtBoxMultiLinea2019
    Implements IMyTextBox

    ''' <summary>
    ''' InitializeComponent assigns the ControlLocalTextBox field from the XAML. The Nothing checks
    ''' in the members below cover any use before that happens.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

    End Sub

    ' ------------------------------------------------------------
    ' metodos
    ' ------------------------------------------------------------

#Region " Metodos AppendText "

    ''' <summary>Añade a la Propiedad Text Un String al final de lo que ya hay en el objeto MyTextBox, 
    ''' y forza que se haga scroll al final de los datos, pero no añade un final de linea ( vbcrlf ) al final de lo que añade la propiedad</summary>
    ''' <param name="paramTextoQueSeAñade">String con el texto que sera concatenado al final de lo que ya existe</param>
    Public Sub ZAppendLine(paramTextoQueSeAñade As String)
        If Me.ControlLocalTextBox Is Nothing Then Exit Sub

        Me.ControlLocalTextBox.ZAppendLine(paramTextoQueSeAñade)

    End Sub

#End Region

    ' ------------------------------------------------------------
    ' propiedades
    ' ------------------------------------------------------------

#Region " event (ValueChanged) "

    ''' <summary>
    ''' The routed event is registered once, with this panel as owner and Bubble strategy. Handlers
    ''' attached on ancestors receive it as it travels up the tree.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_TxtBoxMultiLinea2019))

    ''' <summary>
    ''' Add and remove are mapped onto the routed-event store rather than onto a delegate field. The
    ''' RaiseEvent block is empty, so a VB RaiseEvent statement does nothing here. Notifications go
    ''' out only through OnValueChanged.
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler Implements IMyTextBox.ZValueChanged
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnValueChanged()
        ' A new RoutedEventArgs is raised from this panel, so listeners see the panel as the
        ' source rather than the inner text box.
        MyBase.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

    ''' <summary>
    ''' Re-raises every change of the inner text box as this panel's own ZValueChanged.
    ''' </summary>
    Private Sub ControlLocalTextBox_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged
        OnValueChanged() ' levantamos el evento (disparar)
        ' Marking the inner event handled stops it routing further up. Ancestors then get one
        ' notification per change, from the panel, instead of two.
        e.Handled = True
    End Sub

#End Region

#Region "propiedad SpellCheck "

    ''' <summary>Activa o Desactiva la Corrección Ortográfica del TextBox</summary>
    ''' <value>Boolean (True ó False)</value>
    ''' <returns>Boolean (True ó False)</returns>
    Public Property ZSpellCheck As Boolean Implements IMyTextBox.ZSpellCheck
        Get
            Return Me.ControlLocalTextBox.ZSpellCheck
        End Get

        Set(ByVal value As Boolean)
            Me.ControlLocalTextBox.ZSpellCheck = value

        End Set
    End Property

#End Region

#Region " propiedad Text "

    ''' <summary>ObtenerModificar el Contenido del Objeto TextBox.Text</summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>Cuando se modifica el contenido de la propiedad, no se obtinen los datos insertados</remarks>
    Public Property ZText As String Implements IMyTextBox.ZText
        Get
            ' Without the inner box, the getter yields String.Empty rather than Nothing, so
            ' callers can read Length safely.
            If Me.ControlLocalTextBox Is Nothing Then Return String.Empty
            Return Me.ControlLocalTextBox.ZText
        End Get

        Set(ByVal value As String)
            ' Values set while the inner box is absent are dropped, not stored for later.
            If Me.ControlLocalTextBox Is Nothing Then Exit Property
            Me.ControlLocalTextBox.ZText = value

        End Set
    End Property

    ''' <summary>Modificar o ObtenerModificar el estado del TextBox es Modo Solo Lectura o Lectura y Escritura</summary>
    ''' <value>Boolean (True ó False)</value>
    ''' <returns>Boolean (True ó False)</returns>
    ''' <remarks>El valor Boolean (True = Modo Solo Lectura); Boolean (False = Modo Libre para Editar)</remarks>
    Public Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
        Get
            ' False is returned when there is no inner box, which reports the panel as editable.
            If Me.ControlLocalTextBox Is Nothing Then Return False
            Return Me.ControlLocalTextBox.ZIsReadOnly
        End Get

        Set(ByVal value As Boolean)
            If Me.ControlLocalTextBox Is Nothing Then Exit Property
            Me.ControlLocalTextBox.ZIsReadOnly = value

        End Set
    End Property

    ''' <summary>Modificar o Obtener el Color de Fondo del Control</summary>
    ''' <value>Brush</value>
    ''' <returns>Brush</returns>
    ''' <remarks>Ejemplo de Valor de Modificado: Windows.Media.Brushes.Teal, Colores.Azzure, etc...</remarks>
    Public Property ZBackground As Brush Implements IMyTextBox.ZBackground
        Get
            Return Me.ControlLocalTextBox.ZBackground
        End Get

        Set(ByVal value As Brush)
            Me.ControlLocalTextBox.ZBackground = value

        End Set
    End Property

    ''' <summary>Modificar o Obtener el Color del Texto del Control (Datos)</summary>
    ''' <value>Brush</value>
    ''' <returns>Brush</returns>
    ''' <remarks>Ejemplo de Valor de Modificado: Windows.Media.Brushes.Teal, Colores.Azzure, etc...</remarks>
    Public Property ZForeground As Brush Implements IMyTextBox.ZForeground
        Get
            Return Me.ControlLocalTextBox.ZForeground
        End Get

        Set(ByVal value As Brush)
            Me.ControlLocalTextBox.ZForeground = value

        End Set
    End Property

#End Region

#Region " propiedad SelectedText "

    ''' <summary>Modificar o Obtener el Valor del Objeto Textbox.SelectedText</summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property ZSelectedText As String Implements IMyTextBox.ZSelectedText
        Get
            Return Me.ControlLocalTextBox.ZSelectedText
        End Get

        Set(ByVal value As String)
            Me.ControlLocalTextBox.ZSelectedText = value

        End Set
    End Property

#End Region

#Region " propiedad SelectionStart "

    ''' <summary>Modificar o Obtener el Valor del Objeto Textbox.SelectionStart</summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Get
            ' Zero is returned when there is no inner box, meaning the selection starts at the
            ' first character.
            If Me.ControlLocalTextBox Is Nothing Then Return 0
            Return Me.ControlLocalTextBox.ZSelectionStart
        End Get

        Set(ByVal value As Integer)
            Me.ControlLocalTextBox.ZSelectionStart = value

        End Set
    End Property

#End Region

#Region " propiedad SelectionLength "

    ''' <summary>Modificar o Obtener el Valor del Objeto Textbox.SelectionLength</summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Get
            ' Zero is returned when there is no inner box, meaning nothing is selected.
            If Me.ControlLocalTextBox Is Nothing Then Return 0
            Return Me.ControlLocalTextBox.ZSelectionLength
        End Get

        Set(ByVal value As Integer)
            Me.ControlLocalTextBox.ZSelectionLength = value

        End Set
    End Property

#End Region

#Region " propiedad TextWrapping (WordWrap) "

    ''' <summary>Obtener o Modificar el valor del TextWrapping( WordWrap del TextBox)</summary>
    ''' <value>TextWrapping</value>
    ''' <returns>TextWrapping</returns>
    Public Property ZTextWrapping As TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            ' NoWrap is returned when there is no inner box.
            If Me.ControlLocalTextBox Is Nothing Then Return TextWrapping.NoWrap
            Return Me.ControlLocalTextBox.ZTextWrapping
        End Get

        Set(ByVal value As TextWrapping)
            Me.ControlLocalTextBox.ZTextWrapping = value

        End Set
    End Property

#End Region

    ' ------------------------------------------------------------
    ' metodos
    ' ------------------------------------------------------------

#Region " metodo ScroollToEnd "

    ''' <summary>Muestra el Final del Contenido del Objeto TextBox</summary>
    Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
        If Me.ControlLocalTextBox Is Nothing Then Exit Sub

        Me.ControlLocalTextBox.ZScrollToEnd()

    End Sub

#End Region

#Region " metodo Clear (borrado) "

    ''' <summary>Borrar Totalmente el Contenido del Objeto Textbox</summary>
    Public Sub ZClear() Implements IMyTextBox.ZClear
        If Me.ControlLocalTextBox Is Nothing Then Exit Sub

        Me.ControlLocalTextBox.ZClear()

    End Sub

#End Region

#Region " metodo CopyAll (Copia el Contenido Otro) "

    ''' <summary>Copia Todo el Contenido del TextBox</summary>
    Public Sub ZCopyAll() Implements IMyTextBox.ZCopyAll

        Me.ControlLocalTextBox.ZCopyAll()

    End Sub

#End Region

#Region " metodo SelectAll (Seleccionar Todo el Texto) "

    ''' <summary>Selecciona todos los caracteres del Objeto textBox</summary>
    Public Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
        If Me.ControlLocalTextBox Is Nothing Then Exit Sub

        Me.ControlLocalTextBox.ZSelectAll()

    End Sub


#End Region

    ' ------------------------------------------------------------
    ' programacion de los Menus de tipo ApplicationCommands
    ' ------------------------------------------------------------

#Region "  metodos para el menu de Delete (.Del) "

    ''' <summary>
    ''' The Delete command clears the whole text, not only the current selection.
    ''' </summary>
    Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        Me.ControlLocalTextBox.ZClear()

    End Sub

    ''' <summary>
    ''' Delete is enabled only while the box holds at least one character. Menu items bound to
    ''' Delete are therefore disabled on an empty box.
    ''' </summary>
    Private Sub MenuEdicionDeleteCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        If Me.ControlLocalTextBox.Text.Length > 0 Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If

    End Sub

#End Region

End Class
