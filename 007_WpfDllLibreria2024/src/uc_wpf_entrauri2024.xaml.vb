' A WPF user control for entering a file path or URI, with buttons to pick a file, open a help
' window, edit the address parts in a dialog, check and correct the text, and clear it. The
' address parts live in one UnaUriVO kept in objContenidoUnaUri, while the visible text lives in
' TextBoxEntraFichero. ZFromUnaUriVO and ZToUnaUriVO copy between that object and another
' UnaUriVO. Each button handler does its work, then raises a bubbling routed event so a containing
' element can react, and marks the click handled. Errors are shown through ButtonError, whose
' tooltip and visibility SetError and ResetError switch.
Imports System.IO
Imports System.Windows
Imports Microsoft.Win32
Imports System.Windows.Controls
Imports Wpf_Dll_Libreria_2024.LayerModelo
Imports Wpf_Dll_Libreria_2024.Util

Partial Public Class Uc_Wpf_EntraUri2024

#Region "PROPIEDADES Y METODOS PRIVADOS"
    ''' <summary>
    ''' Backing store for the address type, start address and target address; the generated URI is
    ''' also written here by the Text setter.
    ''' </summary>
    Private objContenidoUnaUri As UnaUriVO = UnaUriVO.CreateNew
    ''' <summary>
    ''' Remembered across file-dialog openings so the dialog can start at the last chosen file when
    ''' the text box is blank.
    ''' </summary>
    Private UltimoNombreFicheroSeleccionado As String = String.Empty
    ''' <summary>
    ''' Routed events are registered once per type with bubble routing, so a handler on any ancestor
    ''' element receives them after the control raises them.
    ''' </summary>
    Private Shared ReadOnly ZBotonAyudaPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonAyudaPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_EntraUri2024))
    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_EntraUri2024))
    Private Shared ReadOnly ZBotonExpandirUriPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonExpandirUriPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_EntraUri2024))
    Private Shared ReadOnly ZBotonOpenFileDialogPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonOpenFileDialogPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_EntraUri2024))
    Private Shared ReadOnly ZBotonCheckUriPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonCheckUriPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_EntraUri2024))
    ''' <summary>
    ''' Holds the text of the last error; ZHayErrores derives from it and ButtonError_Click shows
    ''' it.
    ''' </summary>
    Private Property DescripcionDelError As String
#End Region

#Region "PROPIEDADES PUBLICAS"
    Public Property ZTipoDireccionQueSeGenera As ETipoDireccion
        Get
            Return objContenidoUnaUri.ZTipoDireccionQueSeGenera
        End Get
        Set(value As ETipoDireccion)
            objContenidoUnaUri.ZTipoDireccionQueSeGenera = value
        End Set
    End Property

    Public Property ZDireccionSalida As String
        Get
            Return objContenidoUnaUri.ZDireccionSalida
        End Get
        Set(value As String)
            ' Null or blank input is stored as an empty string, so the getter never returns
            ' Nothing through this setter.
            If String.IsNullOrWhiteSpace(value) Then value = String.Empty
            objContenidoUnaUri.ZDireccionSalida = value
        End Set
    End Property

    Public Property ZDireccionllegada As String
        Get
            Return objContenidoUnaUri.ZDireccionLlegada
        End Get
        Set(value As String)
            If String.IsNullOrWhiteSpace(value) Then value = String.Empty
            objContenidoUnaUri.ZDireccionLlegada = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes through Text, so the value always reflects the text box, including edits
    ''' made by typing, pasting, dropping or the check button that bypass the Text setter.
    ''' </summary>
    Public Property ZUriGenerada As String
        Get
            Return Text
        End Get
        Set(value As String)
            Text = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base Text so callers read the inner text box; the getter returns an empty string
    ''' before the template part exists.
    ''' </summary>
    Public Shadows Property Text As String
        Get
            If TextBoxEntraFichero Is Nothing Then
                Return String.Empty
            Else
                Return TextBoxEntraFichero.Text
            End If
        End Get
        Set(value As String)
            If String.IsNullOrWhiteSpace(value) Then value = String.Empty
            objContenidoUnaUri.ZUriGenerada = value
            TextBoxEntraFichero.Text = value
            ' Para facilitar el rellenar ambos contenidos
            If ZTipoDireccionQueSeGenera = ETipoDireccion.Relativa Then
                If String.IsNullOrWhiteSpace(ZDireccionllegada) = True Then
                    ZDireccionllegada = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns False while the text box is missing, and setting it then has no effect.
    ''' </summary>
    Public Property ZPermitirModificacionesDelTexto As Boolean
        Get
            If TextBoxEntraFichero Is Nothing Then
                Return False
            Else
                Return Not TextBoxEntraFichero.IsReadOnly
            End If
        End Get
        Set(value As Boolean)
            If TextBoxEntraFichero IsNot Nothing Then
                TextBoxEntraFichero.IsReadOnly = Not value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Type goes back to relative first, so the later Text setter sees a relative address with an
    ''' empty target and only writes an empty target again.
    ''' </summary>
    Public Sub ZReset()
        ZTipoDireccionQueSeGenera = ETipoDireccion.Relativa
        ZDireccionSalida = String.Empty
        ZDireccionllegada = String.Empty
        ZUriGenerada = String.Empty
        Text = String.Empty
    End Sub
#End Region

#Region "EVENTOS PUBLICOS"
    Public Event ZTextChanged As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Forwards the text box's TextChangedEventArgs as the sender's event arguments to ZTextChanged
    ''' subscribers.
    ''' </summary>
    Protected Sub OnTextChanged(sender As Object, e As TextChangedEventArgs)
        RaiseEvent ZTextChanged(sender, e)
    End Sub

    Protected Sub OnTextChanged()
        RaiseEvent ZTextChanged(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' Add and remove map onto the routed-event store of the element; the empty RaiseEvent block
    ''' means the event is raised only through OnBotonAyudaPulsado.
    ''' </summary>
    Public Custom Event ZBotonAyudaPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonAyudaPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonAyudaPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonAyudaPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonAyudaPulsadoEventArgs))
    End Sub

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

    Protected Sub OnBotonBorrarPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs))
    End Sub

    Public Custom Event ZBotonExpandirUriPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonExpandirUriPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonExpandirUriPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonExpandirUriPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonExpandirUriPulsadoEventArgs))
    End Sub

    Public Custom Event ZBotonOpenFileDialogPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonOpenFileDialogPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonOpenFileDialogPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonOpenFileDialogPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonOpenFileDialogPulsadoEventArgs))
    End Sub

    Public Custom Event ZBotonCheckUriPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonCheckUriPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonCheckUriPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonCheckUriPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonCheckUriPulsadoEventArgs))
    End Sub
#End Region

#Region "EVENTOS DEL CONTROL"

    Private Sub ButtonAyuda_Click(sender As Object, e As RoutedEventArgs)
        ' The help window is modal, so the routed event is raised only after the user closes it.
        Dim objWindowAyduaURI As WindowAydaUriDialog = New WindowAydaUriDialog
        objWindowAyduaURI.ShowDialog()

        OnBotonAyudaPulsado()

        e.Handled = True
    End Sub

    Private Sub ButtonExpandUri_Click(sender As Object, e As RoutedEventArgs)
        ' Any earlier error indicator is cleared before the dialog runs, so only a failure from
        ' this attempt is shown.
        ResetError()
        Dim objWindowEntraUri As WindowEntraUriDialog = Nothing
        Try
            objWindowEntraUri = New WindowEntraUriDialog
            ' The dialog receives a fresh copy built by ZToUnaUriVO, so cancelling it leaves this
            ' control's values unchanged.
            objWindowEntraUri.ZFromUnaUriVO(ZToUnaUriVO)
            Dim resultado As Boolean? = False
            resultado = objWindowEntraUri.ShowDialog()
            ' Boolean? compared with True is True only for an accepted dialog; False or Nothing
            ' skips the copy back.
            If resultado = True Then
                'ya se han cumplimentado los objetos de la clase unaUriVO (del objeto objWindowEntraUri)
                ZFromUnaUriVO(objWindowEntraUri.ZToUnaUriVO)   ' objContenidoUnaUri
                'ahora si que puedo actualizar el texto del control
                TextBoxEntraFichero.Text = objContenidoUnaUri.ZUriGenerada
            End If
        Catch ex As Exception
            SetError(ex.Message)
        Finally
            objWindowEntraUri.Close()
        End Try

        ' Raised whether the dialog was accepted, cancelled or failed.
        OnBotonExpandirUriPulsado()

        e.Handled = True
    End Sub

    Private Sub ButtonEligeFichero_Click(sender As Object, e As RoutedEventArgs)
        Try
            ResetError()
            Dim objFileDialog As OpenFileDialog = New OpenFileDialog With {
                .FileName = UltimoNombreFicheroSeleccionado,
                .Filter = "Todos los ficheros (.*)|*.*"
            }
            ' Existing text in the box takes precedence over the remembered file name as the
            ' dialog's starting file.
            If String.IsNullOrWhiteSpace(TextBoxEntraFichero.Text) = False Then
                objFileDialog.FileName = TextBoxEntraFichero.Text
            End If
            Dim resultado As Boolean? = False
            resultado = objFileDialog.ShowDialog()
            ' Picking C:\a\b.txt sets the type to absolute, the start address to empty, and both
            ' target and generated URI to C:\a\b.txt.
            If resultado = True Then
                'si puedo acceder al fichero seleccionado
                objContenidoUnaUri.ZTipoDireccionQueSeGenera = ETipoDireccion.Absoluta
                objContenidoUnaUri.ZDireccionSalida = String.Empty
                objContenidoUnaUri.ZDireccionLlegada = objFileDialog.FileName
                objContenidoUnaUri.ZUriGenerada = objFileDialog.FileName

                ' Passes the control's own backing object; the property setters write the same
                ' values back, and the ZUriGenerada setter is what pushes the chosen path into the
                ' text box.
                ZFromUnaUriVO(objContenidoUnaUri)
                UltimoNombreFicheroSeleccionado = objFileDialog.FileName
            End If

            objFileDialog = Nothing
        Catch ex As Exception
            ' The failure is both shown in a message box and kept as the error indicator.
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
            SetError(ex.Message)
        End Try

        OnBotonOpenFileDialogPulsado()

        e.Handled = True
    End Sub

    Private Sub ButtonCheckUri_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Nothing is checked, and no error is cleared, when the text box is empty.
            If TextBoxEntraFichero IsNot Nothing AndAlso TextBoxEntraFichero.Text.Length > 0 Then
                ResetError()
                Dim resultado As ValidationResult = ValidationResult.ValidResult
                ' On success ErrorContent carries the corrected address, which replaces the text;
                ' on failure it carries the message shown by the error button.
                resultado = UtilUnaUri.CorregirComprobarURI(TextBoxEntraFichero.Text)
                If resultado.IsValid = True Then
                    TextBoxEntraFichero.Text = CStr(resultado.ErrorContent)
                Else
                    SetError(CStr(resultado.ErrorContent))
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
            SetError(ex.Message)
        End Try

        OnBotonCheckUriPulsado()

        e.Handled = True
    End Sub

    Private Sub ButtonBorraContenido_Click(sender As Object, e As RoutedEventArgs)
        ' Clears only the text box; objContenidoUnaUri keeps its previous address parts.
        TextBoxEntraFichero.Clear()
        ResetError()

        OnBotonBorrarPulsado()

        e.Handled = True
    End Sub

    Private Sub MenuContextualEditarCortar_Click(sender As Object, e As RoutedEventArgs)
        ' Cut and copy run only when there is text; paste below runs unconditionally.
        Dim resultado As Boolean = AuxValidacionElTextBoxTieneTexto()
        If resultado = True Then
            TextBoxEntraFichero.Cut()
        End If
        e.Handled = True
    End Sub

    Private Sub MenuContextualEditarCopiar_Click(sender As Object, e As RoutedEventArgs)
        Dim resultado As Boolean = AuxValidacionElTextBoxTieneTexto()
        If resultado = True Then
            TextBoxEntraFichero.Copy()
        End If
        e.Handled = True
    End Sub

    Private Sub MenuContextualEditarCopiarTodo_Click(sender As Object, e As RoutedEventArgs)
        Dim resultado As Boolean = AuxValidacionElTextBoxTieneTexto()
        If resultado = True Then
            TextBoxEntraFichero.SelectAll()
            TextBoxEntraFichero.Copy()
        End If
        e.Handled = True
    End Sub

    Private Sub MenuContextualEditarPegar_Click(sender As Object, e As RoutedEventArgs)
        TextBoxEntraFichero.Paste()
        e.Handled = True
    End Sub

    Private Sub MenuContextualBorrar_Click(sender As Object, e As RoutedEventArgs)
        TextBoxEntraFichero.Clear()
        ResetError()

        OnBotonBorrarPulsado()

        e.Handled = True
    End Sub

    Private Sub MenuContextualSeleccionarTodo_Click(sender As Object, e As RoutedEventArgs)
        TextBoxEntraFichero.SelectAll()
        e.Handled = True
    End Sub

#End Region

#Region "METODOS PUBLICOS Y PRIVADOS"
    'Borra los controles de ese UnaUriVo y pone lo recibido 
    Public Sub ZFromUnaUriVO(pObjVO As UnaUriVO)
        ' A Nothing argument leaves every value as it was.
        If pObjVO Is Nothing = False Then
            ' The type is copied first and the generated URI last, so the Text setter sees the new
            ' type and target; a relative source with an empty target ends with the target set to
            ' the URI.
            ZTipoDireccionQueSeGenera = pObjVO.ZTipoDireccionQueSeGenera
            ZDireccionSalida = pObjVO.ZDireccionSalida
            ZDireccionllegada = pObjVO.ZDireccionLlegada
            ZUriGenerada = pObjVO.ZUriGenerada
        End If
    End Sub

    ' Creamos un nuevo unaUriVO con el valor interno de la uc.
    Public Function ZToUnaUriVO() As UnaUriVO
        ' A new object is returned on each call, so changes made to it do not reach this control
        ' until passed back through ZFromUnaUriVO.
        Dim VoRetorno As UnaUriVO = UnaUriVO.CreateNew

        VoRetorno.ZDireccionSalida = ZDireccionSalida
        VoRetorno.ZDireccionLlegada = ZDireccionllegada
        VoRetorno.ZUriGenerada = ZUriGenerada
        VoRetorno.ZTipoDireccionQueSeGenera = ZTipoDireccionQueSeGenera

        Return VoRetorno
    End Function

    Private Function AuxValidacionElTextBoxTieneTexto() As Boolean
        Dim resultado As Boolean = False
        ' Any non-empty text counts, including text of only spaces.
        If TextBoxEntraFichero IsNot Nothing AndAlso TextBoxEntraFichero.Text.Length > 0 Then
            resultado = True
        End If
        Return resultado
    End Function
#End Region

#Region "VALIDACION DE LA UC"

    ''' <summary>
    ''' Only checks that the text box holds at least one character; a text of only spaces is valid
    ''' here yet IsEmpty returns True for it.
    ''' </summary>
    Public Function IsValid() As Boolean
        Return AuxValidacionElTextBoxTieneTexto()
    End Function

    Public Function IsEmpty() As Boolean
        Return String.IsNullOrWhiteSpace(Text)
    End Function

#End Region

#Region "ERRORES"

    ''' <summary>
    ''' An empty or blank message still shows the error button, but ZHayErrores then stays False.
    ''' </summary>
    Public Sub SetError(mensaje As String)
        DescripcionDelError = mensaje
        ButtonError.ToolTip = mensaje
        ButtonError.Visibility = Windows.Visibility.Visible
    End Sub

    Public Sub ResetError()
        DescripcionDelError = String.Empty
        ButtonError.ToolTip = "[Error] El nombre de fichero tiene algún error [Normalmente esta vacío]"
        ButtonError.Visibility = Windows.Visibility.Collapsed
    End Sub

    Private Sub ButtonError_Click(sender As Object, e As RoutedEventArgs)
        MessageBox.Show(Me.DescripcionDelError, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        e.Handled = True
    End Sub

    Public ReadOnly Property ZHayErrores As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(DescripcionDelError)
        End Get
    End Property

#End Region

#Region "DROP DRAG"
    Private Sub EventoPreviewDragOver(sender As Object, args As DragEventArgs)
        ' Marking the preview event handled keeps the text box's own drag handling from taking
        ' over the drag.
        args.Handled = True
    End Sub

    Private Sub EventoPreviewDragEnter(sender As Object, args As DragEventArgs)
        ' The copy cursor is offered only when the dragged data names one existing file.
        Dim ObjetoArrastrado As String = GetFicheroArrastrado(args)
        If String.IsNullOrWhiteSpace(ObjetoArrastrado) = False Then
            args.Effects = DragDropEffects.Copy
        Else
            args.Effects = DragDropEffects.None
        End If
        args.Handled = True
    End Sub

    Private Sub EventoPreviewDrop(sender As Object, args As DragEventArgs)
        Dim FicheroArrastrado As String = GetFicheroArrastrado(args)
        If String.IsNullOrWhiteSpace(FicheroArrastrado) = False Then
            ' Writes straight to the text box, so objContenidoUnaUri is not updated; ZUriGenerada
            ' still returns the dropped path because it reads the text box.
            TextBoxEntraFichero.Text = FicheroArrastrado
        End If
        args.Handled = True
    End Sub

    Private Function GetFicheroArrastrado(args As DragEventArgs) As String
        Dim objetoArrastrado As String = String.Empty
        ' A drop of exactly one file is used; dropping several files leaves the result empty and
        ' falls through to the text format.
        If args.Data.GetDataPresent(DataFormats.FileDrop, True) = True Then
            Dim archivos As String() = TryCast(args.Data.GetData(DataFormats.FileDrop, True), String())
            If archivos.Length = 1 Then
                objetoArrastrado = archivos(0)
            End If
        End If

        ' Plain dragged text is tried only when no single file was found.
        If String.IsNullOrWhiteSpace(objetoArrastrado) AndAlso args.Data.GetDataPresent(DataFormats.Text, True) Then
            objetoArrastrado = TryCast(args.Data.GetData(DataFormats.Text, True), String)
        End If

        Return AuxExtraerNombreFichero(objetoArrastrado)
    End Function

    ''' <summary>
    ''' Returns the full path only for text naming an existing file; a directory path gives an empty
    ''' result because FileInfo.Exists is False for directories.
    ''' </summary>
    Private Function AuxExtraerNombreFichero(textorecibido As String) As String
        Dim retorno As String = String.Empty
        If String.IsNullOrWhiteSpace(textorecibido) = False Then
            Try
                Dim objFichero As FileInfo = New FileInfo(textorecibido)
                ' Refresh reloads the file state, so Exists reflects the disk at the moment of the
                ' drag.
                objFichero.Refresh()
                If objFichero.Exists = True Then
                    retorno = objFichero.FullName
                End If
            Catch ex As Exception
                ' Text that cannot be read as a path (for example one holding a NUL character)
                ' names no file, so the result stays empty.
            End Try
        End If
        Return retorno
    End Function

#End Region

End Class
