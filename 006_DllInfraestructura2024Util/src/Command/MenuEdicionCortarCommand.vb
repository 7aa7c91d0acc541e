' Wires a cut command for a WPF TextBox. The constructor points the base class's execute and
' can-execute delegates at two private members, and sets the name, description, Ctrl+X gesture and
' menu text. Both members receive the command parameter and act only when it is a TextBox.
' CmdCanExecute enables the command whenever the box holds any text. CmdExecute also requires a
' non-empty selection before it calls TextBox.Cut, which moves the selected text to the clipboard.
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Infraestructura2024.Util.Command

Namespace Command
''' <summary>
''' Detecta El texto de [System.Windows.Controls.TextBox] y lo corta si lo encuentra.
''' El resultado depende del valor de las Opciones de Menú "Cortar" de un Formulario.
''' </summary>
Public NotInheritable Class MenuEdicionCortarCommand
    Inherits DelegateCommand

    Public Sub New()
        MyBase.New()

        MyBase.campoExecuteAction = AddressOf Me.CmdExecute
        ' A lambda wraps the parameterized read-only property because AddressOf can only target a
        ' method, not a property.
        MyBase.campoCanExecuteAction = Function(ByVal param) Me.CmdCanExecute(param)

        Dim keyGestureCortar As New KeyGesture(Key.X, ModifierKeys.Control, "Ctrl+X")

        MyBase.ComandoNombre = GetType(MenuEdicionCortarCommand).Name
        MyBase.ComandoDescripcion = "*Cortar el texto seleccionado de un System.Windows.Controls.TextBox y pegarlo en el portapapeles*"
        MyBase.DispararEventosExecuterStartCompleted = False
        MyBase.KeyGesture = keyGestureCortar
        MyBase.TextoParaInterfazUsuario = "Cortar"

    End Sub

    Private Sub CmdExecute(ByVal parameter As Object)
        If parameter IsNot Nothing Then
            Dim txt As TextBox = Nothing
            Try
                txt = TryCast(parameter, TextBox)
                If txt IsNot Nothing Then
                    If txt.Text.Length > 0 Then
                        ' CmdCanExecute checks only for text, so the command can be enabled with
                        ' nothing selected, and this test makes such a call do nothing. For
                        ' example, Text "abc" with SelectionLength 0 leaves the box unchanged.
                        If txt.SelectionLength > 0 Then
                            txt.Cut()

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
                    If txt.Text.Length > 0 Then
                        resultado = True
                    End If
                End If
            End If
            Return resultado
        End Get
    End Property


    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The flag is set before the base call, so a second Dispose returns at once.
        If Not Me._disposedValue Then
            Me._disposedValue = True
            If disposing Then
            End If
            MyBase.Dispose(True)
        End If
    End Sub

End Class

End Namespace
