' Implements ICommand with two caller-supplied delegates: a required one runs the action and an
' optional one decides availability. The class is marked obsolete in favour of DelegateCommand. It
' never raises CanExecuteChanged itself. Instead, subscribers are forwarded to
' CommandManager.RequerySuggested, so WPF re-queries CanExecute on its own input and focus events.
Imports Dll_Infraestructura2024.Util
Imports System.Windows.Input

Namespace Global.Dll_Infraestructura2024
''' <summary>
''' Implementación original.
''' </summary>
''' <remarks>
''' Use [DelegateCommand] cambié RelayCommand por ...
''' </remarks>
<Obsolete("Use [DelegateCommand]")>
Public Class RelayCommand
    Implements ICommand


#Region "RelayCommand para que no use un Formulario"

    Public Sub New(ByVal execute As Action(Of Object))
        Me.New(execute, Nothing)
    End Sub

    Public Sub New(ByVal execute As Action(Of Object), ByVal canExecute As Predicate(Of Object))
        ' Only the execute delegate is required. A missing canExecute is accepted and treated as
        ' always available.
        If execute Is Nothing Then
            Throw New ArgumentNullException("execute")
        End If

        Me._execute = execute
        Me._canExecute = canExecute
    End Sub

#End Region


    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
        ' A Nothing predicate makes every parameter executable; otherwise the predicate's answer
        ' is returned as is.
        Return Me._canExecute Is Nothing OrElse Me._canExecute(parameter)
    End Function

    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(ByVal value As EventHandler)
            ' CommandManager holds RequerySuggested handlers weakly, so the subscriber must keep
            ' its own reference for the handler to stay alive.
            AddHandler CommandManager.RequerySuggested, value
        End AddHandler

        RemoveHandler(ByVal value As EventHandler)
            RemoveHandler CommandManager.RequerySuggested, value
        End RemoveHandler

        RaiseEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)

        End RaiseEvent
    End Event

    Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
        Me._execute(parameter)
    End Sub

    Private ReadOnly _canExecute As Predicate(Of Object)
    Private ReadOnly _execute As Action(Of Object)

End Class
End Namespace
