' Wraps an inner WPF ListBox (ListBoxDatos) and exposes it as a simple collection of objects with
' a title bar. Routed command handlers for navigation, file and help commands call private action
' methods that reorder, delete or request edits of the single selected item. Adding and editing
' are left to the host through events. Public Z-prefixed members add, look up, extract, replace
' and search items, and the search compares ToString text. Items are copied to and from an
' ArrayList, which is also the route taken by the JSON save and load through file dialogs. All
' state is the inner ListBox's Items and selection, and most public members rethrow failures as a
' new Exception whose message names the module, type and method.
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Input

''' <summary>
''' Declares no fields of its own: the item list, the selection and the selection mode all belong to
''' ListBoxDatos. Any change made through AccesoAlListBoxInterno or ZAccesoListBox is therefore seen
''' by every Z member and by the command handlers.
''' </summary>
Public Class Uc_Wpf_ListBox2024

#Region "EVENTOS"

    ''' <summary>
    ''' Raised by the add button. The control creates no item itself, so the handler must build the
    ''' object and put it in the list, for example with ZAdd or ZAddSinRepetidos.
    ''' </summary>
    Public Event ZEventoDarDeAlta As EventHandler(Of EventArgs)

    Public Event ZEventoBotonAyudaPulsado As EventHandler(Of EventArgs)
    ' Evento que se produce siempre que se modifica el Item seleccionado
    Public Event ZEventoModificar As EventHandler(Of Uc_Wpf_listboxEventArgs)
    ''' <summary>
    ''' Raised by the File Save command instead of letting a save failure propagate. The handler
    ''' receives plain EventArgs, not the exception.
    ''' </summary>
    Public Event ZEventoSaveFileSoap As EventHandler(Of EventArgs)
    ''' <summary>
    ''' Raised by the File Open command when loading fails. As with saving, the exception itself is
    ''' not passed to the handler.
    ''' </summary>
    Public Event ZEventoLoadFileSoap As EventHandler(Of EventArgs)

#End Region


#Region "MENEJADORES DE EVENTOS"

    ''' <summary>
    ''' A double-click follows the same edit path as the Replace command. Setting Handled stops the
    ''' event from bubbling on to parent elements.
    ''' </summary>
    Private Sub ListBoxDatos_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        AccionBoton_Modificar()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' All four navigation commands are enabled by HayElementosSeleccionados, so any selection
    ''' enables them, even a multiple one. The action method then rejects more than one selected
    ''' item with an error message.
    ''' </summary>
    Private Sub NavigationFirstPageCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionBoton_Primero()
    End Sub

    Private Sub NavigationFirstPageCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayElementosSeleccionados()
    End Sub

    Private Sub NavigationPreviousPageCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionBoton_Anterior()
    End Sub

    Private Sub NavigationPreviousPageCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayElementosSeleccionados()
    End Sub

    Private Sub NavigationNextPageCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionBoton_Siguiente()
    End Sub

    Private Sub NavigationNextPageCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayElementosSeleccionados()
    End Sub

    ''' <summary>
    ''' Moves the single selected item to the end of the list. Its CanExecute counterpart is
    ''' NavigationLastPageCommandBinding_CanExecute.
    ''' </summary>
    Private Sub NavigationNextLastCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionBoton_Ultimo()
    End Sub

    Private Sub NavigationLastPageCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayElementosSeleccionados()
    End Sub

    ''' <summary>
    ''' ListBoxDatos can be reassigned, even to Nothing, through ZAccesoListBox, so it is checked
    ''' before SelectedItems is read. AndAlso short-circuits, so Count is never read on Nothing.
    ''' </summary>
    Private Function HayElementosSeleccionados() As Boolean
        HayElementosSeleccionados = False
        ' Si ambos son diferente de nothing, y el control tiene algo seleccionado: 
        If Me.ListBoxDatos IsNot Nothing AndAlso Me.ListBoxDatos.SelectedItems.Count > 0 Then
            ' Entonces es true:
            HayElementosSeleccionados = True
        End If
    End Function

    ''' <summary>
    ''' Adding is delegated entirely to the host through ZEventoDarDeAlta.
    ''' </summary>
    Private Sub ButtonAddDocumento_Click(sender As Object, e As RoutedEventArgs)
        AccionBoton_Añadir()
        e.Handled = True
    End Sub

    Private Sub FileNewCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        e.Handled = True
    End Sub

    Private Sub FileNewCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Replace opens the edit request for the selected item, and its CanExecute allows it only
    ''' while something is selected.
    ''' </summary>
    Private Sub FileReplaceCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        AccionBoton_Modificar()

        e.Handled = True
    End Sub

    Private Sub FileReplaceCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayElementosSeleccionados()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Delete is enabled with one or more selected items, because AccionBoton_Borrar deletes every
    ''' selected item after confirmation.
    ''' </summary>
    Private Sub FileDeleteCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        AccionBoton_Borrar()

        e.Handled = True
    End Sub

    Private Sub FileDeleteCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = HayElementosSeleccionados()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Any exception from the load, including the wrapped one thrown by
    ''' ZDeserializaJsonOpenFileDialog, stops here and becomes ZEventoLoadFileSoap. The command is
    ''' marked handled whether the load worked or not.
    ''' </summary>
    Private Sub FileOpenCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Try

            ZDeserializaJsonOpenFileDialog()

        Catch ex As Exception
            RaiseEvent ZEventoLoadFileSoap(Me, New EventArgs)
        End Try

        e.Handled = True
    End Sub

    ''' <summary>
    ''' Open is always enabled, even on an empty list, because loading replaces the contents rather
    ''' than reading them.
    ''' </summary>
    Private Sub FileOpenCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' An empty list produces a warning box instead of a file. A failure while writing becomes
    ''' ZEventoSaveFileSoap rather than an exception for the caller.
    ''' </summary>
    Private Sub FileSaveCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Try

            If Me.ListBoxDatos.Items.Count > 0 Then

                ZSerializaJsonSaveFileDialog()

            Else
                MessageBox.Show("No hay datos para grabar, La lista esta vacía", "PROBLEMA", MessageBoxButton.OK, MessageBoxImage.Warning, MessageBoxResult.OK)
            End If

        Catch ex As Exception
            RaiseEvent ZEventoSaveFileSoap(Me, New EventArgs)
        End Try

        e.Handled = True
    End Sub

    ''' <summary>
    ''' Save is enabled only while the list holds at least one item. It checks for Nothing for the
    ''' same reason as HayElementosSeleccionados.
    ''' </summary>
    Private Sub FileSaveCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Dim SolucionOK As Boolean = False

        If Me.ListBoxDatos IsNot Nothing AndAlso Me.ListBoxDatos.Items.Count > 0 Then
            SolucionOK = True
        End If

        e.CanExecute = SolucionOK
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Shows the help window modally. With WindowStartupLocation Manual, the window is placed by
    ''' its own Left and Top values instead of being centred.
    ''' </summary>
    Private Sub AyudaHelpCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim unaWindowAyuda As New WindowAyudaUc_Wpf_ListBox2020()
        unaWindowAyuda.WindowStartupLocation = Windows.WindowStartupLocation.Manual
        unaWindowAyuda.ShowDialog()

        e.Handled = True
    End Sub

    Private Sub AyudaHelpCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        'Ponemos el boton de help siempre disponible:
        e.CanExecute = True
        e.Handled = True

    End Sub

#End Region

#Region "ACCIONES"

    ''' <summary>
    ''' Moves the single selected item to index 0. Example: with A,B,C and C selected at index 2, C
    ''' is removed and inserted at 0, giving C,A,B. Selection is set to 0 and then cleared by the
    ''' final deselect. No selection or several selected items show the matching error. An item
    ''' already at index 0 gives a beep and a message.
    ''' </summary>
    Private Sub AccionBoton_Primero()
        Dim NumeroElementosSeleccionados As Integer = Me.ListBoxDatos.SelectedItems.Count
        Dim unObjeto As Object
        Dim unIendice As Integer
        Dim otroIndice As Integer
        Select Case NumeroElementosSeleccionados
            Case 0
                Accion_MensajeErrorNINGUNElementoSeleccionado()
            Case 1
                ' Comprobamos que no estamos en la primera posición:
                If Me.ListBoxDatos.SelectedIndex <= 0 Then
                    ' Hacemos un pitido de error
                    System.Media.SystemSounds.Beep.Play()
                    ' Hay que mostrar el mensaje de error:
                    Using ElStringWriter As New StringWriter(CultureInfo.CurrentCulture)
                        ElStringWriter.WriteLine("Problema: ")
                        ElStringWriter.WriteLine("No se puede mover, ya esta en la primera posición")
                        ElStringWriter.Flush()
                        MessageBox.Show(ElStringWriter.ToString, " ¡¡¡ PROBLEMA !!! ", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK)
                    End Using
                    'Forzamos el deseleccionar el elemento:
                    Me.ListBoxDatos.SelectedIndex = -1
                    ' Leaves early because the selection has already been cleared just above.
                    Exit Sub
                Else
                    ' aqui tendríamos que mover hacia arriba
                    ' Como es el primer elemento lo movemos el primero:
                    unIendice = Me.ListBoxDatos.SelectedIndex
                    otroIndice = 0
                    ' Items.Remove takes out the first item equal to unObjeto, so the list should
                    ' not hold equal items ahead of the selected one. Removing before inserting at
                    ' 0 never shifts the target index.
                    unObjeto = Me.ListBoxDatos.Items(unIendice)
                    Me.ListBoxDatos.Items.Remove(unObjeto)
                    Me.ListBoxDatos.Items.Insert(otroIndice, unObjeto)
                    Me.ListBoxDatos.SelectedIndex = otroIndice
                End If
            Case Else
                Accion_MensajeErrorMuchosElementosSeleccionados()
        End Select
        'Deseleccionamos todos los elementos del listbox:
        Me.ListBoxDatos.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' Swaps the selected item with the one above it. Example: with A,B,C and C selected at index
    ''' 2, removal gives A,B and inserting at 1 gives A,C,B, with the selection on index 1. Unlike
    ''' Primero and Ultimo, the selection is kept, so repeated presses keep moving the same item.
    ''' </summary>
    Private Sub AccionBoton_Anterior()
        Dim NumeroElementosSeleccionados As Integer = Me.ListBoxDatos.SelectedItems.Count
        Dim unObjeto As Object
        Dim unIendice As Integer
        Dim otroIndice As Integer
        Select Case NumeroElementosSeleccionados
            Case 0
                Accion_MensajeErrorNINGUNElementoSeleccionado()
            Case 1
                ' Comprobamos que no estamos en la primera posición:
                If Me.ListBoxDatos.SelectedIndex <= 0 Then
                    ' Hacemos un pitido de error
                    System.Media.SystemSounds.Beep.Play()
                    ' Hay que mostrar el mensaje de error:
                    Using ElStringWriter As New StringWriter(CultureInfo.CurrentCulture)
                        ElStringWriter.WriteLine("Problema: ")
                        ElStringWriter.WriteLine("No se puede mover, ya esta en la primera posición")
                        ElStringWriter.Flush()
                        MessageBox.Show(ElStringWriter.ToString, " ¡¡¡ PROBLEMA !!! ", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK)
                    End Using
                    'Forzamos el deseleccionar el elemento:
                    Me.ListBoxDatos.SelectedIndex = -1
                    Exit Sub
                Else
                    ' aqui tendríamos que mover hacia arriba
                    unIendice = Me.ListBoxDatos.SelectedIndex
                    otroIndice = unIendice - 1 ' Restas uno porque es el de arriba del que hay debajo
                    ' The guard above leaves SelectedIndex at least 1 here, so otroIndice is
                    ' already 0 or more. This clamp only pins the target to the top.
                    If otroIndice <= 0 Then otroIndice = 0 ' como es el primero de la lista, lo movemos el primero
                    unObjeto = Me.ListBoxDatos.Items(unIendice)
                    Me.ListBoxDatos.Items.Remove(unObjeto)
                    Me.ListBoxDatos.Items.Insert(otroIndice, unObjeto)
                    Me.ListBoxDatos.SelectedIndex = otroIndice
                End If
            Case Else
                Accion_MensajeErrorMuchosElementosSeleccionados()
        End Select
    End Sub

    ''' <summary>
    ''' Swaps the selected item with the one below it. The target index is unIendice + 1, computed
    ''' before removal. Because Remove shifts the following items up by one, the insert lands just
    ''' after the former neighbour. Example: with A,B,C and A selected at 0, removal gives B,C and
    ''' inserting at 1 gives B,A,C, with the selection on 1.
    ''' </summary>
    Private Sub AccionBoton_Siguiente()
        Dim NumeroElementosSeleccionados As Integer = Me.ListBoxDatos.SelectedItems.Count
        Dim unObjeto As Object
        Dim unIendice As Integer
        Dim otroIndice As Integer

        Select Case NumeroElementosSeleccionados
            Case 0
                Accion_MensajeErrorNINGUNElementoSeleccionado()
            Case 1
                ' Comprobamos que no estamos en la ultima posición:
                If Me.ListBoxDatos.SelectedIndex >= Me.ListBoxDatos.Items.Count - 1 Then
                    ' Hacemos un pitido de error
                    System.Media.SystemSounds.Beep.Play()
                    ' Hay que mostrar el mensaje de error:
                    Using ElStringWriter As New StringWriter(CultureInfo.CurrentCulture)
                        ElStringWriter.WriteLine("Problema: ")
                        ElStringWriter.WriteLine("No se puede mover, ya esta en la ultima posición")
                        ElStringWriter.Flush()
                        MessageBox.Show(ElStringWriter.ToString, " ¡¡¡ PROBLEMA !!! ", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK)
                    End Using
                    'Forzamos el deseleccionar el elemento:
                    Me.ListBoxDatos.SelectedIndex = -1
                    Exit Sub
                Else
                    ' aqui tendríamos que mover hacia abajo
                    unIendice = Me.ListBoxDatos.SelectedIndex
                    otroIndice = unIendice + 1 ' Sumas uno porque es el de debajo del que hay arriba
                    ' The guard above keeps SelectedIndex below Count - 1, so unIendice + 1 never
                    ' exceeds the last index. This clamp holds the target within range.
                    If otroIndice > Me.ListBoxDatos.Items.Count - 1 Then otroIndice = Me.ListBoxDatos.Items.Count - 1 ' como es la ultima
                    unObjeto = Me.ListBoxDatos.Items(unIendice)
                    Me.ListBoxDatos.Items.Remove(unObjeto)
                    Me.ListBoxDatos.Items.Insert(otroIndice, unObjeto)
                    Me.ListBoxDatos.SelectedIndex = otroIndice
                End If
            Case Else
                Accion_MensajeErrorMuchosElementosSeleccionados()
        End Select
    End Sub

    ''' <summary>
    ''' Moves the selected item to the end. The target Count - 1 is taken before the removal, and
    ''' after Remove the list is one shorter, so Insert at that index appends. Example: with A,B,C
    ''' and A selected, the target is 2, removal gives B,C and the insert gives B,C,A. Unlike
    ''' Anterior and Siguiente, the selection is then cleared.
    ''' </summary>
    Private Sub AccionBoton_Ultimo()
        Dim NumeroElementosSeleccionados As Integer = Me.ListBoxDatos.SelectedItems.Count
        Dim unObjeto As Object
        Dim unIendice As Integer
        Dim otroIndice As Integer
        Select Case NumeroElementosSeleccionados
            Case 0
                Accion_MensajeErrorNINGUNElementoSeleccionado()
            Case 1
                ' Comprobamos que no estamos en la ultima posición:
                If Me.ListBoxDatos.SelectedIndex >= Me.ListBoxDatos.Items.Count - 1 Then
                    ' Hacemos un pitido de error
                    System.Media.SystemSounds.Beep.Play()
                    ' Hay que mostrar el mensaje de error:
                    Using ElStringWriter As New StringWriter(CultureInfo.CurrentCulture)
                        ElStringWriter.WriteLine("Problema: ")
                        ElStringWriter.WriteLine("No se puede mover, ya esta en la ultima posición")
                        ElStringWriter.Flush()
                        MessageBox.Show(ElStringWriter.ToString, " ¡¡¡ PROBLEMA !!! ", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK)
                    End Using
                    'Forzamos el deseleccionar el elemento:
                    Me.ListBoxDatos.SelectedIndex = -1
                    Exit Sub
                Else
                    ' aqui tendríamos que mover hacia abajo del todo
                    unIendice = Me.ListBoxDatos.SelectedIndex
                    otroIndice = Me.ListBoxDatos.Items.Count - 1 ' lo movemos el ultimo de la lista
                    unObjeto = Me.ListBoxDatos.Items(unIendice)
                    Me.ListBoxDatos.Items.Remove(unObjeto)
                    Me.ListBoxDatos.Items.Insert(otroIndice, unObjeto)
                End If
            Case Else
                Accion_MensajeErrorMuchosElementosSeleccionados()
        End Select
        'Deseleccionamos todos los elementos del listbox:
        Me.ListBoxDatos.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Deletes every selected item, but only after a Yes/No/Cancel box whose default is Cancel.
    ''' Only Yes deletes anything. Zero selected items show the error and leave the method before
    ''' the final deselect.
    ''' </summary>
    Private Sub AccionBoton_Borrar()
        Dim NumeroElementosSeleccionados As Integer = Me.ListBoxDatos.SelectedItems.Count
        Dim CajaDeDialogo As MessageBoxResult = MessageBoxResult.Cancel
        If NumeroElementosSeleccionados = 0 Then
            Accion_MensajeErrorNINGUNElementoSeleccionado()
            Exit Sub ''''''''''''''''''''  SALIDA 
        Else
            Using ElStringWriter As New StringWriter(CultureInfo.CurrentCulture)
                If Me.ListBoxDatos.SelectedItems.Count > 1 Then
                    ElStringWriter.WriteLine("Selección multiple realizada")
                    ElStringWriter.WriteLine("¿Estas seguro de que quieres borrar todos esos elementos ?")
                Else
                    ElStringWriter.WriteLine("¿Estas seguro de que quieres borrar ese elemento ?")
                End If
                CajaDeDialogo = MessageBox.Show(ElStringWriter.ToString, "¡¡¡Borrado de información!!!", MessageBoxButton.YesNoCancel, MessageBoxImage.Information, MessageBoxResult.Cancel)
            End Using

            If CajaDeDialogo = MessageBoxResult.Yes Then
                Dim ElObjeto As Object
                ' Walks SelectedItems from the last index down to 0. Each Remove from Items also
                ' drops the item from SelectedItems, and going downward keeps the lower positions
                ' still to be visited valid. An exception on one item is ignored so the rest are
                ' still removed.
                For i As Integer = Me.ListBoxDatos.SelectedItems.Count - 1 To 0 Step -1
                    Try

                        ElObjeto = Me.ListBoxDatos.SelectedItems.Item(i)
                        Me.ListBoxDatos.Items.Remove(ElObjeto)
                    Catch ex As Exception

                    End Try
                Next


            End If

        End If
        'Deseleccionamos todos los elementos del listbox:
        Me.ListBoxDatos.SelectedIndex = -1
    End Sub

    Private Sub AccionBoton_Añadir()
        RaiseEvent ZEventoDarDeAlta(Me, New EventArgs)
    End Sub


    ''' <summary>
    ''' On an empty list nothing happens, not even a message, so a double-click on an empty control
    ''' is silent. With exactly one selected item it raises ZEventoModificar with its index and the
    ''' stored object.
    ''' </summary>
    Private Sub AccionBoton_Modificar()
        If Me.ListBoxDatos.Items.Count > 0 Then
            Dim NumeroElementosSeleccionados As Integer = Me.ListBoxDatos.SelectedItems.Count
            Select Case NumeroElementosSeleccionados
                Case 0
                    Accion_MensajeErrorNINGUNElementoSeleccionado()
                Case 1
                    Dim unIndice As Integer = Me.ListBoxDatos.SelectedIndex
                    ' Generamos el evento de intercambio de objetos:
                    RaiseEvent ZEventoModificar(Me, New Uc_Wpf_listboxEventArgs(unIndice, Me.ListBoxDatos.Items(unIndice)))
                Case Else
                    Accion_MensajeErrorMuchosElementosSeleccionados()
            End Select
        End If
    End Sub

#End Region

#Region "DIALOGOS DE ERROR"

    ''' <summary>
    ''' Shared by every action that needs a single selection. It beeps and then shows a modal
    ''' warning, so the calling action continues only after the user closes it.
    ''' </summary>
    Private Sub Accion_MensajeErrorMuchosElementosSeleccionados()
        ' Hacemos un pitido de error
        System.Media.SystemSounds.Beep.Play()
        ' Hay que mostrar el mensaje de error:
        Using ElStringWriter As New StringWriter(CultureInfo.CurrentCulture)
            ElStringWriter.WriteLine("Error: ")
            ElStringWriter.WriteLine("Muchos elementos seleccionados")
            ElStringWriter.WriteLine("Por diseño, solo puede estar seleccionado un elemento")
            ElStringWriter.WriteLine("Problema:")
            ElStringWriter.WriteLine("Hay demasiados elementos seleccionados para poder realizar esta operación")
            ElStringWriter.Flush()
            MessageBox.Show(ElStringWriter.ToString, " ¡¡¡ PROBLEMA !!! ", MessageBoxButton.OK, MessageBoxImage.Warning, MessageBoxResult.OK)
        End Using
    End Sub

    ''' <summary>
    ''' Shown when an action that needs exactly one selected item finds none. Like the many-selected
    ''' dialog, it beeps before the modal box.
    ''' </summary>
    Private Sub Accion_MensajeErrorNINGUNElementoSeleccionado()
        ' Hacemos un pitido de error
        System.Media.SystemSounds.Beep.Play()
        ' Hay que mostrar el mensaje de error:
        Using ElStringWriter As New StringWriter(CultureInfo.CurrentCulture)
            ElStringWriter.WriteLine("Problema: ")
            ElStringWriter.WriteLine("Ningún elemento seleccionado")
            ElStringWriter.WriteLine("Solución:")
            ElStringWriter.WriteLine("Por diseño, para realizar esta operación debe haber un único elemento seleccionado")
            ElStringWriter.Flush()

            MessageBox.Show(ElStringWriter.ToString, " ¡¡¡ PROBLEMA !!! ", MessageBoxButton.OK, MessageBoxImage.Warning, MessageBoxResult.OK)
        End Using

    End Sub

#End Region


#Region "PROPIEDADES PARA EL TOOLBAR DEL USER CONTROL"

    ''' <summary>
    ''' Reads and writes the Text of TextBoxTitulo directly, so the title has no separate stored
    ''' value.
    ''' </summary>
    Public Property ZTituloMensaje() As String
        Get
            Return Me.TextBoxTitulo.Text
        End Get
        Set(value As String)
            Me.TextBoxTitulo.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Passes straight through to TextBoxTitulo. Collapsed also removes the title's layout space,
    ''' while Hidden keeps it.
    ''' </summary>
    Public Property ZTituloVisible() As System.Windows.Visibility
        Get
            Return Me.TextBoxTitulo.Visibility
        End Get
        Set(value As System.Windows.Visibility)
            Me.TextBoxTitulo.Visibility = value
        End Set
    End Property

#End Region

#Region "METODOS PARA IDENTIFICAR IsEMPTY ; CLEAR & EMPTY 9"

    ''' <summary>
    ''' True exactly when Items.Count is 0, the inverse of ZHayAlgunElemento.
    ''' </summary>
    <System.ComponentModel.Description("Hay algún texto, o esta vació EMPTY")>
    <System.ComponentModel.Category("Z_DelControl")>
    Public Function ZIsEmpty() As Boolean
        If Me.ListBoxDatos.Items.Count = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' ZClear and ZEmpty both clear Items, which also drops any selection. The two can be used
    ''' interchangeably.
    ''' </summary>
    <System.ComponentModel.Description("Poner el control con el valor  por defecto (vació EMPTY)")>
    <System.ComponentModel.Category("Z_DelControl")>
    Public Sub ZClear()
        ' Ponemos el control en modo EMPTY, que para el listbox es borrar todos los objetos que contiene
        Me.ListBoxDatos.Items.Clear()
    End Sub

    <System.ComponentModel.Description("Poner el control con el valor vació EMPTY")>
    <System.ComponentModel.Category("Z_DelControl")>
    Public Sub ZEmpty()
        ' Ponemos el control en modo EMPTY, que para el listbox es borrar todos los objetos que contiene
        Me.ListBoxDatos.Items.Clear()
    End Sub

#End Region

#Region "PROPIEDAD PARA ACCEDER AL LISTBOX INTERNO DEL USERCONTROL 02"

    ''' <summary>
    ''' Propiedad que da: Acceso AL CONTROL listbox que hay dentro del userControl.
    '''  version V1: Se supone que esta propiedad no habría que usarla.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Friend Property ZAccesoListBox As System.Windows.Controls.ListBox
        Get
            ' The setter below only reassigns the ListBoxDatos reference that every member uses.
            ' It does not change what is shown on screen, so after a set all Z members and command
            ' handlers work on the new instance.
            Return Me.ListBoxDatos
        End Get
        Set(value As System.Windows.Controls.ListBox)
            ' Asignamos la propiedad del control usercontrol listbox con la que
            ' hay dentro del Usercontrol. 
            Me.ListBoxDatos = value
        End Set
    End Property

    ''' <summary>
    ''' Propiedad que da: Acceso AL CONTROL listbox que hay dentro del userControl.
    '''  Esta propiedad si que se puede poner como pública porque solo da ACCESO para consulta
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AccesoAlListBoxInterno As System.Windows.Controls.ListBox
        Get
            ' Only the reference is read-only: callers can still change Items and the selection
            ' through the returned ListBox.
            Return Me.ListBoxDatos
        End Get
    End Property


#End Region

#Region "METODOS PARA ListBox.items.count 02"

    ''' <summary>
    ''' Gives -1 when nothing is selected. With several items selected, it gives the index of the
    ''' first one selected.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Function ZSelectedIndex() As Integer
        Return Me.ListBoxDatos.SelectedIndex
    End Function

    ''' <summary>
    ''' Setting this to Single means the many-selected error paths cannot occur, while Multiple or
    ''' Extended allows the batch delete in AccionBoton_Borrar.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property ZSelectionMode As System.Windows.Controls.SelectionMode
        Get
            Return Me.ListBoxDatos.SelectionMode
        End Get
        Set(value As System.Windows.Controls.SelectionMode)
            Me.ListBoxDatos.SelectionMode = value
        End Set
    End Property

    ''' <summary>
    ''' Gives Nothing when no item is selected, and the first selected item when several are
    ''' selected.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Function ZSelectedItem() As Object
        Return Me.ListBoxDatos.SelectedItem
    End Function

    ''' <summary>
    ''' Función pública que da: El Número de elementos que tiene la coleccion
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public Function ZCount() As Integer
        Return Me.ListBoxDatos.Items.Count
    End Function

    ''' <summary>
    ''' Sets the error pattern used across this class: a failure is rethrown as a new Exception
    ''' whose message reads "ERROR EN:" followed by the module, declaring type and method name, each
    ''' prefixed by "&gt;", then the system message and "/Eof". The original exception is kept as
    ''' InnerException.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Function ZHayAlgunElemento() As Boolean
        Try
            If ZCount() > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Lanzamos la excepcion
            Using ElStringWriter = New StringWriter()
                ElStringWriter.Write("ERROR EN:")
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                ElStringWriter.WriteLine(".")
                ElStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                ElStringWriter.WriteLine(ex.Message)
                ElStringWriter.WriteLine("/Eof")
                ElStringWriter.Flush()
                Throw New Exception(ElStringWriter.ToString, ex)
            End Using
        End Try
    End Function

#End Region

#Region "Metodos para añadir elementos al listbox 07"

    ''' <summary>
    ''' Guards every add, search and replace entry point. Callers invoke it before their Try blocks,
    ''' so the ArgumentNullException reaches them unwrapped. The parameter name reported is always
    ''' "unObjeto", whatever the caller's own argument is called.
    ''' </summary>
    Private Sub ControlParametroObjeto(ByRef unObjeto As Object)
        If unObjeto Is Nothing Then
            Throw New ArgumentNullException("unObjeto",
                                            "no se permiten objetos nulos (Nothing)")
        End If
    End Sub

    <System.ComponentModel.Browsable(False)>
    Public Sub ZAdd(ByVal unObjeto As Object)

        ControlParametroObjeto(unObjeto)

        Try

            ' Items.Add fails with InvalidOperationException if the ListBox is bound through
            ' ItemsSource. Such a failure is wrapped in the error pattern.
            Me.ListBoxDatos.Items.Add(unObjeto)

        Catch ex As Exception
            Using ElStringWriter = New StringWriter()
                ElStringWriter.Write("ERROR EN:")
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                ElStringWriter.WriteLine(".")
                ElStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                ElStringWriter.WriteLine(ex.Message)
                ElStringWriter.WriteLine("/Eof")
                ElStringWriter.Flush()
                Throw New Exception(ElStringWriter.ToString, ex)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Rejects an object whose ToString text matches an item already in the list, shows a modal
    ''' warning and returns False. Example: two different objects that both print as "Ana" cannot
    ''' both be added. Returns True only after ZAdd succeeds. A ZAdd failure arrives here already
    ''' wrapped and is wrapped again.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Function ZAddSinRepetidos(ByVal unObjeto As Object) As Boolean
        ControlParametroObjeto(unObjeto)
        ZAddSinRepetidos = False
        Try

            If Not ZExiste(unObjeto) Then
                ZAdd(unObjeto)
                ZAddSinRepetidos = True
            Else
                MessageBox.Show("Ese objeto ya existe en el control. No se admiten repetidos", "Repetido", MessageBoxButton.OK, MessageBoxImage.Warning, MessageBoxResult.OK)
            End If

        Catch ex As Exception
            Using ElStringWriter = New StringWriter()
                ElStringWriter.Write("ERROR EN:")
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                ElStringWriter.WriteLine(".")
                ElStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                ElStringWriter.WriteLine(ex.Message)
                ElStringWriter.WriteLine("/Eof")
                ElStringWriter.Flush()
                Throw New Exception(ElStringWriter.ToString, ex)
            End Using
        End Try
    End Function

#End Region

#Region "Metodos para obtener elementos do listbox 02"

    <System.ComponentModel.Browsable(False)>
    Public Function ZMirarUltimo() As Object
        Try
            ' On an empty list this asks ZMirar for index -1, which returns Nothing rather than
            ' throwing.
            Return ZMirar(ZCount() - 1)
        Catch ex As Exception
            ' Lanzamos la excepcion
            Using ElStringWriter = New StringWriter()
                ElStringWriter.Write("ERROR EN:")
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                ElStringWriter.WriteLine(".")
                ElStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                ElStringWriter.WriteLine(ex.Message)
                ElStringWriter.WriteLine("/Eof")
                ElStringWriter.Flush()
                Throw New Exception(ElStringWriter.ToString, ex)
            End Using
        End Try
    End Function

    ''' <summary>
    ''' Función que da: El valor de un elemento de la collección a partir de un valor de indice.
    ''' </summary>
    ''' <param name="indice">Valor del indice que se quiere mirar</param>
    ''' <returns>Si el indice es correco devuelbve el elemento que hay en el indice, 
    ''' si  el indice es erroneo devuelve NULO (Nothing).</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public Function ZMirar(ByVal indice As Integer) As Object
        ' Returns Nothing both for an index outside 0 to Count - 1 and for a stored item that is
        ' itself Nothing. Callers cannot tell these two cases apart.
        ZMirar = Nothing
        Try
            If ZHayAlgunElemento() AndAlso (indice >= 0 And indice < ZCount) Then
                ZMirar = New Object
                ZMirar = Me.ListBoxDatos.Items(indice)
            End If
        Catch ex As Exception
            ' Lanzamos la excepcion
            Using ElStringWriter = New StringWriter()
                ElStringWriter.Write("ERROR EN:")
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                ElStringWriter.WriteLine(".")
                ElStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                ElStringWriter.WriteLine(ex.Message)
                ElStringWriter.WriteLine("/Eof")
                ElStringWriter.Flush()
                Throw New Exception(ElStringWriter.ToString, ex)
            End Using
        End Try
    End Function

    ''' <summary>
    ''' Indexador de la clase
    ''' </summary>
    ''' <param name="indice">Valor del indice que se quiere leer o modificar</param>
    ''' <value>valor al que queremos modificar</value>
    ''' <returns>El valor del elemento que hay en el indice, NULO (Nothing) si no se cumple</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Default Public Property ZItem(ByVal indice As Integer) As Object
        Get
            Try
                Return ZMirar(indice)
            Catch ex As Exception
                ' Lanzamos la excepcion
                Using ElStringWriter = New StringWriter()
                    ElStringWriter.Write("ERROR EN:")
                    ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                    ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                    ElStringWriter.WriteLine(".")
                    ElStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                    ElStringWriter.WriteLine(ex.Message)
                    ElStringWriter.WriteLine("/Eof")
                    ElStringWriter.Flush()
                    Throw New Exception(ElStringWriter.ToString, ex)
                End Using
            End Try
        End Get
        Set(value As Object)
            ' The setter replaces the item in place and silently ignores an index out of range. It
            ' does not call ControlParametroObjeto, so Nothing can be stored this way.
            Try
                If (indice >= 0 And indice < ZCount) Then
                    Me.ListBoxDatos.Items(indice) = value
                End If
            Catch ex As Exception
                ' Lanzamos la excepcion
                Using ElStringWriter = New StringWriter()
                    ElStringWriter.Write("ERROR EN:")
                    ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                    ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                    ElStringWriter.WriteLine(".")
                    ElStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                    ElStringWriter.WriteLine(ex.Message)
                    ElStringWriter.WriteLine("/Eof")
                    ElStringWriter.Flush()
                    Throw New Exception(ElStringWriter.ToString, ex)
                End Using
            End Try
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Function ZExtraerUltimo() As Object
        Try
            ' Returns and removes the last item, so together with ZAdd the list works like a
            ' stack. Example: A,B,C gives C and leaves A,B. On an empty list the result is
            ' Nothing.
            Return ZExtraer(ZCount() - 1)
        Catch ex As Exception
            ' Lanzamos la excepcion
            Using ElStringWriter = New StringWriter()
                ElStringWriter.Write("ERROR EN:")
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                ElStringWriter.WriteLine(".")
                ElStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                ElStringWriter.WriteLine(ex.Message)
                ElStringWriter.WriteLine("/Eof")
                ElStringWriter.Flush()
                Throw New Exception(ElStringWriter.ToString, ex)
            End Using
        End Try
    End Function

    ''' <summary>
    ''' Funcion que da: Extraer (obtener y borrar de la colección) un elemento por su numero de indice.
    ''' </summary>
    ''' <param name="indice">Posición que ocupa el elemento que se extre
    ''' </param>
    ''' <returns>Lista vacia si el interior de la collección esta vacia o el elemnto si 
    ''' el indice es correcto. Si el indice es incorrecto devuelve vacio (nothing)
    ''' </returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public Function ZExtraer(ByVal indice As Integer) As Object
        ' Reads the item and then removes it by position with RemoveAt, so the right entry goes
        ' even when equal items exist. An out-of-range index returns Nothing and leaves the list
        ' unchanged.
        ZExtraer = Nothing
        Try
            If ZHayAlgunElemento() AndAlso (indice >= 0 And indice < ZCount()) Then
                ZExtraer = New Object
                ZExtraer = Me.ListBoxDatos.Items(indice)
                Me.ListBoxDatos.Items.RemoveAt(indice)
            End If
        Catch ex As Exception
            ' Lanzamos la excepcion
            Using ElStringWriter = New StringWriter()
                ElStringWriter.Write("ERROR EN:")
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                ElStringWriter.WriteLine(".")
                ElStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                ElStringWriter.WriteLine(ex.Message)
                ElStringWriter.WriteLine("/Eof")
                ElStringWriter.Flush()
                Throw New Exception(ElStringWriter.ToString, ex)
            End Using
        End Try
    End Function

    Public Overrides Function ToString() As String
        Try
            ' Example: with three items the result is "Hay 3 elementos en la colección".
            Return "Hay " & ZCount() & " elementos " & "en la colección"
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Metodos de manejo del control listbox de Lista 04"

    ''' <summary>
    ''' Función que da: Buscar si existe el objeto en la colección.
    ''' == La igualdad se decide comparando el texto (ToString) de los objetos
    ''' </summary>
    ''' <param name="unObjeto">Objeto a buscar</param>
    ''' <returns>Si lo ha encontrado devuelve su indice, si no lo ha encontrado da -1</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public Function ZBuscar(ByVal unObjeto As Object) As Integer

        ControlParametroObjeto(unObjeto)

        ' Linear scan from index 0 that returns the first item whose ToString equals the text of
        ' unObjeto. String.Equals here is ordinal and case-sensitive. Example: with items
        ' "a","B","b", searching for "b" returns 2. On an empty list ultimoIndice is -1, the loop
        ' does not run and the result is -1. A stored Nothing makes ToString throw, which surfaces
        ' as the wrapped exception.
        Dim i As Integer
        Dim ElEncontrado As Boolean = False
        Dim ultimoIndice As Integer = ZCount() - 1
        Dim cadIngresada As String = unObjeto.ToString
        Try

            For i = 0 To ultimoIndice
                If String.Equals(Me.ListBoxDatos.Items.Item(i).ToString, cadIngresada) Then
                    ElEncontrado = True
                    Exit For
                End If
            Next
            ' Leaving the loop without Exit For leaves i at ultimoIndice + 1, so it is reset to -1
            ' to keep the not-found result fixed.
            If Not ElEncontrado Then
                ' Si en cuanto sale el i vale ultimoindice + 1, esta indicando que no lo ha encontrado
                i = -1
            End If

        Catch ex As Exception
            Using ElStringWriter = New StringWriter()
                ElStringWriter.Write("ERROR EN:")
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                ElStringWriter.WriteLine(".")
                ElStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                ElStringWriter.WriteLine(ex.Message)
                ElStringWriter.WriteLine("/Eof")
                ElStringWriter.Flush()
                Throw New Exception(ElStringWriter.ToString, ex)
            End Using
        End Try

        Return i

    End Function

    ''' <summary>
    ''' Primitiva que comprueba si un objeto existe o no existe en la colección
    ''' </summary>
    ''' <param name="unObjeto">Objeto a buscar</param>
    ''' <returns>Regresa true si esta en la collección,regresa false si no esta en la collección</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public Function ZExiste(ByVal unObjeto As Object) As Boolean
        ControlParametroObjeto(unObjeto)
        ' Starts as True and becomes False only when ZBuscar returns -1, so the match is by
        ' ToString text, not by reference.
        ZExiste = True
        Try
            If ZBuscar(unObjeto) = -1 Then
                ZExiste = False
            End If
        Catch ex As Exception
            Using ElStringWriter = New StringWriter()
                ElStringWriter.Write("ERROR EN:")
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                ElStringWriter.WriteLine(".")
                ElStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                ElStringWriter.WriteLine(ex.Message)
                ElStringWriter.WriteLine("/Eof")
                ElStringWriter.Flush()
                Throw New Exception(ElStringWriter.ToString, ex)
            End Using
        End Try
    End Function

#End Region

#Region "Metodos para manejar arraylist 04"

    <System.ComponentModel.Browsable(False)>
    Public Sub ZReemplazar(ByVal unObjetoViejo As Object, ByVal unObjetoNuevo As Object)
        ControlParametroObjeto(unObjetoViejo)
        ControlParametroObjeto(unObjetoNuevo)
        ' The position is found by ToString text, but Items.Remove matches by Equals.
        ' unObjetoViejo should therefore be the stored instance or equal to it. Example: with
        ' A,B,C, replacing B with X gives position 1. Removal leaves A,C, and inserting at 1 gives
        ' A,X,C with X selected.
        Try
            ' 1º Buscar la posición del elemento a buscar:
            Dim Posicion As Integer = ZBuscar(unObjetoViejo)
            ' 2º Si la busqueda no lo encuentra, es suficiente con añadir el objeto
            If Posicion = -1 Then
                ' When nothing matches by text, the new object is simply appended and the old one
                ' is not needed. When the removal leaves the list empty, the new object is also
                ' appended, but no selection is set.
                ZAdd(unObjetoNuevo)
            Else
                ' 3º Borramos el elemento que existía en esa posición de la lista:
                ' OJO: Hay que tener en cuenta que el objeto lo debe saber identificar:
                Me.ListBoxDatos.Items.Remove(unObjetoViejo)

                ' En el caso de que la lista quedara vacia, ponemos el objeto nuevo y salimos:
                If Me.ListBoxDatos.Items.Count = 0 Then
                    ' Ponemos el nuevo objeto
                    ZAdd(unObjetoNuevo)
                Else
                    ' 4º: Ponemos el nuevo objeto en la posicion que se encuentra:
                    Me.ListBoxDatos.Items.Insert(Posicion, unObjetoNuevo)
                    ' Seleccionamos el nuevo objeto con una especie de truco
                    Me.ListBoxDatos.SelectedIndex = Posicion

                End If

            End If

        Catch ex As Exception
            Using ElStringWriter = New StringWriter()
                ElStringWriter.Write("ERROR EN:")
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                ElStringWriter.WriteLine(".")
                ElStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                ElStringWriter.WriteLine(ex.Message)
                ElStringWriter.WriteLine("/Eof")
                ElStringWriter.Flush()
                Throw New Exception(ElStringWriter.ToString, ex)
            End Using
        End Try
    End Sub

    <System.ComponentModel.Browsable(False)>
    Public Function ZToArrayList() As System.Collections.ArrayList
        Try
            ' Copies the items in display order by moving the current-item pointer of the Items
            ' view. The first Add runs whatever MoveCurrentToFirst returns, so for an empty list
            ' the result holds one Nothing entry. The save command avoids this by requiring items.
            ' Afterwards the view's current position is left past the last item.
            ZToArrayList = New System.Collections.ArrayList

            Me.ListBoxDatos.Items.MoveCurrentToFirst()
            ZToArrayList.Add(Me.ListBoxDatos.Items.CurrentItem)
            Do While Me.ListBoxDatos.Items.MoveCurrentToNext()
                ZToArrayList.Add(Me.ListBoxDatos.Items.CurrentItem)
            Loop

        Catch ex As Exception
            Using ElStringWriter = New StringWriter()
                ElStringWriter.Write("ERROR EN:")
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                ElStringWriter.WriteLine(".")
                ElStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                ElStringWriter.WriteLine(ex.Message)
                ElStringWriter.WriteLine("/Eof")
                ElStringWriter.Flush()
                Throw New Exception(ElStringWriter.ToString, ex)
            End Using
        End Try

    End Function

    <System.ComponentModel.Browsable(False)>
    Public Sub ZFromArrayList(ByVal unArrayList As System.Collections.ArrayList)
        Dim unEnumerador As System.Collections.IEnumerator = Nothing
        Try

            ' A Nothing or empty ArrayList leaves the present items untouched. Otherwise the list
            ' is cleared and refilled in enumeration order. Elements are added without
            ' ControlParametroObjeto, so Nothing entries are accepted.
            If unArrayList IsNot Nothing AndAlso unArrayList.Count > 0 Then
                Me.ListBoxDatos.Items.Clear()
                unEnumerador = unArrayList.GetEnumerator
                unEnumerador.Reset()

                Do While unEnumerador.MoveNext()
                    Me.ListBoxDatos.Items.Add(unEnumerador.Current)
                Loop
            End If

        Catch ex As Exception
            Using ElStringWriter = New StringWriter()
                ElStringWriter.Write("ERROR EN:")
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                ElStringWriter.WriteLine(".")
                ElStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                ElStringWriter.WriteLine(ex.Message)
                ElStringWriter.WriteLine("/Eof")
                ElStringWriter.Flush()
                Throw New Exception(ElStringWriter.ToString, ex)
            End Using
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Overridable, and the File Save command calls it through Me, so a derived control can change
    ''' how saving is done. A cancelled dialog writes nothing. Otherwise the chosen file and a
    ''' snapshot from ZToArrayList go to the serializer, and ExecuteTrabajo does the writing.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Overridable Sub ZSerializaJsonSaveFileDialog()
        Try

            Using Dialogo As New Dll_Infraestructura2024.Util.NomFic.NombreDeFicheroSaveFileDialog2021
                ' Personalizamos:
                Dialogo.DefaultExtension = ".json"
                Dialogo.DefaultTituloVentanaFileDialog = "Serializar (save) en formato json"

                ' Mostramos:
                If Dialogo.ShowDialog() Then
                    Using unSerializaJson2024 = New Dll_Infraestructura2024.Util.IO.Json.SerializaJson2024GALVAREL
                        ' Pasamos los valores de entrada
                        unSerializaJson2024.ValorEntradaNombreFicheroFI = Dialogo.NombreFicheroFileInfo
                        unSerializaJson2024.ValorEntradaObjetoQueSeSerializa = Me.ZToArrayList
                        ' Hacemos el trabajo
                        unSerializaJson2024.ExecuteTrabajo()

                    End Using
                End If
            End Using

        Catch ex As Exception
            Using ElStringWriter = New StringWriter()
                ElStringWriter.Write("ERROR EN:")
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                ElStringWriter.WriteLine(".")
                ElStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                ElStringWriter.WriteLine(ex.Message)
                ElStringWriter.WriteLine("/Eof")
                ElStringWriter.Flush()
                Throw New Exception(ElStringWriter.ToString, ex)
            End Using
        End Try

    End Sub

    <System.ComponentModel.Browsable(False)>
    Public Overridable Sub ZDeserializaJsonOpenFileDialog()
        Try
            ' Starts as an empty ArrayList whose type tells the deserializer what to build. If the
            ' dialog is cancelled it stays empty, and ZFromArrayList then leaves the present items
            ' unchanged.
            Dim ObjetoQueSeDeserializa As New System.Collections.ArrayList
            Using dialogo As New Dll_Infraestructura2024.Util.NomFic.NombreDeFicheroOpenFileDialog2021
                ' Personalizamos:
                dialogo.DefaultTituloVentanaFileDialog = "Deserializar (load) un objeto grabado en formato json"
                dialogo.DefaultExtension = ".json"
                ' Mostramos:
                If dialogo.ShowDialog() Then
                    Using unDeserializaJson2024 = New Dll_Infraestructura2024.Util.IO.Json.DeserializaJson2024GALVAREL
                        unDeserializaJson2024.ValorEntradaNombreFicheroFI = dialogo.NombreFicheroFileInfo
                        unDeserializaJson2024.ValorEntradaTypeObjetoQueSeDeserializa = ObjetoQueSeDeserializa.GetType
                        unDeserializaJson2024.ExecuteTrabajo()
                        ' The deserializer's output replaces the starting list. The control's
                        ' contents change only afterwards in ZFromArrayList, and only if the
                        ' loaded list is not empty.
                        ObjetoQueSeDeserializa = unDeserializaJson2024.ValorSalidaObjetoQueSeDeserializa
                    End Using
                End If
            End Using

            Me.ZFromArrayList(ObjetoQueSeDeserializa)


        Catch ex As Exception
            Using ElStringWriter = New StringWriter()
                ElStringWriter.Write("ERROR EN:")
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                ElStringWriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                ElStringWriter.WriteLine(".")
                ElStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                ElStringWriter.WriteLine(ex.Message)
                ElStringWriter.WriteLine("/Eof")
                ElStringWriter.Flush()
                Throw New Exception(ElStringWriter.ToString, ex)
            End Using

        End Try
    End Sub

#End Region


End Class
