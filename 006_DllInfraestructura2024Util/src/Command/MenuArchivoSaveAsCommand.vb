#Region "Framework"
Imports System.IO
Imports System.Windows.Input
#End Region
Imports Dll_Infraestructura2024.Util.IO

Namespace Command
''' <summary>
''' Writes the TextBox text to a file that the user picks in a save dialog every time, and then
''' remembers that path in Tag.
''' </summary>
Public Class MenuArchivoSaveAsCommand
    Inherits DelegateCommand
    Public Sub New()
        MyBase.New()
        Dim descripcionComando As String
        Using sw As New StringWriter
            sw.WriteLine("")
            sw.WriteLine("Comando para el menu File [SaveAs]")
            sw.WriteLine("Lanza el cuadro de dialogo SaveFile, para escoger el nombre del fichero")
            sw.WriteLine("Graba en el fichero, (o no) el contenido de un System.Windows.Controls.TextBox que se pasa por parámetro")
            sw.WriteLine("")
            descripcionComando = sw.ToString
        End Using
        campoExecuteAction = AddressOf CmdExecute
        campoCanExecuteAction = AddressOf CmdCanExecute
        ComandoNombre = System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name
        ComandoDescripcion = descripcionComando
        DispararEventosExecuterStartCompleted = False
        KeyGesture = New KeyGesture(Key.S, ModifierKeys.Control Or ModifierKeys.Shift, "Ctrl+Shift+S")
        TextoParaInterfazUsuario = "Guardar como"
    End Sub

    ''' <summary>
    ''' Instanciar el comando para el menú File
    ''' </summary>
    ''' <param name="parameter">System.Windows.Controls.TextBox</param>
    ''' <remarks>
    ''' Abre el cuadro de dialogo [Save-File-Dialog]
    ''' "Hay que liberar el objeto [CommonOpenFileDialog] para impedir errores del tipo:
    ''' [There is already an open file associated with this CommonOpenFileDialog]"
    ''' Delante de un [DialogResult], 
    ''' PREGUNTAR SIEMPRE POR [If Not IsNothing(fsc.FileName) Then....]
    ''' y no por [If fsc.DialogResult = True Then...]
    ''' El [FileInfo], (el nombre único), de un fichero, SÍ existe.</remarks>
    Private Sub CmdExecute(parameter As Object)
        If Not IsNothing(parameter) Then
            Dim pantallaText As System.Windows.Controls.TextBox = Nothing
            Try
                pantallaText = TryCast(parameter, System.Windows.Controls.TextBox)
                If Not IsNothing(pantallaText) Then
                    '----------------------------------------------
                    'Si existe [Texto] del widget, grabarlo, si no, NO. 
                    '----------------------------------------------
                    If pantallaText.Text.Length > 0 Then
                        '-------------------------------------------
                        'Mostrar cuadro de dialogo para buscar fichero
                        '-------------------------------------------
                        Using dialog As New Dll_Infraestructura2024.Util.IO.WpfShowFileDialog
                            '-------------------------------------------
                            'Preguntar si existe un valor previo del [FileInfo]
                            'guardado en el control [TextBox].Tag
                            'Establecer el texto predeterminado del [SaveFileDialog] 
                            'IMPORTANTE: [SaveFileDialog.FileName] solo admite el nombre del fichero
                            'NO LE PODEMOS PASAR [PonerSoloDosBarraInvertidas({fi.Directory}\{fi.FileName})]
                            '-------------------------------------------
                            Dim valorComoCadena As String = CType(pantallaText.Tag, String)
                            If Not String.IsNullOrWhiteSpace(valorComoCadena) Then
                                ' The path stored from the last open or save becomes the dialog's
                                ' default file.
                                dialog.FicheroSalidaValorPorDefecto = New System.IO.FileInfo(valorComoCadena)
                            End If
                            dialog.TituloCuadroDialogo = "[Save file dialog] - Escoge un fichero para guardar el [TextBox.Text]"
                            '-----------------------------
                            'Visualiza el ShowFileDialog													   
                            '-----------------------------
                            dialog.ShowSaveFileDialog()
                            '-----------------------------
                            'SI [dialog] ha terminado correctamente
                            '- Recoger el [FileInfo] seleccionado por el usuario
                            '-----------------------------
                            If dialog.FicheroSalidaValorElegido IsNot Nothing Then
                                '------------------------------
                                'Grabar el documento [txt] del [TextBox] 
                                'en el [FileInfo/FileDialog] seleccionado por el usuario
                                '------------------------------
                                Using galvarel As New FileSaveTxtGalvarel2024
                                    '-------------------------------------
                                    'Cargar el valor del cuadro de dialogo
                                    '-------------------------------------
                                    galvarel.ValorEntradaNombreFicheroFI = dialog.FicheroSalidaValorElegido
                                    ' The text is read after the dialog closes, so any edits up to
                                    ' that moment are what gets written.
                                    galvarel.ValorEntradaTextoQueSeGraba = pantallaText.Text
                                    ' Tag changes only when the writer accepts the inputs and the
                                    ' write returns. A refused or failed write keeps the previous
                                    ' path.
                                    If galvarel.CanExecute() Then
                                        galvarel.ExecuteTrabajo()
                                        pantallaText.Tag = dialog.FicheroSalidaValorElegido.FullName
                                    End If
                                End Using
                            End If
                        End Using
                    End If
                End If
            Catch ex As Exception
                '----------------------------------------------
                'ALGUN IDIOTA DIJO
                ' NO VAYAS AL INFIERNO, NO OLVIDES DEJAR VACIO EL CATCH 
                'QUE EL DIOS DEL AMOR TE PERDONARÁ TODOS TUS PECADOS
                '----------------------------------------------
                System.Windows.MessageBox.Show(ex.Message, TextoParaInterfazUsuario, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
            Finally
                '"Destruir" el TextBox
                If Not IsNothing(pantallaText) Then
                    pantallaText = Nothing
                End If
            End Try
        End If
    End Sub
    ''' <summary>
    ''' The command is enabled only when the box has text, which matches the check inside
    ''' CmdExecute.
    ''' </summary>
    Private Function CmdCanExecute(parameter As Object) As Boolean
        Dim laRespuesta As Boolean = False
        If Not IsNothing(parameter) Then
            Dim pantallaText As System.Windows.Controls.TextBox = TryCast(parameter, Windows.Controls.TextBox)
            If Not IsNothing(pantallaText) Then
                If pantallaText.Text.Length > 0 Then
                    laRespuesta = True
                End If
            End If
        End If
        Return laRespuesta
    End Function
    'To detect redundant calls
    Private _disposedValue As Boolean
    ' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The flag makes repeat calls do nothing. The base is always disposed with True.
        If Not _disposedValue Then
            _disposedValue = True
            If disposing Then
            End If
            MyBase.Dispose(True)
        End If
    End Sub
End Class
End Namespace
