Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Input
Imports System.Media
Imports System.ComponentModel
Imports System.Reflection
Imports Dll_Infraestructura2024.Util.Directorios.ValidationRule
Imports Dll_Infraestructura2024.Util.Lanzar
Imports System.IO
Imports System.Globalization


''' <summary>
''' This folder picker keeps ZText and TextBoxDirectorio.Text in step in both directions, and every
''' change of the text ends in ZValueChanged.
''' </summary>
<Serializable>
Public Class UC_OpenFolder2024
    Implements INotifyPropertyChanged
    '-----------------------------------------------------------------------------------------------
    'LAYER DEL USER CONTROL ES LA NUM 03
    '-----------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------
    'Namespace al que pertenece esta clase:
    '"Wpf_Dll_Libreria_2024.UC_OpenFolder2024"
    '-----------------------------------------------------------------------------------------------
    'NOTA:
    'Todos los comentarios de esta clase están redactados en "ESPAÑOL ESPAÑA"
    '"es-ES"
    'Puede haber partes (cada vez menos), específicamente los nombres de las variables
    'que están redactadas el idioma INGLÉS-ESTADOS UNIDOS
    '"en-US"
    '-----------------------------------------------------------------------------------------------


    '-----------------------------------------------------------------------------------------------
    'Este user control sirve para buscar un directorio con un examinador o
    'escribiéndolo directamente.
    '-----------------------------------------------------------------------------------------------

#Region "MIEMBROS PRIVADOS"

    ''' <summary>
    ''' Routed events bubble, so a parent element can handle them for any number of these controls.
    ''' Each name is registered once for this owner type.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolder2024))

    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolder2024))

    Private Shared ReadOnly ZBotonExaminarDiscoPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonExaminarDiscoPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolder2024))

    ''' <summary>
    ''' Evento que ocurre cuando el valor cambia,
    ''' lanza el evento con el valor correspondiente que
    ''' está en el momento de invocación.
    ''' </summary>
    ''' <remarks></remarks>
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            ' The handler list is kept by the base element. The RaiseEvent block below is empty,
            ' so raise this event through OnValueChanged, not through the VB RaiseEvent statement.
            MyBase.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnValueChanged()
        MyBase.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

    ''' <summary>
    ''' This event fires when a property is set to a new value.
    ''' Este evento se lanza cuando la propiedad cambia.
    ''' </summary>
    ''' <param name="propertyName">The event arguments identifying the property by name whose value is changing.
    ''' (Los argumentos de evento que identifican la propiedad por su nombre
    ''' y cuyo valor está cambiando.)</param>
    ''' <remarks></remarks>
    <NonSerialized>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Disparador del evento Notificación del cambio de propiedad
    ''' *Se puede usar de las siguiente dos maneras:
    ''' Me.OnPropertyChanged("Nombre de la propiedad a invocar")
    ''' Me.OnPropertyChanged(New PropertyChangedEventArgs("Nombre de la propiedad a invocar"))
    ''' La mejor manera es la primera por su concisión.
    ''' </summary>
    ''' <param name="e">The event arguments identifying the property by name whose value is changing.
    ''' (Los argumentos de evento que identifican la propiedad por su nombre
    ''' y cuyo valor está cambiando.)</param>
    ''' <remarks></remarks>
    Protected Sub OnPropertyChanged(e As PropertyChangedEventArgs)
        ' Nothing is rejected here. The property name is passed on to the overload below.
        If e Is Nothing Then
            Throw New ArgumentException("No se admiten valores Nothing")
        End If

        OnPropertyChanged(e.PropertyName)
    End Sub

    ''' <summary>
    ''' Raises the PropertyChanged event if needed, and invokes the INotifyPropertyChanged framework.
    ''' (Eleva el evento PropertyChanged si es necesario,
    ''' e invoca el marco de INotifyPropertyChanged.)
    ''' </summary>
    ''' <param name="nombreDeLaPropiedadChanged">The name of the property that changed.
    ''' (El nombre de la propiedad que cambió.)</param>
    ''' <remarks></remarks>
    Protected Sub OnPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName> Optional nombreDeLaPropiedadChanged As String = Nothing)
        ' An empty or blank name raises nothing, so this method cannot announce that all
        ' properties changed.
        If String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) Then
            Exit Sub
        End If
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
    End Sub

    ''' <summary>
    ''' Evento que ocurre cuando se ha pulsado el botón de borrar (limpiar)
    ''' el contenido del control.
    ''' </summary>
    ''' <remarks></remarks>
    Public Custom Event ZBotonBorrarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonBorrarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonBorrarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZBotonBorrarPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs))
    End Sub

    ''' <summary>
    ''' Evento que ocurre cuando se ha pulsado el botón para examinar el disco
    ''' </summary>
    ''' <remarks></remarks>
    Public Custom Event ZBotonExaminarDiscoPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonExaminarDiscoPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonExaminarDiscoPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZBotonExaminarDiscoPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonExaminarDiscoPulsadoEventArgs))
    End Sub

#End Region 'Miembros Privados


#Region "Metodos de control para el TEXTBOX"

    ''' <summary>
    ''' Info:
    ''' Devuelve un boolean para saber si hay texto seleccionado o no.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Auxiliar_HayAlgunTextoSeleccionado() As Boolean
        ' Returns False instead of throwing when the TextBox field is not assigned.
        If Me.TextBoxDirectorio Is Nothing Then
            Return False
        End If
        If Me.TextBoxDirectorio.SelectionLength > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Info:
    ''' Tiene que haber algún texto seleccionado en el TextBoxDirectorio
    ''' para que se active la opción del menú.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OpcionMenuTieneQueHaberTextoSeleccionadoCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Marking the query handled stops it from routing further, so this control alone decides
        ' whether its commands are enabled.
        e.CanExecute = Auxiliar_HayAlgunTextoSeleccionado()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Info:
    ''' Tiene que haber algún texto seleccionado en el TextBoxDirectorio
    ''' para que NO se active la opción del menú.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OpcionMenuNoPuedeHaberTextoSeleccionadoCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = (Not Auxiliar_HayAlgunTextoSeleccionado())
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Info:
    ''' Da igual cualquier estado del control, esta opción del menú
    ''' siempre estará habilitada.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OpcionMenuSiempreSeEjecutaCmd_CanExecute(sender As System.Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Info:
    ''' TIene que haber Algún texto en el TextBoxDirectorio
    ''' para que se ejecute la opción del menú.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OpcionMenuDebeHaberAlgunTextoEnElTextBox_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        If Me.TextBoxDirectorio Is Nothing Then
            e.CanExecute = False
        ElseIf Me.TextBoxDirectorio.Text.Length > 0 Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If
        e.Handled = True
    End Sub

    Private Sub MenuEdicionUndoCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        If Me.TextBoxDirectorio.CanUndo Then
            Me.TextBoxDirectorio.Undo()
        End If
        e.Handled = True
    End Sub

    Private Sub MenuEdicionRedoCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        If Me.TextBoxDirectorio.CanRedo Then
            Me.TextBoxDirectorio.Redo()
        End If
        e.Handled = True
    End Sub

    Private Sub MenuEdicionUndoCmd_CanExecute(sender As System.Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = Me.TextBoxDirectorio.CanUndo
        e.Handled = True
    End Sub

    Private Sub MenuEdicionRedoCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = Me.TextBoxDirectorio.CanRedo
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCutCmd_Executed(sender As System.Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Me.TextBoxDirectorio.Cut()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCopyCmd_Executed(sender As System.Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Me.TextBoxDirectorio.Copy()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' This copies the whole text, whatever was selected. The selection is then cleared, leaving
    ''' the caret at position 0.
    ''' </summary>
    Private Sub MenuEdicionCopyAllCmd_Executed(sender As System.Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Me.TextBoxDirectorio.SelectAll()
        Me.TextBoxDirectorio.Copy()

        'Quitar la selección:
        Me.TextBoxDirectorio.SelectionLength = 0

        'Enviamos un beep porque la selección se ha quitado del todo:
        SystemSounds.Beep.Play()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionSelectAllCmd_Executed(sender As System.Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Me.TextBoxDirectorio.SelectAll()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionQuitarSeleccionCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Me.TextBoxDirectorio.SelectionLength = 0
        e.Handled = True
    End Sub

    Private Sub MenuEdicionPasteCmd_Executed(sender As System.Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Me.TextBoxDirectorio.Paste()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionDeleteCmd_Executed(sender As System.Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        'TEXTO VACIO, BORRAMOS EL CONTENIDO:
        Me.ZText = String.Empty
        ' Delete is always enabled, so this also runs on an empty box. When the box held text, the
        ' ZText change reaches the TextBox and its TextChanged handler already raises
        ' ZValueChanged, so listeners receive it twice.
        Me.OnZBotonBorrarPulsado()

        'Lanzamos el evento de cambio de contenido:
        Me.OnValueChanged()

        e.Handled = True
    End Sub


    Private Sub MenuEdicionBuscarEnGoogleCmd_Executed(sender As System.Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim msg As String
        Dim caption As String
        Dim buttons As Windows.MessageBoxButton
        Dim icon As Windows.MessageBoxImage
        Dim defaultResult As Windows.MessageBoxResult
        Dim options As Windows.MessageBoxOptions

        Try
            '-------------------------------------------------------------------------------
            ' https://www.bing.com/search?q=hola
            'WEB DE MICROSOFT BING:
            '-------------------------------------------------------------------------------
            'Lanzamos el navegador con la selección preparada para la búsqueda:
            '--------------------------------------------------------------------------------

            'Sin espacios en blanco alrededor y codificado para la URL, ESTO ES PARA HACER LA BÚSQUEDA:
            Dim seleccionado As String = Me.TextBoxDirectorio.SelectedText
            seleccionado = seleccionado.Trim
            ' The text is trimmed and then percent-encoded so path characters survive the query
            ' string. For example, " C:\Temp " becomes "C%3A%5CTemp" and the link ends
            ' "?q=C%3A%5CTemp&form=NPCTXT". A selection of only spaces gives an empty query.
            seleccionado = Uri.EscapeDataString(seleccionado)
            Dim link As String = String.Format("https://www.bing.com/search?q={0}&form=NPCTXT", seleccionado)
            ' Using disposes the launcher once Execute returns. Any failure in building or
            ' launching the link falls to the Catch below.
            Using li As New LanzarLinkProcessStartGalvarel(link)
                li.Execute()
            End Using

        Catch ex As Exception

            'configuramos el mensaje de error:
            caption = "Error"
            ' A failure is shown to the user in a modal box instead of being thrown on. The
            ' command is still marked handled.
            buttons = MessageBoxButton.OK
            icon = MessageBoxImage.Error
            defaultResult = MessageBoxResult.OK
            options = MessageBoxOptions.None

            'generamos el mensaje completo para auditoría:
            'NOTA IMPORTANTE:
            'Pasamos al módulo de error el VERDADERO NOMBRE Y ESPACIO DE NOMBRES
            'de ESTA CLASE, que es donde se ha producido el error:
            Using conv As New StringWriter
                ' GetCurrentMethod gives the module, declaring type and name of this handler for
                ' the first line of the report.
                conv.WriteLine(
                   "ERROR EN: >{0}>{1}>{2}",
                     MethodBase.GetCurrentMethod.Module.Name,
                     MethodBase.GetCurrentMethod.DeclaringType.Name,
                     MethodBase.GetCurrentMethod.Name
                     )
                ' The local clock is converted to UTC.
                conv.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                conv.WriteLine("DESCRIPCION  : ")
                conv.WriteLine("El proceso de búsqueda en BING ha fallado.")
                conv.WriteLine("Error no previsto.")
                conv.WriteLine("Mensaje de error del sistema:")
                conv.WriteLine("[{0}]", ex.Message)

                conv.WriteLine("/Eof")

                'Configuramos el cuadro de error 
                'con el texto de error completo para el log:
                conv.Flush()
                msg = conv.ToString
            End Using

            MessageBox.Show(msg, caption, buttons, icon, defaultResult, options)

        End Try

        e.Handled = True
    End Sub

#End Region 'Menu

#Region "Contextual Menu"


    ''' <summary>
    ''' Info:
    ''' Este sub sirve para abrir el dialogo de apertura para construir
    ''' desde otra aplicación un control de este tipo y abrirlo con el 
    ''' diálogo que tiene el control.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ZOpenBusquedaFicherosDialog()
        AccionMenuArchivoOpen()
    End Sub

    Private Sub MenuArchivoOpenCmd_Executed(sender As System.Object, e As System.Windows.Input.ExecutedRoutedEventArgs)

        'Invocamos al método que lanza el dialogo:
        AccionMenuArchivoOpen()

        e.Handled = True
    End Sub

    Private Sub AccionMenuArchivoOpen()
        Dim form As New WindowOpenFolderDialog

        ' The dialog starts from the current text. An empty box leaves the dialog at its own
        ' starting path.
        If TextBoxDirectorio.Text.Length > 0 Then
            form.ZSelectedPath = TextBoxDirectorio.Text
        End If

        ' ShowDialog returns a nullable Boolean. Comparing it with True treats both False and
        ' Nothing as a cancel, and a cancel leaves ZText as it was.
        If form.ShowDialog = True Then
            Me.ZText = form.ZText
        End If

        ' This is raised on cancel as well as on accept.
        Me.OnZBotonExaminarDiscoPulsado()

    End Sub


    Private Sub MenuArchivoOpenCmd_CanExecute(sender As System.Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

#End Region


#Region "Drag and Drop"

    ''' ----------------------------------------------------------
    ''' PARA SOPORTAR EL DRAG AND DROP
    ''' TENEMOS QUE TENER UNA PROPIEDAD DE
    ''' DIRECTORIO STRING AQUÍ, EN ESTE USER CONTROL
    ''' QUE SERÁ DONDE SE USE EL CONTROL CON D/D
    ''' ----------------------------------------------------------


#Region "Propiedades - Dependency Property - Evento"

#Region "Fichero - String"

    ''' <summary>
    ''' Indica el valor del directorio en formato String.
    ''' </summary>
    ''' <remarks>
    ''' Uso de namespace xmlns:ZC="clr-namespace:Wpf_Dll_Libreria_2024;assembly=Wpf_Dll_Libreria_2024"
    ''' Y dentro del control UC_OpenFolder2024 su propiedad ZText
    ''' ZC:UC_OpenFolder2024 ZText="..."
    ''' </remarks>
    Public Property ZText() As String
        Get
            ' Convert.ToString turns Nothing into String.Empty, so this getter never returns
            ' Nothing, even after the property has been set to Nothing.
            Return Convert.ToString(GetValue(ZTextProperty))
        End Get
        Set(ByVal value As String)
            SetValue(ZTextProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Identifica el DependencyProperty del ZText.
    ''' </summary>
    ''' <remarks>Es una propiedad mandatory, o sea aunque está como en blanco,
    ''' es un valor obligatorio, no se permite el estado NULL.</remarks>
    Public Shared ReadOnly ZTextProperty As DependencyProperty =
        DependencyProperty.Register(
        "ZText",
        GetType(System.String),
        GetType(UC_OpenFolder2024),
        New PropertyMetadata(String.Empty, AddressOf OnZTextPropertyChanged))


    ''' <summary>
    ''' Callback que se ejecuta cuando el valor del DependencyProperty ha cambiado.
    ''' Es el que será llamado desde el framework de Controles DependencyProperty
    ''' el valor de la propiedad Text en el textbox a su vez, se pone en un proceso
    ''' de conversión y validación.
    ''' </summary>
    ''' <param name="target">El objecto dependiente que ha cambiado.</param>
    ''' <param name="e">Argumentos del evento.</param>
    ''' <remarks></remarks>
    Private Shared Sub OnZTextPropertyChanged(
                ByVal target As DependencyObject,
                ByVal e As DependencyPropertyChangedEventArgs)

        Dim ucDirectorio As UC_OpenFolder2024 = TryCast(target, UC_OpenFolder2024)
        'New valor de la propiedad a modificar en Text del TextBox:
        If e.NewValue Is Nothing Then
            ' If ZText is set to Nothing, the TextBox is emptied, as the ZText getter reports an
            ' empty string, and the callback stops here.
            If ucDirectorio IsNot Nothing AndAlso ucDirectorio.TextBoxDirectorio IsNot Nothing Then
                ucDirectorio.TextBoxDirectorio.Text = String.Empty
            End If
            Exit Sub
        End If

        If ucDirectorio Is Nothing Then
            Exit Sub
        End If

        'Modificamos el control (uc) del Textbox asignándolo a su propiedad Text:
        If ucDirectorio.TextBoxDirectorio IsNot Nothing Then
            ' Writing Text raises TextChanged, whose handler writes the same string back to ZText.
            ' The value is equal, so the property system does not call this callback again, and
            ' the round trip stops after one pass.
            ucDirectorio.TextBoxDirectorio.Text = e.NewValue.ToString
        End If

    End Sub

#End Region 'Fichero - String

#Region "Propiedades que pone el XAML de quien usa el control"

    Private campoPathPredefinido As String = String.Empty

    ''' <summary>
    ''' Directorio con el que empieza el control: se escribe en ZText.
    ''' </summary>
    Public Property PathPredefinido As String
        Get
            Return campoPathPredefinido
        End Get
        Set(value As String)
            campoPathPredefinido = value
            Me.ZText = value
        End Set
    End Property

    ''' <summary>
    ''' Si el TextBox del directorio empieza en sólo lectura.
    ''' </summary>
    Public Property InicializarSoloLectura As Boolean
        Get
            Return Me.TextBoxDirectorio.IsReadOnly
        End Get
        Set(value As Boolean)
            Me.TextBoxDirectorio.IsReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' Título que se muestra encima del directorio; sin título no se muestra.
    ''' </summary>
    Public Property ZTitulo As String
        Get
            Return Me.TextBlockTitulo.Text
        End Get
        Set(value As String)
            Me.TextBlockTitulo.Text = value
            Me.TextBlockTitulo.Visibility = If(String.IsNullOrEmpty(value), Visibility.Collapsed, Visibility.Visible)
        End Set
    End Property

    ''' <summary>
    ''' Color de fondo del control (DependencyProperty para poder usar DynamicResource).
    ''' </summary>
    Public Property ZColorFondo As Brush
        Get
            Return CType(GetValue(ZColorFondoProperty), Brush)
        End Get
        Set(value As Brush)
            SetValue(ZColorFondoProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ZColorFondoProperty As DependencyProperty =
        DependencyProperty.Register("ZColorFondo", GetType(Brush), GetType(UC_OpenFolder2024),
        New PropertyMetadata(Nothing, Sub(target, e) DirectCast(target, UC_OpenFolder2024).Background = CType(e.NewValue, Brush)))

    ''' <summary>
    ''' Color del texto del control, el del título (DependencyProperty para poder usar DynamicResource).
    ''' </summary>
    Public Property ZColorForeGround As Brush
        Get
            Return CType(GetValue(ZColorForeGroundProperty), Brush)
        End Get
        Set(value As Brush)
            SetValue(ZColorForeGroundProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ZColorForeGroundProperty As DependencyProperty =
        DependencyProperty.Register("ZColorForeGround", GetType(Brush), GetType(UC_OpenFolder2024),
        New PropertyMetadata(Nothing, Sub(target, e) DirectCast(target, UC_OpenFolder2024).Foreground = CType(e.NewValue, Brush)))

#End Region

#End Region

#Region "Controles del user control"

#Region "Text Box Directorio"

    ''' <summary>
    ''' This fires on every keystroke. It also fires after any ZText assignment reaches the TextBox,
    ''' so ZValueChanged follows typing, drops, dialog picks and ZClear alike.
    ''' </summary>
    Private Sub TextBoxDirectorio_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles TextBoxDirectorio.TextChanged
        Me.ZText = Me.TextBoxDirectorio.Text

        Me.OnValueChanged()
    End Sub


    ''' <summary>
    ''' Info:
    ''' Método privado que está asociado al MouseLeave del textbox.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TextBoxDirectorio_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)
        If TextBoxDirectorio Is Nothing Then
            Exit Sub
        ElseIf TextBoxDirectorio.Text.Length = 0 Then
            Exit Sub
        End If

        '------------------------------------------------------------------
        'Establecemos un selection start para que no se seleccione el 
        'contenido del control con el mouse MOVER RECORRER RUEDA.
        '------------------------------------------------------------------
        Me.TextBoxDirectorio.SelectionStart = Me.TextBoxDirectorio.Text.Length - 1
        ' The line above put the caret before the last character; for "C:\" (length 3) the start
        ' is 2. The empty-text exit above keeps the start from becoming -1. Any selection is lost
        ' when the pointer leaves the box.
        Me.TextBoxDirectorio.SelectionLength = 0

    End Sub

    Public Sub ZClear()
        ' This goes through the TextBox, so ZText and ZValueChanged follow through TextChanged.
        ' Unlike Delete, it does not raise ZBotonBorrarPulsado.
        TextBoxDirectorio.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Returns Nothing when validation fails or when anything throws, so callers never see an
    ''' exception from here.
    ''' </summary>
    Public Function ZToDirectoryInfo() As DirectoryInfo
        Dim salida As DirectoryInfo

        Try
            If ZIsValid() Then
                salida =
                    New DirectoryInfo(TextBoxDirectorio.Text)
            Else
                salida = Nothing
            End If


        Catch ex As Exception
            salida = Nothing
        End Try

        Return salida
    End Function

    ''' <summary>
    ''' Text made only of spaces counts as empty, as does a missing TextBox.
    ''' </summary>
    Public Function IsEmpty() As Boolean
        If TextBoxDirectorio Is Nothing Then
            Return True
        End If

        If String.IsNullOrWhiteSpace(TextBoxDirectorio.Text) Then
            Return True
        Else
            Return False
        End If


    End Function

    Public Function ZValidate() As ValidationResult
        If Me.TextBoxDirectorio Is Nothing Then
            ' A missing TextBox gives a failed result instead of an exception.
            Return New ValidationResult(False, "El control (TextBoxDirectorio) tiene un valor NULL")
        End If

        Dim result As ValidationResult

        ' A new rule is created and disposed on each call, and the current culture is passed to
        ' it.
        Using vr As New StringConvertToDirectoryInfoValidationRule
            result =
                vr.Validate(
                    TextBoxDirectorio.Text,
                    CultureInfo.CurrentCulture
                    )
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Nothing is cached: every read runs ZValidate again against the current text.
    ''' </summary>
    Public ReadOnly Property ZIsValid As Boolean
        Get
            Return ZValidate.IsValid
        End Get
    End Property


#End Region 'Text Box Directorio

#End Region 'Controles del user control


#Region "Drag and Drop Feature"

    ''' <summary>
    ''' Info:
    ''' Capturamos el evento de mover el mouse.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="args"></param>
    ''' <remarks></remarks>
    Private Sub EhPreviewDragOverDirectorio(
            sender As Object,
            args As System.Windows.DragEventArgs)

        ' Si hay información en el clipboard que sea asimilable a directorio aquí se declara el OK
        ' para poder soltar en el textbox.

        If Not String.IsNullOrWhiteSpace(GetDirectorioArrastrado(args)) Then
            ' Copy is offered only when the data resolves to an existing folder, or to a file
            ' whose folder is used. DragEnter applies the same rule.
            args.Effects = DragDropEffects.Copy
        Else
            args.Effects = DragDropEffects.None
        End If

        ' The event is marked handled so the TextBox's own drag handling does not override the
        ' effect chosen here.
        args.Handled = True

    End Sub


    ''' <summary>
    ''' Info:
    ''' Capturamos el evento de mover el mouse.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="args"></param>
    ''' <remarks></remarks>
    Private Sub EhPreviewDragEnter(
                    ByVal sender As Object,
                    ByVal args As System.Windows.DragEventArgs)

        ' Si hay información en el clipboard que sea asimilable a directorio aquí se declara el OK
        ' para poder soltar en el textbox.

        If Not String.IsNullOrWhiteSpace(GetDirectorioArrastrado(args)) Then
            args.Effects = DragDropEffects.Copy
        Else
            args.Effects = DragDropEffects.None
        End If

        args.Handled = True

    End Sub

    ''' <summary>
    ''' Info:
    ''' Captura del evento de soltar en el foco.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="args"></param>
    ''' <remarks></remarks>
    Private Sub EhPreviewDropDirectorio(
        sender As Object,
        args As System.Windows.DragEventArgs)

        Dim dirArrastrado As String = Me.GetDirectorioArrastrado(args)

        If Not String.IsNullOrWhiteSpace(dirArrastrado) Then
            ' Nothing or blank means no existing folder or file was found, so the text is left as
            ' it was.
            Me.ZText = dirArrastrado
        End If

        args.Handled = True

    End Sub

    ''' <summary>
    ''' Info:
    ''' Método auxiliar para devolver un String con
    ''' el Directorio informado.
    ''' Este método se puede usar en los métodos PreviewDrop y PreviewDragOver.
    ''' Si devuelve nothing, NO HAY un directorio válido.
    ''' </summary>
    ''' <param name="args">Llega argumentos de DragEventArgs.</param>
    ''' <returns>Sale con un directorio válido o NOTHING.</returns>
    ''' <remarks></remarks>
    Private Function GetDirectorioArrastrado(args As System.Windows.DragEventArgs) As String
        Dim datos As String
        Dim stringItems() As String
        'Vemos si hay una carpeta o directorio soltado

        'Podría ser texto en vez de un fichero, comprobamos inicialmente SOLO SI
        'únicamente hay UN DIRECTORIO:

        datos = String.Empty
        If args.Data.GetDataPresent(DataFormats.FileDrop, True) Then
            stringItems =
                TryCast(args.Data.GetData(DataFormats.FileDrop, True), String())

            ' Only a drop of exactly one item is taken. Several files fall through to the
            ' plain-text format below.
            If stringItems.Length = 1 Then
                'ES UN DIRECTORIO ¿O SERÁ UN FICHERO?:
                datos = stringItems(0)
            End If
        End If

        'Comprobamos si es una cadena de texto válida:
        If String.IsNullOrWhiteSpace(datos) Then
            ' Plain text is accepted too, so a dragged path string is treated the same as a
            ' dropped folder.
            If args.Data.GetDataPresent(DataFormats.Text, True) Then
                datos = TryCast(args.Data.GetData(DataFormats.Text, True), String)
            End If
        End If

        'Por defecto indicamos que el directorio no es válido:
        GetDirectorioArrastrado = Nothing

        'VEMOS SI ES DIRECTORIO Y/O FICHERO:
        If Not String.IsNullOrWhiteSpace(datos) Then
            Try
                Dim di As New DirectoryInfo(datos)
                ' Refresh reads the current state of the disk before Exists is checked.
                di.Refresh()
                If di.Exists Then
                    ' FullName resolves relative text against the process working directory. For
                    ' example, dropped text "docs" becomes that directory's full path if a "docs"
                    ' folder exists there.
                    GetDirectorioArrastrado = di.FullName
                Else
                    ' An existing file resolves to its containing folder, so "C:\Temp\a.txt" gives
                    ' "C:\Temp". A path that is neither a folder nor a file leaves the result as
                    ' Nothing.
                    Dim fi As New FileInfo(datos)
                    fi.Refresh()
                    If fi.Exists Then
                        GetDirectorioArrastrado = fi.DirectoryName
                    End If
                End If
            Catch ex As Exception
                ' Text that cannot be read as a path (for example one holding a NUL character)
                ' is no folder, so the result stays Nothing.
            End Try

            ' This also runs on every DragEnter and DragOver. ZValueChanged therefore fires again
            ' and again while the pointer moves over the box, before any drop, and whether or not
            ' the path exists.
            Me.OnValueChanged()

        End If

    End Function


#End Region

#End Region 'Drag and Drop

End Class
