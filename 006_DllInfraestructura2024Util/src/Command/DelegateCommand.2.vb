Imports System.ComponentModel
Imports System.Windows.Input

Namespace Command
''' <summary>
''' ICommand built from an Action and an optional Predicate. It can optionally raise start and
''' completed events around the action.
''' </summary>
Public Class DelegateCommand : Implements ICommand : Implements IDisposable

    ' Propiedades MÍNIMAS para la interfaz 
    Public Property ComandoNombre As String = String.Empty ' [mínimo] 
    Public Property ComandoDescripcion As String = String.Empty ' [opcional] 
    Public Property KeyGesture As KeyGesture = Nothing ' [opcional]    
    Public Property DispararEventosExecuterStartCompleted As Boolean = False ' [mínimo] 
    Public Property EstaEjecutandose As Boolean = False ' [opcional]

    Public Property TextoParaInterfazUsuario As String = String.Empty ' [opcional]

    ''' <summary>
    ''' Returns the instance itself, for bindings that expect the ICommand.
    ''' </summary>
    Public ReadOnly Property GetCommand As System.Windows.Input.ICommand
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' For subclasses that assign the delegates afterwards. This path skips the null check on the
    ''' action.
    ''' </summary>
    Protected Sub New()

        Me.campoExecuteAction = Nothing
        Me.campoCanExecuteAction = Nothing

    End Sub
    Public Sub New(ByVal paramAction As Action(Of Object))
        Me.New(paramAction, Nothing)
    End Sub

    ''' <summary>
    ''' paramAction is required. With paramExecFunc Nothing the command is always executable.
    ''' </summary>
    Public Sub New(ByVal paramAction As Action(Of Object), ByVal paramExecFunc As Predicate(Of Object))

        ' Código INMUTABLE
        If IsNothing(paramAction) Then
            Throw New ArgumentNullException("paramAction")
        End If

        Me.campoExecuteAction = paramAction
        Me.campoCanExecuteAction = paramExecFunc

    End Sub

#Region " == Miembros de ICommand =="
    ''' <summary>
    ''' Handlers are forwarded to CommandManager.RequerySuggested only while a predicate exists. A
    ''' predicate assigned after someone has subscribed misses that subscription.
    ''' </summary>
    Public Custom Event CanExecuteChanged As System.EventHandler Implements System.Windows.Input.ICommand.CanExecuteChanged
        AddHandler(ByVal value As System.EventHandler)

            If Not IsNothing(Me.campoCanExecuteAction) Then

                AddHandler CommandManager.RequerySuggested, value
            End If

        End AddHandler

        RemoveHandler(ByVal value As System.EventHandler)

            If Not IsNothing(Me.campoCanExecuteAction) Then

                RemoveHandler CommandManager.RequerySuggested, value
            End If

        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)

        End RaiseEvent

    End Event

    ''' <summary>
    ''' The result is cached in campoCanExecuteAnterior. It is compared against that cache before
    ''' the change notification is raised.
    ''' </summary>
    Public Overloads Function CanExecute(ByVal parameter As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute

        Dim _res As Boolean = False

        ' Ojo si es [Nothing] [Me.campoCanExecuteAction] puede ser válido !   
        If Me.campoCanExecuteAction Is Nothing Then
            _res = True
        Else
            ' La función recibe como argumento un [Predicate(Of Object)]
            ' Que tiene la firma [Function (obj As Object) As Boolean]
            _res = Me.campoCanExecuteAction.Invoke(parameter)
        End If
        If Not Object.Equals(Me.campoCanExecuteAnterior, _res) Then
            Me.campoCanExecuteAnterior = _res
            Me.OnCanExecuteChanged() ' <-- lanzo el evento [CanExecuteChanged]
        End If
        Return _res

    End Function

#Region " == Mega implementación =="
    Public Overloads Sub Execute(ByVal parameter As Object) Implements System.Windows.Input.ICommand.Execute

        ' INICIO
        Me.EstaEjecutandose = True

        If Me.DispararEventosExecuterStartCompleted = False Then

            ' BASTA con  ejecutar la acción 
            Me.campoExecuteAction.Invoke(parameter)

        Else

            ' DISPARO los eventos dentro de un TRY/CATCH
            Dim _ex As Exception = Nothing
            ' With events on, no exception leaves Execute. The completed event receives it,
            ' preferring one level of InnerException. If a start handler throws, the action is
            ' skipped but the completed event still fires.
            Try

                ' Notifico Before - INICIO
                Me.OnExecuteStart(parameter)

                ' Ejecuto la acción 
                Me.campoExecuteAction.Invoke(parameter)

            Catch ex As Exception
                If ex.InnerException Is Nothing Then
                    _ex = ex
                Else
                    _ex = ex.InnerException
                End If
                ' Sigue siendo una excepción ... la hemos capturado ... se la enseñamos al FINALLY's
            Finally

                ' Notifico After  - FIN
                Me.OnExecuteCompleted(parameter, _ex)

            End Try


        End If

        ' FIN
        Me.EstaEjecutandose = False

    End Sub
#End Region

    Public Event ExecuteStart As System.EventHandler(Of DelegateCommandEjecutadoEventArgs)
    Public Event ExecuterCompleted As System.EventHandler(Of DelegateCommandEjecutadoEventArgs)

    Protected Friend Sub OnCanExecuteChanged()

        RaiseEvent CanExecuteChanged(Me, EventArgs.Empty)

    End Sub

    Protected Friend Sub OnExecuteStart(ByVal parameter As Object)

        ' LANZO el evento      
        RaiseEvent ExecuteStart(Me, New DelegateCommandEjecutadoEventArgs(parameter, Nothing))

    End Sub
    Protected Friend Sub OnExecuteCompleted(ByVal parameter As Object, ByVal ex As Exception)

        ' LANZO el evento      
        RaiseEvent ExecuterCompleted(Me, New DelegateCommandEjecutadoEventArgs(parameter, ex))

    End Sub
#End Region

    ' Variables locales
    Protected campoExecuteAction As Action(Of Object) = Nothing
    Protected campoCanExecuteAction As Predicate(Of Object) = Nothing
    ''' <summary>
    ''' Starts True, so a first CanExecute that returns True raises nothing.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True ' lo preparo    

#Region " == IDisposable Support =="

    Private campoDisposedValue As Boolean
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' After this both delegates are Nothing, so CanExecute returns True.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal paramQuienMeLLama As Boolean)

        If Not Me.campoDisposedValue Then
            If paramQuienMeLLama Then
                ' Libero recursos gestionados (objetos gestionados a los que llama explícitamente)
                Me.campoDisposedValue = True
                If Not Me.campoExecuteAction Is Nothing Then
                    Me.campoExecuteAction = Nothing
                End If
                If Not Me.campoCanExecuteAction Is Nothing Then
                    Me.campoCanExecuteAction = Nothing
                End If
                If Not Me.KeyGesture Is Nothing Then
                    Me.KeyGesture = Nothing
                End If
                Me.ComandoNombre = Nothing
                Me.ComandoDescripcion = Nothing

                Me.DispararEventosExecuterStartCompleted = False
                Me.EstaEjecutandose = False

                Me.TextoParaInterfazUsuario = Nothing

            Else
            End If
        End If
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region


End Class ' DelegateCommand
End Namespace
