' Provides a paste command for a WPF TextBox, bound to Ctrl+V with the menu text "Pegar". The
' constructor routes the base class's execute and can-execute delegates to two private members
' that take the command parameter. Unlike the cut and select commands, availability looks at
' neither the box's text nor the clipboard: any TextBox parameter enables it. CmdExecute calls
' TextBox.Paste, which inserts clipboard text at the caret or over the current selection.
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Infraestructura2024.Util.Command

Namespace Command
''' <summary>
''' Desde el portapapeles pega o Inserta un texto en la posición actual del cursor dentro del System.Windows.Controls.TextBox
''' El resultado depende del valor de las Opciones de Menú "Pegar" de un Formulario.
''' </summary>
Public NotInheritable Class MenuEdicionPegarCommand
    Inherits DelegateCommand

    Public Sub New()
        MyBase.New()

        MyBase.campoExecuteAction = AddressOf Me.CmdExecute
        MyBase.campoCanExecuteAction = Function(ByVal param) Me.CmdCanExecute(param)

        Dim keyGesturePegar As New KeyGesture(Key.V, ModifierKeys.Control, "Ctrl+V")

        MyBase.ComandoNombre = GetType(MenuEdicionPegarCommand).Name
        MyBase.ComandoDescripcion = "Pega (Inserta) un texto que esta en el portapapeles en la posición del cursor en el System.Windows.Controls.TextBox"
        MyBase.DispararEventosExecuterStartCompleted = False
        MyBase.KeyGesture = keyGesturePegar
        MyBase.TextoParaInterfazUsuario = "Pegar"

    End Sub

    Private Sub CmdExecute(ByVal parameter As Object)
        If parameter IsNot Nothing Then
            Dim txt As TextBox = Nothing
            Try
                txt = TryCast(parameter, TextBox)
                ' The null-conditional call skips Paste when the parameter is not a TextBox,
                ' because TryCast then returns Nothing instead of throwing.
                txt?.Paste()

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
                    ' An empty box is still eligible, since pasting is one way it gets its first
                    ' text.
                    resultado = True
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
