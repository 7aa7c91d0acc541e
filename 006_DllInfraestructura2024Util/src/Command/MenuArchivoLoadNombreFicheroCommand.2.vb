Option Explicit On
Option Strict On
Option Infer Off

Imports System.IO
Imports System.Windows

Namespace Command

''' <summary>
''' Shows an open-file dialog and writes the chosen full path into the TextBox passed as parameter.
''' Any other parameter makes the command do nothing.
''' </summary>
Public NotInheritable Class MenuArchivoLoadNombreFicheroCommand

    Inherits DelegateCommand

#Region " IDISPOSABLE "
#Region " IDisposable Support "
    Protected Overloads Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' Llamada a recursos libres y compartidos
        If Me.IsDisposed = False Then
            If paramQuienMeLLama = True Then
                MyBase.Dispose(True)
            Else
                ' Nada
            End If
        End If
    End Sub
#End Region
#End Region

    Public Sub New()
        MyBase.New()

        ' Aún de manera más sintetica, le vamos a decir al programa
        ' que las rutinas que va a usar son los propios métodos de esta clase
        ' Ver la creación de DelegateCommand, para entender esta postura
        _executeAction = New Action(Of Object)(AddressOf CmdExecute)
        ' The base CanExecute and Execute call these private methods. Events stay off, so only
        ' EstaEjecutandose is tracked around a run.
        _canExecuteAction = New Predicate(Of Object)(Function(param As Object)
                                                         Return CmdCanExecute(param)
                                                     End Function)

        Me.ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
        Using miStringWrite As StringWriter = New StringWriter()
            miStringWrite.WriteLine("Buscar un nombre de fichero en el disco duro con un cuadro [OpenFileDialog]")
            miStringWrite.WriteLine("y cargar (el nombre) en el [TextBox] recibido por parámetro")
            miStringWrite.Flush()
            Me.ComandoDescripcion = miStringWrite.ToString()
        End Using
        Me.DispararEventosExecuterStartCompleted = False
        Me.KeyGesture = New System.Windows.Input.KeyGesture(System.Windows.Input.Key.U, System.Windows.Input.ModifierKeys.Control, "Ctrl+U")
        Me.TextoParaInterfazUsuario = "Buscar un nombre de fichero"

    End Sub

    Private Sub CmdExecute(ByVal parameter As Object)
        '
        ' Comprobamos que. primero nada de nada (Nothing)
        ' Piramidalizado Funcional
        '
        '   IF      Nothing?    .:. [NO]
        '   AND     TextBox?    .:. [SI]
        '
        If Not parameter Is Nothing Then
            ' TIENE
            Dim PuntoControlTextBox As System.Windows.Controls.TextBox = Nothing
            Try
                PuntoControlTextBox = TryCast(parameter, Controls.TextBox)

                If Not PuntoControlTextBox Is Nothing Then
                    Using miEvelt As IO.WpfShowFileDialog = New IO.WpfShowFileDialog
                        ' Además solo podría ser un puntocontrol
                        Dim vValorTag As String = CType(PuntoControlTextBox.Tag, String)
                        ' Comprobamos que, el objeto (tiene) valor
                        If Not String.IsNullOrWhiteSpace(vValorTag) Then
                            ' A Tag text that FileInfo rejects also throws and is swallowed, so
                            ' nothing visible happens.
                            miEvelt.FicheroSalidaValorPorDefecto = New FileInfo(vValorTag)
                        End If
                        ' Mostramos el diálogo
                        miEvelt.ShowOpenFileDialog()
                        ' Si nos retorna alguna cosa
                        If Not miEvelt.FicheroSalidaValorElegido Is Nothing Then
                            ' Carga Nombre Completo
                            CType(PuntoControlTextBox, Controls.Control).Tag = miEvelt.FicheroSalidaValorElegido.FullName
                            ' Tag and Text are both updated, so the next run starts from the file
                            ' just chosen. Cancelling leaves both untouched.
                            PuntoControlTextBox.Text = miEvelt.FicheroSalidaValorElegido.FullName
                        Else
                            ' No hay nombre de fichero
                            ' No hace falta decir nada
                        End If
                    End Using
                    ' FIN DE LO QUE SE PUEDE HACER
                Else
                    ' No es el objeto que piensas
                    ' No hace falta decir nada
                End If
            Catch oExcepcion As System.Exception
                ' No es el objeto que piensas
                ' No hace falta decir nada
            Finally
                If Not PuntoControlTextBox Is Nothing Then
                    PuntoControlTextBox = Nothing
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' True only when the parameter is a TextBox or a derived type, matching what CmdExecute acts
    ''' on.
    ''' </summary>
    Private Function CmdCanExecute(ByVal parameter As Object) As Boolean
        Dim vEstado As Boolean = False
        ' Comprobamos que lo que nos hayan pasado, tiene algo o es Nothing 
        If Not parameter Is Nothing Then
            Dim vTextBoxControl As System.Windows.Controls.TextBox = Nothing
            vTextBoxControl = TryCast(parameter, Controls.TextBox)
            If Not vTextBoxControl Is Nothing Then
                vEstado = True
            End If
        End If
        Return vEstado
    End Function

End Class

End Namespace
