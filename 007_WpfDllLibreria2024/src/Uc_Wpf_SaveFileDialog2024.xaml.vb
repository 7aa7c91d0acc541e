Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Microsoft.Win32

Partial Public Class Uc_Wpf_SaveFileDialog2024

    Implements IMyTextBox


#Region "Eventos"

#Region "Evento TextChanged se lanza cuando se ha efectuado un cambio del valor del ControlLocalTextBox"

    ''' <summary>
    ''' Registro del evento enrutado 'ZTextChanged'
    ''' </summary>
    Private Shared ReadOnly ZTextChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZTextChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_SaveFileDialog2024))

    ''' <summary>
    ''' Declaración del evento que se lanzara cuando haya cambiado el valor del 'ControlLocalTextBox'
    ''' </summary>
    Public Custom Event ZTextChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZTextChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZTextChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event


    ''' <summary>
    ''' Método de disparo que dispara el Evento ValueChange
    ''' </summary>
    Protected Sub OnZTextChanged()
        ' ZTextChanged bubbles. An ancestor can listen to it with AddHandler and the same
        ' registered RoutedEvent.
        MyBase.RaiseEvent(New RoutedEventArgs(ZTextChangedEventArgs))
    End Sub

    ''' <summary>
    ''' Método manejador del evento "TextChanged" del control local del tipo TextBox
    ''' </summary>
    ''' <param name="sender">Autor del evento</param>
    ''' <param name="e">Argumentos del evento</param>
    Private Sub TextBoxEntraDirectorio_TextChanged(sender As Object, e As TextChangedEventArgs) Handles ControlLocalTextBox.TextChanged
        ' The inner TextBox.TextChanged is marked handled here, so ancestors of this control only
        ' receive ZTextChanged and never the raw event.
        OnZTextChanged()
        e.Handled = True
    End Sub

#End Region

#Region "Evento cuando se pulsa el Boton de borrar"

    ''' <summary>
    ''' Registro del evento enrutado 'ZBotonBorrarPulsado'
    ''' </summary>
    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_SaveFileDialog2024))

    ''' <summary>
    ''' Declaramos el evento que se lanzara cuando se pulse el botón de borrar
    ''' </summary>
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

    ''' <summary>
    ''' Metodo de disparo que dispara el evento 'ZBotonBorrarPulsado'
    ''' </summary>
    Protected Sub OnZBotonBorrarPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs))
    End Sub

#End Region

#Region "Eventos que se lanzan antes y despues de que se pulse el 'ShowDialog' para seleccionar el fichero"

    ''' <summary>
    ''' Registro del evento enrutado 'ZBotonShowDialogPulsadoStarting'
    ''' </summary>
    Private Shared ReadOnly ZBotonShowDialogPulsadoStartingEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonShowDialogPulsadoStarting", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_SaveFileDialog2024))

    ''' <summary>
    ''' Evento que hay que lanzar justo cuando se va a iniciar el 'ShowDialog' 
    ''' </summary>
    Public Custom Event ZBotonShowDialogPulsadoStarting As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonShowDialogPulsadoStartingEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonShowDialogPulsadoStartingEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Método de disparo que lanza el Evento 'ZBotonShowDialogPulsadoStarting'
    ''' Se debe de lanzar justo antes de iniciar el 'WSaveFileDialog2024.ShowDialog()'
    ''' de este control.
    ''' </summary>
    Protected Sub OnZBotonShowDialogPulsadoStarting()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonShowDialogPulsadoStartingEventArgs))
    End Sub

    ''' <summary>
    ''' Registro del evento enrutado 'ZBotonShowDialogPulsadoCompleted'
    ''' </summary>
    Private Shared ReadOnly ZBotonShowDialogPulsadoCompletedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonShowDialogPulsadoCompleted", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_SaveFileDialog2024))

    ''' <summary>
    ''' Evento que hay que lanzar justo cuando se han cerrado el 'ShowDialog'
    ''' con el cuadro de dialogo 'SaveFileDialog'
    ''' </summary>
    Public Custom Event ZBotonShowDialogPulsadoCompleted As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonShowDialogPulsadoCompletedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonShowDialogPulsadoCompletedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Método de disparo que lanza el Evento 'ZBotonShowDialogPulsadoCompleted'
    ''' Se debe de lanzar justo despues de ejecutar el 'WSaveFileDialog2024.ShowDialog()'
    ''' de este control.
    ''' </summary>
    Protected Sub OnZBotonShowDialogPulsadoCompleted()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonShowDialogPulsadoCompletedEventArgs))
    End Sub

#End Region

#End Region


#Region "Constructor de la clase (Inicialización del entorno)"

    ''' <summary>
    ''' Constructor por defecto de la clase
    ''' </summary>
    Public Sub New()
        ' Esta llamada es exigida por el diseñador.
        InitializeComponent()

        ' Inicializar los estados internos de la vista

        'Ocultamos el botón 'ButtonError'
        Me.ButtonError.Visibility = Visibility.Hidden

        'El control local 'TextBox' heredado por 'IMyTextBox' deshabilito por defecto el SpellCheck
        Me.ZSpellCheck = False

        'Inicializo el campo de propiedad 'ZHayErrores'
        Me.ZResetError()
    End Sub

#End Region


#Region "Implementación del Interface 'IMyTextBox'"

#Region "Implementación de las propiedades, eventos y métodos publicos del interface [IMyTextBox]"

#Region "Implementación de la propiedad [Text]"

    ''' <summary>
    ''' Registro del evento enrutado 'ZValueChanged'
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_SaveFileDialog2024))

    ''' <summary>
    ''' The interface event maps to a bubbling routed event, so consumers of IMyTextBox attach
    ''' through AddHandler instead of RaiseEvent.
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler Implements IMyTextBox.ZValueChanged
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event


    ''' <summary>
    ''' Dispara el evento 'ZValueChanged' para notificar que el valor ha cambiado.
    ''' </summary>
    Protected Sub OnValueChanged()
        MyBase.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub


    ''' <summary>
    ''' Metodo manejador de evento que se lanza cuando el <see cref="ControlLocalTextBox"/>
    ''' ha cambiado su estado interno. <see cref="MyTextBox.ZTextChanged"/>
    ''' </summary>
    ''' <param name="sender">Autor del evento</param>
    ''' <param name="e">Argumentos del evento</param>
    Private Sub ControlLocalTextBox_TextChanged(sender As Object, e As TextChangedEventArgs) Handles ControlLocalTextBox.TextChanged
        ' Marking the event handled keeps the raw TextChanged from bubbling beyond this control
        ' once ZValueChanged has been raised.
        OnValueChanged()
        e.Handled = True
    End Sub

#End Region

#Region "Implementación de la propiedad [SpellCheck]"
    ''' <summary>
    ''' Obtiene o establece un valor que indica si la comprobación ortográfica
    ''' está habilitada para el contenido de texto actual, que está controlado por 'ControlLocalTextBox'
    ''' </summary>
    ''' <returns>
    ''' <c>true</c> si la comprobación ortográfica está activada; de lo contrario, <c>false</c>
    ''' </returns>
    Public Property ZSpellCheck As Boolean Implements IMyTextBox.ZSpellCheck
        Get
            Return Me.ControlLocalTextBox.ZSpellCheck
        End Get
        Set(value As Boolean)
            Me.ControlLocalTextBox.ZSpellCheck = value
        End Set
    End Property
#End Region

#Region "Implementación de la propiedad [Text]"

    ''' <summary>
    ''' Elements named in XAML stay Nothing until InitializeComponent has run, so reads before that
    ''' return an empty string and writes are ignored.
    ''' </summary>
    Public Property ZText As String Implements IMyTextBox.ZText
        Get
            If Me.ControlLocalTextBox Is Nothing Then
                Return String.Empty
            End If
            Return Me.ControlLocalTextBox.ZText
        End Get
        Set(value As String)
            If Me.ControlLocalTextBox Is Nothing Then
                Exit Property
            End If
            Me.ControlLocalTextBox.ZText = value
        End Set
    End Property

#End Region

#Region "Implementación de la propiedad [IsReadOnly]"

    Public Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
        Get
            ' Returns False while there is no inner text box.
            Return If(Me.ControlLocalTextBox Is Nothing, False, Me.ControlLocalTextBox.ZIsReadOnly)
        End Get
        Set(value As Boolean)
            If Me.ControlLocalTextBox Is Nothing Then
                Exit Property
            End If
            Me.ControlLocalTextBox.ZIsReadOnly = value
        End Set
    End Property

#End Region

#Region "Implementación de la propiedad [Background]"

    Public Property ZBackground As Brush Implements IMyTextBox.ZBackground
        Get
            Return Me.ControlLocalTextBox.ZBackground
        End Get
        Set(value As Brush)
            Me.ControlLocalTextBox.ZBackground = value
        End Set
    End Property

#End Region

#Region "Implementación de la propiedad [Foreground]"

    Public Property ZForeground As Brush Implements IMyTextBox.ZForeground
        Get
            Return Me.ControlLocalTextBox.ZForeground
        End Get
        Set(value As Brush)
            Me.ControlLocalTextBox.ZForeground = value
        End Set
    End Property

#End Region

#Region "Implementación de la propiedad ['SelectionText']"

    ''' <summary>
    ''' Obtiene o establece un contenido de texto seleccionado por el usuarios.
    ''' </summary>
    ''' <returns>
    ''' Una cadena que contiene el contenido del texto seleccionado actualmente o una cadena vacía
    ''' si no hay desde que el usuario selecciona ningún texto.
    ''' </returns>
    ''' <remarks>
    ''' Esta propiedad permite acceder al texto que el usuario ha seleccionado en el 'TextBox'.
    ''' </remarks>
    Public Property ZSelectedText As String Implements IMyTextBox.ZSelectedText
        Get
            Return Me.ControlLocalTextBox.ZSelectedText
        End Get
        Set
            Me.ControlLocalTextBox.ZSelectedText = Value
        End Set
    End Property

#End Region

#Region "Implementación de la propiedad ['SelectionStart']"

    ''' <summary>
    ''' Obtiene o establece la posición del 1er carácter del texto actualmente seleccionado
    ''' </summary>
    ''' <returns>
    ''' Un 'Int32' que representa la posición del carácter que está al principio del texto
    ''' seleccionado si hay texto seleccionado. Si no hay texto seleccionado, el valor de
    ''' esta propiedad será la posición del punto de inserciones.
    ''' </returns>
    ''' <remarks>
    ''' Esta propiedad indica donde comienza el texto seleccionado en el TextBox, o donde
    ''' está colocado el cursor de inserción
    ''' </remarks>
    Public Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Get
            ' Returns 0 while there is no inner text box.
            Return If(Me.ControlLocalTextBox Is Nothing, 0, Me.ControlLocalTextBox.ZSelectionStart)
        End Get
        Set
            Me.ControlLocalTextBox.ZSelectionStart = Value
        End Set
    End Property

#End Region

#Region "Implementación de la propiedad ['SelectionLength']"

    ''' <summary>
    ''' Obtiene o establece el número de caracteres del texto seleccionado actualmente
    ''' </summary>
    ''' <returns>
    ''' Un 'Int32' que representa el número de caracteres del texto seleccionado actualmente
    ''' o el punto de inserción si no hay texto seleccionado.
    ''' </returns>
    ''' <remarks>
    ''' Esta propiedad especifica la longitud de la secuencia que se ha seleccionado en el
    ''' TextBox o donde está colocado el cursor de inserción
    ''' </remarks>
    Public Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Get
            Return If(Me.ControlLocalTextBox Is Nothing, 0, Me.ControlLocalTextBox.ZSelectionLength)
        End Get
        Set
            Me.ControlLocalTextBox.ZSelectionLength = Value
        End Set
    End Property

#End Region

#Region "Implementación de la propiedad [TextWrapping]"
    ''' <summary>
    ''' Obtiene o establece si el texto se ajusta automáticamente a la siguiente línea
    ''' si se excede del ancho del el TextBox, y si se admiten saltos de línea forzados mediante la tecla ENTER
    ''' </summary>
    ''' <returns>Define como se trata el salto de línea de forma automática</returns>
    Public Property ZTextWrapping As TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            ' Returns NoWrap while there is no inner text box.
            Return If(Me.ControlLocalTextBox Is Nothing, TextWrapping.NoWrap, Me.ControlLocalTextBox.ZTextWrapping)
        End Get
        Set(value As TextWrapping)
            Me.ControlLocalTextBox.ZTextWrapping = value
        End Set
    End Property
#End Region

#Region "Implementación del método 'ScrollToEnd()'"
    ''' <summary>
    ''' Desplaza el contenido del control 'TextBox' hasta el final del contenido.
    ''' </summary>
    Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
        ' Does nothing while there is no inner text box.
        If Me.ControlLocalTextBox Is Nothing Then
            Exit Sub
        End If
        Me.ControlLocalTextBox.ZScrollToEnd()
    End Sub
#End Region

#Region "Implementación del método 'Clear()'"

    ''' <summary>
    ''' Borra todo el contenido mostrado en TextBox
    ''' </summary>
    Public Sub ZClear() Implements IMyTextBox.ZClear
        If Me.ControlLocalTextBox Is Nothing Then
            Exit Sub
        End If
        Me.ControlLocalTextBox.ZClear()
    End Sub

#End Region

#Region "Implementación del método 'CopyAll()'"
    ''' <summary>
    ''' Copia todo el contenido del texto y lo coloca en el portapapeles del sistema.
    ''' </summary>
    Public Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
        Me.ControlLocalTextBox.ZCopyAll()
    End Sub
#End Region

#Region "Implementación del método 'SelectAll()'"

    ''' <summary>
    ''' Selecciona todo el texto contenido en el TextBox
    ''' </summary>
    Public Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
        If Me.ControlLocalTextBox Is Nothing Then
            Exit Sub
        End If
        Me.ControlLocalTextBox.ZSelectAll()
    End Sub

#End Region

#End Region

#Region "Implementación de las instrucciones y métodos privados de este interface"

    ''' <summary>
    ''' Delegado el a instrucción 'ShowDialog()' 
    ''' es el que se encarga de obtener el nuevo texto seleccionado, y lo mete dentro del componente
    ''' visual 'IMyTextBox', que se toma del 'ControlLocalTextBox'
    ''' </summary>
    Private Sub MenuFicheroSaveCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' Starting is raised before the dialog opens and Completed after it closes, whether the
        ' user accepted or cancelled, so handlers must check ZText or ZHayErrores to know if a
        ' name was chosen.
        Me.OnZBotonShowDialogPulsadoStarting()
        Me.AccionButtonEligeFichero()
        Me.OnZBotonShowDialogPulsadoCompleted()
        ' Marking the command handled stops it from reaching command bindings of ancestor
        ' elements.
        e.Handled = True
    End Sub

    Private Sub MenuFicheroSaveCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        ' The pick button is never disabled by this binding, not even when ZIsReadOnly is true.
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The visual error state is reset before ZBotonBorrarPulsado is raised, so its handlers
    ''' already see an empty text and a hidden error button. DescripcionDelError is not touched
    ''' here, so ZHayErrores keeps whatever ZSetError last stored.
    ''' </summary>
    Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZText = String.Empty
        Me.ButtonError.ZParpadeoStop()
        Me.ButtonError.Visibility = Visibility.Hidden
        Me.ButtonError.ToolTip = String.Empty
        Me.OnZBotonBorrarPulsado()
        e.Handled = True
    End Sub

#End Region

#End Region


#Region "Control de errores"

    ''' <summary>
    ''' Metodo '[Get]' que pregunta si el nombre de fichero está vacío
    ''' </summary>
    ''' <returns>Valor booleano con el resultado</returns>
    Public Function ZIsEmpty() As Boolean
        Return String.IsNullOrWhiteSpace(Me.ZText)
    End Function

    ''' <summary>
    ''' Descripción del error producido
    ''' </summary>
    Private Property DescripcionDelError As String

    ''' <summary>
    ''' Metodo '[Get]' que pregunta si hay errores en el nombre de fichero
    ''' </summary>
    ''' <returns>Valor booleano con el resultado</returns>
    Public ReadOnly Property ZHayErrores As Boolean

        Get
            ' ZSetError sets DescripcionDelError and only ZResetError or a successful validation
            ' clear it. A failure found by ZValidarLaEntrada only shows the error button, so a
            ' visible error button counts as an error too.
            Return Not String.IsNullOrWhiteSpace(Me.DescripcionDelError) OrElse Me.ButtonError.Visibility = Visibility.Visible
        End Get

    End Property

    ''' <summary>
    ''' Metodo '[Set]' para insertar un nuevo error de usuario
    ''' </summary>
    ''' <param name="mensaje"></param>
    Public Sub ZSetError(mensaje As String)

        'Anotar la causa del Error
        Me.DescripcionDelError = mensaje

        'Mostrar el boton del error
        Me.ButtonError.ToolTip = mensaje
        ' The message is kept in two places, the tooltip and DescripcionDelError, and
        ' ButtonError_Click reads the second one.
        Me.ButtonError.Visibility = Visibility.Visible

    End Sub

    ''' <summary>
    ''' Reset de un error en el control del nombre de fichero
    ''' </summary>
    Public Sub ZResetError()

        'Borrar la anotación de la descripción del error
        Me.DescripcionDelError = String.Empty

        'Ocultar el boton del error
        Me.ButtonError.ZParpadeoStop()
        Me.ButtonError.ToolTip = "[Error] El nombre de fichero tiene algún error [Normalmente esta vacío]"
        ' A generic tooltip is left on the hidden button instead of an empty one. The constructor
        ' also calls this method to start with no error.
        Me.ButtonError.Visibility = Visibility.Hidden

    End Sub

#Region "Accion del click sobre el boton que indica la presencia de un error"

    ''' <summary>
    ''' An explicit description from ZSetError takes priority. Otherwise the generic help text is
    ''' shown, and this includes failures found by ZValidarLaEntrada, because those only set the
    ''' tooltip.
    ''' </summary>
    Private Sub ButtonError_Click(sender As Object, e As RoutedEventArgs)

        'Variable local para formar el contenido del mensaje
        Dim cadenaMsg As String

        'Determinar si las tiene
        If (String.IsNullOrWhiteSpace(Me.DescripcionDelError)) Then

            'No tiene descripción explicita
            cadenaMsg = Me.AccionComponerMensajeParaButtonError()

        Else

            'Si tiene la cadena de errores anotadas
            cadenaMsg = Me.DescripcionDelError

        End If

        'Mostrar el texto
        MessageBox.Show(cadenaMsg, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)

        e.Handled = True

    End Sub

    ''' <summary>
    ''' The help text covers both causes of failure in ZValidarLaEntrada: a missing name and a name
    ''' that already exists on disk. Each WriteLine ends with Environment.NewLine.
    ''' </summary>
    Private Function AccionComponerMensajeParaButtonError() As String

        Using bloque_StringWriter As New IO.StringWriter()

            'Componer la descripción del problema
            bloque_StringWriter.WriteLine("Descripción")
            bloque_StringWriter.WriteLine("Este control se usa para introducir un nombre de fichero que NO exista en el disco")
            bloque_StringWriter.WriteLine("Con objeto de grabar un texto, sin peligro de sobrescribir alguna información.")
            bloque_StringWriter.WriteLine("-")
            bloque_StringWriter.WriteLine("Problema")
            bloque_StringWriter.WriteLine("O bien, falta introducir un nombre de fichero")
            bloque_StringWriter.WriteLine("O bien, el nombre de fichero introducido existe en el disco")
            bloque_StringWriter.WriteLine("/ Eof")
            bloque_StringWriter.Flush()

            'Devolver la carta
            Return bloque_StringWriter.ToString

        End Using

    End Function

#End Region

#End Region

#Region "Implementacion del rellenado del Nombre de fichero, al seleccionar su input"

    ''' <summary>
    ''' Estado interno que indica si se debe de añadir la extensión por defecto en el caso de que
    ''' no se cumplimente el nombre del fichero con la extension requerida
    ''' </summary>
    Public Property ZAddExtension As Boolean = True


    ''' <summary>
    ''' Campo local donde guardamos la propiedad 'ZDefaultExt'
    ''' </summary>
    Private CampoZDefaultExt As String = String.Empty


    ''' <summary>
    ''' Define una cadena que representa la extensión del archivo predeterminada que se va a usar para guardar un archivo.
    ''' </summary>
    Public Property ZDefaultExt As String
        Get
            Return Me.CampoZDefaultExt
        End Get
        Set(value As String)

            ' Null or whitespace clears the default extension, so the property never returns
            ' Nothing.
            If String.IsNullOrWhiteSpace(value) Then
                Me.CampoZDefaultExt = String.Empty
                Exit Property
            End If

            ' A leading dot is added when missing, so "txt" is stored as ".txt" and ".txt" stays
            ' unchanged.
            If value.StartsWith("."c) = False Then
                value = "." + value
            End If

            Me.CampoZDefaultExt = value

        End Set
    End Property


#Region "Accion: Eligir nombre de fichero que no exista en el disco"

    ''' <summary>
    ''' Accion de eliguir un fichero, que NO exista en el disco
    ''' </summary>
    Private Sub AccionButtonEligeFichero()

        ' The previous error is hidden before the dialog opens. If the dialog is cancelled it
        ' stays hidden, even though the text box keeps the old name.
        Me.ButtonError.ZParpadeoStop()
        Me.ButtonError.Visibility = Visibility.Hidden

        ' CheckFileExists is False because the dialog must accept names that do not exist yet.
        ' When the user types no extension, the dialog appends DefaultExt only if ZAddExtension is
        ' True.
        Dim ventana As New SaveFileDialog With {
            .Title = "Escribe un nombre de fichero que NO exista",
            .CheckFileExists = False,
            .ValidateNames = True,
            .AddExtension = Me.ZAddExtension,
            .DefaultExt = Me.ZDefaultExt
        }

        ' The dialog is pre-filled only when there is already a name, so an empty box opens the
        ' dialog with no suggestion.
        If Me.ControlLocalTextBox.ZText.Length > 0 Then

            ventana.FileName = Me.ControlLocalTextBox.ZText

        End If

        Dim respuestaUsuario As Boolean?
        respuestaUsuario = ventana.ShowDialog

        ' ShowDialog returns a Nullable Boolean; both False and Nothing count as a cancel and
        ' leave the text unchanged.
        If respuestaUsuario Then

            'Validar e insertar el nombre de fichero seleccionado
            Me.ZValidarLaEntrada(ventana.FileName)

        End If

    End Sub

#End Region

#End Region

#Region "Validar la entrada del nombre de fichero que es nuevo"

    ''' <summary>
    ''' Validacion del Nombre de fichero que es nuevo
    ''' </summary>
    Public Function ZValidarLaEntrada() As Boolean

        ' This overload validates whatever is currently in the text box, using the same rules and
        ' visual updates as the overload that takes a name.
        Return Me.ZValidarLaEntrada(Me.ControlLocalTextBox.ZText)

    End Function


    ''' <summary>
    ''' Comprueba si se admiten o no ficheros que ya existan en el disco.
    ''' </summary>
    ''' <value>
    ''' <c>true</c> si solo se pueden añadir ficheros nuevos; de lo contrario, <c>false</c>
    ''' </value>
    ''' <remarks>
    ''' Esta propiedad controla el error que da cuando el fichero exista en el disco duro.
    ''' Se usara el método <see cref="ZValidarLaEntrada()"/> para confirmar o denegar el
    ''' nombre de fichero introducido.
    ''' </remarks>
    Public Property ZSoloAdmitirFicherosNuevos As Boolean = True


    ''' <summary>
    ''' A name fails when it is blank, or when ZSoloAdmitirFicherosNuevos is true and a file with
    ''' that name already exists. On failure the text box is emptied, so the rejected name is not
    ''' kept; on success it is written into the text box.
    ''' </summary>
    Public Function ZValidarLaEntrada(paramNombreFichero As String) As Boolean

        'Variables locales
        Dim resultadoEsCorrecto As Boolean = True
        Dim resultado_MensajeError As String = String.Empty

        'Validar la cadena introducida
        If String.IsNullOrWhiteSpace(paramNombreFichero) Then

            'Hay errores, en el texto introducido
            resultadoEsCorrecto = False
            ' The blank check runs first, so File.Exists is only called with a non-blank name.
            resultado_MensajeError = "Falta el nombre del fichero. No se admiten cadenas vacías"

        End If

        If (resultadoEsCorrecto = True) Then

            If (Me.ZSoloAdmitirFicherosNuevos) Then

                ' File.Exists returns False for a directory path, for an invalid path and when
                ' access is denied, so those names pass this check. A relative name is resolved
                ' against the current working directory.
                If (IO.File.Exists(paramNombreFichero)) Then

                    'Ya existe un fichero con ese nombre, en el disco duro
                    resultadoEsCorrecto = False
                    resultado_MensajeError = "Este fichero Ya existe en el disco. Solo se admiten ficheros nuevos"

                End If

            End If

        End If

        'Actualizar el estado visual del control, y transmitir el texto validado a 'Me.ControlLocalTextBox.Text'
        If (resultadoEsCorrecto) Then

            'Borrar el Error si lo hubiera
            Me.DescripcionDelError = String.Empty
            Me.ButtonError.ZParpadeoStop()
            Me.ButtonError.Visibility = Visibility.Hidden
            ' Unlike ZResetError, this leaves an empty tooltip on the hidden button.
            Me.ButtonError.ToolTip = String.Empty

            'Anotar la cadena introducida
            Me.ControlLocalTextBox.ZText = paramNombreFichero

        Else

            'Mostrar Error en el control
            Me.ButtonError.Visibility = Visibility.Visible
            ' Blinking starts only after the button is visible; ZSetError shows the button without
            ' blinking.
            Me.ButtonError.ZParpadeoStart()

            'Borrar el nombre introducido
            Me.ControlLocalTextBox.ZText = String.Empty

            'Mostrar el texto de la causa
            Me.ButtonError.ToolTip = resultado_MensajeError

        End If

        'Devolver resultado
        Return resultadoEsCorrecto

    End Function

    ''' <summary>
    ''' This check uses an external validation rule and changes neither the text nor the error
    ''' button. Because it is Friend, only code in this assembly can call it.
    ''' </summary>
    Friend Function Validate() As ValidationResult

        'Control local de entrada de datos
        If Me.ControlLocalTextBox Is Nothing Then
            ' A null inner text box is reported as an invalid result instead of raising an
            ' exception.
            Return New ValidationResult(False, "El control (ControlLocalTextBox) tiene un valor NULL")
        End If

        'Crear el objeto que se encargara de validar la entrada del nombre de fichero
        Using validador As New Dll_Infraestructura2024.Util.NomFic.ValidationRule.StringConvertToFileInfoValidationRule

            'Realizar la validación
            Return validador.Validate(Me.ControlLocalTextBox.ZText, System.Globalization.CultureInfo.CurrentCulture)

        End Using

    End Function

    ''' <summary>
    ''' Each read runs the full validation again; the result is not cached.
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
        Get
            Return Me.Validate.IsValid
        End Get
    End Property


#End Region

End Class
