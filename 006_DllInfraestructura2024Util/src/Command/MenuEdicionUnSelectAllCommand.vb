' Provides a command that clears the selection in a WPF TextBox, bound to Ctrl+Shift+E, the
' shifted form of the select-all gesture, with menu text "UnSelectAll". The constructor routes the
' base delegates to CmdExecute and CmdCanExecute, which take the command parameter and ignore
' anything that is not a TextBox. It is enabled only when the box has text and a non-empty
' selection. Executing collapses the selection and puts the caret at the start, without changing
' the text.
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Infraestructura2024.Util.Command

Namespace Command
''' <summary>
''' comando Para DESeleccionar todo el contenido 
''' </summary>
Public NotInheritable Class MenuEdicionUnSelectAllCommand
    Inherits DelegateCommand

    Public Sub New()
        MyBase.New()

        MyBase.campoExecuteAction = AddressOf Me.CmdExecute
        MyBase.campoCanExecuteAction = Function(ByVal param) Me.CmdCanExecute(param)

        Dim keyGestureDesSeleccionar As New KeyGesture(Key.E, ModifierKeys.Control Or ModifierKeys.Shift, "Ctrl+Shift+E")

        MyBase.ComandoNombre = GetType(MenuEdicionUnSelectAllCommand).Name
        MyBase.ComandoDescripcion = " De selecciona TODO el contenido del Cuadro de texto"
        MyBase.DispararEventosExecuterStartCompleted = False
        MyBase.KeyGesture = keyGestureDesSeleccionar
        MyBase.TextoParaInterfazUsuario = "UnSelectAll"

    End Sub

    Private Sub CmdExecute(ByVal parameter As Object)
        If parameter IsNot Nothing Then
            Dim txt As TextBox = Nothing
            Try
                txt = TryCast(parameter, TextBox)
                If txt IsNot Nothing Then
                    If txt IsNot Nothing Then
                        If txt.Text.Length > 0 Then
                            If txt.SelectionLength > 0 Then
                                ' Length is zeroed first, so the selection collapses, and then the
                                ' caret moves to position 0. For Text "hello" with start 2 and
                                ' length 2, the result is caret 0 with nothing selected.
                                txt.SelectionLength = 0
                                txt.SelectionStart = 0
                            End If
                        End If
                    End If
                End If
            Catch ec As Exception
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
                    ' Enablement uses the same conditions that CmdExecute checks, so whenever the
                    ' command is enabled, executing it changes the selection.
                    If txt.SelectionLength > 0 Then
                        resultado = True
                    End If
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
