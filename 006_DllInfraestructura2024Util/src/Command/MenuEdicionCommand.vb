Imports System.Reflection
Imports System.Windows.Controls ' Para TextBox
Imports System.Windows.Input

Namespace Command
    ''' <summary>
    ''' Undo for the TextBox passed as command parameter, bound to Ctrl+Z. Any other parameter,
    ''' including Nothing, leaves the command disabled and makes execution do nothing.
    ''' </summary>
    Public NotInheritable Class MenuEdicionDeshacerCommand : Inherits DelegateCommand
        Public Sub New()
            Me._executeAction = New Action(Of Object)(AddressOf CmdExecute)
            Me._canExecuteAction = Function(param As Object) CmdCanExecute(param)
            ' The declaring type of the running constructor is this class, so the name is always
            ' "MenuEdicionDeshacerCommand" and follows a rename of the class.
            Me.ComandoNombre = MethodBase.GetCurrentMethod.DeclaringType.Name
            Me.ComandoDescripcion = "[Undo] [DESHACER] la ultima operación realizada"
            Me.DispararEventosExecuterStartCompleted = False
            Me.KeyGesture = New KeyGesture(Key.Z, ModifierKeys.Control, "Ctrl+Z")
            Me.TextoParaInterfazUsuario = "Undo"

        End Sub

        ''' <summary>
        ''' Undo runs only when the box holds text and CanUndo is True; with empty text nothing is
        ''' undone, whatever CanUndo reports.
        ''' </summary>
        Private Shadows Sub CmdExecute(parameter As Object)
            If parameter Is Nothing Then
                Exit Sub
            End If
            Dim textBoxParam As TextBox = Nothing
            Try
                textBoxParam = TryCast(parameter, TextBox)
                If textBoxParam IsNot Nothing Then
                    If textBoxParam.Text.Length > 0 Then
                        If textBoxParam.CanUndo Then
                            textBoxParam.Undo()
                        End If
                    End If
                End If

            Catch ex As Exception
            Finally
                If textBoxParam IsNot Nothing Then
                    textBoxParam = Nothing
                End If

            End Try

        End Sub

        ''' <summary>
        ''' Mirrors TextBox.CanUndo, so the menu item follows the box's undo stack. Nothing or a
        ''' non-TextBox gives False.
        ''' </summary>
        Private Shadows ReadOnly Property CmdCanExecute(parameter As Object) As Boolean

            Get
                Dim resultado As Boolean = False
                If parameter Is Nothing Then Return resultado
                Dim textBoxParam = TryCast(parameter, TextBox)
                If textBoxParam IsNot Nothing Then resultado = textBoxParam.CanUndo
                Return resultado

            End Get
        End Property ' canExecute

#Region "IDisposable Support"
        Protected Overrides Sub Dispose(disposing As Boolean)
            ' The flag is set before the base call, so a second Dispose, or one reached again
            ' through the base, returns at once. The base always receives True.
            If Not _disposedValue Then
                _disposedValue = True
                If disposing Then
                    ' Codigo que libera los recursos gestionados.
                End If

                ' 1. Llama a Dispose para todos los componentes del objeto haciendo uso de campos @Suprimir y @Gestionados @ Ha de DISPARAR  Dispose()  para todas liberar componentes de los objetos .
                ' Llama a dispose para todos los componentes haciendo en el objeto haciendo uso de campos @Suprimir y @Gestionados @ Ha de DISPARAR  Dispose()  para todas liberar componentes .

                ' 2. Llama a la clase base de la que hereda
                ' Libera los recursos no gestionados si lo hay.
                MyBase.Dispose(True)
            End If
        End Sub

#End Region

    End Class
    ''' <summary>
    ''' Pastes clipboard text at the caret of the TextBox given as parameter, bound to Ctrl+V.
    ''' </summary>
    Public NotInheritable Class MenuEdicionPegarCommand : Inherits DelegateCommand
        Public Sub New()
            Me._executeAction = New Action(Of Object)(AddressOf CmdExecute)
            Me._canExecuteAction = Function(param As Object) CmdCanExecute(param)
            Me.ComandoNombre = MethodBase.GetCurrentMethod.DeclaringType.Name
            Me.ComandoDescripcion = "Pega (Inserta) un texto que esta en el portapapeles en la posición del cursor en el System.Windows.Controls.TextBox"
            Me.DispararEventosExecuterStartCompleted = False
            Me.KeyGesture = New KeyGesture(Key.V, ModifierKeys.Control, "Ctrl+V")
            Me.TextoParaInterfazUsuario = "Pegar"
        End Sub

        Private Shadows Sub CmdExecute(parameter As Object)
            If parameter Is Nothing Then
                Exit Sub
            End If
            Dim textBoxParam As TextBox = Nothing
            Try
                textBoxParam = TryCast(parameter, TextBox)
                ' Unlike undo and redo there is no text-length check, so pasting into an empty box
                ' works. Any exception from Paste is discarded in the Catch below.
                textBoxParam?.Paste()

            Catch ex As Exception
            Finally
                If textBoxParam IsNot Nothing Then
                    textBoxParam = Nothing
                End If

            End Try

        End Sub

        ''' <summary>
        ''' True for every TextBox. Neither the clipboard contents nor the box state are checked, so
        ''' the item stays enabled with an empty clipboard.
        ''' </summary>
        Private Shadows ReadOnly Property CmdCanExecute(parameter As Object) As Boolean

            Get
                Dim resultado As Boolean = False
                If parameter Is Nothing Then Return resultado
                Dim textBoxParam = TryCast(parameter, TextBox)
                If textBoxParam IsNot Nothing Then
                    resultado = True
                End If
                Return resultado

            End Get
        End Property ' canExecute

#Region "IDisposable Support"

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' Same single-run guard as the undo command; the base receives True.
            If Not _disposedValue Then
                _disposedValue = True
                If disposing Then
                    ' Codigo que libera los recursos gestionados.
                End If

                ' 1. Llama a Dispose para todos los componentes del objeto haciendo uso de campos @Suprimir y @Gestionados @ Ha de DISPARAR  Dispose()  para todas liberar componentes de los objetos .
                ' Llama a dispose para todos los componentes haciendo en el objeto haciendo uso de campos @Suprimir y @Gestionados @ Ha de DISPARAR  Dispose()  para todas liberar componentes .

                ' 2. Llama a la clase base de la que hereda
                ' Libera los recursos no gestionados si lo hay.
                MyBase.Dispose(True)
            End If

        End Sub
#End Region
    End Class
    ''' <summary>
    ''' Redo for the TextBox given as parameter, bound to Ctrl+Y. Non-TextBox parameters do nothing.
    ''' </summary>
    Public NotInheritable Class MenuEdicionRehacerCommand : Inherits DelegateCommand
        Public Sub New()
            Me._executeAction = New Action(Of Object)(AddressOf CmdExecute)
            Me._canExecuteAction = Function(param As Object) CmdCanExecute(param)
            Me.ComandoNombre = MethodBase.GetCurrentMethod.DeclaringType.Name
            Me.ComandoDescripcion = "[Redo] [REHACER] la ultima operación"
            Me.DispararEventosExecuterStartCompleted = False
            Me.KeyGesture = New KeyGesture(Key.Y, ModifierKeys.Control, "Ctrl+Y")
            Me.TextoParaInterfazUsuario = "Redo"

        End Sub

        Private Shadows Sub CmdExecute(parameter As Object)
            If parameter Is Nothing Then
                Exit Sub
            End If
            Dim textBoxParam As TextBox = Nothing
            Try
                textBoxParam = TryCast(parameter, TextBox)
                If textBoxParam IsNot Nothing Then
                    ' As with undo, an empty box skips the redo even when CanRedo is True.
                    If textBoxParam.Text.Length > 0 Then
                        If textBoxParam.CanRedo Then
                            textBoxParam.Redo()
                        End If
                    End If
                End If

            Catch ex As Exception
            Finally
                If textBoxParam IsNot Nothing Then
                    textBoxParam = Nothing
                End If

            End Try

        End Sub


        Private Shadows ReadOnly Property CmdCanExecute(parameter As Object) As Boolean

            Get
                Dim resultado As Boolean = False
                If parameter Is Nothing Then Return resultado
                Dim textBoxParam = TryCast(parameter, TextBox)
                ' Follows TextBox.CanRedo; False for Nothing or any non-TextBox.
                If textBoxParam IsNot Nothing Then resultado = textBoxParam.CanRedo
                Return resultado

            End Get
        End Property ' canExecute

#Region "IDisposable Support"

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' Same single-run guard as the undo command; the base receives True.
            If Not _disposedValue Then
                _disposedValue = True
                If disposing Then
                    ' Codigo que libera los recursos gestionados.
                End If

                ' 1. Llama a Dispose para todos los componentes del objeto haciendo uso de campos @Suprimir y @Gestionados @ Ha de DISPARAR  Dispose()  para todas liberar componentes de los objetos .
                ' Llama a dispose para todos los componentes haciendo en el objeto haciendo uso de campos @Suprimir y @Gestionados @ Ha de DISPARAR  Dispose()  para todas liberar componentes .

                ' 2. Llama a la clase base de la que hereda
                ' Libera los recursos no gestionados si lo hay.
                MyBase.Dispose(True)
            End If

        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Selects all text of the TextBox parameter. The shortcut is Ctrl+E.
    ''' </summary>
    Public NotInheritable Class MenuEdicionSelectAllCommand
        Inherits DelegateCommand

        Public Sub New()
            Me._executeAction = New Action(Of Object)(AddressOf CmdExecute)
            Me._canExecuteAction = Function(param As Object) As Boolean
                                       Return CmdCanExecute(param)
                                   End Function
            Me.ComandoNombre = MethodBase.GetCurrentMethod.DeclaringType.Name
            Me.ComandoDescripcion = " Selecciona TODO el contenido del Cuadro de texto"
            Me.KeyGesture = New KeyGesture(Key.E, ModifierKeys.Control, "Ctrl+E")
            Me.DispararEventosExecuterStartCompleted = False
            Me.TextoParaInterfazUsuario = "SelectAll"
        End Sub


        Private Sub CmdExecute(parameter As Object)
            If parameter Is Nothing Then
                Exit Sub
            End If
            Dim textBoxParam As TextBox = Nothing
            Try
                textBoxParam = TryCast(parameter, TextBox)
                If textBoxParam IsNot Nothing Then
                    If textBoxParam IsNot Nothing Then
                        ' Empty text is skipped, so focus is not moved to an empty box.
                        If textBoxParam.Text.Length > 0 Then
                            textBoxParam.SelectAll()
                            textBoxParam.Focus()
                        End If
                    End If
                End If

            Catch ex As Exception
            Finally
                If textBoxParam IsNot Nothing Then
                    textBoxParam = Nothing
                End If

            End Try

        End Sub

        ''' <summary>
        ''' Same condition as execution: a TextBox with at least one character. An empty box
        ''' disables the item.
        ''' </summary>
        Private Function CmdCanExecute(parameter As Object) As Boolean
            Dim resultado As Boolean = False
            If parameter Is Nothing Then Return resultado
            Dim textBoxParam = TryCast(parameter, TextBox)
            If textBoxParam IsNot Nothing Then
                If textBoxParam.Text.Length > 0 Then
                    resultado = True
                End If
            End If
            Return resultado
        End Function ' canExecute

#Region "IDisposable Support"

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' Same single-run guard as the undo command; the base receives True.
            If Not _disposedValue Then
                _disposedValue = True
                If disposing Then
                    ' Codigo que libera los recursos gestionados.
                End If

                ' 1. Llama a Dispose para todos los componentes del objeto haciendo uso de campos @Suprimir y @Gestionados @ Ha de DISPARAR  Dispose()  para todas liberar componentes de los objetos .
                ' Llama a dispose para todos los componentes haciendo en el objeto haciendo uso de campos @Suprimir y @Gestionados @ Ha de DISPARAR  Dispose()  para todas liberar componentes .

                ' 2. Llama a la clase base de la que hereda
                ' Libera los recursos no gestionados si lo hay.
                MyBase.Dispose(True)
            End If
        End Sub

#End Region

    End Class ' Class SelectAllCommand
    ''' <summary>
    ''' Collapses the selection of the TextBox parameter without changing its text.
    ''' </summary>
    Public NotInheritable Class MenuEdicionUnSelectAllCommand : Inherits DelegateCommand
        Public Sub New()
            Me._executeAction = New Action(Of Object)(AddressOf CmdExecute)
            Me._canExecuteAction = Function(param As Object) As Boolean
                                       Return CmdCanExecute(param)
                                   End Function
            Me.ComandoNombre = MethodBase.GetCurrentMethod.DeclaringType.Name
            Me.ComandoDescripcion = " De selecciona TODO el contenido del Cuadro de texto"
            Me.KeyGesture = New KeyGesture(Key.None, ModifierKeys.None, "Ctrl+Shift+E")
            Me.DispararEventosExecuterStartCompleted = False
            Me.TextoParaInterfazUsuario = "UnSelectAll"
        End Sub

        Private Sub CmdExecute(parameter As Object)
            If parameter Is Nothing Then
                Exit Sub
            End If
            Dim textBoxParam As TextBox = Nothing
            Try
                textBoxParam = TryCast(parameter, TextBox)
                If textBoxParam IsNot Nothing Then
                    If textBoxParam IsNot Nothing Then
                        If textBoxParam.Text.Length > 0 Then
                            If textBoxParam.SelectionLength > 0 Then
                                ' Length goes to zero first, then the caret moves to the start.
                                ' Example: in "hello" with "ell" selected (start 1, length 3) the
                                ' caret ends at 0, not at 1.
                                textBoxParam.SelectionLength = 0
                                textBoxParam.SelectionStart = 0

                            End If
                        End If
                    End If
                End If


            Catch ex As Exception
            Finally
                If textBoxParam IsNot Nothing Then
                    textBoxParam = Nothing
                End If

            End Try

        End Sub

        ''' <summary>
        ''' Enabled only while the box has text and a non-empty selection, the same checks
        ''' CmdExecute makes before acting.
        ''' </summary>
        Private Function CmdCanExecute(parameter As Object) As Boolean
            Dim resultado As Boolean = False
            If parameter Is Nothing Then Return resultado
            Dim textBoxHandler As TextBox = TryCast(parameter, TextBox)
            If textBoxHandler IsNot Nothing Then
                If textBoxHandler.Text.Length > 0 Then
                    If textBoxHandler.SelectionLength > 0 Then
                        resultado = True
                    End If
                End If
            End If
            ' =============== Codigo que valida si parameter puede ejecutarse ==========================
            Return resultado
        End Function ' canExecute
#Region "IDisposable Support"

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' Same single-run guard as the undo command; the base receives True.
            If Not _disposedValue Then
                _disposedValue = True
                If disposing Then
                    ' Codigo que libera los recursos gestionados.
                End If

                ' 1. Llama a Dispose para todos los componentes del objeto haciendo uso de campos @Suprimir y @Gestionados @ Ha de DISPARAR  Dispose()  para todas liberar componentes de los objetos .
                ' Llama a dispose para todos los componentes haciendo en el objeto haciendo uso de campos @Suprimir y @Gestionados @ Ha de DISPARAR  Dispose()  para todas liberar componentes .

                ' 2. Llama a la clase base de la que hereda
                ' Libera los recursos no gestionados si lo hay.
                MyBase.Dispose(True)
            End If
        End Sub
#End Region

    End Class ' Class MenuEdicionUnSelectAllCommand

End Namespace
