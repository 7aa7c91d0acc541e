Option Explicit On
Option Strict On
Option Infer Off

Imports System.Windows.Input

Namespace Command

''' <summary>
''' Command that runs an execute action and an optional can-execute predicate. It remembers the last
''' can-execute result so that it signals only on a change, and it can optionally raise start and
''' completed events around each run.
''' </summary>
Public Class DelegateCommand
    Implements ICommand
    Implements IDisposable

#Region " IDISPOSABLE "
    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property
#Region " IDisposable Support "
    Private campoDisposedValue As Boolean = False        ' Para detectar llamadas redundantes.

    ' Este Sub Dispose lo llama el programador
    ' su misión principal es desencadenar el proceso
    ' de liberación de recursos con Dispose(True)
    ' y eliminar el objeto del proceso de Finalize,
    ' para evitar que se llame cuando el recolector de basura actue.
    Protected Overridable Overloads Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' Llamada a recursos libres y compartidos
        If Me.IsDisposed = False Then
            ' Only the managed path clears state. The disposed flag is set first, so a second call
            ' does nothing.
            If paramQuienMeLLama = True Then
                campoDisposedValue = True
                If Not _executeAction Is Nothing Then
                    _executeAction = Nothing
                End If
                If Not _canExecuteAction Is Nothing Then
                    _canExecuteAction = Nothing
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
                ' Nada
            End If
        End If
    End Sub

    ' Este Sub Dispose lo llama el programador
    ' su misión principal es desencadenar el proceso
    ' de liberación de recursos con Dispose(True)
    ' y eliminar el objeto del proceso de Finalize,
    ' para evitar que se llame cuando el recolector de basura actue.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Llama a Dispose(disposing As Boolean)
        ' para que libere los recursos gestionados y no gestionados
        Dispose(True)
        ' Evita que Garbage Collector llame otra vez al destructor Finalize
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

    Public Property ComandoNombre() As String

    Public Property ComandoDescripcion() As String

    Public Property KeyGesture() As KeyGesture

    Public Property DispararEventosExecuterStartCompleted() As Boolean

    Public Property EstaEjecutandose() As Boolean

    Public Property TextoParaInterfazUsuario() As String

    Protected _canExecuteAction As Predicate(Of Object) = Nothing
    ''' <summary>
    ''' Execute calls this delegate without a null check. A derived class that uses the protected
    ''' constructor must assign it before the first run.
    ''' </summary>
    Protected _executeAction As Action(Of Object) = Nothing

    ''' <summary>
    ''' Holds the last value returned by CanExecute. It is compared on each call so that
    ''' OnCanExecuteChanged runs only on a transition.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean

    ''' <summary>
    ''' For derived classes that assign _executeAction and _canExecuteAction themselves after
    ''' construction.
    ''' </summary>
    Protected Sub New()
        Me.ComandoNombre = String.Empty
        Me.ComandoDescripcion = String.Empty
        Me.KeyGesture = Nothing
        Me.DispararEventosExecuterStartCompleted = False
        Me.EstaEjecutandose = False
        Me.TextoParaInterfazUsuario = String.Empty
        ' Starting at True means a first CanExecute that returns True raises nothing, and a first
        ' False raises OnCanExecuteChanged.
        campoCanExecuteAnterior = True
    End Sub

    Public Sub New(ByVal execAction As Action(Of Object))
        Me.ComandoNombre = String.Empty
        Me.ComandoDescripcion = String.Empty
        Me.KeyGesture = Nothing
        Me.DispararEventosExecuterStartCompleted = False
        Me.EstaEjecutandose = False
        Me.TextoParaInterfazUsuario = String.Empty
        campoCanExecuteAnterior = True

        _executeAction = execAction
    End Sub

    Public Sub New(ByVal execAction As Action(Of Object), ByVal canExecFunc As Predicate(Of Object))
        Me.ComandoNombre = String.Empty
        Me.ComandoDescripcion = String.Empty
        Me.KeyGesture = Nothing
        Me.DispararEventosExecuterStartCompleted = False
        Me.EstaEjecutandose = False
        Me.TextoParaInterfazUsuario = String.Empty
        campoCanExecuteAnterior = True

        _executeAction = execAction
        _canExecuteAction = canExecFunc
    End Sub

    ''' <summary>
    ''' Devuelve Me para que sea considerado un parámetro de tipo ICommand
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GetCommand() As ICommand
        Get
            ' The same instance, typed as ICommand.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Subscriptions go to CommandManager.RequerySuggested, not to a list kept by this command.
    ''' They are accepted only when a predicate was set at the time of subscribing, because without
    ''' one CanExecute is always True.
    ''' </summary>
    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(ByVal value As EventHandler)
            If Not IsNothing(_canExecuteAction) Then
                AddHandler CommandManager.RequerySuggested, value
            End If
        End AddHandler

        RemoveHandler(ByVal value As EventHandler)
            If Not IsNothing(_canExecuteAction) Then
                RemoveHandler CommandManager.RequerySuggested, value
            End If
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)

        End RaiseEvent
    End Event

    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
        Dim estadoCanExecute As Boolean = False

        ' Comprobamos que, sea lo que sea que nos llega, es un mensaje
        If IsNothing(_canExecuteAction) Then
            ' .No hay ningún mensaje de comprobación
            estadoCanExecute = True
        Else
            ' .Comprobamos si pasa la comprobación
            estadoCanExecute = _canExecuteAction.Invoke(parameter)
        End If

        ' ------------------------------------------------------------------------------
        '  (1) Si _canexecuteAction = Nothing .:. Devuelve TRUE (puede ejecutarse)
        '  (2) Si _canexecuteAction <> Nothing .:. Arroja el resultado del canExecute 
        ' ------------------------------------------------------------------------------

        ' --------------------------
        ' Esta parte de código tiene que ejecutarse solo si hay cambio de estado
        ' en el CanExecute
        ' El resto de tiempo no hace falta que funcione  
        ' He implementado una variable para el control
        ' de estado, de manera que, en cada llamada al CanExecute
        ' se comprueba si hay cambios en el estado para solo invocar
        ' a los métodos OnCanExecuteChanged y trasmitir ldecirlo asl resto del equipo
        ' de lenguaje
        ' La variable (campoCanExecuteAnterior) para controlar el estado inicial se debe poner
        ' a TRUeE en el constructor
        ' --------------------------
        If Not Object.Equals(campoCanExecuteAnterior, estadoCanExecute) Then
            ' . Comprobamos que los estados sean diferentes (como en un FlipFlip)
            ' Implementamos
            campoCanExecuteAnterior = estadoCanExecute
            ' Invocamos para que todo el equipo se entere
            OnCanExecuteChanged()
        End If

        Return estadoCanExecute

    End Function

    Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute

        Me.EstaEjecutandose = True

        ' With events off, an exception from the action reaches the caller. With events on, it is
        ' caught and handed to ExecuterCompleted instead of being rethrown.
        If Not Me.DispararEventosExecuterStartCompleted Then
            ' .No se han activado los eventos
            _executeAction.Invoke(parameter)
        Else
            ' .Se han activado los eventos
            Dim objetoException As Exception = Nothing
            Try
                ' Runs inside the Try, so an exception thrown by a start handler also skips the
                ' action but still reaches the completed event.
                OnExecuteStart(parameter)
                _executeAction.Invoke(parameter)
            Catch ex As Exception
                ' Only one level is unwrapped. When an inner exception exists, the outer one is
                ' not passed on.
                If ex.InnerException Is Nothing Then
                    objetoException = ex
                Else
                    objetoException = ex.InnerException
                End If
            Finally
                ' .Pase lo que pase, al acabar, tenemos que disparar el evento
                ' ya que si no, la parte de presentación se quedará esperando
                OnExecuteCompleted(parameter, objetoException)
            End Try
        End If

        Me.EstaEjecutandose = False

    End Sub

#Region " STARTEXECUTE - ENDEXECUTE "
    Public Event ExecuteStart As EventHandler(Of DelegateCommandEjecutadoEventArgs)

    Public Event ExecuterCompleted As EventHandler(Of DelegateCommandEjecutadoEventArgs)
#End Region

#Region " ONCANEXECUTECHANGED - ONEXECUTESTART - ONEXECUTECOMPLETED "
    Protected Friend Sub OnCanExecuteChanged()
        RaiseEvent CanExecuteChanged(Me, EventArgs.Empty)
    End Sub
    Protected Friend Sub OnExecuteStart(ByVal parameter As Object)
        RaiseEvent ExecuteStart(Me, New DelegateCommandEjecutadoEventArgs(parameter, Nothing))
    End Sub
    Protected Friend Sub OnExecuteCompleted(ByVal parameter As Object, ByVal ex As Exception)
        RaiseEvent ExecuterCompleted(Me, New DelegateCommandEjecutadoEventArgs(parameter, ex))
    End Sub
#End Region
End Class

End Namespace
