' Provides a redo command for a WPF TextBox, bound to Ctrl+Y with the menu text "Redo". The
' constructor hands the base class delegates to CmdExecute and CmdCanExecute, which take the
' command parameter and ignore anything that is not a TextBox. Availability follows
' TextBox.CanRedo alone, so text length plays no part in enabling it. CmdExecute checks CanRedo
' again before calling Redo, so an outdated enabled state reapplies nothing.
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Infraestructura2024.Util.Command

Namespace Command
''' <summary>
''' Comando de la Opción de Menú "Rehacer" de un Formulario.
''' </summary>
Public NotInheritable Class MenuEdicionRehacerCommand
    Inherits DelegateCommand

    Public Sub New()
        MyBase.New()

        MyBase.campoExecuteAction = AddressOf Me.CmdExecute
        MyBase.campoCanExecuteAction = Function(ByVal param) Me.CmdCanExecute(param)

        Dim keyGestureRehacer As New KeyGesture(Key.Y, ModifierKeys.Control, "Ctrl+Y")
        MyBase.ComandoNombre = GetType(MenuEdicionRehacerCommand).Name
        MyBase.ComandoDescripcion = "[Redo] [REHACER] la ultima operación"
        MyBase.DispararEventosExecuterStartCompleted = False
        MyBase.KeyGesture = keyGestureRehacer
        MyBase.TextoParaInterfazUsuario = "Redo"

    End Sub

    Private Sub CmdExecute(ByVal parameter As Object)
        If parameter IsNot Nothing Then
            Dim txt As TextBox = Nothing
            Try
                txt = TryCast(parameter, TextBox)

                If txt IsNot Nothing Then
                    ' With empty text the redo still runs when CanRedo is True.
                    If txt.Text.Length > 0 OrElse txt.CanRedo Then
                        ' The outer test passes whenever CanRedo is True, whatever the text, so
                        ' this inner check decides. With text but no redo history, Redo is not
                        ' called.
                        If txt.CanRedo Then
                            txt.Redo()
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

    Private ReadOnly Property CmdCanExecute(ByVal parameter As Object) As Boolean
        Get
            Dim resultado As Boolean = False
            If parameter IsNot Nothing Then
                Dim txt As TextBox = TryCast(parameter, TextBox)
                If txt IsNot Nothing Then
                    ' CanRedo becomes True after an Undo and is lost once a new edit is made. So
                    ' typing after an undo makes this return False.
                    resultado = txt.CanRedo
                End If
            End If
            Return resultado
        End Get
    End Property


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
