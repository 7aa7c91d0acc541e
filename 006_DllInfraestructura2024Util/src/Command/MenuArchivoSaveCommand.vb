#Region "Framework"
Imports System.IO
Imports System.Windows.Input
#End Region
Imports Dll_Infraestructura2024.Util.IO

Namespace Command
''' <summary>
''' Saves to the path already stored in Tag. The save dialog appears only when Tag is empty.
''' </summary>
Public Class MenuArchivoSaveCommand
    Inherits DelegateCommand
    Public Sub New()
        MyBase.New()
        Dim descripcionComando As String
        Using sw As New StringWriter
            sw.WriteLine("")
            sw.WriteLine("Comando para el menu File [Save]")
            sw.WriteLine("Comprueba si tiene un nombre de fichero almacenado del [Save] anterior")
            sw.WriteLine("Si existe Graba el contenido del System.Windows.Controls.TextBox (Recibido por parámetro")
            sw.WriteLine("Si no existe, Lanza el cuadro de dialogo SaveFile, para escoger el nombre del fichero")
            sw.WriteLine("Graba en el fichero, el contenido de un System.Windows.Controls.TextBox que se pasa por parámetro")
            sw.WriteLine("")
            descripcionComando = sw.ToString
        End Using
        campoExecuteAction = AddressOf CmdExecute
        campoCanExecuteAction = AddressOf CmdCanExecute
        ComandoNombre = System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name
        ComandoDescripcion = descripcionComando
        DispararEventosExecuterStartCompleted = False
        ' Ctrl+S is the shortcut.
        KeyGesture = New KeyGesture(Key.S, ModifierKeys.Control, "Ctrl+S")
        TextoParaInterfazUsuario = "Save"
    End Sub

    ''' <summary>
    ''' Instanciar el comando para el menú File
    ''' </summary>
    ''' <param name="parameter">System.Windows.Controls.TextBox</param>
    ''' <remarks>
    ''' Comando que <b>Graba</b> el contenido del [TextBox] que se recibe por parámetro en un fichero [File]
    ''' El [SaveAs] abre el cuadro de dialogo [Save-File-Dialog]
    ''' </remarks>
    Private Sub CmdExecute(parameter As Object)
        If Not IsNothing(parameter) Then
            Dim pantallaText As System.Windows.Controls.TextBox = Nothing
            Try
                pantallaText = TryCast(parameter, System.Windows.Controls.TextBox)
                If Not IsNothing(pantallaText) Then
                    '----------------------------------------------
                    'Preguntar si existe un valor previo del [FileInfo]
                    'guardado en el control [TextBox].Tag
                    '----------------------------------------------
                    Dim fi As System.IO.FileInfo = Nothing
                    Dim valorComoCadena As String = String.Empty
                    '----------------------------------------------
                    'Si existe [Texto] del widget, grabarlo, si no, NO. 
                    '----------------------------------------------
                    If pantallaText.Text.Length > 0 Then
                        ' Tag may have been set by the open, file-name or save commands. Whatever
                        ' path it holds is overwritten here without a dialog.
                        valorComoCadena = CType(pantallaText.Tag, String)
                        If Not String.IsNullOrWhiteSpace(valorComoCadena) Then
                            fi = New System.IO.FileInfo(valorComoCadena)
                        Else
                            '-------------------------------------------
                            'Mostrar cuadro de dialogo para buscar fichero
                            '-------------------------------------------
                            Using dialog As New Dll_Infraestructura2024.Util.IO.WpfShowFileDialog
                                ' Only this dialog gets a txt filter. The Save As dialog sets
                                ' none.
                                Dim myFiltros As New Dll_Infraestructura2024.Util.IO.WpfFiltros
                                myFiltros.Add("txt", "Ficheros de texto")
                                dialog.FiltrosFicheros = myFiltros
                                '-----------------------------
                                'Visualiza el ShowFileDialog													   
                                '-----------------------------
                                dialog.ShowSaveFileDialog()
                                '-----------------------------
                                'SI [dialog] ha terminado correctamente
                                '-----------------------------
                                If dialog.FicheroSalidaValorElegido IsNot Nothing Then
                                    ' A null choice leaves fi as Nothing, which skips the write
                                    ' below.
                                    fi = dialog.FicheroSalidaValorElegido
                                End If

                            End Using
                        End If
                        ' fi is Nothing only when Tag was blank and the dialog was cancelled. In
                        ' that case nothing is written.
                        If fi IsNot Nothing Then
                            '------------------------------
                            'Grabar el documento [txt] del [TextBox] 
                            'en el [FileInfo/FileDialog] seleccionado por el usuario
                            '------------------------------
                            Using galvarel As New FileSaveTxtGalvarel2024
                                '-------------------------------------
                                'Cargar el valor del cuadro de dialogo
                                '-------------------------------------
                                galvarel.ValorEntradaNombreFicheroFI = fi
                                galvarel.ValorEntradaTextoQueSeGraba = pantallaText.Text
                                If galvarel.CanExecute() Then
                                    galvarel.ExecuteTrabajo()
                                    '----------------------------------------------
                                    'Indicar el valor del Fichero grabado en el control
                                    '----------------------------------------------
                                    pantallaText.Tag = galvarel.ValorEntradaNombreFicheroFI.FullName
                                End If
                            End Using
                        End If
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
    ''' The command is enabled only when the box has text. An empty box is never saved.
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
