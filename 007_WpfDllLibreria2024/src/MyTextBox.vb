' Extends the WPF TextBox into a small editor with a log-style writer, a context menu of file,
' edit and tool actions, find and replace through a modeless dialog, spelling suggestions and
' drag-and-drop. Writes that may come from other threads go through Dispatcher.Invoke, and the
' Entry methods prefix each line and tint the background by severity. The context menu is rebuilt
' on every opening; each rebuild recreates the WithEvents menu fields so their Handles clauses
' follow the new items, and it replaces the single Ctrl+U command and key binding. File actions go
' to a helper object created with this control, while search state lives in the campo fields
' shared by the forward, backward and replace methods. ZText is a dependency property whose change
' callback copies its value into Text.
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Documents
Imports System.Windows.Media.Effects
Imports System.Xml.Serialization

Imports Dll_Infraestructura2024
Imports Dll_Infraestructura2024.Util.Lanzar
Imports Dll_Infraestructura2024.Util.Menus
Imports Dll_Infraestructura2024.Util.IO

''' <summary>
''' https://www.wpf-tutorial.com/custom-controls/creating-a-custom-control-based-on-textbox/
''' https://www.wpf-tutorial.com/dependency-properties/sharing-data-using-dependency-properties/
'''
'''
''' </summary>

Public Class MyTextBox
    Inherits System.Windows.Controls.TextBox
    Implements Wpf_Dll_Libreria_2024.IMyTextBox
    Implements Wpf_Dll_Libreria_2024.IMyTextBoxWriteLine

#Region "Declaraciones - CampoIU - PropiedadeIU - Constructor"

    ''' <summary>
    ''' Holds only the most recently created separator; each menu build assigns a fresh one just
    ''' before adding it, so the field is scratch space rather than a lasting reference.
    ''' </summary>
    Private Separador As System.Windows.Controls.Separator
    ''' <summary>
    ''' Stored together with keyBindingNuevo so the next menu build can remove exactly the pair it
    ''' added before; both are Nothing until the first build.
    ''' </summary>
    Private commandBindingNuevo As CommandBinding
    Private keyBindingNuevo As KeyBinding
    ''' <summary>
    ''' Created during field initialization with this control passed in, so every file action works
    ''' on this text box, and the helper keeps the current file and the pending-save flag read by
    ''' the ZMenuArchivo00 properties.
    ''' </summary>
    Private WithEvents ObjMenuArchivo As New Dll_Infraestructura2024.Util.IO.Wpf_TextBox_MenuArchivo(Me)
    ''' <summary>
    ''' The WithEvents items created here are replaced by the Inicializa methods during construction
    ''' and again on every context menu opening; assigning a WithEvents field moves its Handles
    ''' wiring to the new item.
    ''' </summary>
    Private WithEvents MenuArchivo As New System.Windows.Controls.MenuItem
    Private WithEvents MenuArchivo01Nuevo As New System.Windows.Controls.MenuItem
    Private WithEvents MenuArchivo02Open As New System.Windows.Controls.MenuItem
    Private WithEvents MenuArchivo03Insertar As New System.Windows.Controls.MenuItem
    Private WithEvents MenuArchivo04Save As New System.Windows.Controls.MenuItem
    Private WithEvents MenuArchivo05SaveAs As New System.Windows.Controls.MenuItem
    Private WithEvents MenuArchivo06OpenSoap As New System.Windows.Controls.MenuItem
    Private WithEvents MenuArchivo07SaveSoap As New System.Windows.Controls.MenuItem
    Private WithEvents MenuArchivo08Imprimir As New System.Windows.Controls.MenuItem
    Private WithEvents MenuArchivo09SendEmail As New System.Windows.Controls.MenuItem
    Private WithEvents MenuEdicion As New System.Windows.Controls.MenuItem
    Private WithEvents MenuEdicion01Deshacer As New System.Windows.Controls.MenuItem
    Private WithEvents MenuEdicion02Rehacer As New System.Windows.Controls.MenuItem
    Private WithEvents MenuEdicion03Cortar As New System.Windows.Controls.MenuItem
    Private WithEvents MenuEdicion04Copiar As New System.Windows.Controls.MenuItem
    Private WithEvents MenuEdicion05CopiarTodo As New System.Windows.Controls.MenuItem
    Private WithEvents MenuEdicion06Pegar As New System.Windows.Controls.MenuItem
    Private WithEvents MenuEdicion07Eliminar As New System.Windows.Controls.MenuItem
    Private WithEvents MenuEdicion08BuscarEnBing As New System.Windows.Controls.MenuItem
    Private WithEvents MenuEdicion09Buscar As New System.Windows.Controls.MenuItem
    Private WithEvents MenuEdicion10BuscarSiguiente As New System.Windows.Controls.MenuItem
    Private WithEvents MenuEdicion11BuscarAnterior As New System.Windows.Controls.MenuItem
    Private WithEvents MenuEdicion12Reemplazar As New System.Windows.Controls.MenuItem
    Private WithEvents MenuEdicion13ReemplazarTodo As New System.Windows.Controls.MenuItem
    Private WithEvents MenuEdicion14SeleccionarTodo As New System.Windows.Controls.MenuItem
    Private WithEvents MenuEdicion15QuitarLaSeleccion As New System.Windows.Controls.MenuItem
    Private WithEvents MenuHerramientas As New System.Windows.Controls.MenuItem
    Private WithEvents MenuHerramientas01ContarPalabras As New System.Windows.Controls.MenuItem
    Private WithEvents MenuHerramientas02Calculadora As New System.Windows.Controls.MenuItem
    Private WithEvents MenuHerramientas03Notepad As New System.Windows.Controls.MenuItem
    Private WithEvents MenuHerramientas04Navegador As New System.Windows.Controls.MenuItem

#End Region 'Declaraciones

#Region "Implementacion Interface - IMyTextBoxWriteLine"
    ''' <summary>
    ''' Inserta la cadena de texto recibida en el controlh, 
    ''' de forma que el textBox no pierde el Foco 
    ''' y que el texto se vea reflejado
    ''' SIEMPRE QUE EL TEX<BOX no sea READONLY
    ''' </summary>
    ''' <param name="paramTextoQueSeAñade"></param>
    ''' <remarks></remarks>
    Public Sub ZAppendLine(ByVal paramTextoQueSeAñade As String)
        ' Appends the text exactly as given, with no separator and no line break, unlike ZWrite
        ' and ZWriteLine. Null or empty text, or a read-only box, makes the call a no-op. It runs
        ' on the calling thread, so it needs to be called from the control's own thread.
        If String.IsNullOrEmpty(paramTextoQueSeAñade) Then
            Return
        End If
        If Me.IsReadOnly Then
            Return
        End If
        Me.AppendText(paramTextoQueSeAñade)
    End Sub

    ''' <summary>
    ''' Inserta la cadena de texto recibida en el controlh, 
    ''' de forma que el textBox no pierde el Foco 
    ''' y que el texto se vea reflejado
    ''' SIEMPRE QUE EL TEX<BOX no sea READONLY
    ''' </summary>
    ''' <param name="paramTextoQueSeAñade"></param>
    ''' <remarks></remarks>
    Public Sub ZWrite(ByVal paramTextoQueSeAñade As String)
        If String.IsNullOrEmpty(paramTextoQueSeAñade) Then
            Return
        End If
        If Me.IsReadOnly Then
            Return
        End If
        ' A space is added unless the text already ends in one: "abc" then "def" gives "abc def",
        ' and "abc " then "def" also gives "abc def". An empty box does not end in a space, so a
        ' first write there gives " def".
        If Not Me.Text.EndsWith(" "c) Then
            Me.AppendText(" ")
        End If
        Me.AppendText(paramTextoQueSeAñade)
    End Sub

    Public Sub ZWriteLine(paramTextoQueSeAñade As String)
        ' Dispatcher.Invoke runs the block synchronously on the control's thread, so worker
        ' threads can call this method; when the caller is already on that thread the block runs
        ' inline.
        Me.Dispatcher.Invoke(Sub()
                                 If String.IsNullOrEmpty(paramTextoQueSeAñade) Then
                                     Return
                                 End If
                                 If Me.IsReadOnly Then
                                     Return
                                 End If
                                 Using sw = New IO.StringWriter
                                     ' Rebuilds the whole text: a box holding only whitespace is
                                     ' dropped, otherwise a line break is added unless one is
                                     ' already at the end. Examples: "a" then "b" gives "a",
                                     ' NewLine, "b"; "a" plus NewLine then "b" gives the same; "
                                     ' " then "b" gives just "b". The new text gets no trailing
                                     ' line break, so the next call adds it.
                                     If Not String.IsNullOrWhiteSpace(Me.Text) Then
                                         If Me.Text.EndsWith(Environment.NewLine) Then
                                             sw.Write(Me.Text)
                                         Else
                                             sw.WriteLine(Me.Text)
                                         End If
                                     End If
                                     sw.Write(paramTextoQueSeAñade)
                                     sw.Flush()
                                     ' Assigning Text replaces the whole content and moves the
                                     ' caret, which is why the caret is sent to the end
                                     ' afterwards.
                                     Me.Text = sw.ToString
                                 End Using
                                 ' The nested Invoke from the UI thread runs directly; it leaves
                                 ' the caret after the text just written and gives the box focus.
                                 Me.ZScrollToEnd()
                             End Sub)

    End Sub

    Public Sub ZWriteEntryInfo(paramTextoQueSeAñade As String) Implements IMyTextBoxWriteLine.ZWriteEntryInfo
        If String.IsNullOrWhiteSpace(paramTextoQueSeAñade) Then
            Return
        End If

        ' Each entry sets the background for the whole box, so the color always reflects the most
        ' recent entry; ZClearErrror returns to this same info color.
        Dim fondo As New SolidColorBrush(Colors.WhiteSmoke)
        Me.Background = fondo
        ' The three prefixes are all nine characters wide ("[Informe]", "[Warning]", and "[Error
        ' ]" padded with two spaces), so messages line up after " - ". Whitespace-only messages
        ' return before any color change.
        paramTextoQueSeAñade = $"[Informe] - {paramTextoQueSeAñade}"
        Me.ZWriteLine(paramTextoQueSeAñade)
    End Sub

    Public Sub ZWriteEntryWarning(paramTextoQueSeAñade As String) Implements IMyTextBoxWriteLine.ZWriteEntryWarning
        If String.IsNullOrWhiteSpace(paramTextoQueSeAñade) Then
            Return
        End If

        Dim fondo As New SolidColorBrush(Colors.Lavender)
        Me.Background = fondo
        paramTextoQueSeAñade = $"[Warning] - {paramTextoQueSeAñade}"
        Me.ZWriteLine(paramTextoQueSeAñade)
    End Sub

    Public Sub ZWriteEntryError(paramTextoQueSeAñade As String) Implements IMyTextBoxWriteLine.ZWriteEntryError
        If String.IsNullOrWhiteSpace(paramTextoQueSeAñade) Then
            Return
        End If

        Dim fondo As New SolidColorBrush(Colors.Orange)
        Me.Background = fondo
        paramTextoQueSeAñade = $"[Error  ] - {paramTextoQueSeAñade}"
        Me.ZWriteLine(paramTextoQueSeAñade)
    End Sub

    ''' <summary>
    ''' Resets to the info color and empties Text; ZText and the file helper's state are left as
    ''' they are.
    ''' </summary>
    Public Sub ZClearErrror() Implements IMyTextBoxWriteLine.ZClearErrror
        Dim fondo As New SolidColorBrush(Colors.WhiteSmoke)
        Me.Background = fondo
        Me.Clear()
    End Sub
#End Region 'Implementacion Interface

#Region "Implementacion - Dependency Property"

    ''' <summary>
    ''' La método usado para el evento que ejecuta cuando
    ''' se ha cambiado el valor de la propieadad personalizada ZTex 
    ''' </summary>

    Public Shadows Custom Event ZValueChanged As RoutedEventHandler Implements IMyTextBox.ZValueChanged
        AddHandler(value As RoutedEventHandler)
            ' Handlers are stored in this element's routed event store under
            ' ZValueChangedEventArgs; the RaiseEvent block is empty, so the event fires only
            ' through OnValueChanged.
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Registered with the Bubble strategy: after this control's handlers run, the event travels up
    ''' the element tree so containing elements can handle it too.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(MyTextBox))

    Protected Sub OnValueChanged()
        Me.Dispatcher.Invoke(Sub()
                                 ' Raised inside Dispatcher.Invoke so the ZText setter can be
                                 ' called from any thread; the plain RoutedEventArgs carry no old
                                 ' or new value, so handlers read ZText themselves.
                                 Me.RaiseEvent(New RoutedEventArgs(MyTextBox.ZValueChangedEventArgs))
                             End Sub)
    End Sub


    ''' <summary>
    ''' Ejecucion cuando se produce un cambio en el control en la interface de usuario
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ControlLocalTextBox_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs) Handles Me.TextChanged
    End Sub


    ''' <summary>
    ''' The default value shows in ZText until something sets it; it is never pushed into Text,
    ''' because a PropertyChangedCallback runs only when the value actually changes.
    ''' </summary>
    Public Shared ReadOnly ZTextProperty As DependencyProperty = DependencyProperty.Register("ZText", GetType(String), GetType(MyTextBox), New PropertyMetadata("DependencyProperty - El TextBox", New PropertyChangedCallback(AddressOf OnZTextPropertyChanged)))

    ''' <summary>
    ''' TextProperty: Es la propiedad que va a hacer la conexino con los ESTILOS y Eventos como el Trigger
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ZText() As String Implements IMyTextBox.ZText
        Get
            ' Returns the dependency property value, not Text; nothing in this class copies user
            ' typing from Text back into ZText, so the two can differ after edits.
            Return CType(GetValue(Wpf_Dll_Libreria_2024.MyTextBox.ZTextProperty), String)
        End Get
        Set(ByVal value As String)
            ' Text is assigned first, then SetValue; when the value differs,
            ' OnZTextPropertyChanged assigns the same string to Text again. Both run inside Invoke
            ' so the setter works from any thread.
            Me.Dispatcher.Invoke(Sub()
                                     Me.Text = value
                                     SetValue(MyTextBox.ZTextProperty, value)
                                 End Sub)
            ' Fires after every set, even when the value was already held, whereas the dependency
            ' property callback runs only on an actual change.
            Me.OnValueChanged()
        End Set
    End Property

    Private Shared Sub OnZTextPropertyChanged(ByVal target As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)

        ' Keeps Text in step when ZText is changed by a binding, style, trigger or direct SetValue
        ' rather than by the property setter. Convert.ToString turns Nothing into an empty string.
        TryCast(target, MyTextBox).Text = Convert.ToString(e.NewValue)
    End Sub

    Public Property ZSpellCheck() As Boolean Implements IMyTextBox.ZSpellCheck
        Get
            ' The constructor turns spell checking on; the suggestion entries added when the
            ' context menu opens come from this same spell checker.
            Return Me.SpellCheck.IsEnabled
        End Get
        Set(value As Boolean)
            Me.SpellCheck.IsEnabled = value
        End Set
    End Property

    Public Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
        Get
            Return Me.IsReadOnly
        End Get
        Set(value As Boolean)
            Me.IsReadOnly = value
        End Set
    End Property


    Public Property ZBackground As Brush Implements IMyTextBox.ZBackground
        Get
            Return Me.Background
        End Get
        Set(value As Brush)
            ' Of the wrapper properties, only this setter marshals to the UI thread, so other
            ' threads can change the background; the getter and the other wrappers touch the
            ' control directly.
            Me.Dispatcher.Invoke(Sub()
                                     Me.Background = value
                                 End Sub)
        End Set
    End Property

    Public Property ZForeground As Brush Implements IMyTextBox.ZForeground
        Get
            Return Me.Foreground
        End Get
        Set(value As Brush)
            Me.Foreground = value
        End Set
    End Property


    Public Property ZSelectedText As String Implements IMyTextBox.ZSelectedText
        Get
            Return Me.SelectedText
        End Get
        Set(value As String)
            ' Assigning replaces the current selection, or inserts at the caret when nothing is
            ' selected.
            Me.SelectedText = value
        End Set
    End Property


    Public Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Get
            Return Me.SelectionStart
        End Get
        Set(value As Integer)
            ' Together with ZSelectionLength this defines the range that the find methods
            ' highlight after a match.
            Me.SelectionStart = value
        End Set
    End Property

    Public Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Get
            Return Me.SelectionLength
        End Get
        Set(value As Integer)
            Me.SelectionLength = value
        End Set
    End Property


    Public Property ZTextWrapping As TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            Return Me.TextWrapping
        End Get
        Set(value As TextWrapping)
            Me.TextWrapping = value
        End Set
    End Property

    ''' <summary>
    ''' El ToolTip del control.
    ''' </summary>
    Public Property ZToolTip As Object
        Get
            Return Me.ToolTip
        End Get
        Set(value As Object)
            Me.ToolTip = value
        End Set
    End Property

    ''' <summary>
    ''' Opciones que ponen los XAML de Uc_Wpf_TxtBoxMultiLinea2018/2019; el control sólo las guarda.
    ''' </summary>
    Public Property ZIsTraceable As Boolean
    Public Property ZVerbose As Boolean
    Public Property ZStringFileBackup As String

#End Region 'Implementacion - DependencyProperty

#Region "Implementacion Interface - IMyTextBox"


    Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
        Me.Dispatcher.Invoke(Sub()
                                 ' Select with length 0 puts the caret after the last character
                                 ' and removes any selection; with 12 characters the caret lands
                                 ' at index 12. Focus lets the caret be seen.
                                 Me.Select(Me.Text.Length, 0)
                                 Me.Focus()
                             End Sub)
    End Sub

    ''' <summary>
    ''' Clears Text only; ZText, the background and the file helper's state are untouched.
    ''' </summary>
    Public Sub ZClear() Implements IMyTextBox.ZClear
        Me.Clear()
    End Sub

    Public Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
        ' Selects everything before copying, so the whole text stays selected afterwards.
        Me.ZMenuEdicion05CopiarTodoExecute()
    End Sub

    Public Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
        Me.ZMenuEdicion14SeleccionarTodoExecute()
    End Sub

#End Region 'Implementacion - IMyTextBox


    ''' <summary>
    ''' Field initializers, including the file helper and the first set of menu items, run after
    ''' MyBase.New and before this body, so the helper already exists when the menu is built.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.InicializaComponente()
    End Sub


    ''' <summary>
    ''' https://www.codeproject.com/Articles/818792/Create-Menu-Bar-in-WPF-easily
    ''' </summary>

    Private Sub InicializaComponente()
        ' The menu built here is replaced on the first opening anyway; spell checking must be on
        ' for the suggestions added at that time.
        Me.ContextMenu = Me.GetContextMenu()
        Me.SpellCheck.IsEnabled = True
    End Sub

#Region "Obtener el contextMenu"

    Private Function GetContextMenu() As ContextMenu
        ' The Inicializa methods must run before the Add calls because each one assigns new
        ' MenuItem instances to the fields; adding first would put the items from the previous
        ' build into this menu.
        Me.InicializaMenuArchivo()
        Me.InicializaMenuEdicion()
        Me.InicializaMenuHerramientas()

        ' A new ContextMenu each time, so items from a previous opening, such as spelling
        ' suggestions, do not carry over.
        Dim menuContextual As New ContextMenu
        menuContextual.Items.Add(Me.MenuArchivo)
        menuContextual.Items.Add(Me.MenuEdicion)
        menuContextual.Items.Add(Me.MenuHerramientas)
        Return menuContextual
    End Function


    Private Sub MyTextBox_ContextMenuOpening(sender As Object, e As ContextMenuEventArgs) Handles Me.ContextMenuOpening
        ' The menu is rebuilt on every opening so that spelling suggestions from an earlier
        ' opening do not pile up. Rebuilding also reassigns every WithEvents menu field, which
        ' moves the Handles wiring to the new items. Each call replaces the command binding and
        ' key binding added by the previous one.
        Me.ContextMenu = Me.GetContextMenu()

        ' Lógica para mostrar sugerencias de RevisiónOrtografica en la posición al abrir ContextMenu
        Dim posicionCursor As Integer = Me.CaretIndex
        ' Entries are inserted from the top in order. With two suggestions, indices 0 and 1 hold
        ' the bold suggestions, 2 a separator, 3 "Ignore All", 4 a separator, and the Archivo,
        ' Edición and Herramientas menus follow from 5.
        Dim menuInsertionIndex As Integer = 0
        ' Nothing means the caret is not on a misspelled word, and the menu keeps only its three
        ' submenus.
        Dim errorOrtografico As SpellingError = Me.GetSpellingError(posicionCursor)

        If errorOrtografico IsNot Nothing Then
            For Each suggestion As String In errorOrtografico.Suggestions
                ' CorrectSpellingError with the suggestion as its parameter replaces the
                ' misspelled word; CommandTarget sends the command to this text box rather than to
                ' whatever element has focus.
                Dim replaceMenuItem As New MenuItem With {
                        .Header = suggestion,
                        .FontWeight = FontWeights.Bold,
                        .Command = EditingCommands.CorrectSpellingError,
                        .CommandParameter = suggestion,
                        .CommandTarget = Me
                    }
                ' Insert, not Add, keeps the suggestions above the three submenus.
                Me.ContextMenu.Items.Insert(menuInsertionIndex, replaceMenuItem)
                menuInsertionIndex += 1
            Next
            ' Agrega Separador
            Dim separatorMenuItem As New Separator
            Me.ContextMenu.Items.Insert(menuInsertionIndex, separatorMenuItem)
            menuInsertionIndex += 1
            ' IgnoreSpellingError tells the spell checker to ignore the word and takes no
            ' parameter.
            Dim IgnoreAllMenuItem As New MenuItem With {
                .Header = "Ignore All",
                .Command = EditingCommands.IgnoreSpellingError,
                .CommandTarget = Me
                }
            Me.ContextMenu.Items.Insert(menuInsertionIndex, IgnoreAllMenuItem)
            menuInsertionIndex += 1
            ' Agrega Separador
            Dim separatorMenuItem2 As New Separator
            ' No increment follows because nothing else is inserted after this separator.
            Me.ContextMenu.Items.Insert(menuInsertionIndex, separatorMenuItem2)
        End If
    End Sub
#End Region 'Obtener el contextMenu

#Region "Menu - Archivo"

    'https://ictdemy.com/programacion/csharp-dotnet/como-traducir-soporte-para-multiidioma-a-una-aplicacion-csharp-dotnet

    Private Shared Function EjecutarSiempreCanExecute() As Boolean
        ' Used as the CanExecute answer for the New command, so Ctrl+U and the Nuevo item are
        ' always enabled.
        Return True
    End Function

    Private Sub InicializaMenuArchivo()
        ' Fresh instances are needed on every build because a MenuItem can belong to only one
        ' parent menu at a time.
        Me.MenuArchivo = New System.Windows.Controls.MenuItem
        Me.MenuArchivo01Nuevo = New System.Windows.Controls.MenuItem
        Me.MenuArchivo02Open = New System.Windows.Controls.MenuItem
        Me.MenuArchivo03Insertar = New System.Windows.Controls.MenuItem
        Me.MenuArchivo04Save = New System.Windows.Controls.MenuItem
        Me.MenuArchivo05SaveAs = New System.Windows.Controls.MenuItem
        Me.MenuArchivo06OpenSoap = New System.Windows.Controls.MenuItem
        Me.MenuArchivo07SaveSoap = New System.Windows.Controls.MenuItem
        Me.MenuArchivo08Imprimir = New System.Windows.Controls.MenuItem
        Me.MenuArchivo09SendEmail = New System.Windows.Controls.MenuItem

        Me.MenuArchivo.Header = "Archivo"
        Me.MenuArchivo.Name = "MenuArchivo"
        ' Icon receives an empty string, so the header shows no image.
        Me.MenuArchivo.Icon = ""


        ' Only the New command goes through the command system; the other items react to Click.
        ' Ctrl+U raises ApplicationCommands.New on this control, which reaches
        ' MenuArchivo01NuevoExecuted through this binding.
        Dim command As New CommandBinding(ApplicationCommands.[New], AddressOf MenuArchivo01NuevoExecuted, AddressOf MenuArchivo01NuevoCanExecute)


        ' Each build replaces the key binding and command binding added by the previous one.
        Dim keyGestureNew As New KeyGesture(Key.U, ModifierKeys.Control, "Ctrl+U")
        Dim keyBindingNew As New KeyBinding(ApplicationCommands.[New], keyGestureNew)
        ' On the first build the stored bindings are Nothing and nothing is removed; on later
        ' builds the old pair is taken out before the new one is added, so exactly one pair is
        ' present at a time.
        If Me.keyBindingNuevo IsNot Nothing Then
            Me.InputBindings.Remove(Me.keyBindingNuevo)
            Me.CommandBindings.Remove(Me.commandBindingNuevo)
        End If
        Me.keyBindingNuevo = keyBindingNew
        Me.commandBindingNuevo = command
        Me.InputBindings.Add(keyBindingNew)
        Me.CommandBindings.Add(command)

        Me.MenuArchivo01Nuevo.Name = "MenuArchivoNuevo"
        Me.MenuArchivo01Nuevo.Header = "_Nuevo"
        Me.MenuArchivo01Nuevo.ToolTip = "Borrar el contenido del TextBox. No se borra ningún fichero"
        Me.MenuArchivo01Nuevo.InputGestureText = "Ctrl+U"
        Me.MenuArchivo01Nuevo.Visibility = Visibility.Visible
        Me.MenuArchivo01Nuevo.Icon = IconosMenuArchivo.IconoArchivoNuevo
        Me.MenuArchivo01Nuevo.Command = ApplicationCommands.[New]
        Me.MenuArchivo.Items.Add(Me.MenuArchivo01Nuevo)

        Me.MenuArchivo02Open.Name = "MenuArchivoOpen"
        Me.MenuArchivo02Open.Header = "Open"
        Me.MenuArchivo02Open.ToolTip = "Leer un documento del disco, y cargarlo en el TextBox"
        ' InputGestureText only shows text beside the header and creates no key binding; of all
        ' the gestures displayed in these menus, Ctrl+U is the only one this class binds.
        Me.MenuArchivo02Open.InputGestureText = "Ctrl+A"
        Me.MenuArchivo02Open.Visibility = Visibility.Visible
        Me.MenuArchivo02Open.Icon = IconosMenuArchivo.IconoArchivoOpen
        Me.MenuArchivo.Items.Add(Me.MenuArchivo02Open)

        Me.MenuArchivo03Insertar.Name = "MenuArchivoInsertar"
        Me.MenuArchivo03Insertar.Header = "Insertar un texto"
        Me.MenuArchivo03Insertar.ToolTip = "Insertar un documento de texto (leyéndolo del disco) en la posición del cursor."
        Me.MenuArchivo03Insertar.Visibility = Visibility.Visible
        Me.MenuArchivo03Insertar.Icon = IconosMenuArchivo.IconoArchivoInsertarTexto
        Me.MenuArchivo.Items.Add(Me.MenuArchivo03Insertar)

        'Separador
        Me.Separador = New System.Windows.Controls.Separator
        ' A new Separator is created each time because a WPF element can have only one parent, so
        ' one instance cannot appear in two places.
        Me.MenuArchivo.Items.Add(Me.Separador)

        Me.MenuArchivo04Save.Name = "MenuArchivoSave"
        Me.MenuArchivo04Save.Header = "Save"
        Me.MenuArchivo04Save.ToolTip = "Guardar un documento del disco"
        Me.MenuArchivo04Save.InputGestureText = "Ctrl+G"
        Me.MenuArchivo04Save.Visibility = Visibility.Visible
        Me.MenuArchivo04Save.Icon = IconosMenuArchivo.IconoArchivoSave
        Me.MenuArchivo.Items.Add(Me.MenuArchivo04Save)

        Me.MenuArchivo05SaveAs.Name = "MenuArchivoSaveAs"
        Me.MenuArchivo05SaveAs.Header = "Save As"
        Me.MenuArchivo05SaveAs.ToolTip = "Guardar un documento del disco"
        Me.MenuArchivo05SaveAs.InputGestureText = "Ctrl+Shift+S"
        Me.MenuArchivo05SaveAs.Visibility = Visibility.Visible
        Me.MenuArchivo05SaveAs.Icon = IconosMenuArchivo.IconoArchivoSaveAs
        Me.MenuArchivo.Items.Add(Me.MenuArchivo05SaveAs)

        'Separador
        Me.Separador = New System.Windows.Controls.Separator
        Me.MenuArchivo.Items.Add(Me.Separador)

        Me.MenuArchivo06OpenSoap.Name = "MenuArchivoOpenSoap"
        Me.MenuArchivo06OpenSoap.Header = "Open Soap"
        Me.MenuArchivo06OpenSoap.ToolTip = "Leer un documento del disco en formato Soap"
        Me.MenuArchivo06OpenSoap.Visibility = Visibility.Visible
        ' Open Soap and Save Soap start disabled, and their Click handlers only play a beep.
        Me.MenuArchivo06OpenSoap.IsEnabled = False
        Me.MenuArchivo06OpenSoap.Icon = IconosMenuArchivo.IconoArchivoOpenSoap
        Me.MenuArchivo.Items.Add(Me.MenuArchivo06OpenSoap)

        Me.MenuArchivo07SaveSoap.Name = "MenuArchivoSaveSoap"
        Me.MenuArchivo07SaveSoap.Header = "Save Soap"
        Me.MenuArchivo07SaveSoap.ToolTip = "Guardar un documento del disco en formato Soap"
        Me.MenuArchivo07SaveSoap.Visibility = Visibility.Visible
        Me.MenuArchivo07SaveSoap.IsEnabled = False
        Me.MenuArchivo07SaveSoap.Icon = IconosMenuArchivo.IconoArchivoSaveSoap
        Me.MenuArchivo.Items.Add(Me.MenuArchivo07SaveSoap)

        'Separador
        Me.Separador = New System.Windows.Controls.Separator
        Me.MenuArchivo.Items.Add(Me.Separador)

        Me.MenuArchivo08Imprimir.Name = "MenuArchivoImprimir"
        Me.MenuArchivo08Imprimir.Header = "Imprimir"
        Me.MenuArchivo08Imprimir.ToolTip = "Imprimir este documento  usando un cuadro de dialogo de impresión"
        Me.MenuArchivo08Imprimir.InputGestureText = "Ctrl+P"
        Me.MenuArchivo08Imprimir.Visibility = Visibility.Visible
        Me.MenuArchivo08Imprimir.Icon = IconosMenuArchivo.IconoArchivoImprimir
        Me.MenuArchivo.Items.Add(Me.MenuArchivo08Imprimir)

        Me.MenuArchivo09SendEmail.Name = "MenuArchivoSendEmail"
        Me.MenuArchivo09SendEmail.Header = "Send mail"
        Me.MenuArchivo09SendEmail.ToolTip = "Enviar este documento en un mensaje de correo electrónico"
        Me.MenuArchivo09SendEmail.Visibility = Visibility.Visible
        Me.MenuArchivo09SendEmail.Icon = IconosMenuArchivo.IconoArchivoSendMail
        Me.MenuArchivo.Items.Add(Me.MenuArchivo09SendEmail)

    End Sub

#Region "MenuArchivoNuevo"
    ''' <summary>
    ''' Runs the same method as the Ctrl+U command, so both paths behave alike; marking the event
    ''' handled stops Click from bubbling to the parent menu item.
    ''' </summary>
    Private Sub MenuArchivo01Nuevo_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo01Nuevo.Click
        Me.ZMenuArchivo01NuevoExecute()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Runs for ApplicationCommands.New routed to this control, including Ctrl+U through the key
    ''' binding.
    ''' </summary>
    Private Sub MenuArchivo01NuevoExecuted(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ZMenuArchivo01NuevoExecute()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Handled stops the CanExecute query from routing further up the element tree.
    ''' </summary>
    Private Sub MenuArchivo01NuevoCanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = EjecutarSiempreCanExecute()
        e.Handled = True
    End Sub
#End Region 'MenuArchivoNuevo

#Region "MenuArchivoOpen"
    Private Sub MenuArchivo02Open_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo02Open.Click
        Me.ZMenuArchivo02OpenExecute()
        e.Handled = True
    End Sub
#End Region 'MenuArchivoOpen

#Region "MenuArchivoInsertar"
    Private Sub MenuArchivo03Insertar_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo03Insertar.Click
        Me.ZMenuArchivo03InsertarExecute()
        e.Handled = True
    End Sub
#End Region 'MenuArchivoInsertar

#Region "MenuArchivoSave"
    Private Sub MenuArchivo04Save_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo04Save.Click
        Me.ZMenuArchivo04SaveExecute()
        e.Handled = True
    End Sub


#End Region 'MenuArchivoSave

#Region "MenuArchivoSaveAs"

    Private Sub MenuArchivo05SaveAs_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo05SaveAs.Click
        Me.ZMenuArchivo05SaveAsExecute()
        e.Handled = True
    End Sub

#End Region 'MenuArchivoSaveAs

#Region "MenuArchivoOpenSoap"

    Private Sub MenuArchivo06OpenSoap_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo06OpenSoap.Click
        System.Media.SystemSounds.Beep.Play()
        e.Handled = True
    End Sub

#End Region 'MenuArchivoOpenSoap

#Region "MenuArchivoSaveSoap"

    Private Sub MenuArchivo07SaveSoap_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo07SaveSoap.Click
        System.Media.SystemSounds.Beep.Play()
        e.Handled = True
    End Sub

#End Region 'MenuArchivoSaveSoap

#Region "MenuArchivoImprimir"

    Private Sub MenuArchivo08Imprimir_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo08Imprimir.Click
        Me.ZMenuArchivo08ImprimirExecute()
        e.Handled = True
    End Sub

#End Region 'MenuArchivoImprimir

#Region "SendMail"

    Private Sub MenuArchivo09SendEmail_Click(sender As Object, e As RoutedEventArgs) Handles MenuArchivo09SendEmail.Click
        Me.ZMenuArchivo09SendEmailExecute()
        e.Handled = True
    End Sub

#End Region 'SendMail

#Region "Interface - IMyTextBox"

    ''' <summary>
    ''' Reads and writes the file that the helper currently associates with the text; the getter
    ''' returns Nothing when no helper exists.
    ''' </summary>
    Public Property ZMenuArchivo00NombreFicheroFileInfo As IO.FileInfo
        Get
            If Me.ObjMenuArchivo Is Nothing Then
                Return Nothing
            End If
            Return Me.ObjMenuArchivo.NombreFicheroFI
        End Get
        Set(value As IO.FileInfo)
            Me.ObjMenuArchivo.NombreFicheroFI = value
        End Set
    End Property

    ''' <summary>
    ''' True when the helper reports unsaved changes; False when no helper exists.
    ''' </summary>
    Public ReadOnly Property ZMenuArchivo00HayTextoPendienteDeGrabar As Boolean
        Get
            If Me.ObjMenuArchivo Is Nothing Then
                Return False
            End If
            Return Me.ObjMenuArchivo.PendienteDeGrabar
        End Get
    End Property

    ''' <summary>
    ''' Each ZMenuArchivo method hands the work to the file helper, which was given this control at
    ''' construction; they are public so a host can run the same actions as the menu.
    ''' </summary>
    Public Sub ZMenuArchivo01NuevoExecute()
        Me.ObjMenuArchivo.FileNew()

    End Sub

    Public Sub ZMenuArchivo02OpenExecute()
        Me.ObjMenuArchivo.FileOpen()

    End Sub

    Public Sub ZMenuArchivo03InsertarExecute()
        Me.ObjMenuArchivo.FileInsertarFichero

    End Sub


    Public Sub ZMenuArchivo04SaveExecute()
        Me.ObjMenuArchivo.FileSave()

    End Sub

    Public Sub ZMenuArchivo05SaveAsExecute()
        Me.ObjMenuArchivo.FileSaveAs()

    End Sub

    Public Sub ZMenuArchivo08ImprimirExecute()
        Me.ObjMenuArchivo.FilePrint()

    End Sub

    Public Sub ZMenuArchivo09SendEmailExecute()
        Me.ObjMenuArchivo.FileSendEmail()

    End Sub


#End Region 'Interface - IMyTextBox

#End Region 'Menu - Archivo

#Region "Menu - Edicion"
    ''' <summary>
    ''' Follows the same pattern as the file menu: new items on every build, display-only gesture
    ''' text and a Click handler for each item; no key or command bindings are added here.
    ''' </summary>
    Private Sub InicializaMenuEdicion()
        Me.MenuEdicion = New System.Windows.Controls.MenuItem

        Me.MenuEdicion01Deshacer = New System.Windows.Controls.MenuItem
        Me.MenuEdicion02Rehacer = New System.Windows.Controls.MenuItem

        Me.MenuEdicion03Cortar = New System.Windows.Controls.MenuItem
        Me.MenuEdicion04Copiar = New System.Windows.Controls.MenuItem
        Me.MenuEdicion05CopiarTodo = New System.Windows.Controls.MenuItem
        Me.MenuEdicion06Pegar = New System.Windows.Controls.MenuItem
        Me.MenuEdicion07Eliminar = New System.Windows.Controls.MenuItem

        Me.MenuEdicion08BuscarEnBing = New System.Windows.Controls.MenuItem
        Me.MenuEdicion09Buscar = New System.Windows.Controls.MenuItem
        Me.MenuEdicion10BuscarSiguiente = New System.Windows.Controls.MenuItem
        Me.MenuEdicion11BuscarAnterior = New System.Windows.Controls.MenuItem
        Me.MenuEdicion12Reemplazar = New System.Windows.Controls.MenuItem
        Me.MenuEdicion13ReemplazarTodo = New System.Windows.Controls.MenuItem

        Me.MenuEdicion14SeleccionarTodo = New System.Windows.Controls.MenuItem
        Me.MenuEdicion15QuitarLaSeleccion = New System.Windows.Controls.MenuItem

        Me.MenuEdicion.Header = "Edición"
        Me.MenuEdicion.Name = "MenuEdicion"
        Me.MenuEdicion.Icon = ""

        Me.MenuEdicion01Deshacer.Name = "MenuEdicionDeshacer"
        Me.MenuEdicion01Deshacer.Header = "Deshacer"
        Me.MenuEdicion01Deshacer.ToolTip = "Deshace la ultima operación realizada"
        Me.MenuEdicion01Deshacer.InputGestureText = "Ctrl+Z"
        Me.MenuEdicion01Deshacer.Visibility = Visibility.Visible
        Me.MenuEdicion01Deshacer.Icon = IconosMenuEdicion.IconoEdicionDeshacer
        Me.MenuEdicion.Items.Add(Me.MenuEdicion01Deshacer)

        Me.MenuEdicion02Rehacer.Name = "MenuEdicionRehacer"
        Me.MenuEdicion02Rehacer.Header = "Rehacer"
        Me.MenuEdicion02Rehacer.ToolTip = "Rehace la ultima operación (deshecha)"
        Me.MenuEdicion02Rehacer.InputGestureText = "Ctrl+Y"
        Me.MenuEdicion02Rehacer.Visibility = Visibility.Visible
        Me.MenuEdicion02Rehacer.Icon = IconosMenuEdicion.IconoEdicionRehacer
        Me.MenuEdicion.Items.Add(Me.MenuEdicion02Rehacer)

        'Separador
        Me.Separador = New System.Windows.Controls.Separator
        Me.MenuEdicion.Items.Add(Me.Separador)

        Me.MenuEdicion03Cortar.Name = "MenuEdicionCortar"
        Me.MenuEdicion03Cortar.Header = "Cortar"
        Me.MenuEdicion03Cortar.ToolTip = "Corta un texto seleccionado (lo quita del texto) y lo copia en el portapapeles"
        Me.MenuEdicion03Cortar.InputGestureText = "Ctrl+X"
        Me.MenuEdicion03Cortar.Visibility = Visibility.Visible
        Me.MenuEdicion03Cortar.Icon = IconosMenuEdicion.IconoEdicionCortar
        Me.MenuEdicion.Items.Add(Me.MenuEdicion03Cortar)

        Me.MenuEdicion04Copiar.Name = "MenuEdicionCopiar"
        Me.MenuEdicion04Copiar.Header = "Copiar"
        Me.MenuEdicion04Copiar.ToolTip = "Copia un texto seleccionado en el portapapeles [Ctrl + Ins]"
        Me.MenuEdicion04Copiar.InputGestureText = "Ctrl+C"
        Me.MenuEdicion04Copiar.Visibility = Visibility.Visible
        Me.MenuEdicion04Copiar.Icon = IconosMenuEdicion.IconoEdicionCopiar
        Me.MenuEdicion.Items.Add(Me.MenuEdicion04Copiar)

        Me.MenuEdicion05CopiarTodo.Name = "MenuEdicionCopiarTodo"
        Me.MenuEdicion05CopiarTodo.Header = "Copiar todo"
        Me.MenuEdicion05CopiarTodo.ToolTip = "Copia todo el texto del TextBox en el portapapeles"
        Me.MenuEdicion05CopiarTodo.InputGestureText = "Ctrl+Shift+C"
        Me.MenuEdicion05CopiarTodo.Visibility = Visibility.Visible
        Me.MenuEdicion05CopiarTodo.Icon = IconosMenuEdicion.IconoEdicionCopiarTodo
        Me.MenuEdicion.Items.Add(Me.MenuEdicion05CopiarTodo)

        Me.MenuEdicion06Pegar.Name = "MenuEdicionPegar"
        Me.MenuEdicion06Pegar.Header = "Pegar"
        Me.MenuEdicion06Pegar.InputGestureText = "Ctrl+V"
        Me.MenuEdicion06Pegar.ToolTip = "Pega (Inserta) un texto que esta en el portapapeles en la posición del cursor [Shift + Ins]"
        Me.MenuEdicion06Pegar.Visibility = Visibility.Visible
        Me.MenuEdicion06Pegar.Icon = IconosMenuEdicion.IconoEdicionPegar
        Me.MenuEdicion.Items.Add(Me.MenuEdicion06Pegar)

        'Separador
        Me.Separador = New System.Windows.Controls.Separator
        Me.MenuEdicion.Items.Add(Me.Separador)

        Me.MenuEdicion07Eliminar.Name = "MenuEdicionEliminar"
        Me.MenuEdicion07Eliminar.Header = "Eliminar"
        Me.MenuEdicion07Eliminar.ToolTip = "Borra el texto seleccionado"
        Me.MenuEdicion07Eliminar.InputGestureText = "Supr"
        Me.MenuEdicion07Eliminar.Visibility = Visibility.Visible
        Me.MenuEdicion07Eliminar.Icon = IconosMenuEdicion.IconoEdicionEliminar
        Me.MenuEdicion.Items.Add(Me.MenuEdicion07Eliminar)

        'Separador
        Me.Separador = New System.Windows.Controls.Separator
        Me.MenuEdicion.Items.Add(Me.Separador)

        Me.MenuEdicion08BuscarEnBing.Name = "MenuEdicionBuscarEnBing"
        Me.MenuEdicion08BuscarEnBing.Header = "Búsqueda con Bing"
        Me.MenuEdicion08BuscarEnBing.ToolTip = "Busca el texto seleccionado en Bing y abre una ventana para ver el resultado"
        Me.MenuEdicion08BuscarEnBing.InputGestureText = "Ctrl+F"
        Me.MenuEdicion08BuscarEnBing.Icon = IconosMenuEdicion.IconoEdicionBuscarEnGoogle
        Me.MenuEdicion08BuscarEnBing.Visibility = Visibility.Visible
        Me.MenuEdicion.Items.Add(Me.MenuEdicion08BuscarEnBing)

        Me.MenuEdicion09Buscar.Name = "MenuEdicionBuscar"
        Me.MenuEdicion09Buscar.Header = "Buscar (en el texto)"
        Me.MenuEdicion09Buscar.ToolTip = "Despliega un cuadro de texto con las opciones de buscar"
        Me.MenuEdicion09Buscar.InputGestureText = "Ctrl+B"
        Me.MenuEdicion09Buscar.Icon = IconosMenuEdicion.IconoEdicionBuscar

        Me.MenuEdicion09Buscar.Visibility = Visibility.Visible
        Me.MenuEdicion.Items.Add(Me.MenuEdicion09Buscar)

        'Separador
        Me.Separador = New System.Windows.Controls.Separator
        Me.MenuEdicion.Items.Add(Me.Separador)

        Me.MenuEdicion10BuscarSiguiente.Name = "MenuEdicionBuscarSiguiente"
        Me.MenuEdicion10BuscarSiguiente.Header = "Buscar siguiente"
        Me.MenuEdicion10BuscarSiguiente.ToolTip = "Busca la siguiente ocurrencia del texto"
        Me.MenuEdicion10BuscarSiguiente.InputGestureText = "F3"
        Me.MenuEdicion10BuscarSiguiente.Icon = IconosMenuEdicion.IconoEdicionBuscarSiguiente

        Me.MenuEdicion10BuscarSiguiente.Visibility = Visibility.Visible
        Me.MenuEdicion.Items.Add(Me.MenuEdicion10BuscarSiguiente)

        Me.MenuEdicion11BuscarAnterior.Name = "MenuEdicionBuscarAnterior"
        Me.MenuEdicion11BuscarAnterior.Header = "Buscar anterior"
        Me.MenuEdicion11BuscarAnterior.ToolTip = "Busca la anterior ocurrencia del texto"
        Me.MenuEdicion11BuscarAnterior.InputGestureText = "Shift+F3"
        Me.MenuEdicion11BuscarAnterior.Icon = IconosMenuEdicion.IconoEdicionBuscarAnterior
        Me.MenuEdicion11BuscarAnterior.Visibility = Visibility.Visible
        Me.MenuEdicion.Items.Add(Me.MenuEdicion11BuscarAnterior)

        Me.MenuEdicion12Reemplazar.Name = "MenuEdicionReemplazar"
        Me.MenuEdicion12Reemplazar.Header = "Reemplazar"
        Me.MenuEdicion12Reemplazar.ToolTip = "Reemplaza la palabra vieja por la nueva una única vez."
        Me.MenuEdicion12Reemplazar.InputGestureText = "Ctrl+R"
        Me.MenuEdicion12Reemplazar.Icon = IconosMenuEdicion.IconoEdicionBuscarRemplazar

        Me.MenuEdicion12Reemplazar.Visibility = Visibility.Visible
        Me.MenuEdicion.Items.Add(Me.MenuEdicion12Reemplazar)

        Me.MenuEdicion13ReemplazarTodo.Name = "MenuEdicionReemplazarTodo"
        Me.MenuEdicion13ReemplazarTodo.Header = "Reemplazar todo"
        Me.MenuEdicion13ReemplazarTodo.ToolTip = "Reemplaza la palabra vieja por la nueva en TODO el texto."
        Me.MenuEdicion13ReemplazarTodo.InputGestureText = "Ctrl+Shift+H"
        Me.MenuEdicion13ReemplazarTodo.Icon = IconosMenuEdicion.IconoEdicionBuscarRemplazarTodo
        Me.MenuEdicion13ReemplazarTodo.Visibility = Visibility.Visible
        Me.MenuEdicion.Items.Add(Me.MenuEdicion13ReemplazarTodo)

        'Separador
        Me.Separador = New System.Windows.Controls.Separator
        Me.MenuEdicion.Items.Add(Me.Separador)

        Me.MenuEdicion14SeleccionarTodo.Name = "MenuEdicionSeleccionarTodo"
        Me.MenuEdicion14SeleccionarTodo.Header = "Seleccionar todo"
        Me.MenuEdicion14SeleccionarTodo.ToolTip = "Selecciona todo el texto del cuadro de texto. (No borra nada)"
        Me.MenuEdicion14SeleccionarTodo.InputGestureText = "Ctrl+E"
        Me.MenuEdicion14SeleccionarTodo.Icon = IconosMenuEdicion.IconoEdicionSeleccionarTodo
        Me.MenuEdicion14SeleccionarTodo.Visibility = Visibility.Visible
        Me.MenuEdicion.Items.Add(Me.MenuEdicion14SeleccionarTodo)

        Me.MenuEdicion15QuitarLaSeleccion.Name = "MenuEdicionQuitarLaSeleccion"
        Me.MenuEdicion15QuitarLaSeleccion.Header = "No seleccionar nada"
        Me.MenuEdicion15QuitarLaSeleccion.ToolTip = "Quita toda la selección del texto del cuadro de texto. (No borra nada)"
        Me.MenuEdicion15QuitarLaSeleccion.InputGestureText = "Ctrl+Shift+E"
        Me.MenuEdicion15QuitarLaSeleccion.Icon = IconosMenuEdicion.IconoEdicionNoSeleccionarNada
        Me.MenuEdicion15QuitarLaSeleccion.Visibility = Visibility.Visible

        Me.MenuEdicion.Items.Add(Me.MenuEdicion15QuitarLaSeleccion)

    End Sub

#Region "MenuEdicionDeshacer"

    Private Sub MenuEdicion01Deshacer_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion01Deshacer.Click
        Me.ZMenuEdicion01DeshacerExecute()
        e.Handled = True
    End Sub

#End Region 'MenuEdicionDeshacer

#Region "MenuEdicionRehacer"

    Private Sub MenuEdicion02Rehacer_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion02Rehacer.Click
        Me.ZMenuEdicion02RehacerExecute()
        e.Handled = True
    End Sub

#End Region 'MenuEdicionRehacer

#Region "MenuEdicionCortar"

    Private Sub MenuEdicion03Cortar_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion03Cortar.Click
        Me.ZMenuEdicion03CortarExecute()
        e.Handled = True
    End Sub

#End Region 'MenuEdicionCortar

#Region "MenuEdicionCopiar"

    Private Sub MenuEdicion04Copiar_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion04Copiar.Click
        Me.ZMenuEdicion04CopiarExecute()
        e.Handled = True
    End Sub

#End Region 'MenuEdicionCopiar

#Region "MenuEdicionCopiarTodo"
    Private Sub MenuEdicion05CopiarTodo_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion05CopiarTodo.Click
        Me.ZMenuEdicion05CopiarTodoExecute()
        e.Handled = True
    End Sub
#End Region 'MenuEdicionCopiarTodo

#Region "MenuEdicionPegar"
    Private Sub MenuEdicion06Pegar_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion06Pegar.Click
        Me.ZMenuEdicion06PegarExecute()
        e.Handled = True
    End Sub
#End Region 'MenuEdicionPegar

#Region "MenuEdicionEliminar"
    Private Sub MenuEdicion07Eliminar_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion07Eliminar.Click
        Me.ZMenuEdicion07EliminarExecute()
        e.Handled = True
    End Sub
#End Region 'MenuEdicionEliminar

#Region "MenuEdicionBuscarEnBing"

    Private Sub MenuEdicion08BuscarEnBing_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion08BuscarEnBing.Click
        Me.ZMenuEdicion08BuscarEnBingExecute()
        e.Handled = True
    End Sub

#End Region 'MenuEdicionBuscarEnBing

#Region "MenuEdicionSeleccionarTodo"

    Private Sub MenuEdicion14SeleccionarTodo_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion14SeleccionarTodo.Click
        Me.ZMenuEdicion14SeleccionarTodoExecute()
        e.Handled = True
    End Sub

#End Region 'MenuEdicionSeleccionarTodo

#Region "MenuEdicionNoSeleccionarNada"

    Private Sub MenuEdicion15QuitarLaSeleccion_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion15QuitarLaSeleccion.Click
        Me.ZMenuEdicion15QuitarLaSeleccionExecute()
        e.Handled = True
    End Sub

#End Region 'MenuEdicionNoSeleccionarNada

#Region "Interface - IMyTextBox"

#Region "MenuEdicionBuscar"
    ''' <summary>
    ''' Created on first use by ZMenuEdicion09BuscarExecute and set back to Nothing when its Cancel
    ''' button is pressed; the find, replace and guard methods all return early while it is Nothing.
    ''' Reassigning this WithEvents field also unhooks the handlers from the old window.
    ''' </summary>
    Private WithEvents ObjVentanaBuscar As Dll_Infraestructura2024.Util.WindowMenuEdicionBuscarDialog

    ''' <summary>
    ''' The dialog buttons reuse the menu methods, so dialog and menu share one search state.
    ''' </summary>
    Private Sub ObjVentanaBuscar_ZButtonBuscarSiguientePulsado(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.ZButtonBuscarSiguientePulsado
        Me.ZMenuEdicion10BuscarSiguienteExecute()
    End Sub

    Private Sub ObjVentanaBuscar_ZButtonReemplazarPulsado(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.ZButtonReemplazarPulsado
        Me.ZMenuEdicion12ReemplazarUnoExecute()
    End Sub

    Private Sub ObjVentanaBuscar_ZButtonReemplazarTodoPulsado(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.ZButtonReemplazarTodoPulsado
        Me.ZMenuEdicion13ReemplazarTodoExecute()
    End Sub

    ''' <summary>
    ''' After closing, the next Buscar opens a new window; the last word searched is still kept in
    ''' campoPalabraQueSeBusca and is used to fill that window.
    ''' </summary>
    Private Sub ObjVentanaBuscar_ZButtonCancelarPulsado(sender As Object, e As EventArgs) Handles ObjVentanaBuscar.ZButtonCancelarPulsado
        Me.ObjVentanaBuscar.Close()
        Me.ObjVentanaBuscar = Nothing
    End Sub
    Private Sub MenuEdicion09Buscar_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion09Buscar.Click
        Me.ZMenuEdicion09BuscarExecute()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The window is kept while it exists, so repeated calls show the same one. When it is first
    ''' created, its search text is filled from the current selection if no word was searched
    ''' before, otherwise from the last word searched.
    ''' </summary>
    Public Sub ZMenuEdicion09BuscarExecute()
        If Me.ObjVentanaBuscar Is Nothing Then
            Me.ObjVentanaBuscar = New Dll_Infraestructura2024.Util.WindowMenuEdicionBuscarDialog

            If String.IsNullOrWhiteSpace(Me.campoPalabraQueSeBusca) Then
                Me.ObjVentanaBuscar.ZTextoABuscar = Me.SelectedText
                Me.campoPalabraQueSeBusca = Me.ObjVentanaBuscar.ZTextoABuscar
            Else
                Me.ObjVentanaBuscar.TextBoxBuscar.Text = Me.campoPalabraQueSeBusca
            End If
        End If
        ' When the control has a parent, the window is set to manual placement; Show is modeless,
        ' so the user can keep editing while the window is open.
        Dim objParent = Me.Parent

        If objParent IsNot Nothing Then
            Me.ObjVentanaBuscar.WindowStartupLocation = WindowStartupLocation.Manual

        End If

        Me.ObjVentanaBuscar.Show()
    End Sub
    Private Sub MenuEdicion10BuscarSiguiente_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion10BuscarSiguiente.Click
        ' The guard requires an open dialog with non-empty search text; otherwise the click is
        ' ignored and left unhandled.
        If Me.ZMenuEdicion13AuxiliarSeEjecutaBuscarSiguiente Then
            Me.ZMenuEdicion10BuscarSiguienteExecute()
            e.Handled = True
        End If
    End Sub

    Private Sub MenuEdicion11BuscarAnterior_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion11BuscarAnterior.Click
        ' The backward search uses the same guard as the forward search.
        If Me.ZMenuEdicion13AuxiliarSeEjecutaBuscarSiguiente Then
            Me.ZMenuEdicion11BuscarAnteriorExecute()
            e.Handled = True
        End If
    End Sub

    Private Sub MenuEdicion12Reemplazar_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion12Reemplazar.Click
        Me.ZMenuEdicion12ReemplazarUnoExecute()
        e.Handled = True
    End Sub

    Private Sub MenuEdicion13ReemplazarTodo_Click(sender As Object, e As RoutedEventArgs) Handles MenuEdicion13ReemplazarTodo.Click
        Me.ZMenuEdicion13ReemplazarTodoExecute()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Search state shared by the forward, backward and replace paths. campoPosicionInicioPalabra
    ''' holds the index of the last match, or -1 when there is none, so that the next forward search
    ''' starts at 0.
    ''' </summary>
    Private campoPalabraQueSeBusca As String
    Private campoPosicionInicioPalabra As Integer = -1
    ''' <summary>
    ''' Nothing maps to InvariantCulture, True to a case-sensitive current-culture comparison, and
    ''' False to a case-insensitive one.
    ''' </summary>
    Private campoCoincidirMayusculasYMinusculas As Boolean? = Nothing
    Private campoComparacionTipo As StringComparison
    Private campoDireccionDeBusqueda As Dll_Infraestructura2024.Util.WindowMenuEdicionBuscarDialog.DireccionDeBusquedaEnum

    Public Sub ZMenuEdicion10BuscarSiguienteExecute()
        If Me.ObjVentanaBuscar Is Nothing Then
            Return
        End If

        Me.Focus()   'Llevar el foco a la ventana al menos en la ZMenuEdicion11BuscarAnteriorExecute

        ' The search text is trimmed, so leading and trailing spaces typed in the dialog are not
        ' searched for.
        Me.campoPalabraQueSeBusca = Me.ObjVentanaBuscar.ZTextoABuscar.Trim
        Me.campoCoincidirMayusculasYMinusculas = Me.ObjVentanaBuscar.ZCoincidirMayusculasYMinusculas
        Select Case True
            ' Select Case True takes the first Case that evaluates to True; with a Nothing value
            ' both comparisons give Nothing, which is not True, so Case Else runs.
            Case Me.campoCoincidirMayusculasYMinusculas = True
                Me.campoComparacionTipo = StringComparison.CurrentCulture
            Case Me.campoCoincidirMayusculasYMinusculas = False
                Me.campoComparacionTipo = StringComparison.CurrentCultureIgnoreCase
            Case Else
                Me.campoComparacionTipo = StringComparison.InvariantCulture
        End Select

        Me.campoDireccionDeBusqueda = Me.ObjVentanaBuscar.ZDireccionDeBusqueda

        ' The dialog's direction wins over the menu entry that was used. This method hands off to
        ' the backward search only for Arriba, and the backward search hands off only for
        ' Abajo, so the two never call each other in a loop.
        Select Case Me.campoDireccionDeBusqueda
            Case Dll_Infraestructura2024.Util.WindowMenuEdicionBuscarDialog.DireccionDeBusquedaEnum.Arriba
                Me.ZMenuEdicion11BuscarAnteriorExecute()
                Return

            Case Else

        End Select

        ' Wraps round and keeps the start index within range. Example with "abcabc" and "abc":
        ' from -1 the search finds 0, then from 1 it finds 3, then from 4 it finds nothing and
        ' shows the message; a stored 5 would give 6 >= 6 and restart at 0.
        If Me.campoPosicionInicioPalabra + 1 >= Me.Text.Length Then
            Me.campoPosicionInicioPalabra = -1    ' Bucle para que vuelva al principio
        End If
        ' Starting one past the previous match makes each call move on to the next occurrence
        ' instead of finding the same one again.
        Me.campoPosicionInicioPalabra = Me.Text.IndexOf(Me.campoPalabraQueSeBusca, Me.campoPosicionInicioPalabra + 1, Me.campoComparacionTipo)

        If Me.campoPosicionInicioPalabra = -1 Then
            Dim msg As String = $"No se encontró [{Me.campoPalabraQueSeBusca}] "
            MessageBox.Show(msg, "Buscar", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)
            ' After a failed search the position goes back to -1, so the next forward search begins
            ' at index 0.
            Me.campoPosicionInicioPalabra = -1

        Else
            ' Selecting the match shows it to the user and is what the single replace overwrites.
            Me.SelectionStart = Me.campoPosicionInicioPalabra
            Me.SelectionLength = Me.campoPalabraQueSeBusca.Length
        End If

    End Sub

    ''' <summary>
    ''' Mirror of the forward search that uses LastIndexOf and shares the same stored position.
    ''' </summary>
    Public Sub ZMenuEdicion11BuscarAnteriorExecute()
        If Me.ObjVentanaBuscar Is Nothing Then
            Return
        End If

        Me.Focus()

        ' Reads the same dialog state as the forward search, so changes to direction or case in
        ' the dialog take effect on the next call.
        Me.campoPalabraQueSeBusca = Me.ObjVentanaBuscar.ZTextoABuscar.Trim
        Me.campoCoincidirMayusculasYMinusculas = Me.ObjVentanaBuscar.ZCoincidirMayusculasYMinusculas
        Select Case True
            Case Me.campoCoincidirMayusculasYMinusculas = True
                Me.campoComparacionTipo = StringComparison.CurrentCulture
            Case Me.campoCoincidirMayusculasYMinusculas = False
                Me.campoComparacionTipo = StringComparison.CurrentCultureIgnoreCase
            Case Else
                Me.campoComparacionTipo = StringComparison.InvariantCulture
        End Select

        Me.campoDireccionDeBusqueda = Me.ObjVentanaBuscar.ZDireccionDeBusqueda
        ' Any direction other than Abajo, including a value not named here, searches
        ' backwards.
        Select Case Me.campoDireccionDeBusqueda
            Case Dll_Infraestructura2024.Util.WindowMenuEdicionBuscarDialog.DireccionDeBusquedaEnum.Abajo
                Me.ZMenuEdicion10BuscarSiguienteExecute()
                Return

            Case Else

        End Select

        ' LastIndexOf searches backwards from position - 1. A stored 0 or -1 is raised to 1 so that the
        ' start index is 0 and not negative.
        If Me.campoPosicionInicioPalabra > Me.Text.Length Then
            ' Clamps a position past the end, which can happen after the text has been shortened.
            Me.campoPosicionInicioPalabra = Me.Text.Length
        End If
        If Me.campoPosicionInicioPalabra <= 0 Then
            Me.campoPosicionInicioPalabra = 1
        End If

        ' LastIndexOf accepts only matches that end at or before the start index. Example with
        ' "abcabc" and "abc" after a forward match at 3: the search starts at 2 and finds 0.
        Me.campoPosicionInicioPalabra = Me.Text.LastIndexOf(Me.campoPalabraQueSeBusca, Me.campoPosicionInicioPalabra - 1, Me.campoComparacionTipo)

        If Me.campoPosicionInicioPalabra = -1 Then
            Dim msg As String = $"No se encontró [{Me.campoPalabraQueSeBusca}] "
            MessageBox.Show(msg, "Buscar", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)
            ' After a failed search the position becomes Length - 1, so the next backward search
            ' starts again near the end of the text.
            Me.campoPosicionInicioPalabra = Me.Text.Length - 1    ' Bucle para que vaya al final del texto
        Else
            Me.SelectionStart = Me.campoPosicionInicioPalabra
            Me.SelectionLength = Me.campoPalabraQueSeBusca.Length
        End If

        ' Focus is taken again after a possible message box so that the selection shows in the
        ' box.
        Me.Focus()
    End Sub


    Public Sub ZMenuEdicion12ReemplazarUnoExecute()
        If Me.ObjVentanaBuscar Is Nothing Then
            Return
        End If

        ' Needs both search and replacement text; an empty replacement stops the call, so this
        ' path cannot be used to delete text.
        If Not Me.ZMenuEdicion13AuxiliarSeEjecutaReemplazar Then
            Return
        End If

        ' Replaces whatever is currently selected, normally the last match found; with no
        ' selection, the replacement is inserted at the caret.
        Me.SelectedText = Me.ObjVentanaBuscar.ZTextoAReemplazar
        Me.Focus()

        'Llevar el foco a la ventana al menos en la UEdicion11BuscarAnterior
    End Sub

    Public Sub ZMenuEdicion13ReemplazarTodoExecute()
        If Me.ObjVentanaBuscar Is Nothing Then
            Return
        End If

        If Not Me.ZMenuEdicion13AuxiliarSeEjecutaReemplazar Then
            Return
        End If

        ' String.Replace with two strings compares ordinally and case-sensitively, whatever case
        ' option the dialog holds; every occurrence is replaced through a single assignment of
        ' Text.
        Me.Text = Me.Text.Replace(Me.ObjVentanaBuscar.TextBoxBuscar.Text, Me.ObjVentanaBuscar.TextBoxReemplazar.Text)
        ' Assigning Text rewrites the whole content; a length of 0 leaves no highlighted range
        ' afterwards.
        Me.SelectionLength = 0

    End Sub

    ''' <summary>
    ''' True only when the dialog exists and its search text is neither Nothing nor empty; text made
    ''' only of spaces still passes here.
    ''' </summary>
    Friend Function ZMenuEdicion13AuxiliarSeEjecutaBuscarSiguiente() As Boolean
        Dim ok As Boolean = True

        If Me.ObjVentanaBuscar Is Nothing Then
            ok = False

        ElseIf Me.ObjVentanaBuscar.ZTextoABuscar Is Nothing Then
            ok = False

        ElseIf Me.ObjVentanaBuscar.ZTextoABuscar.Length = 0 Then
            ok = False

        End If

        Return ok
    End Function

    ''' <summary>
    ''' Adds the same Nothing and empty checks for the replacement text on top of the search checks.
    ''' </summary>
    Friend Function ZMenuEdicion13AuxiliarSeEjecutaReemplazar() As Boolean
        Dim ok As Boolean = Me.ZMenuEdicion13AuxiliarSeEjecutaBuscarSiguiente

        If ok Then
            If Me.ObjVentanaBuscar.ZTextoAReemplazar Is Nothing Then
                ok = False

            ElseIf Me.ObjVentanaBuscar.ZTextoAReemplazar.Length = 0 Then
                ok = False

            End If

        End If

        Return ok
    End Function

    Public Sub ZMenuEdicion01DeshacerExecute()
        ' The CanUndo and CanRedo guards make these calls no-ops when there is nothing to undo or
        ' redo.
        If Me.CanUndo Then
            Me.Undo()
        End If
    End Sub

    Public Sub ZMenuEdicion02RehacerExecute()
        If Me.CanRedo Then
            Me.Redo()
        End If
    End Sub
    ''' <summary>
    ''' Cut, Copy and Paste are the TextBox's own clipboard operations and act on the current
    ''' selection and caret.
    ''' </summary>
    Public Sub ZMenuEdicion03CortarExecute()
        Me.Cut()
    End Sub

    Public Sub ZMenuEdicion04CopiarExecute()
        Me.Copy()
    End Sub
    Public Sub ZMenuEdicion05CopiarTodoExecute()
        Me.SelectAll()
        Me.Copy()
    End Sub

    Public Sub ZMenuEdicion06PegarExecute()
        Me.Paste()
    End Sub

    Public Sub ZMenuEdicion07EliminarExecute()
        ' Deletes the selection; with nothing selected the text stays the same.
        Me.SelectedText = String.Empty
    End Sub

    Public Sub ZMenuEdicion08BuscarEnBingExecute()
        Try
            Dim strSelected As String = Me.SelectedText

            ' Trimming keeps spaces around the selection out of the query.
            strSelected = strSelected.Trim

            ' Spaces become '+' and other reserved characters are percent-encoded. An empty
            ' selection gives an empty query.
            strSelected = Uri.EscapeDataString(strSelected).Replace("%20", "+")

            ' Builds a web search address with the escaped text as the q value. Example: a
            ' selection of "hola mundo & co" becomes "hola+mundo+%26+co".
            Dim url As String = $"https://www.google.es/search?q={strSelected}"

            ' The launcher is disposed by Using, and the address is opened only when the launcher
            ' reports that it can run.
            Using obj As LanzarLinkProcessStartGalvarel = New LanzarLinkProcessStartGalvarel(url)
                If obj.CanExecute Then
                    obj.Execute()
                End If
            End Using

        Catch ex As Exception
            ' Any failure, including one from the launcher, is shown in a message box instead of
            ' propagating; the text gives module, type and method names through reflection, the
            ' UTC time, and the exception message.
            Dim msg As String
            Using sw As New IO.StringWriter
                ' GetCurrentMethod called here returns this method, so the header names this class
                ' and this member.
                sw.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                sw.WriteLine("DESCRIPCION  : ")
                sw.WriteLine("El proceso de búsqueda en BING ha fallado.")
                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Mensaje de error del sistema:")
                sw.WriteLine("[{0}]", ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                msg = sw.ToString
            End Using
            MessageBox.Show(msg,
                            "Error",
                            MessageBoxButton.OK,
                            MessageBoxImage.Error,
                            MessageBoxResult.OK,
                            MessageBoxOptions.None)
        End Try
    End Sub
    Public Sub ZMenuEdicion14SeleccionarTodoExecute()
        Me.SelectAll()
    End Sub
    Public Sub ZMenuEdicion15QuitarLaSeleccionExecute()
        ' Removes the highlight while the caret stays at the selection start; no text is deleted.
        Me.SelectionLength = 0
    End Sub


#End Region 'Interface - IMyTextBox

#End Region 'Menu - Edicion

#Region "Menu - herramientas"
    ''' <summary>
    ''' Same build pattern as the other menus; Contar palabras is the only item here without an
    ''' icon.
    ''' </summary>
    Private Sub InicializaMenuHerramientas()
        Me.MenuHerramientas = New System.Windows.Controls.MenuItem
        Me.MenuHerramientas01ContarPalabras = New System.Windows.Controls.MenuItem
        Me.MenuHerramientas02Calculadora = New System.Windows.Controls.MenuItem
        Me.MenuHerramientas03Notepad = New System.Windows.Controls.MenuItem
        Me.MenuHerramientas04Navegador = New System.Windows.Controls.MenuItem

        Me.MenuHerramientas.Header = "Herramientas"
        Me.MenuHerramientas.Name = "MenuHerramientas"
        Me.MenuHerramientas.Icon = ""

        Me.MenuHerramientas01ContarPalabras.Name = "MenuHerramientasContarPalabras"
        Me.MenuHerramientas01ContarPalabras.Header = "Contar palabras"
        Me.MenuHerramientas01ContarPalabras.ToolTip = "Lanza una ventana donde se muestran las estadísticas del texto del control"
        Me.MenuHerramientas01ContarPalabras.Visibility = Visibility.Visible
        Me.MenuHerramientas.Items.Add(Me.MenuHerramientas01ContarPalabras)

        'Separador
        Me.Separador = New System.Windows.Controls.Separator
        Me.MenuHerramientas.Items.Add(Me.Separador)

        Me.MenuHerramientas02Calculadora.Name = "MenuHerramientasCalculadora"
        Me.MenuHerramientas02Calculadora.Header = "Calculadora"
        Me.MenuHerramientas02Calculadora.ToolTip = "Muestra la calculadora de Windows"
        Me.MenuHerramientas02Calculadora.Icon = IconosMenuHerramientas.IconoHerramientasCalculadora
        Me.MenuHerramientas02Calculadora.Visibility = Visibility.Visible
        Me.MenuHerramientas.Items.Add(Me.MenuHerramientas02Calculadora)

        Me.MenuHerramientas03Notepad.Name = "MenuHerramientasNotepad"
        Me.MenuHerramientas03Notepad.Header = "Block de notas"
        Me.MenuHerramientas03Notepad.ToolTip = "Muestra el block de notas de Windows"
        Me.MenuHerramientas03Notepad.Icon = IconosMenuHerramientas.IconoHerramientasNotePad
        Me.MenuHerramientas03Notepad.Visibility = Visibility.Visible
        Me.MenuHerramientas.Items.Add(Me.MenuHerramientas03Notepad)

        Me.MenuHerramientas04Navegador.Name = "MenuHerramientasNavegador"
        Me.MenuHerramientas04Navegador.Header = "Navegador"
        Me.MenuHerramientas04Navegador.ToolTip = "Abre una ventana vacía del navegador por defecto del sistema"
        Me.MenuHerramientas04Navegador.Icon = IconosMenuHerramientas.IconoHerramientasNavegador
        Me.MenuHerramientas04Navegador.Visibility = Visibility.Visible
        Me.MenuHerramientas.Items.Add(Me.MenuHerramientas04Navegador)
    End Sub
#Region "MenuHerramientasContarPalabras"


    Private Sub MenuHerramientas01ContarPalabras_Click(sender As Object, e As RoutedEventArgs) Handles MenuHerramientas01ContarPalabras.Click
        Me.ZMenuHerramientas01ContarPalabrasExecute()
        e.Handled = True
    End Sub

#End Region 'MenuHerramientasContarPalabras

#Region "MenuHerramientasCalculadora"


    Private Sub MenuHerramientas02Calculadora_Click(sender As Object, e As RoutedEventArgs) Handles MenuHerramientas02Calculadora.Click
        ZMenuHerramientas02CalculadoraExecute()
        e.Handled = True
    End Sub


#End Region 'MenuHerramientasCalculadora

#Region "MenuHerramientasNotePad"

    Private Sub MenuHerramientas03Notepad_Click(sender As Object, e As RoutedEventArgs) Handles MenuHerramientas03Notepad.Click
        ZMenuHerramientas03NotepadExecute()
        e.Handled = True
    End Sub


#End Region 'MenuHerramientasNotePad

#Region "MenuHerramientasNavegador"

    Private Sub MenuHerramientas04Navegador_Click(sender As Object, e As RoutedEventArgs) Handles MenuHerramientas04Navegador.Click
        ZMenuHerramientas04NavegadorExecute()
        e.Handled = True
    End Sub


#End Region 'MenuHerramientasNavegador

#Region "Interface - IMyTextBox"

    Public Sub ZMenuHerramientas01ContarPalabrasExecute()
        ' Passes the current text as a string to the word-count window.
        WpfMenuMisHerramientas.AccionMenuHerramientasContarPalabras(Me.Text)
    End Sub

    ''' <summary>
    ''' Shared because it needs no instance state; the menu handlers call it without Me, as they do
    ''' for the Notepad and browser actions.
    ''' </summary>
    Public Shared Sub ZMenuHerramientas02CalculadoraExecute()
        WpfMenuMisHerramientas.AccionMenuHerramientasCalculadora()
    End Sub

    Public Shared Sub ZMenuHerramientas03NotepadExecute()
        WpfMenuMisHerramientas.AccionMenuHerramientasBlokDeNotas()
    End Sub

    Public Shared Sub ZMenuHerramientas04NavegadorExecute()
        WpfMenuMisHerramientas.AccionMenuHerramientasNavegador()
    End Sub


#End Region 'Interface - IMyTextBox

#End Region 'Menu - Herramientas

#End Region 'Menu - herramientas

#Region "Drag&Drop"

    Private Sub MyTextBox_MouseEnter(sender As Object, e As MouseEventArgs) Handles Me.MouseEnter
        ' Focuses the box when the pointer enters with the left button held, as happens while
        ' dragging something in from elsewhere.
        If e.LeftButton = MouseButtonState.Pressed Then
            Me.Focus()
        End If
    End Sub

    Private Sub MyTextBox_PreviewDragOver(sender As Object, args As DragEventArgs) Handles Me.PreviewDragOver
        ' Marking the preview event handled also marks the paired bubbling DragOver, which shares
        ' the same event data, so built-in handlers that skip handled events do not run.
        args.Handled = True
    End Sub


    Private Sub MyTextBox_PreviewDragEnter(sender As Object, args As DragEventArgs) Handles Me.PreviewDragEnter
        ' Copy is offered when exactly one file or some text is dragged in; otherwise None shows
        ' that the drop is refused.
        Dim ficheroArrastrado As String = MyTextBox.GetFicheroArrastrado(args)
        If String.IsNullOrWhiteSpace(ficheroArrastrado) Then
            args.Effects = DragDropEffects.None
        Else
            args.Effects = DragDropEffects.Copy
        End If
        args.Handled = True
    End Sub

    Private Sub MyTextBox_PreviewDrop(sender As Object, args As DragEventArgs) Handles Me.PreviewDrop
        Dim ficheroArrastrado As String = MyTextBox.GetFicheroArrastrado(args)
        If Not String.IsNullOrWhiteSpace(ficheroArrastrado) Then
            ' The whole content is replaced by the dropped value: one file gives its full path as
            ' text, and dropped text gives that text. Two files with no text format leave the box
            ' unchanged.
            Me.Text = ficheroArrastrado
        End If
        args.Handled = True
    End Sub

    ''' <summary>
    ''' FileDrop is tried first and counts only when exactly one file is dropped; otherwise the Text
    ''' format is tried. autoConvert lets data that can be converted to the requested format count
    ''' as present.
    ''' </summary>
    Private Shared Function GetFicheroArrastrado(args As DragEventArgs) As String
        Dim ficheroArrastrado As String = String.Empty

        Dim dataFormat As String = DataFormats.FileDrop
        Dim autoConvert As Boolean = True
        If args.Data.GetDataPresent(dataFormat, autoConvert) Then
            Dim fileElements As String() = TryCast(args.Data.GetData(dataFormat, autoConvert), String())
            If fileElements.Length = 1 Then
                ficheroArrastrado = fileElements(0)
            End If
        End If
        If String.IsNullOrWhiteSpace(ficheroArrastrado) Then
            dataFormat = DataFormats.Text
            If args.Data.GetDataPresent(dataFormat, autoConvert) Then
                ' TryCast gives Nothing when the data is not a string, and the callers'
                ' IsNullOrWhiteSpace checks treat that as no value.
                ficheroArrastrado = TryCast(args.Data.GetData(dataFormat, autoConvert), String)
            End If
        End If

        ' Returns an empty string when neither format yields a value.
        Return ficheroArrastrado
    End Function

#End Region ' Drag&Drop

End Class
