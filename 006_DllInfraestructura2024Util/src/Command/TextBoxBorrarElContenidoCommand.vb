' Provides a command that empties a WPF TextBox, bound to Ctrl+D. The constructor routes the base
' delegates to CmdExecute and CmdCanExecute, which take the command parameter and act only when it
' is a TextBox. The command is enabled only while the box holds text, and executing it calls
' TextBox.Clear. Unlike the menu commands, the class is not NotInheritable and sets no
' TextoParaInterfazUsuario.
Imports System.Windows.Controls
Imports System.Windows.Input

Namespace Command
''' <summary>
''' Comando que permite borrar el contenido de un TextBox
''' </summary>
Public Class TextBoxBorrarElContenidoCommand
    Inherits DelegateCommand

    Public Sub New()
        MyBase.New()

        MyBase.campoExecuteAction = AddressOf Me.CmdExecute
        MyBase.campoCanExecuteAction = Function(ByVal param) Me.CmdCanExecute(param)


        ' The third argument is the gesture's display string, which here carries a label as well
        ' as the key combination.
        Dim keyGestureBorrarContenido As New KeyGesture(Key.D, ModifierKeys.Control, "Borrar [Ctrl+D]")

        MyBase.KeyGesture = keyGestureBorrarContenido
        MyBase.ComandoNombre = GetType(TextBoxBorrarElContenidoCommand).Name
        MyBase.ComandoDescripcion = "Borra el contenido de texto de un control System.Windows.Controls.TextBox pasado por parámetro"
        MyBase.DispararEventosExecuterStartCompleted = False
    End Sub

    Private Sub CmdExecute(ByVal parameter As Object)
        If parameter IsNot Nothing Then
            Dim txt As TextBox = Nothing
            Try
                txt = TryCast(parameter, TextBox)

                If txt IsNot Nothing Then
                    ' An empty box is skipped, so Clear is called only when there is text to
                    ' remove.
                    If txt.Text.Length > 0 Then
                        txt.Clear()
                    End If
                End If

            Catch ex As Exception
            Finally
                If txt IsNot Nothing Then
                    txt = Nothing
                End If
            End Try
        End If
    End Sub

    Private Function CmdCanExecute(ByVal parameter As Object) As Boolean
        Dim resultado As Boolean = False
        If parameter IsNot Nothing Then
            Dim txt As TextBox = TryCast(parameter, TextBox)
            If txt IsNot Nothing Then
                If txt.Text.Length > 0 Then
                    resultado = True
                End If
            End If
        End If
        Return resultado
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me._disposedValue Then
            ' The flag is set before the base call, so a second Dispose returns at once.
            Me._disposedValue = True
            If disposing Then
            End If
            MyBase.Dispose(True)
        End If
    End Sub

End Class

End Namespace
