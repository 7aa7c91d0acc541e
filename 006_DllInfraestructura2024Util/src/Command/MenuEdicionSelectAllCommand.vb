' Provides a select-all command for a WPF TextBox, bound to Ctrl+E with the menu text "SelectAll".
' The constructor routes the base delegates to two private members that take the command
' parameter. The command is enabled only for a TextBox holding at least one character. Executing
' it selects the whole text and then moves keyboard focus to the box.
Imports System.Windows.Controls
Imports System.Windows.Input

Namespace Command
''' <summary>
''' Comando que permite que se seleccione TODO el contenido del TextBox
''' </summary>
Public NotInheritable Class MenuEdicionSelectAllCommand
    Inherits DelegateCommand

    Public Sub New()
        MyBase.New()

        MyBase.campoExecuteAction = AddressOf Me.CmdExecute
        MyBase.campoCanExecuteAction = Function(ByVal param) Me.CmdCanExecute(param)

        Dim keyGestureSeleccionar As New KeyGesture(Key.E, ModifierKeys.Control, "Ctrl+E")

        MyBase.ComandoNombre = GetType(MenuEdicionSelectAllCommand).Name
        MyBase.ComandoDescripcion = " Selecciona TODO el contenido del Cuadro de texto"
        MyBase.DispararEventosExecuterStartCompleted = False
        MyBase.KeyGesture = keyGestureSeleccionar
        MyBase.TextoParaInterfazUsuario = "SelectAll"

    End Sub

    Private Sub CmdExecute(ByVal parameter As Object)
        If parameter IsNot Nothing Then
            Dim txt As TextBox = Nothing
            Try
                txt = TryCast(parameter, TextBox)
                If txt IsNot Nothing Then
                    If txt IsNot Nothing Then
                        ' An empty box is skipped, matching CmdCanExecute, so neither the
                        ' selection nor the focus changes for it.
                        If txt.Text.Length > 0 Then
                            txt.SelectAll()
                            ' Focus follows the selection so the highlight shows, since a WPF
                            ' TextBox by default hides its selection while unfocused.
                            txt.Focus()
                        End If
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

    ''' <summary>
    ''' Uses the same length test as CmdExecute: Text "" gives False and Text "a" gives True.
    ''' </summary>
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
