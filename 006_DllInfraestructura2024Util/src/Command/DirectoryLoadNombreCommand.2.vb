Imports System.IO
Imports Microsoft.Win32
Imports System.Windows.Controls
Imports System.Windows.Input

Namespace Command
''' <summary>
''' Comando que abre un cuadro [OpenFolderDialog] y carga el directorio
''' seleccionado en el [TextBox] recibido por parámetro
''' </summary>
Public Class DirectoryLoadNombreCommand : Inherits DelegateCommand

    ''' <summary>
    ''' Last folder chosen in the dialog. It stays unchanged when the dialog is cancelled.
    ''' </summary>
    Public Property ValorDeSalidaRutaSeleccionada As String

#Region " == Constructores == "
    Public Sub New()
        MyBase.New()

        ' The predicate is set in the constructor, before any handler can subscribe, so
        ' CanExecuteChanged forwarding is active.
        Me.campoExecuteAction = AddressOf CmdExecute
        Me.campoCanExecuteAction = AddressOf CmdCanExecute

        ' DeclaringType of this constructor, so the value is always "DirectoryLoadNombreCommand",
        ' even for a derived class.
        Me.ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name

        Using writer As New StringWriter
            writer.WriteLine("Abrir un DIRECTORIO en el disco duro con un cuadro [OpenFolderDialog]")
            writer.WriteLine("y cargar (el nombre) en el [TextBox] recibido por parámetro")
            writer.Flush()
            Me.ComandoDescripcion = writer.ToString
        End Using

        Me.KeyGesture = New KeyGesture(Key.N, ModifierKeys.Control, "Ctrl+N")
        Me.DispararEventosExecuterStartCompleted = False

        Me.TextoParaInterfazUsuario = "Abrir un Directorio"

    End Sub
#End Region

#Region " == Delegados a nivel de clase ==" 

    ''' <summary>
    ''' The parameter must be a TextBox. Anything else, including Nothing, does nothing.
    ''' </summary>
    Private Sub CmdExecute(ByVal parameter As Object)

        If Not IsNothing(parameter) Then

            ' Compruebo TIPO que me ha llegado   
            Dim _tb As TextBox = Nothing
            Try

                _tb = TryCast(parameter, TextBox)
                If Not IsNothing(_tb) Then

                    Dim _r As New OpenFolderDialog() With {.Multiselect = False}
                    _r.Title = "Selecciona un DIRECTORIO"
                    ' Tag holds the last chosen folder and seeds the dialog the next time.
                    Dim _tag As String = CType(_tb.Tag, String)
                    If Not String.IsNullOrWhiteSpace(_tag) Then
                        _r.FolderName = _tag
                    End If

                    ' ShowDialog returns a Nullable Boolean. Only OK gives True, so a cancel
                    ' leaves the TextBox untouched.
                    If _r.ShowDialog() = True Then

                        ' Tag is updated before Text, so handlers reacting to the text change
                        ' already see the new folder in Tag.
                        Me.ValorDeSalidaRutaSeleccionada = _r.FolderName

                        ' Cargo el ValorDeSalidaNombreFicheroDirectorio
                        _tb.Tag = _r.FolderName ' <--- Esta cambiando "SILENCIOSAMENTE"

                        ' Solo si el resultado es Ok cargo el resultado 
                        _tb.Text = _r.FolderName ' <--- Toda la traza de CambioDeTexto en TB
                    End If

                End If

            Catch ex As Exception

            Finally
                If Not _tb Is Nothing Then
                    _tb = Nothing
                End If
            End Try

        End If

    End Sub
    ''' <summary>
    ''' True only for a TextBox, matching what CmdExecute accepts.
    ''' </summary>
    Private Function CmdCanExecute(ByVal parameter As Object) As Boolean

        Dim _res As Boolean = False

        If Not IsNothing(parameter) Then

            ' Compruebo TIPO que me ha llegado   
            Dim _tb As TextBox = TryCast(parameter, TextBox)
            If Not _tb Is Nothing Then
                _res = True
            End If
        End If

        Return _res

    End Function
#End Region


End Class
End Namespace
