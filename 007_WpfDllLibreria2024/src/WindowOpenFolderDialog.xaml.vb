' Shows a modal folder-picker window: a lazily loaded tree of drives and folders, a text box
' holding the chosen path, an optional new-folder button and an options menu. The constructor
' builds the root node and one node per drive, each with a Nothing placeholder child that
' TRVItem_Expanded swaps for real subfolders on first expansion. Selecting a node, or assigning
' ZSelectedPath (which walks the tree in AuxBuscar), flows into ZSetSelectedItem, which keeps
' campoSelectedItem, the text box and PropertyChanged in step. Window size, position, TopMost,
' state and visibility are read from an ini store on Initialized and written back on Closing.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Directorios
Imports Dll_Infraestructura2024.Util.Enumerable.RutaToCarpetasEnumerable
Imports System.Globalization


Class WindowOpenFolderDialog
    Implements INotifyPropertyChanged

#Region "CONSTANTES"

    'Ini File
    Private Const CADENA_WIN_LEFT As String = "Left"
    ''' <summary>
    ''' Key names used inside the ini section named after this class; each read in
    ''' LeerDatosVentanaDeIni pairs with the write under the same key in GuardarDatosVentanaEnIni.
    ''' </summary>
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' Fallback bounds written only when the window is not Normal and its RestoreBounds coordinate
    ''' is infinite, so an unusable value is never stored.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 460
    Private Const VALOR_WIN_HEIGHT As Integer = 460


#End Region


#Region "Variables/Campos/Constructor"

    ''' <summary>
    ''' Top node of the tree, added in the constructor; AuxBuscar reaches it as item 0 of the
    ''' TreeView and matches drive nodes among its children.
    ''' </summary>
    Private TRVNodoRaiz As New TreeViewItem

    ''' <summary>
    ''' Placeholder child: it has no declared type, so it is an Object holding Nothing. A node whose
    ''' only child is this value has not yet been loaded; CreateTreeItem adds it, and AddTreeItem
    ''' and TRVItem_Expanded remove it before adding real folders.
    ''' </summary>
    Private ReadOnly CampoNodoNothing = Nothing

    ''' <summary>
    ''' Last accepted path, written only by ZSetSelectedItem; both setters compare against it to
    ''' skip repeated work.
    ''' </summary>
    Private campoSelectedItem As String = String.Empty

    Public Sub New()

        ' Llamado obligatorio por el diseñador.
        InitializeComponent()


        ' The header of this root is not a drive name, so AuxBuscar never matches it against a
        ' path root; it only scans this node's children.
        TRVNodoRaiz.Header = "Este equipo"
        TRVArbolDirectoriosDisco.Items.Add(TRVNodoRaiz)

        Dim drives As DriveInfo() = DriveInfo.GetDrives

        ' Drives are listed once, here; drives added later do not appear until a new window is
        ' created.
        For Each DI As DriveInfo In drives
            TRVNodoRaiz.Items.Add(CreateTreeItem(DI))
        Next

        TRVNodoRaiz.IsExpanded = True

        'Etiqueta titulo
        ZDescription = String.Empty
        ' Going through the property also sets the options menu check, so button and menu start in
        ' agreement.
        ZShowNewFolderButton = True

    End Sub

#End Region


#Region "Campos públicos"

    Public Property ZDescription As String
        Get
            ' Returns the label content cast to String; a value set through the setter comes back
            ' unchanged, including an empty string.
            Return LabelDescripcion.Content
        End Get
        Set(value As String)
            ' Blank or whitespace text collapses the label so it takes no layout space; the text
            ' is still stored either way.
            If String.IsNullOrWhiteSpace(value) Then
                LabelDescripcion.Visibility = Visibility.Collapsed
            Else
                LabelDescripcion.Visibility = Visibility.Visible
            End If
            LabelDescripcion.Content = value
        End Set
    End Property

    Public Property ZShowNewFolderButton As Boolean
        Get
            ' Only Visible counts as shown, so the Hidden state set by the Unchecked handler and
            ' the Collapsed state set here both read back as False.
            If ButtonNuevaCarpeta.Visibility = Visibility.Visible Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If value = False Then
                ButtonNuevaCarpeta.Visibility = Visibility.Collapsed
                ' Changing IsChecked raises the menu item's Checked or Unchecked events, whose
                ' handlers below also set the button visibility.
                MenuOpcionesMostrarBotonAñadirCarpeta.IsChecked = False
            Else
                ButtonNuevaCarpeta.Visibility = Visibility.Visible
                MenuOpcionesMostrarBotonAñadirCarpeta.IsChecked = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Public entry to the private ZSelectedItem pair: reading gives the stored path, assigning
    ''' expands and selects the matching tree nodes.
    ''' </summary>
    Public Property ZSelectedPath As String
        Get
            Return Me.ZSelectedItem
        End Get
        Set(value As String)
            Me.ZSelectedItem = value
        End Set
    End Property

#End Region

#Region "Eventos del Formulario Relacionados con IniFile"

    ''' <summary>
    ''' Initialized fires before the window is shown, so the size, position and state read here
    ''' apply before the first display.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        'Inicializamos los Elementos atómicos Controles que forman el formulario
        InicializacionCamposFormulario()

        'Leemos los datos de Ancho ALto Top Left WindowsState y TopMost cuando se crea en Ventana
        'Si leyo datos mal del Ini,Rellenamos con datos predeterminados. 
        'Las posiciones problematicas son cuando se guargo una ventana en estado Minimizado. por ejemplo
        'Esta pensado para leer los datos de un codigo ya existente y que ha sido modificado 
        'desde el último lanzamiento
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Runs on every close, including the ones started by AccionBotonAceptar and
    ''' AccionBotonCancelar, so the last geometry is stored whatever the dialog result.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        'Escribir las preferencias de apariencia en el archivo INI
        'Escribimos los campos de posición de la WindowsForm Top-Left-Width-Height, etc
        GuardarDatosVentanaEnIni()
    End Sub

#End Region


#Region "Métodos de Inicialización Rellenado del formulario con los datos de Inicio y Lectura y Grabación del Fichero Ini"

    'En caso que una Clase herede de ella, podremos modificar el comportamiento
    Private Sub InicializacionCamposFormulario()

    End Sub

    Private Sub LeerDatosVentanaDeIni()
        Try

            ' The ini name is the module file name without extension (a module "Foo.dll" gives
            ' "Foo"), and the section is this class name, so every window of this class in one
            ' module shares one section.
            Dim NombreFicheroIni As String = IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim ClaveSeccion As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            Using ObjetoIniFile As Dll_Infraestructura2024.Util.Ini.IIniFile = New Dll_Infraestructura2024.Util.Ini.IniFileXml(NombreFicheroIni)

                'Leemos las propiedades Left & top solo si la ventana no está centrada en su propietario
                If ObjetoIniFile.GetDouble(ClaveSeccion, CADENA_WIN_LEFT, 0) > 0 AndAlso Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                    ' Left and Top are restored only when the stored Left is greater than 0 and
                    ' the window is not centered on its owner; a stored Left of 0 or a negative
                    ' one keeps the default startup placement.
                    Me.Left = ObjetoIniFile.GetDouble(ClaveSeccion, CADENA_WIN_LEFT, 0)
                    Me.Top = ObjetoIniFile.GetDouble(ClaveSeccion, CADENA_WIN_TOP, 0)
                End If

                'LEemos las propiedades de las disntas propiedades
                Me.Width = ObjetoIniFile.GetDouble(ClaveSeccion, CADENA_WIN_WIDTH, 450)
                ' Width and Height fall back to 450 when the store has no value, unlike the 460
                ' written by GuardarDatosVentanaEnIni when RestoreBounds is infinite.
                Me.Height = ObjetoIniFile.GetDouble(ClaveSeccion, CADENA_WIN_HEIGHT, 450)
                Me.Topmost = ObjetoIniFile.GetBoolean(ClaveSeccion, CADENA_WIN_TOP_MOST, False)
                ' The stored integers convert straight to WindowState and Visibility, matching the
                ' Integer values GuardarDatosVentanaEnIni writes. A window closed while maximized
                ' reopens that way; one closed minimized reopens Normal.
                Me.WindowState = ObjetoIniFile.GetInt32(ClaveSeccion, CADENA_WIN_WINDOW_STATE, System.Windows.WindowState.Normal)
                If Me.WindowState = System.Windows.WindowState.Minimized Then Me.WindowState = System.Windows.WindowState.Normal
                Dim VisibilidadGuardada As System.Windows.Visibility = ObjetoIniFile.GetInt32(ClaveSeccion, CADENA_WIN_WINDOW_VISIBILITY, Visibility.Visible)
                ' Only a stored Hidden or Collapsed state is applied; Visible is left as the
                ' window's own starting value.
                If VisibilidadGuardada <> System.Windows.Visibility.Visible Then
                    Me.Visibility = VisibilidadGuardada
                End If

            End Using

        Catch ex As Exception


            ' Any failure while reading is rethrown as an InvalidOperationException whose text
            ' records local time, module, class, method and the original type and message, with
            ' the original kept as InnerException.
            Dim ExcepcionPropia As InvalidOperationException
            'Construimos un mensaje de error, formado por lo que nosotros querramos y añadimos el
            'Error original producido por el sistema
            Dim TextoMensajeError As String
            Using TextoError As New IO.StringWriter(CultureInfo.CurrentCulture)
                TextoError.WriteLine("----")
                ' The format {0,-16} left-aligns the label in a 16-character column so the
                ' bracketed values line up across the report lines.
                TextoError.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                TextoError.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                TextoError.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                TextoError.WriteLine("----")
                TextoError.WriteLine("Mensaje de error del sistema:")
                ' These checks only add fallback lines to the report; the message always ends with
                ' the "/ Eof" line.
                If ex Is Nothing Then
                    TextoError.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        TextoError.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        TextoError.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    TextoError.WriteLine("Message: [{0}]", ex.Message)
                End If
                TextoError.WriteLine("/ Eof")
                TextoError.Flush()
                TextoMensajeError = TextoError.ToString
            End Using
            ExcepcionPropia = New InvalidOperationException(TextoMensajeError, ex)

            Throw ExcepcionPropia

        End Try

    End Sub

    ''' <summary>
    ''' Writes the same keys LeerDatosVentanaDeIni reads, then flushes; an exception here escapes
    ''' from the Closing handler as a wrapped InvalidOperationException.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()

        Try


            'Escribir las preferencias de apariencia en el archivo INI
            'Escribimos los campos de posición de la WindowsForm Top-Left-Width-Height, etc


            'Escribimos los datos de la Ventana que sirven para ajustar la ventana la proxima vez que arranque
            Dim NombreFicheroIni As String = IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim ClaveSeccion As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            Using ObjetoIniFile As Dll_Infraestructura2024.Util.Ini.IIniFile = New Dll_Infraestructura2024.Util.Ini.IniFileXml(NombreFicheroIni)

                ' In Normal state the live Left, Top, Width and Height are the bounds to remember;
                ' when minimized or maximized those describe the current state, so RestoreBounds
                ' is used instead.
                Select Case Me.WindowState

                    Case WindowState.Normal
                        ObjetoIniFile.WriteValue(ClaveSeccion, CADENA_WIN_LEFT, Me.Left)
                        ObjetoIniFile.WriteValue(ClaveSeccion, CADENA_WIN_TOP, Me.Top)

                        ObjetoIniFile.WriteValue(ClaveSeccion, CADENA_WIN_WIDTH, Me.Width)
                        ObjetoIniFile.WriteValue(ClaveSeccion, CADENA_WIN_HEIGHT, Me.Height)

                    Case Else
                        'Si la ventana esta minimizada o maximizada
                        'guardamos su posición y tamaño restaurados para que la proxima vez que se lance
                        'se haga con el tamaño y posición recordada

                        If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                            ObjetoIniFile.WriteValue(ClaveSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                        Else
                            ObjetoIniFile.WriteValue(ClaveSeccion, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                        End If

                        If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                            ObjetoIniFile.WriteValue(ClaveSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                        Else
                            ObjetoIniFile.WriteValue(ClaveSeccion, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                        End If

                        If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                            ObjetoIniFile.WriteValue(ClaveSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                        Else
                            ObjetoIniFile.WriteValue(ClaveSeccion, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                        End If

                        If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                            ObjetoIniFile.WriteValue(ClaveSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                        Else
                            ObjetoIniFile.WriteValue(ClaveSeccion, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                        End If

                End Select

                ' TopMost, state and visibility are stored in every state, after the bounds.
                ObjetoIniFile.WriteValue(ClaveSeccion, CADENA_WIN_TOP_MOST, Me.Topmost)
                ' Stored as Integer (Normal 0, Minimized 1, Maximized 2) so it can be read back
                ' with GetInt32 and converted directly.
                Dim EstadoVentana As Integer = Me.WindowState
                ObjetoIniFile.WriteValue(ClaveSeccion, CADENA_WIN_WINDOW_STATE, EstadoVentana)
                ' Visibility is also stored as its Integer value (Visible 0, Hidden 1, Collapsed
                ' 2) for the GetInt32 read at startup.
                Dim EstadoVisibilidad As Integer = Me.Visibility
                ObjetoIniFile.WriteValue(ClaveSeccion, CADENA_WIN_WINDOW_VISIBILITY, EstadoVisibilidad)
                ' Flush is called before the Using block disposes the store so every value above
                ' is persisted.
                ObjetoIniFile.Flush()

            End Using

        Catch ex As Exception


            Dim ExcepcionPropia As InvalidOperationException
            Dim TextoMensajeError As String
            'Construimos un mensaje de error, formado por lo que nosotros querramos y añadimos el
            'Error original producido por el sistema
            Using TextoError As New IO.StringWriter(CultureInfo.CurrentCulture)
                TextoError.WriteLine("----")
                TextoError.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                TextoError.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                TextoError.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                TextoError.WriteLine("----")
                TextoError.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    TextoError.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        TextoError.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        TextoError.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    TextoError.WriteLine("Message: [{0}]", ex.Message)
                End If
                TextoError.WriteLine("/ Eof")
                TextoError.Flush()
                TextoMensajeError = TextoError.ToString
            End Using
            ExcepcionPropia = New InvalidOperationException(TextoMensajeError, ex)

            Throw ExcepcionPropia

        End Try

    End Sub

#End Region

#Region "Delegados de Comandos BotonAceptar BotonCancelar "

    ''' <summary>
    ''' Each command handler marks the event handled so the routed command does not travel further
    ''' up the element tree.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.AccionBotonAceptar()
        e.Handled = True
    End Sub

    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        ' The accept, cancel and new-folder commands are always enabled;
        ' AccionBotonCrearNuevaCarpeta does its own checks and simply returns when nothing usable
        ' is selected.
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.AccionBotonCancelar()
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub BotonCrearNuevaCarpetaCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.AccionBotonCrearNuevaCarpeta()
        e.Handled = True
    End Sub

    Private Sub BotonCrearNuevaCarpetaCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub MenuCrearNuevaCarpetaVisibleCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' Flipping IsChecked raises Checked or Unchecked on the menu item, and those handlers
        ' update the new-folder button; this handler does not touch the button itself.
        Me.MenuOpcionesMostrarBotonAñadirCarpeta.IsChecked = Not Me.MenuOpcionesMostrarBotonAñadirCarpeta.IsChecked
        e.Handled = True
    End Sub

    Private Sub MenuCrearNuevaCarpetaVisibleCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub MenuAyudaContenidosCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' Owner and CenterOwner make the help window modal over this one and centered on it.
        Dim VentanaAyuda As New WindowOpenFolderDialogAyudaAcercaDe With {
            .Owner = Me,
            .WindowStartupLocation = WindowStartupLocation.CenterOwner
        }
        VentanaAyuda.ShowDialog()
        ' Close runs after ShowDialog returns, once the help window has been dismissed.
        VentanaAyuda.Close()
        e.Handled = True
    End Sub

    Private Sub MenuOpcionesMostrarBotonAñadirCarpeta_Checked(sender As Object, e As RoutedEventArgs)
        Me.ButtonNuevaCarpeta.Visibility = Visibility.Visible
        e.Handled = True
    End Sub

    Private Sub MenuOpcionesMostrarBotonAñadirCarpeta_Unchecked(sender As Object, e As RoutedEventArgs)
        ' Hidden keeps the button's layout space, unlike the Collapsed value used by the
        ' ZShowNewFolderButton setter.
        Me.ButtonNuevaCarpeta.Visibility = Visibility.Hidden
        e.Handled = True
    End Sub


    Private Sub AccionBotonAceptar()
        ' Setting DialogResult gives the caller of ShowDialog its True or False result; Close then
        ' triggers the Closing handler that saves the window settings.
        Me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub AccionBotonCancelar()
        Me.DialogResult = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' The result the caller reads after the dialog: the text box contents passed through
    ''' UtilDirectorios, or an empty string when the box is missing or empty. Whitespace-only text
    ''' counts as non-empty here.
    ''' </summary>
    Public ReadOnly Property ZText As String
        Get
            Dim ResultadoMostrarVentana As String = String.Empty
            If Not Me.TextBoxResultado Is Nothing Then
                If Me.TextBoxResultado.Text.Length > 0 Then
                    ResultadoMostrarVentana = Me.TextBoxResultado.Text
                    ResultadoMostrarVentana = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(ResultadoMostrarVentana)
                End If
            End If
            Return ResultadoMostrarVentana
        End Get
    End Property

    Private Sub AccionBotonCrearNuevaCarpeta()
        Dim valorTextBox As String = Me.TextBoxResultado.Text

        ' Both a selected tree node and a non-blank stored path are required; without either the
        ' method returns before any dialog is shown.
        Dim TVItemSeleccionado As TreeViewItem = DirectCast(TRVArbolDirectoriosDisco.SelectedItem, TreeViewItem)
        If TVItemSeleccionado Is Nothing Then Exit Sub
        Dim ctnSelectedItem As String = Me.ZSelectedItem
        If String.IsNullOrWhiteSpace(ctnSelectedItem) Then Exit Sub

        'Crear formulario entrar con el dato para generar la carpeta del sistema
        Dim VentanaNuevaCarpeta As New WindowAddNewFolderDialog

        ' The child dialog receives the selected folder as its parent; only its returned child
        ' name is used, combined with that parent.
        VentanaNuevaCarpeta.ZCarpetaPadre = ctnSelectedItem

        Try

            ' Only a True result creates anything; False or Nothing skips to the Finally block,
            ' which closes the child dialog in every case.
            If VentanaNuevaCarpeta.ShowDialog = True Then

                Dim NuevaCarpetaHija As String = VentanaNuevaCarpeta.ZNuevaCarpetaHija

                Dim RutaCarpetaHija As String = UtilDirectorios.RutaCombine(ctnSelectedItem, NuevaCarpetaHija)

                'Existe el directorio
                Dim DirectorioAGenerar As New IO.DirectoryInfo(RutaCarpetaHija)
                ' An already existing folder is reported by throwing, which reaches the Catch, is
                ' rethrown and leaves the tree untouched.
                If DirectorioAGenerar.Exists Then
                    'Si el directorio existe, mensaje de aviso cancelar la operación
                    Throw New NotImplementedException("CONTROL PARANOICO. Ojito, La nueva ruta ya existe en el disco. [GenerarNuevaCarpetaValida] NO, NO funciona bien ")
                End If

                If Not DirectorioAGenerar.Exists Then
                    'si el directorio no existe, lo creamos.
                    DirectorioAGenerar.Create()
                    ' Refresh reloads the cached state of the DirectoryInfo after Create, so the
                    ' Attributes read on the next line describe the folder now on disk.
                    DirectorioAGenerar.Refresh()
                    'Como lo hemos creado mediante .net lo forzamos a ser directorio de forma explicita
                    '.Net si en el nombre del directorio hay un punto le toma como que es una carpeta, 
                    '    asi que no aplica el metodo anterior para un directorio con un punto en su nombre
                    DirectorioAGenerar.Attributes = DirectorioAGenerar.Attributes Or IO.FileAttributes.Directory
                End If

                ' The new folder is appended under the selected node; AddTreeItem skips it if it
                ' carries the Hidden attribute.
                AddTreeItem(TVItemSeleccionado, DirectorioAGenerar)

            End If
            Exit Sub

        Catch ex As Exception
            ' Throw with no argument rethrows the same exception with its stack trace, after the
            ' Finally block has closed the child dialog.
            Throw

        Finally
            VentanaNuevaCarpeta.Close()

        End Try

    End Sub

#End Region

#Region "Delegados de INotifiPropertyChange"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Null arguments are rejected with ArgumentException; otherwise the property name is forwarded
    ''' to the String overload.
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
        If e Is Nothing Then

            ' ArgumentException se debe usar No se admite el valor NULL si lo ha pases null..
            ' ArgumentNullException  se debe usar si pasa un vaor correcto aguno de sus campos internos tenga valor NULL 
            Throw New ArgumentException("No se admiten valores Nothing")

        End If
        OnPropertyChanged(e.PropertyName)
    End Sub

    ''' <summary>
    ''' CallerMemberName fills in the calling member's name when no argument is given; a blank name
    ''' raises no event.
    ''' </summary>
    Protected Sub OnPropertyChanged(<Runtime.CompilerServices.CallerMemberName> Optional nombreDeLaPropiedadChanged As String = Nothing)
        If Not String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
        End If
    End Sub


    ''' <summary>
    ''' Walks the tree along a full path: the path root is matched case-insensitively against the
    ''' drive node headers, then each folder name from the enumerator against the children of the
    ''' last matched node. For "C:\Datos\Obras\" the drive node "C:\" is matched, then "Datos" under
    ''' it, then "Obras" under that.
    ''' </summary>
    Private Sub AuxBuscar(paramCadenaRutaCompleta As String)

        Dim ObjetoRutaAcarpetaEnumerable As New Dll_Infraestructura2024.Util.Enumerable.RutaToCarpetasEnumerable(paramCadenaRutaCompleta)

        'Expandir el primer nivel del trvw

        Dim EnumeradorCarpetas As System.Collections.IEnumerator = ObjetoRutaAcarpetaEnumerable.GetEnumerator
        ' The enumerator is reset so the walk always begins at the first folder name after the
        ' root.
        EnumeradorCarpetas.Reset()
        ' Item 0 is the root node added in the constructor; its children are the drive nodes.
        Dim TVItemComputador As TreeViewItem = TRVArbolDirectoriosDisco.Items.Item(0)
        TVItemComputador.IsExpanded = True

        Dim TVItemPadreRaizAProcesar As TreeViewItem = Nothing
        Dim TVItemEncontrado As Boolean = False
        Dim PathRoot As String = ObjetoRutaAcarpetaEnumerable.GetPathRoot
        For Each TVItemPadreRaizAProcesar In TVItemComputador.Items
            Dim CarpetaPadreItemValor As String = TVItemPadreRaizAProcesar.Header
            ' A drive node's header comes from DriveInfo.ToString, which is the drive name such as
            ' "C:\", so it is compared directly with the path root after upper-casing both.
            If String.Equals(PathRoot.ToUpper, CarpetaPadreItemValor.ToUpper) Then
                TVItemPadreRaizAProcesar.IsExpanded = True
                ' Selecting a node raises SelectedItemChanged, so the stored path follows each
                ' node reached during the walk.
                TVItemPadreRaizAProcesar.IsSelected = True
                TVItemEncontrado = True
                Exit For
            End If
        Next
        If TVItemEncontrado Then
            Dim TVItemHijoAProcesar As TreeViewItem

            Dim TVItemPadreProcesado As TreeViewItem = TVItemPadreRaizAProcesar
            ' A folder name with no match ends the walk, leaving TVItemEncontrado False.
            While EnumeradorCarpetas.MoveNext
                'RecorrerAlProfundidad
                'Aqui estoy en la carpetaPadre que equivale al ultimo carpeta expandida y seleccionada
                'Buscar su carpeta hija (carpetaPadreAProcesar)
                'Generar un bucle que sirva para recorrer los hijos del carpetaPadre hasta encontra la carpeta hija
                'carpetaHija <> Empty expandir la carpeta hija de este subnivel y seleccionada
                Dim CarpetaAProcesar_HijaRutaQueRecorreEnumerator As String = EnumeradorCarpetas.Current
                TVItemEncontrado = False
                'AQUI MANDARIA LA CARPETA HIJA A PROCESAR
                For Each TVItemHijoAProcesar In TVItemPadreProcesado.Items
                    ' Unloaded nodes still hold the Nothing placeholder, which is skipped here.
                    If TVItemHijoAProcesar IsNot Nothing Then
                        Dim txtItemHijo As String = CStr(TVItemHijoAProcesar.Header).ToUpper
                        If String.Equals(CarpetaAProcesar_HijaRutaQueRecorreEnumerator.ToUpper, txtItemHijo.ToUpper) Then
                            ' Expanding a node fills its children through TRVItem_Expanded, so the
                            ' next pass of the While loop can search among them.
                            TVItemPadreProcesado.IsExpanded = True
                            TVItemHijoAProcesar.IsExpanded = True
                            TVItemHijoAProcesar.IsSelected = True
                            TVItemEncontrado = True
                            ' The matched child becomes the parent for the next folder name from
                            ' the enumerator.
                            TVItemPadreProcesado = TVItemHijoAProcesar
                            Exit For
                        End If
                    End If
                Next
                If Not TVItemEncontrado Then Exit While
            End While
        End If

        If TVItemEncontrado = False Then
            'no encontre la ruta. Ahora mismo no contraigo la ruta, muestro lo encontrado, si se expandio antes. lo hace
            ' Permanecerá asi hasta que escoje una de las visibles. No creo que merezca la pena colapsar lo restantante si se había expandido
            For Each UnTvItem As TreeViewItem In TRVArbolDirectoriosDisco.Items
                UnTvItem.IsExpanded = False
                UnTvItem.IsSelected = False
            Next
        End If

    End Sub

    ''' <summary>
    ''' Assigning a path here does the tree walk first and then stores it; reading just returns the
    ''' stored field.
    ''' </summary>
    Private Property ZSelectedItem As String
        Get
            Return Me.campoSelectedItem
        End Get
        Set(value As String)
            If Not String.IsNullOrWhiteSpace(value) Then
                value = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(value)
                ' An unchanged path skips both the tree walk and the update.
                If Not String.Equals(campoSelectedItem, value) Then
                    Me.AuxBuscar(value)
                    Me.ZSetSelectedItem = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Single point that writes campoSelectedItem: it also shows the path in the text box and
    ''' raises PropertyChanged named ZSelectedItem. Blank values are ignored.
    ''' </summary>
    Private WriteOnly Property ZSetSelectedItem As String
        Set(value As String)
            If Not String.IsNullOrWhiteSpace(value) Then
                value = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(value)
                If Not String.Equals(campoSelectedItem, value) Then
                    campoSelectedItem = value
                    Me.TextBoxResultado.Text = value
                    Me.OnPropertyChanged(NameOf(ZSelectedItem))
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds a folder or drive node under a parent; folders with the Hidden attribute are left out.
    ''' </summary>
    Private Sub AddTreeItem(padre As TreeViewItem, nodoHijo As Object)
        If TypeOf nodoHijo Is IO.DirectoryInfo Then
            Dim CarpetaHijoNoOculta = DirectCast(nodoHijo, IO.DirectoryInfo)
            If (CarpetaHijoNoOculta.Attributes And IO.FileAttributes.Hidden) <> IO.FileAttributes.Hidden Then
                Dim nuevoTVItem As TreeViewItem = CreateTreeItem(CarpetaHijoNoOculta)
                ' A parent whose only child is the placeholder has never been loaded; the
                ' placeholder is removed before the first real child is added so it never shows as
                ' an empty entry.
                If padre.Items.Count = 1 AndAlso padre.Items(0) Is CampoNodoNothing Then
                    padre.Items.Clear()
                End If
                padre.Items.Add(nuevoTVItem)
            End If
        ElseIf TypeOf nodoHijo Is IO.DriveInfo Then
            CreateTreeItem(nodoHijo)
            If padre.Items.Count = 1 AndAlso padre.Items(0) Is CampoNodoNothing Then
                padre.Items.Clear()
            End If
            padre.Items.Add(CreateTreeItem(nodoHijo))
        End If
    End Sub

    ''' <summary>
    ''' The Tag keeps the DirectoryInfo or DriveInfo that the selection and expansion handlers read
    ''' back; the placeholder child makes the node show an expander before its folders are loaded.
    ''' </summary>
    Private Function CreateTreeItem(paramDirectorio As Object) As TreeViewItem

        Dim treeItem As New TreeViewItem()

        If TypeOf paramDirectorio Is IO.DirectoryInfo Then
            Dim dirInfo = DirectCast(paramDirectorio, IO.DirectoryInfo)
            ' Folder nodes show only the last path segment; the full path is recovered from the
            ' Tag when the node is selected.
            treeItem.Header = dirInfo.Name
        Else
            treeItem.Header = paramDirectorio.ToString
        End If
        treeItem.Tag = paramDirectorio
        treeItem.Items.Clear()
        treeItem.Items.Add(Me.CampoNodoNothing)
        Return treeItem

    End Function



    ''' <summary>
    ''' Turns the selected node into a path: a folder node gives its full path, a drive node its
    ''' drive name such as "C:\", and the node is expanded so its subfolders load.
    ''' </summary>
    Private Sub TRVArbolDirectoriosDisco_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))
        Try
            Dim tree As TreeView = DirectCast(sender, TreeView)
            Dim item As TreeViewItem = DirectCast(tree.SelectedItem, TreeViewItem)
            Me.ZSetSelectedItem = String.Empty

            ' When the selection is cleared no new path is stored.
            If item Is Nothing Then Exit Sub

            'Comprobamos si la carpeta esta raiz o no
            If TypeOf item.Tag Is IO.DirectoryInfo Then
                Dim carpeta = DirectCast(item.Tag, IO.DirectoryInfo)
                Me.ZSetSelectedItem = carpeta.FullName
                item.IsExpanded = True
            ElseIf TypeOf item.Tag Is IO.DriveInfo Then
                Dim DiscoRaiz = DirectCast(item.Tag, IO.DriveInfo)
                Me.ZSetSelectedItem = DiscoRaiz.Name
                item.IsExpanded = True
            End If

        Catch ex As Exception
            ' Any exception while reading the selection ends the update without leaving this
            ' handler.
            Me.ZSetSelectedItem = String.Empty
        End Try

    End Sub

    ''' <summary>
    ''' Expanded is a routed event, so e.Source is used to get the node that actually expanded
    ''' rather than the control that handled it.
    ''' </summary>
    Private Sub TRVItem_Expanded(sender As Object, e As RoutedEventArgs)
        Dim item As TreeViewItem = TryCast(e.Source, TreeViewItem)
        ' Only a node still holding just the placeholder is loaded, so each node reads the disk on
        ' its first expansion only.
        If item.Items.Count = 1 AndAlso item.Items(0) Is Me.CampoNodoNothing Then
            ' The placeholder is cleared before listing, so a listing that fails leaves the node
            ' empty and it is not retried on later expansions.
            item.Items.Clear()
            Dim carpeta As IO.DirectoryInfo = Nothing
            If TypeOf item.Tag Is IO.DriveInfo Then
                carpeta = TryCast(item.Tag, IO.DriveInfo).RootDirectory
            End If
            If TypeOf item.Tag Is IO.DirectoryInfo Then
                carpeta = TryCast(item.Tag, IO.DirectoryInfo)
            End If
            Try
                ' GetDirectories failures, such as access denied or a drive that is not ready, are
                ' swallowed; folders added before the failure stay in the tree.
                For Each dir As IO.DirectoryInfo In carpeta.GetDirectories
                    Me.AddTreeItem(item, dir)
                Next
            Catch

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Collapsing does nothing, so loaded children stay in place and are not read again on the next
    ''' expansion.
    ''' </summary>
    Private Sub TRVItem_Collapsed(sender As Object, e As RoutedEventArgs)
    End Sub

#End Region


End Class
