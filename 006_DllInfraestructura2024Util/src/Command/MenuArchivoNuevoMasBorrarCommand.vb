#Region "Framework"
Imports System.Windows.Input
#End Region


Namespace Command
''' <summary>
''' Instanciar el comando para el menu File
''' </summary>
''' <remarks>
''' Comando que [BorrarTodo] el contenido del [TextBox] que se recibe por Parámetro
''' </remarks>
Public Class MenuArchivoNuevoMasBorrarCommand
    Inherits DelegateCommand

    ''' <summary>
    ''' Delete, with no modifiers, is the shortcut. Unlike the other commands here, this one sets
    ''' DispararEventosExecuterStartCompleted to True.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        campoExecuteAction = AddressOf CmdExecute
        campoCanExecuteAction = AddressOf CmdCanExecute
        ComandoNombre = System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name
        ComandoDescripcion = "Borra el contenido de texto de un control System.Windows.Controls.TextBox pasado por parámetro"
        DispararEventosExecuterStartCompleted = True
        KeyGesture = New KeyGesture(Key.Delete, ModifierKeys.None, "Supr")
        TextoParaInterfazUsuario = "Borrar"
    End Sub

    ''' <summary>
    ''' Instanciar el comando para el menu File
    ''' </summary>
    ''' <param name="parameter">System.Windows.Controls.TextBox</param>
    ''' <remarks>
    ''' Comando que [BorrarTodo] el contenido del [TextBox] que se recibe por Parámetro
    ''' </remarks>
    Friend Sub CmdExecute(parameter As Object)
        If Not IsNothing(parameter) Then
            Dim pantallaText As System.Windows.Controls.TextBox = Nothing
            Try
                pantallaText = TryCast(parameter, System.Windows.Controls.TextBox)
                If Not IsNothing(pantallaText) Then
                    ' With a selection, only that range is removed. For example, "abcdef" with
                    ' "cd" selected becomes "abef". With no selection, the whole text is cleared.
                    If pantallaText.Text.Length > 0 Then
                        If pantallaText.SelectionLength > 0 Then
                            pantallaText.SelectedText = String.Empty
                        Else
                            pantallaText.Clear()
                        End If
                    End If
                End If
            Catch ex As Exception
                '----------------------------------------------
                'ALGUN IDIOTA DIJO
                ' NO VAYAS AL INFIERNO, NO OLVIDES DEJAR VACIO EL CATCH 
                'QUE EL DIOS DEL AMOR TE PERDONARÁ TODOS TUS PECADOS
                '----------------------------------------------
            Finally
                '"Destruir" el TextBox
                If Not IsNothing(pantallaText) Then
                    pantallaText = Nothing
                End If
            End Try
        End If
    End Sub
    ''' <summary>
    ''' The command is disabled on an empty box, so Delete does nothing there.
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
    Private _disposedValue As Boolean
    ''' <summary>
    ''' Shadows hides the base method instead of overriding it. This version runs only when
    ''' Dispose(Boolean) is called through a reference typed as this class.
    ''' </summary>
    Protected Shadows Sub Dispose(disposing As Boolean)
        If Not _disposedValue Then
            _disposedValue = True
            If disposing Then
                '"Destruir" los objetos manejados aquí
            End If
            ' The base always gets True, whatever value disposing has.
            MyBase.Dispose(True)
        End If
    End Sub
End Class

End Namespace
