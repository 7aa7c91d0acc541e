#Region "Framework"
Imports System.IO
Imports System.Windows.Input
#End Region

Namespace Command
''' <summary>
''' Buscar un nombre de fichero en el disco duro con un cuadro [OpenFileDialog]
''' y cargar (el nombre) en el [TextBox] recibido por parámetro
''' </summary>
Public NotInheritable Class MenuArchivoLoadNombreFicheroCommand
    Inherits DelegateCommand
    ''' <summary>
    ''' The DelegateCommand base reads the delegates, name, description, shortcut (Ctrl+U) and menu
    ''' text set here. The name comes from reflection on the declaring type, so it follows any
    ''' rename of the class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Dim descripcionComando As String
        Using sw As New StringWriter
            sw.WriteLine("Buscar un nombre de fichero en el disco duro con un cuadro [OpenFileDialog]")
            sw.WriteLine("y cargar (el nombre) en el [TextBox] recibido por parámetro")
            sw.Flush()
            descripcionComando = sw.ToString
        End Using
        campoExecuteAction = AddressOf CmdExecute
        campoCanExecuteAction = AddressOf CmdCanExecute
        ComandoNombre = System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name
        ComandoDescripcion = descripcionComando
        DispararEventosExecuterStartCompleted = False
        KeyGesture = New KeyGesture(Key.U, ModifierKeys.Control, "Ctrl+U")
        TextoParaInterfazUsuario = "Buscar un nombre de fichero"
    End Sub
    ''' <summary>
    ''' Buscar un nombre de fichero en el disco duro con un cuadro [OpenFileDialog]
    ''' y cargar (el nombre) en el [TextBox] recibido por parámetro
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
        ' A null parameter, or one that is not a TextBox, makes the command do nothing.
        If Not IsNothing(parameter) Then
            Dim pantallaText As System.Windows.Controls.TextBox = Nothing
            Try
                pantallaText = TryCast(parameter, System.Windows.Controls.TextBox)
                If Not IsNothing(pantallaText) Then
                    Using cuadroDialogo As New Dll_Infraestructura2024.Util.IO.WpfShowFileDialog
                        '-------------------------------------------
                        'Preguntar si existe un valor previo del [FileInfo]
                        'guardado en el control [TextBox].Tag
                        'Establecer el texto predeterminado del [SaveFileDialog] 
                        'IMPORTANTE: [SaveFileDialog.FileName] solo admite el nombre del fichero
                        'NO LE PODEMOS PASAR [PonerSoloDosBarraInvertidas({fi.Directory}\{fi.FileName})]
                        '-------------------------------------------
                        Dim valorComoCadena As String = CType(pantallaText.Tag, String)
                        ' Tag holds the last chosen full path as a string. A missing or blank Tag
                        ' opens the dialog with no default file.
                        If Not String.IsNullOrWhiteSpace(valorComoCadena) Then
                            cuadroDialogo.FicheroSalidaValorPorDefecto = New System.IO.FileInfo(valorComoCadena)
                        End If
                        '-----------------------------
                        'Visualiza el ShowFileDialog													   
                        '-----------------------------
                        cuadroDialogo.ShowOpenFileDialog()
                        '-----------------------------
                        'SI [cuadroDialogo] ha terminado correctamente
                        '-----------------------------
                        If cuadroDialogo.FicheroSalidaValorElegido IsNot Nothing Then
                            ' Tag and Text both get the full path, so the next dialog on this box
                            ' starts from the same file.
                            pantallaText.Tag = cuadroDialogo.FicheroSalidaValorElegido.FullName
                            pantallaText.Text = cuadroDialogo.FicheroSalidaValorElegido.FullName
                        End If
                    End Using
                End If
            Catch ex As Exception
                '----------------------------------------------
                'ALGUN IDIOTA DIJO
                ' NO VAYAS AL INFIERNO, NO OLVIDES DEJAR VACIO EL CATCH 
                'QUE EL DIOS DEL AMOR TE PERDONARÁ TODOS TUS PECADOS
                '----------------------------------------------
            Finally
                ' This only drops the local reference. The TextBox itself is left as it is.
                If Not IsNothing(pantallaText) Then
                    pantallaText = Nothing
                End If
            End Try
        End If
    End Sub
    ''' <summary>
    ''' The command is enabled for any TextBox, even an empty one, because it writes into the box
    ''' instead of reading from it.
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
    ''' <summary>
    ''' This class holds nothing of its own to release. The base is disposed only on an explicit
    ''' Dispose, and the IsDisposed check keeps repeat calls from reaching it.
    ''' </summary>
    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
        If Not Me.IsDisposed Then
            If paramQuienMeLLama Then
                MyBase.Dispose(True)
            Else
            End If
        End If
    End Sub
End Class
End Namespace
