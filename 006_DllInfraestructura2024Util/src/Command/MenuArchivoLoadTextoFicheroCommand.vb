#Region "Framework"
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
#End Region
Namespace Command
''' <summary>
''' Loads the whole text of a chosen file into the TextBox. If the box already has text, it first
''' offers to save it.
''' </summary>
Public Class MenuArchivoLoadTextoFicheroCommand
    Inherits DelegateCommand
    ''' <summary>
    ''' Same setup as the other commands, with Ctrl+O as the shortcut.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Dim descripcionComando As String
        Using sw As New StringWriter
            sw.WriteLine("Buscar un nombre de fichero en el disco duro con un cuadro [OpenFileDialog]")
            sw.WriteLine("Abrir el fichero, leerlo, y cargar todo el contenido en el [TextBox] recibido por parámetro")
            sw.Flush()
            descripcionComando = sw.ToString
        End Using
        campoExecuteAction = AddressOf CmdExecute
        campoCanExecuteAction = AddressOf CmdCanExecute
        ComandoNombre = System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name
        ComandoDescripcion = descripcionComando
        DispararEventosExecuterStartCompleted = False
        KeyGesture = New KeyGesture(Key.O, ModifierKeys.Control, "Ctrl+O")
        TextoParaInterfazUsuario = "Abrir y leer documento"
    End Sub
    ''' <summary>
    ''' Buscar un nombre de fichero en el disco duro con un cuadro [OpenFileDialog]
    ''' Abrirlo, leerlo, y pasarlo al TextBox por Parámetro 
    ''' </summary>
    ''' <param name="parameter">System.Windows.Controls.TextBox</param>
    ''' <remarks>
    ''' "Hay que liberar el objeto [CommonOpenFileDialog] para impedir errores del tipo:
    ''' [There is already an open file associated with this CommonOpenFileDialog]"
    ''' Delante de un [DialogResult], 
    ''' PREGUNTAR SIEMPRE POR [If Not IsNothing(fsc.FileName) Then....]
    ''' y no por [If fsc.DialogResult = True Then...]
    ''' </remarks>
    Private Sub CmdExecute(parameter As Object)
        If Not IsNothing(parameter) Then
            Dim pantallaText As System.Windows.Controls.TextBox = Nothing
            Try
                '--------------------------------------------------
                'Hay que grabar antes de abrir un fichero existente?
                '--------------------------------------------------
                pantallaText = TryCast(parameter, System.Windows.Controls.TextBox)
                If Not IsNothing(pantallaText) Then
                    ' The save prompt appears only when the box has text. An empty box goes
                    ' straight to the open dialog.
                    If pantallaText.Text.Length > 0 Then
                        ' The return value is not read, so the open dialog follows whatever the
                        ' user answers. The old text is replaced only if a file is then chosen and
                        ' read.
                        PreguntarSiGuardoTextoViejo(pantallaText)
                    End If
                    '----------------------------------------------
                    'Carga a memoria, un fichero de texto
                    'Primero: preguntar por el nombre del fichero
                    '----------------------------------------------
                    Using dialog As New Dll_Infraestructura2024.Util.IO.WpfShowFileDialog
                        '-------------------------------------------
                        'Preguntar si existe un valor previo del [FileInfo]
                        'guardado en el control [TextBox].Tag
                        'Establecer el texto predeterminado del [OpenFileDialog]
                        '-------------------------------------------
                        Dim valorComoCadena As String = CType(pantallaText.Tag, String)
                        If Not String.IsNullOrWhiteSpace(valorComoCadena) Then
                            ' The last path stored in Tag becomes the dialog's default file.
                            dialog.FicheroSalidaValorPorDefecto = New System.IO.FileInfo(valorComoCadena)
                        End If
                        dialog.TituloCuadroDialogo = "[Open file dialog] - Escoge un fichero para abrirlo"
                        '-----------------------------
                        'Visualiza el ShowFileDialog													   
                        '-----------------------------
                        dialog.ShowOpenFileDialog()
                        '-----------------------------
                        'SI [dialog] ha terminado correctamente
                        '-----------------------------
                        If dialog.FicheroSalidaValorElegido IsNot Nothing Then
                            ' Tag is updated before the file is read. If the read throws, Tag
                            ' already holds the new path while Text keeps the old content.
                            pantallaText.Tag = dialog.FicheroSalidaValorElegido.FullName
                            '-----------------------------
                            'Recoger el [FileInfo] seleccionado por el usuario
                            '-----------------------------
                            Using galvarel As New Dll_Infraestructura2024.Util.IO.FileLoadTxtGalvarel2024
                                '-------------------------------------
                                'Cargar el valor del cuadro de dialogo
                                '-------------------------------------
                                galvarel.ValorEntradaNombreFicheroFI = dialog.FicheroSalidaValorElegido
                                galvarel.ExecuteTrabajo()
                                '----------------------------------------------------------
                                'Recoger el valor cargado del fichero y enviarlo al control 
                                '----------------------------------------------------------
                                pantallaText.Text = galvarel.ValorSalidaTextoLeidoDelFichero
                            End Using
                        End If
                    End Using
                End If
            Catch ex As Exception
                '----------------------------------------------
                'ALGUN IDIOTA DIJO
                ' NO VAYAS AL INFIERNO, NO OLVIDES DEJAR VACIO EL CATCH 
                'QUE EL DIOS DEL AMOR TE PERDONARÁ TODOS TUS PECADOS
                '----------------------------------------------
                MessageBox.Show(ex.Message, TextoParaInterfazUsuario, MessageBoxButton.OK, MessageBoxImage.Error)
            Finally
                If Not IsNothing(pantallaText) Then
                    pantallaText = Nothing
                End If
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Hay que grabar un texto existente en el control TextBox
    ''' antes de borrarlo para cargar el documento nuevo?
    ''' </summary>
    ''' <param name="parametroTextBox">System.Windows.Controls.TextBox</param>
    ''' <returns>Boolean</returns>
    ''' <remarks>
    ''' Si contesta que "SI" 
    '''     -Lanza el [SaveAsCommand]
    '''     - si / no haya establecido un nombre de fichero correcto
    '''     - Graba el contenido del [TextBox]
    ''' Si contesta que "NO" 
    '''     - Continuar con el proceso del [CmdExecute]
    ''' </remarks>
    Private Shared Function PreguntarSiGuardoTextoViejo(ByRef parametroTextBox As System.Windows.Controls.TextBox) As Boolean
        Dim laRespuesta As Boolean
        '----------------------------------------------------------------
        ' Visual Basic Tiene 5 datos que puede suministrar al usuario.
        ' - Información
        ' - Pregunta
        ' - Advertencia
        ' - Error
        ' - Stop
        '----------------------------------------------------------------
        Const tituloAviso As String = "AVISO"
        Dim mensajeAviso As String
        Using sw As New StringWriter
            sw.WriteLine("Existe un texto (viejo) en el control")
            sw.WriteLine("Vas a cargar un texto (nuevo) que destruirá el texto (viejo)")
            sw.WriteLine("Pregunto")
            sw.WriteLine(" ¿ Quieres Grabar el texto (viejo) ? ")
            sw.Flush()
            mensajeAviso = sw.ToString
        End Using
        ' No is the default button, so pressing Enter does not save the old text.
        Dim resultadoMensaje As MessageBoxResult = MessageBox.Show(mensajeAviso, tituloAviso, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No, MessageBoxOptions.None)
        Try
            If resultadoMensaje = MessageBoxResult.Yes Then
                Using save As New MenuArchivoSaveAsCommand
                    ' Save As runs on the same TextBox and shows its own save dialog. Cancelling
                    ' that dialog writes nothing, and the load still goes ahead.
                    Call save.Execute(parametroTextBox)
                End Using
            End If
            ' The result is True whether the user answered Yes or No. It is False only if building
            ' or running Save As threw.
            laRespuesta = True
        Catch ex As Exception
            laRespuesta = False
        End Try

        Return laRespuesta
    End Function
    ''' <summary>
    ''' The command is enabled for any TextBox, empty or not, because it only fills the box.
    ''' </summary>
    Private Function CmdCanExecute(parameter As Object) As Boolean
        Dim laRespuesta As Boolean = False
        If Not IsNothing(parameter) Then
            Dim pantallaText As System.Windows.Controls.TextBox = TryCast(parameter, Windows.Controls.TextBox)
            If Not IsNothing(pantallaText) Then
                laRespuesta = True
            End If
        End If
        Return laRespuesta
    End Function
End Class
End Namespace
