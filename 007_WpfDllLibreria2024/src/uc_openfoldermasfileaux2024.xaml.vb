' Lets the user pick a folder or file from a lazily built tree of drives and folders, showing the
' chosen folder's files in a list and the resulting path in a text box. The constructor adds a
' root node with one child per drive. Each new node starts with a single Nothing placeholder so it
' can be expanded, and expanding it replaces the placeholder with its non-hidden subfolders.
' Selecting a node stores its path through ZSetSelectedItem and fills the file list, and picking a
' file combines that path with the file name. The accept and cancel commands set DialogResult and
' then raise bubbling routed events for the host.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Imports Dll_Infraestructura2024.Util.Directorios

Partial Public Class UC_OpenFolderMasFileAux2024
    ''' <summary>
    ''' Top node labelled "Este equipo". Drive nodes hang from it, and AuxBuscar reaches it as item
    ''' 0 of the tree.
    ''' </summary>
    Private TRVNodoRaiz As New TreeViewItem
    Private DialogResultNullable As Boolean?
    ''' <summary>
    ''' Placeholder child put into every new node. Because it is Nothing, a check "Is
    ''' CampoNodoNothing" on a node's only child means its folders have not been read yet.
    ''' </summary>
    Private ReadOnly CampoNodoNothing As Object = Nothing
    ''' <summary>
    ''' Path last stored by ZSetSelectedItem. It can differ from the text box, since file picks and
    ''' collapses write the text box without touching this field.
    ''' </summary>
    Private campoSelectedItem As String = String.Empty

    ''' <summary>
    ''' Both events bubble, so a window or panel holding this control can handle them on itself
    ''' without a reference to the control.
    ''' </summary>
    Private Shared ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonAceptarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolderMasFileAux2024))
    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolderMasFileAux2024))

    Public Sub New()
        MyBase.New
        InitializeComponent()
        TRVNodoRaiz.Header = "Este equipo"
        TRVArbolDirectoriosDisco.Items.Add(TRVNodoRaiz)
        ' Each drive gets a placeholder child from CreateTreeItem, so no drive is read until its
        ' node is expanded. Drives that are not ready are listed too.
        For Each Disco As DriveInfo In DriveInfo.GetDrives
            TRVNodoRaiz.Items.Add(CreateTreeItem(Disco))
        Next
        TRVNodoRaiz.IsExpanded = True
    End Sub

    ''' <summary>
    ''' Returns the text box contents, or an empty string when the box is missing or empty, so it
    ''' never returns Nothing.
    ''' </summary>
    Public ReadOnly Property ZText As String
        Get
            Dim ltext As String = String.Empty
            If (Not TextBoxResultado Is Nothing) AndAlso TextBoxResultado.Text.Length > 0 Then
                ltext = TextBoxResultado.Text
            End If
            Return ltext
        End Get
    End Property

    ''' <summary>
    ''' The add and remove blocks forward to the registered routed event. The RaiseEvent block is
    ''' empty, so the event is raised only through OnBotonAceptarPulsado.
    ''' </summary>
    Public Custom Event ZBotonAceptarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonAceptarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonAceptarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonAceptarPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonAceptarPulsadoEventArgs))
    End Sub

    ''' <summary>
    ''' Same pattern as ZBotonAceptarPulsado; it is raised through OnBotonCancelarPulsado.
    ''' </summary>
    Public Custom Event ZBotonCancelarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonCancelarPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonCancelarPulsadoEventArgs))
    End Sub

    ''' <summary>
    ''' Nothing until a command runs. Accept sets True and cancel sets False before the matching
    ''' event is raised, so a handler of either event can read it.
    ''' </summary>
    Public Property DialogResult As Boolean?
        Get
            Return DialogResultNullable
        End Get
        Set(ByVal value As Boolean?)
            DialogResultNullable = value
        End Set
    End Property

    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.DialogResult = True
        Me.OnBotonAceptarPulsado()
    End Sub

    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Both buttons are always enabled, whether or not anything is selected.
        e.CanExecute = True
    End Sub

    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.DialogResult = False
        Me.OnBotonCancelarPulsado()
    End Sub

    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    ''' <summary>
    ''' Walks the tree along a full path, expanding and selecting each matching node. The root part
    ''' of the path is matched against the drive headers, and then each folder name from the
    ''' enumerator is matched against the children of the last match, ignoring case. With
    ''' "C:\Datos\Sub\" the drive node "C:\" is selected first, then "Datos", then "Sub". Setting
    ''' IsExpanded raises the Expanded event, so children still behind the placeholder can be read
    ''' before the next loop scans them.
    ''' </summary>
    Private Sub AuxBuscar(ByVal paramCadenaRutaCompleta As String)
        Dim laux As New Dll_Infraestructura2024.Util.Enumerable.RutaToCarpetasEnumerable(paramCadenaRutaCompleta)

        Dim lEnumeratorcarpeta As System.Collections.IEnumerator = laux.GetEnumerator
        lEnumeratorcarpeta.Reset()

        Dim lNodoEncontrado As Boolean

        'Seleccionar primer nodo ("Este equipo")
        Dim lNodoPadre As TreeViewItem = TRVArbolDirectoriosDisco.Items(0)
        lNodoPadre.IsExpanded = True

        'Buscar nodo con raiz
        Dim lNodoSiguiente As TreeViewItem = Nothing
        lNodoEncontrado = False
        Dim lnodoraiz As String = laux.GetPathRoot
        ' On Exit For the loop variable keeps the matching drive node, which becomes the parent
        ' for the folder search.
        For Each lNodoSiguiente In lNodoPadre.Items
            Dim labelactual As String = CStr(lNodoSiguiente.Header)
            If String.Equals(lnodoraiz.ToUpper, labelactual.ToUpper) Then
                lNodoSiguiente.IsExpanded = True
                lNodoSiguiente.IsSelected = True
                lNodoEncontrado = True
                Exit For
            End If
        Next
        If lNodoEncontrado Then
            'Buscar resto de nodos despues de la raiz, comenzando por el primer nodo seleccionado con la raiz
            lNodoPadre = lNodoSiguiente
            ' A name with no matching child leaves the parent unchanged, so the next name is
            ' looked up at the same level. lNodoEncontrado ends up False only if the last name had
            ' no match.
            While lEnumeratorcarpeta.MoveNext
                'Si hay que seguir buscando en nodos hijos.
                Dim lactual As String = lEnumeratorcarpeta.Current
                'Buscar nodo hijo igual a lactual:
                lNodoEncontrado = False
                For Each lnodo As TreeViewItem In lNodoPadre.Items
                    If lnodo Is Nothing Then
                        Continue For
                    Else
                        'Comparar lactual con el nodo hijo.
                        Dim labelactual As String = CStr(lnodo.Header).ToUpper
                        If String.Equals(lactual.ToUpper, labelactual.ToUpper) Then
                            lNodoPadre.IsExpanded = True  'Nodo padre expandido
                            lnodo.IsExpanded = True
                            lnodo.IsSelected = True
                            lNodoEncontrado = True
                            'Actualizar nodo para buscar sus descendientes.
                            lNodoPadre = lnodo
                            Exit For
                        End If
                    End If
                Next
            End While
        End If
        ' On failure only the top-level items are collapsed and deselected. Nodes selected deeper
        ' during the walk keep their state.
        If Not lNodoEncontrado Then
            For Each lnodo As TreeViewItem In TRVArbolDirectoriosDisco.Items
                lnodo.IsExpanded = False
                lnodo.IsSelected = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' Selects a path in the tree and then stores it. A blank value is ignored, and a value equal
    ''' to the stored one skips the walk.
    ''' </summary>
    Private Property ZSelectedItem As String
        Set(value As String)
            If Not String.IsNullOrWhiteSpace(value) Then
                value = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(value)
                If String.Equals(Me.campoSelectedItem, value) Then
                    'Ya seleccionado.
                Else
                    Me.AuxBuscar(value)
                    ZSetSelectedItem = value
                End If
            End If
        End Set
        Get
            Return campoSelectedItem
        End Get
    End Property

    Friend WriteOnly Property ZSetSelectedItem As String
        Set(value As String)
            ' A blank value clears both the stored path and the text box. An equal value leaves
            ' both untouched.
            If String.IsNullOrWhiteSpace(value) Then
                campoSelectedItem = String.Empty
                TextBoxResultado.Text = String.Empty
            Else
                value = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(value)
                If String.Equals(Me.campoSelectedItem, value) Then
                    'Ya seleccionado.
                Else
                    campoSelectedItem = value
                    TextBoxResultado.Text = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds a child node for a folder or drive, removing the placeholder first so a node with real
    ''' children never keeps the empty entry. Hidden folders are skipped, and any other object adds
    ''' nothing.
    ''' </summary>
    Private Sub AddTreeItem(ByVal padre As TreeViewItem, ByVal nodoHijo As Object)
        If TypeOf nodoHijo Is DirectoryInfo Then
            Dim directorio As DirectoryInfo = nodoHijo
            If (directorio.Attributes And FileAttributes.Hidden) <> FileAttributes.Hidden Then
                Dim newItem As TreeViewItem = CreateTreeItem(directorio)
                If padre.Items.Count = 1 AndAlso padre.Items.Item(0) Is CampoNodoNothing Then
                    padre.Items.Clear()
                End If
                padre.Items.Add(newItem)
            End If
        ElseIf TypeOf nodoHijo Is DriveInfo Then
            'Por si acaso:
            CreateTreeItem(nodoHijo)
            If padre.Items.Count = 1 AndAlso padre.Items(0) Is CampoNodoNothing Then
                padre.Items.Clear()
            End If
            padre.Items.Add(CreateTreeItem(nodoHijo))
        End If
    End Sub

    ''' <summary>
    ''' The header is the folder name for a DirectoryInfo and ToString for anything else, so a
    ''' DriveInfo shows its name, such as "C:\". The Tag keeps the object, which the selection and
    ''' expand handlers read back.
    ''' </summary>
    Private Function CreateTreeItem(ByVal paramDirectorio As Object) As TreeViewItem
        Dim item As New TreeViewItem
        If TypeOf paramDirectorio Is DirectoryInfo Then
            Dim lcarpeta As DirectoryInfo = paramDirectorio
            item.Header = lcarpeta.Name
        Else
            item.Header = paramDirectorio.ToString
        End If
        item.Tag = paramDirectorio
        ' Agrega el elemento fantasma para que se muestre la expansión
        item.Items.Clear()
        item.Items.Add(CampoNodoNothing)
        Return item
    End Function

    Private Sub TRVArbolDirectoriosDisco_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))
        AccionNodoSeleccionado(sender)
    End Sub

    ''' <summary>
    ''' Clears the stored path first, so the path set next always differs from it and is written to
    ''' the text box even when the same node is selected again. The root node has no Tag, so
    ''' selecting it leaves the text box and file list empty.
    ''' </summary>
    Private Sub AccionNodoSeleccionado(ByVal sender As Object)
        Try
            Dim nodoactual = DirectCast(DirectCast(sender, TreeView).SelectedItem, TreeViewItem)
            Me.ZSetSelectedItem = String.Empty
            ListBoxListaFicheros.Items.Clear()
            If nodoactual Is Nothing Then
                Exit Sub
            ElseIf TypeOf nodoactual.Tag Is DirectoryInfo Then
                Dim folderinf As DirectoryInfo = DirectCast(nodoactual.Tag, DirectoryInfo)
                Me.ZSetSelectedItem = folderinf.FullName
                nodoactual.IsExpanded = True
                Me.AuxCargarFicheros(folderinf)

                Return
            ElseIf TypeOf nodoactual.Tag Is DriveInfo Then
                Dim driveinf As DriveInfo = DirectCast(nodoactual.Tag, DriveInfo)
                Me.ZSetSelectedItem = driveinf.Name
                nodoactual.IsExpanded = True
                Me.AuxCargarFicheros(driveinf.RootDirectory)
                Return
            End If
        Catch ex As Exception
            ' Any failure, such as a sender that is not a TreeView, ends with an empty path.
            Me.ZSetSelectedItem = String.Empty
        End Try
    End Sub

    Private Sub AuxCargarFicheros(ByVal paramDirectorio As DirectoryInfo)
        ' GetFiles returns all names at once, so a folder that cannot be read, for example with
        ' access denied, leaves the list empty.
        ListBoxListaFicheros.Items.Clear()
        Try
            For Each Fichero As FileInfo In paramDirectorio.GetFiles()
                ListBoxListaFicheros.Items.Add(Fichero.Name)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TRVItem_Expanded(sender As Object, e As RoutedEventArgs)
        ' Expanded bubbles up from nested items, so the node that was expanded is e.Source, not
        ' sender.
        Dim treeItem = TryCast(e.Source, TreeViewItem)

        ' Only a node still holding just the placeholder is read. Later expansions keep their
        ' loaded children and do not refresh the file list.
        If treeItem.Items.Count = 1 AndAlso treeItem.Items.Item(0) Is CampoNodoNothing Then
            treeItem.Items.Clear()
            Dim DirectorioRaiz As DirectoryInfo = Nothing
            If TypeOf treeItem.Tag Is DriveInfo Then
                DirectorioRaiz = TryCast(treeItem.Tag, DriveInfo).RootDirectory
            End If
            If TypeOf treeItem.Tag Is DirectoryInfo Then
                DirectorioRaiz = TryCast(treeItem.Tag, DirectoryInfo)
            End If
            ' An error here that leaves the node with no children puts the placeholder back, so
            ' a later expand reads the folder again. GetDrives also lists drives that are not
            ' ready, and those fail here.
            Try
                For Each folder As DirectoryInfo In DirectorioRaiz.GetDirectories()
                    AddTreeItem(treeItem, folder)
                Next

                ' The file list is filled only after the folders were read without error. A
                ' failing folder leaves the list empty.
                ListBoxListaFicheros.Items.Clear()
                For Each Fichero As FileInfo In DirectorioRaiz.GetFiles()
                    ListBoxListaFicheros.Items.Add(Fichero.Name)
                Next

            Catch ex As Exception
                ListBoxListaFicheros.Items.Clear()
                If treeItem.Items.Count = 0 Then
                    treeItem.Items.Add(CampoNodoNothing)
                End If
            End Try
        End If
    End Sub

    Private Sub TRVItem_Collapsed(sender As Object, e As RoutedEventArgs)
        ' Collapsing any node clears the text box and file list but keeps the stored path, so a
        ' later file pick still combines with the previously selected folder.
        TextBoxResultado.Text = String.Empty
        ListBoxListaFicheros.Items.Clear()
    End Sub

    Private Sub ListBoxListaFicheros_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ListBoxListaFicheros.SelectionChanged
        Dim filename = If(CStr(ListBoxListaFicheros.SelectedValue), String.Empty)
        ' ZSelectedItem ends with a separator, so "C:\Datos\" plus "a.txt" gives
        ' "C:\Datos\a.txt". Clearing the list sets SelectedValue to Nothing, which is replaced
        ' by "", and the result is then the folder path itself.
        Dim ruta As String = System.IO.Path.Combine(Me.ZSelectedItem, filename)
        ruta = UtilDirectorios.RutaNormalizaSeparadores(ruta)
        TextBoxResultado.Text = ruta
    End Sub

End Class
