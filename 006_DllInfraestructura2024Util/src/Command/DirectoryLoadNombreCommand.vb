Imports System.Windows.Controls
Imports System.Windows.Input
Imports Microsoft.Win32

Namespace Command

    ''' <summary>
    ''' Opens a folder picker and writes the chosen path into the TextBox passed as the command
    ''' parameter.
    ''' </summary>
    Public Class DirectoryLoadNombreCommand : Inherits DelegateCommand

        ''' <summary>
        ''' Se carga con la ruta del FOLDER seleccionado.
        ''' </summary>
        ''' <returns></returns>
        Public Property ValorDeSalidaRutaSeleccionada As String

        Public Sub New()
            MyBase.New()

            ' Both delegates are set in the constructor, so the predicate exists before bindings
            ' subscribe to CanExecuteChanged.
            MyBase.campoExecuteAction = AddressOf Me.CmdExecute
            MyBase.campoCanExecuteAction = AddressOf Me.CmdCanExecute

            ' Inside a constructor GetCurrentMethod is that constructor, so the name is always
            ' DirectoryLoadNombreCommand, even for a derived class.
            MyBase.ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            Using miDescripcion As New System.IO.StringWriter()
                miDescripcion.WriteLine("Abrir un DIRECTORIO en el disco duro con un cuadro [OpenFolderDialog]")
                miDescripcion.WriteLine("y cargar (el nombre) en el [TextBox] recibido por parámetro")
                miDescripcion.Flush()
                MyBase.ComandoDescripcion = miDescripcion.ToString
            End Using

            'El gesto de teclado, es [Ctrl+N]
            MyBase.KeyGesture = New KeyGesture(Key.N, ModifierKeys.Control, "Ctrl+N")
            ' CmdExecute catches everything itself, so no exception reaches the caller.
            MyBase.DispararEventosExecuterStartCompleted = False
            MyBase.TextoParaInterfazUsuario = "Abrir un Directorio"

        End Sub

        ' Y esta función delegada solo hará una única conversión o no, al 
        ' inicio de las comprobaciones correspondientes.
        Private Sub CmdExecute(ByVal parameter As Object)

            If parameter Is Nothing Then Return

            Dim miTextBoxFrom As TextBox = Nothing

            Try

                miTextBoxFrom = TryCast(parameter, TextBox)
                If miTextBoxFrom Is Nothing Then Return

                'Abre la ventana de búsqueda de directorio
                Dim miOpen As New OpenFolderDialog With {.Multiselect = False}

                miOpen.Title = "Selecciona un DIRECTORIO"

                'Con el odioso Tag sucio, lo limpio
                Dim miRutaDeTrabajo = CType(miTextBoxFrom.Tag, String)
                If Not String.IsNullOrWhiteSpace(miRutaDeTrabajo) Then
                    miOpen.FolderName = miRutaDeTrabajo
                End If


                ' ShowDialog returns a nullable Boolean. Cancel leaves Tag, Text and
                ' ValorDeSalidaRutaSeleccionada untouched.
                If miOpen.ShowDialog() = True Then

                    Me.ValorDeSalidaRutaSeleccionada = miOpen.FolderName

                    'El resultado lo cargo en el "Tag", que es donde se guardó
                    'el antiguo valor de la dirección [FullName].
                    miTextBoxFrom.Tag = miOpen.FolderName

                    miTextBoxFrom.Text = miOpen.FolderName

                End If

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "Selecciona un DIRECTORIO", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
            Finally
                If Not miTextBoxFrom Is Nothing Then miTextBoxFrom = Nothing
            End Try

        End Sub

        'Cada una de las funciones delegada que se hace, tiene una:
        '_ Función "CanExecute" Delegada asociada, con igual número de parámetros y de
        '    _ Tipo Función variable pasados como parámetro(s)
        '    _ Cada uno de los parámetros es OBLIGATORIO para tener prestaciones, sino null.
        '    _ Devolverá un VERDADERO o FALSO, para ser ejecutada o no
        Private Function CmdCanExecute(ByVal parameter As Object) As Boolean

            Dim miResultado As Boolean = False

            ' Accepts only a TextBox, matching the guards in CmdExecute.
            If parameter Is Nothing Then Return miResultado

            Dim miTextBoxFrom = TryCast(parameter, TextBox)
            If Not miTextBoxFrom Is Nothing Then miResultado = True

            Return miResultado
        End Function

    End Class

End Namespace
