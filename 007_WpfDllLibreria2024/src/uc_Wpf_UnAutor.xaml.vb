' Edits the data of one author of a document (name, company, personal web address, email address,
' comments and author type) and moves it to and from a LayerModelo.UnAutorVO. The New, Open, Save,
' Copy, Paste and Help command bindings route to handlers that clear the fields, load or save the
' value object through its XML dialogs, or exchange it over the clipboard. ZToVO and ZFromVO are
' the only bridge between the controls and the value object, so every load and save path goes
' through them. The author type is held in m_TipoDeAutor and kept in step with the combo box and
' the group box header by the ZTipoDeAutor setter. Validate treats a missing name as an error and
' every other gap as a warning.
Imports System.Windows
Imports System.Windows.Controls



Partial Public Class Uc_Wpf_UnAutor
  Inherits UserControl

#Region "IsValid"
  ''' <summary>
  ''' Header texts that the ZTipoDeAutor setter puts on GroupBoxDatosPersonales; TEXTO_NONE also
  ''' serves any value that matches none of the named cases.
  ''' </summary>
  Private Const TEXTO_NONE As String = "DatosPersonales"
  Private Const TEXTO_AUTOR As String = "Autor del documento"
  Private Const TEXTO_PUBLICADOR As String = "Publicador del documento"
  Private Const TEXTO_CONTRIBUTOR As String = "Ha contribuido en el documento"
#End Region

#Region "Propiedad"
  ''' <summary>
  ''' Backing field for ZTipoDeAutor. It starts as Autor, but the header and combo only reflect it
  ''' once the setter runs.
  ''' </summary>
  Private m_TipoDeAutor As LayerModelo.EnumTipoAutor = LayerModelo.EnumTipoAutor.Autor
#End Region

  ''' <summary>
  ''' InitializeComponent must run first so the named controls exist before InicializarElComponente
  ''' fills the combo.
  ''' </summary>
  Public Sub New()

    ' Llamada necesaria para la inicialización del diseñador.
    InitializeComponent()

    ' Inicializaciones extra agregadas a continuación del llamia a InitializeComponent().
    InicializarElComponente()

  End Sub

  ''' <summary>
  ''' Fills the combo with the enum member names as plain strings, which is what
  ''' ComboTipoDeAutor_SelectionChanged later turns back into enum values with Enum.Parse.
  ''' </summary>
  Private Sub InicializarElComponente()

    ComboTipoDeAutor.Items.Clear()
    Dim dato As String

    ' Enum.GetNames returns the names in the order of their underlying values, so index 0 below is
    ' the member with the lowest value.
    For Each dato In [Enum].GetNames(GetType(LayerModelo.EnumTipoAutor))
      ComboTipoDeAutor.Items.Add(dato)
    Next

    ComboTipoDeAutor.SelectedIndex = 0

    ' Making the combo non-editable keeps its text limited to the listed names, each of which
    ' Enum.Parse accepts.
    ComboTipoDeAutor.IsEditable = False

  End Sub

  '+++
#Region "GeneradorMetodos-CommandBinding"

#Region "CTT_NEW"
  ''' <summary>
  ''' Sucede cuando queremos crear un nuevo documento 
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub NewCommandBinding_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
    '+
    Me.Reset()
    '+
    e.Handled = True
    '+
  End Sub
  ''' <summary>
  ''' Para ver si se puede hacer el new, cuando hay datos 
  ''' se debe decir si o no
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub NewCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
    '+
    e.CanExecute = True
    '+
    e.Handled = True
    '+
  End Sub
#End Region

#Region "CTT_OPEN"
  ''' <summary>
  '''  Queremos abrir un documento          
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub OpenCommandBinding_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
    '++
    Using wObjVO As LayerModelo.UnAutorVO = LayerModelo.UnAutorVO.CreateNew
      '++
      wObjVO.XMLOpenFileDialog()
      '++
      Me.ZFromVO(wObjVO)
      '++
    End Using
    '++
    e.Handled = True
    '++
  End Sub

  ''' <summary>
  ''' Determina cuándo el objeto que está recibiendo el comando puede 
  ''' realizar la ejecución
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub OpenCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
    '++
    e.CanExecute = True
    '++
    e.Handled = True
    '++
  End Sub
#End Region

#Region "CTT_SAVE"
  ''' <summary>
  ''' Queremos Guardar un fichero llamado "nombre.xml"
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub SaveCommandBinding_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
    '+
    Dim wObjVO As LayerModelo.UnAutorVO

    '++
    wObjVO = Me.ZToVO()
    ' The value object comes from ZToVO as a fresh instance owned here, so it is disposed once the
    ' save dialog returns.
    wObjVO.XMLSaveFileDialog()
    wObjVO.Dispose()
    '++
    e.Handled = True
    '++
  End Sub

  ''' <summary>
  ''' Determina cuándo el objeto que está recibiendo el comando puede 
  ''' realizar la ejecución
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub SaveCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
    '+
    e.CanExecute = Me.TieneDatos
    '+
    e.Handled = True
    '+
  End Sub
  '+
#End Region

#Region "CTT_COPY"
  ''' <summary>
  ''' Runs only while CopyCommandBinding_CanExecute allows it, which requires a non-empty name.
  ''' </summary>
  Private Sub CopyCommandBinding_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
    '+
    AccionBoton_Copiar()
    '+
    e.Handled = True
    '+
  End Sub

  ''' <summary>
  ''' Determina cuándo el objeto que está recibiendo el comando puede 
  ''' realizar la ejecución
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub CopyCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
    '+
    e.CanExecute = Me.TieneDatos
    '+
    e.Handled = True
    '+
  End Sub
#End Region

#Region "CTT_PASTE"
  ''' <summary>
  ''' Paste is always enabled; AccionBoton_Pegar does nothing when the clipboard holds no UnAutorVO
  ''' data.
  ''' </summary>
  Private Sub PasteCommandBinding_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
    '+
    AccionBoton_Pegar()
    '+
    e.Handled = True
    '+
  End Sub

  Private Sub PasteCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
    '+
    e.CanExecute = True
    '+
    e.Handled = True
    '+
  End Sub
#End Region

#Region "CTT_HELP"
  ''' <summary>
  ''' Lanzo una ventana de ayuda
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub HelpCommandBinding_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
    ' ShowDialog blocks until the user closes the help window, so the handler finishes only after
    ' that.
    Dim wWin As New Uc_Wpf_Autor_WinAyudaDialog

    wWin.ShowDialog()
    wWin.Close()
    e.Handled = True
  End Sub

  Private Sub HelpCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
    e.CanExecute = True
    e.Handled = True
  End Sub

#End Region
#End Region

#Region "Métodos"

  ''' <summary>
  ''' Returns True only when the name box exists and holds at least one character. Save and Copy use
  ''' this to decide whether they are enabled.
  ''' </summary>
  Private Function TieneDatos() As Boolean
    If Me.TextBoxNombre Is Nothing Then
      Return False
    End If

    If Me.TextBoxNombre.ZText.Length = 0 Then
      Return False
    End If

    Return True
  End Function

  ''' <summary>
  ''' The web and email boxes are cleared with ZReset instead of ZText because they also carry the
  ''' address properties that ZToVO copies. The author type is not reset.
  ''' </summary>
  Private Sub Reset()
    Me.TextBoxNombre.ZText = String.Empty
    Me.TextBoxCompanyia.ZText = String.Empty
    Me.TextBoxWebPersonal.ZReset()
    Me.TextBoxCorreoE.ZReset()
    Me.TextBoxComentarios.ZText = String.Empty
  End Sub

#Region "Propiedad"

  ''' <summary>
  ''' The setter stores the value, then sets the header text and the combo's ZValorEnumeracion. For
  ''' example, Publicador gives the header "Publicador del documento". A value outside the four
  ''' named cases (such as an integer cast to the enum) shows as None in the header and combo, while
  ''' m_TipoDeAutor keeps the raw value.
  ''' </summary>
  Public Property ZTipoDeAutor() As LayerModelo.EnumTipoAutor

    Get
      Return m_TipoDeAutor
    End Get

    Set(ByVal Value As LayerModelo.EnumTipoAutor)
      m_TipoDeAutor = Value

      Select Case Value
        Case LayerModelo.EnumTipoAutor.None
          GroupBoxDatosPersonales.Header = TEXTO_NONE
          ComboTipoDeAutor.ZValorEnumeracion = LayerModelo.EnumTipoAutor.None

        Case LayerModelo.EnumTipoAutor.Autor
          GroupBoxDatosPersonales.Header = TEXTO_AUTOR
          ComboTipoDeAutor.ZValorEnumeracion = LayerModelo.EnumTipoAutor.Autor

        Case LayerModelo.EnumTipoAutor.Publicador
          GroupBoxDatosPersonales.Header = TEXTO_PUBLICADOR
          ComboTipoDeAutor.ZValorEnumeracion = LayerModelo.EnumTipoAutor.Publicador

        Case LayerModelo.EnumTipoAutor.Colaborador
          GroupBoxDatosPersonales.Header = TEXTO_CONTRIBUTOR
          ComboTipoDeAutor.ZValorEnumeracion = LayerModelo.EnumTipoAutor.Colaborador

        Case Else
          GroupBoxDatosPersonales.Header = TEXTO_NONE
          ComboTipoDeAutor.ZValorEnumeracion = LayerModelo.EnumTipoAutor.None

      End Select

    End Set

  End Property

  ''' <summary>
  ''' Turns the selected name back into the enum and assigns it through ZTipoDeAutor. For example,
  ''' picking "Colaborador" parses to EnumTipoAutor.Colaborador, and the header becomes
  ''' TEXTO_CONTRIBUTOR. It returns early when the combo does not exist yet or nothing is selected.
  ''' </summary>
  Private Sub ComboTipoDeAutor_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
    Dim wValorComobo As String
    Dim wValorEnum As LayerModelo.EnumTipoAutor

    If Me.ComboTipoDeAutor Is Nothing Then
      Exit Sub
    End If

    wValorComobo = Me.ComboTipoDeAutor.SelectedItem
    If wValorComobo Is Nothing Then
      Exit Sub
    End If

    ' wValorEnum is only used for its type here: an enum local is a value type, so GetType yields
    ' EnumTipoAutor even before it is assigned.
    wValorEnum = [Enum].Parse(wValorEnum.GetType, wValorComobo)
    ZTipoDeAutor = wValorEnum

  End Sub

#End Region

  ' +++++++++++++++++++++++++++++++++++++++++++++++++
  ' Hay que decidir lo que se debe devolver 
  ' [Aviso] "Essentials Wpf planet" es un aviso 
  ' [Error] "Essentials Wpf planet" es un Error
  '
  ' [Aviso] "Essentials Wpf planet" es un aviso 
  ' [Error] "Essentials Wpf planet" es un Error
  ' +++++++++++++++++++++++++++++++++++++++++++++++++

  Friend Function Validate() As System.Windows.Controls.ValidationResult
    '+
    Dim wErrorMessage As String
    ' Only an empty name sets this to False. Every other gap adds an "[Aviso]" line to the message
    ' but leaves the result valid.
    Dim wResultadoOk As Boolean

    '++
    Using wBufferStringWriter = New IO.StringWriter()
      ' The message collects one line per problem. For example, an empty name and an empty company
      ' give IsValid False and the two lines "[Error] Falta el nombre" and "[Aviso] Falta la
      ' compañía".
      wErrorMessage = String.Empty
      wResultadoOk = True
      '++
      If Me.TextBoxNombre.ZText.Length = 0 Then
        wBufferStringWriter.WriteLine("[Error] Falta el nombre ")
        wResultadoOk = False
      End If
      '++
      If Me.TextBoxCompanyia.ZText.Length = 0 Then
        wBufferStringWriter.WriteLine("[Aviso] Falta la compañía ")
      End If
      '++
      If Me.TextBoxWebPersonal.IsValid Then

      Else
        wBufferStringWriter.WriteLine("[Aviso] Falta la Web personal ")
      End If
      '++
      If Me.TextBoxCorreoE.IsValid Then

      Else
        wBufferStringWriter.WriteLine("[Aviso] Falta el correo electrónico ")
      End If
      '++
      If Me.TextBoxComentarios.ZText.Length = 0 Then
        wBufferStringWriter.WriteLine("[Aviso] Faltan los comentarios ")
      End If
      ''+
      wBufferStringWriter.Flush()
      '+
      wErrorMessage = wBufferStringWriter.ToString
      '++
    End Using
    '++
    Return New ValidationResult(wResultadoOk, wErrorMessage)
    '++
  End Function

  '+
  Public ReadOnly Property IsValid As Boolean
    '+
    Get
      '+
      Return Me.Validate.IsValid
      '+
    End Get
    '+
  End Property
#End Region

#Region "AccionCopiar"

  '+++++++++++++++++++++++++++++++++++++++++++++++++++++++
  ' Copiado en porta papeles 
  ' It helps to make your code independent of Text format
  ' because now it depands of UnAutorVO
  '+++++++++++++++++++++++++++++++++++++++++++++++++++++++
  Protected Sub AccionBoton_Copiar()

    ' DataFormats.GetDataFormat registers the custom "UnAutorVO" format on first use and returns
    ' the same format afterwards, so copy and paste agree on the name.
    Dim wDataFormat As DataFormat
    Dim wUnAutorVO As LayerModelo.UnAutorVO

    ' copy something
    wDataFormat = DataFormats.GetDataFormat("UnAutorVO")
    wUnAutorVO = Me.ZToVO
    '+
    If wUnAutorVO.IsEmpty = False Then
      ' An empty value object is never placed on the clipboard, so a paste cannot load one.
      Clipboard.SetDataObject(New DataObject(wDataFormat.Name, wUnAutorVO))
    End If
    '+
    wUnAutorVO.Dispose()
    '+
  End Sub

  ''' <summary>
  ''' Mirror of AccionBoton_Copiar: it reads the same custom format and hands the stored value
  ''' object to ZFromVO.
  ''' </summary>
  Protected Sub AccionBoton_Pegar()
    '+
    Dim wDataFormat As DataFormat
    Dim obj As LayerModelo.UnAutorVO
    '+
    wDataFormat = DataFormats.GetDataFormat("UnAutorVO")
    If Clipboard.ContainsData(wDataFormat.Name) Then
      ' Clipboard.GetData returns the stored object, which is cast back to UnAutorVO.
      obj = CType(Clipboard.GetData(wDataFormat.Name), LayerModelo.UnAutorVO)
      Me.ZFromVO(obj)
    End If
    '+
  End Sub

#End Region

#Region "Conexiones"

  ''' <summary>
  ''' Copies a value object into the controls. A Nothing or empty object is ignored, so the current
  ''' fields stay as they are, for example after a cancelled open.
  ''' </summary>
  Public Sub ZFromVO(pObjVO As LayerModelo.UnAutorVO)
    '+
    If pObjVO Is Nothing Then
      Exit Sub
    End If
    '+
    If pObjVO.IsEmpty Then
      Exit Sub
    End If
    '+ jhasta aqui llegamos con este libro, un abrazo....
    TextBoxNombre.ZText = pObjVO.Nombre
    TextBoxCompanyia.ZText = pObjVO.Companyia
    ' For both the web and email boxes, the displayed Text is the generated URI, and the incoming
    ' address, outgoing address and generation type are restored alongside it, so ZToVO can
    ' rebuild the same values.
    TextBoxWebPersonal.Text = pObjVO.WebPersonal.ZUriGenerada
    TextBoxWebPersonal.ZDireccionllegada = pObjVO.WebPersonal.ZDireccionLlegada
    TextBoxWebPersonal.ZDireccionSalida = pObjVO.WebPersonal.ZDireccionSalida
    TextBoxWebPersonal.ZTipoDireccionQueSeGenera = pObjVO.WebPersonal.ZTipoDireccionQueSeGenera
    '+
    TextBoxCorreoE.Text = pObjVO.CorreoE.ZUriGenerada
    TextBoxCorreoE.ZDireccionllegada = pObjVO.CorreoE.ZDireccionLlegada
    TextBoxCorreoE.ZDireccionSalida = pObjVO.CorreoE.ZDireccionSalida
    TextBoxCorreoE.ZTipoDireccionQueSeGenera = pObjVO.CorreoE.ZTipoDireccionQueSeGenera
    '+
    TextBoxComentarios.ZText = pObjVO.Comentarios
    ' Sets only the combo's ZValorEnumeracion, without going through the ZTipoDeAutor setter.
    ComboTipoDeAutor.ZValorEnumeracion = pObjVO.TipoDeAutor
    '+
  End Sub

  ''' <summary>
  ''' Builds a new value object from the current field contents, field for field the reverse of
  ''' ZFromVO. The caller owns the result: Save and Copy dispose it after use.
  ''' </summary>
  Public Function ZToVO() As LayerModelo.UnAutorVO
    '+
    Dim wBuffer As LayerModelo.UnAutorVO
    '+
    wBuffer = LayerModelo.UnAutorVO.CreateNew()
    '+
    wBuffer.Nombre = TextBoxNombre.ZText
    wBuffer.Companyia = TextBoxCompanyia.ZText
    wBuffer.WebPersonal.ZUriGenerada = TextBoxWebPersonal.Text
    wBuffer.WebPersonal.ZDireccionLlegada = TextBoxWebPersonal.ZDireccionllegada
    wBuffer.WebPersonal.ZDireccionSalida = TextBoxWebPersonal.ZDireccionSalida
    wBuffer.WebPersonal.ZTipoDireccionQueSeGenera = TextBoxWebPersonal.ZTipoDireccionQueSeGenera

    wBuffer.CorreoE.ZUriGenerada = TextBoxCorreoE.Text
    wBuffer.CorreoE.ZDireccionLlegada = TextBoxCorreoE.ZDireccionllegada
    wBuffer.CorreoE.ZDireccionSalida = TextBoxCorreoE.ZDireccionSalida
    wBuffer.CorreoE.ZTipoDireccionQueSeGenera = TextBoxCorreoE.ZTipoDireccionQueSeGenera

    wBuffer.Comentarios = TextBoxComentarios.ZText
    wBuffer.TipoDeAutor = ComboTipoDeAutor.ZValorEnumeracion
    Return wBuffer
  End Function
#End Region

End Class
