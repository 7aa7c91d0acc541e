Imports System.ComponentModel
Imports System.Windows.Input

Namespace Util.Command

''' <summary>
''' <para>
'''     Clase encargada de despachar eventos de comandos (System.Windows.Input.ICommand)
''' </para>
''' <para>
'''     Para cada comando se configura la funcionalidad CanExceute y Execute
''' </para>
'''</summary>
''' <remarks>
'''     Clase que servirá como base del código específico de cada comando
'''     La funcionalidad Construire/Execute se encarga el Desarrollador e implementa en una clase hija
'''</remarks>
''' <seealso cref="https://msdn.microsoft.com/en-us/library/ms752308(v=vs.110).aspx"/>
Public Class DelegateCommand
    Implements System.Windows.Input.ICommand, IDisposable


    ''' <summary>
    ''' <para>
    '''     Nombre único asociado a este comando
    ''' </para>
    ''' <para>
    '''     Este es un dato identificativo
    ''' </para>
    ''' </summary>
    ''' <remarks>
    ''' <para>
    '''     Ejemplo: ControlUcForm_TextBoxMeInfluye_TextBoxBorrarElContenidoCommand
    ''' </para>
    ''' <para>
    '''     <see cref="FileDateModificador2024.UcForm"/>
    ''' </para>
    ''' </remarks>
    Public Property ComandoNombre As String = String.Empty
    ''' <summary>
    ''' <para>
    '''     Texto descriptivo del comando
    ''' </para>
    ''' </summary>
    ''' <remarks>
    '''     Sirve para documentar la utilidad del comando
    ''' </remarks>
    Public Property ComandoDescripcion As String = String.Empty
    ''' <summary>
    ''' <para>
    '''     Combinación de teclas que activan el comando
    ''' </para>
    ''' </summary>
    ''' <remarks>
    ''' <para>
    '''     La aplicación capturará los eventos de teclado que tengan definidadas esta combinación          
    ''' </para>
    ''' <para>
    '''     <see cref="Gesto"/>
    ''' </para>
    ''' </remarks>
    Public Property KeyGesture As KeyGesture = Nothing


    ''' <summary>
    ''' Indica el estado activado o no del servicio de envío de eventos de comando 
    ''' </summary>
    Public Property DispararEventosExecuterStartCompleted As Boolean = False

    ''' <summary>
    ''' Indicador para conocer si se está ejecutando el comando
    ''' </summary>
    Public Property EstaEjecutandose As Boolean = False


    Public Property TextoParaInterfazUsuario As String = String.Empty


    ''' <summary>
    ''' Returns this same instance typed as ICommand, for binding.
    ''' </summary>
    Public ReadOnly Property GetCommand As System.Windows.Input.ICommand
        Get
            Return Me
        End Get
    End Property


    ''' <summary>
    ''' Leaves both delegates Nothing. A derived class must set _executeAction before Execute is
    ''' called.
    ''' </summary>
    Protected Sub New()

    End Sub

    ''' <summary>
    ''' <para>
    '''   Constructor para los comandos que no requieren evaluar el canExec
    ''' </para>
    ''' </summary>
    ''' <param name="execAction">La acción que se ejecutará</param>
    Public Sub New(execAction As System.Action(Of Object))
        ' With no predicate, CanExecute is always True and CanExecuteChanged subscriptions are
        ' ignored.
        _executeAction = execAction
    End Sub

    Public Sub New(execAction As System.Action(Of Object), canExecFunc As System.Predicate(Of Object))
        _executeAction = execAction
        _canExecuteAction = canExecFunc
    End Sub

    ''' <value>
    '''     Almacena el estado anterior del Método CanExecute
    ''' </value>
    Private campoCanExecuteAnterior As Boolean = True

    ''' <summary>
    '''     Evento de ICommand; se enlaza con CommandManager.RequerySuggested cuando hay función CanExecute
    ''' </summary>
    Public Custom Event CanExecuteChanged As System.EventHandler Implements System.Windows.Input.ICommand.CanExecuteChanged
        AddHandler(value As System.EventHandler)
            ' Handlers go to RequerySuggested only when a predicate exists, since WPF must
            ' re-query only then.
            If Not IsNothing(_canExecuteAction) Then AddHandler System.Windows.Input.CommandManager.RequerySuggested, value
        End AddHandler

        RemoveHandler(value As System.EventHandler)
            If Not IsNothing(_canExecuteAction) Then RemoveHandler System.Windows.Input.CommandManager.RequerySuggested, value
        End RemoveHandler

        RaiseEvent(sender As Object, e As System.EventArgs)
            '' Dejo el Evento sin contenido, no quiero delegar a nada
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Almacena la función que indica si puede ejecutarse el comando
    ''' </summary>
    ''' <remarks>
    '''     Debe informarse antes de llamar a Execute 
    '''</remarks>
    Protected _canExecuteAction As Predicate(Of Object) = Nothing


    ''' <summary>
    ''' Almacena el método que se debe lanzar con el evento Execute
    ''' </summary>
    ''' <remarks>
    '''     Debe estar informado antes de llamar a Execute
    ''' </remarks>
    Protected _executeAction As Action(Of Object) = Nothing

    ''' <summary>
    ''' Método que comprueba si el comando puede ejecutarse
    ''' </summary>
    ''' <returns>
    '''     TRUE si el comando puede ejecutarse
    '''     FALSE si el comando no esta disponible para ejecutarse
    ''' </returns>
    Public Function CanExecute(parameter As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute

        Dim resultadoFunc As Boolean = False

        ' A missing predicate means the command can always run.
        If _canExecuteAction Is Nothing Then
            resultadoFunc = True
        Else
            resultadoFunc = _canExecuteAction.Invoke(parameter)
        End If

        ' Remembers the last result. On a change, OnCanExecuteChanged runs, but its RaiseEvent
        ' block is empty. Subscribers therefore hear of changes only through RequerySuggested.
        If Not Object.Equals(campoCanExecuteAnterior, resultadoFunc) Then
            campoCanExecuteAnterior = resultadoFunc
            OnCanExecuteChanged()
        End If

        Return resultadoFunc
    End Function


    Public Event ExecuteStart As EventHandler(Of DelegateCommandEjecutadoEventArgs)
    Public Event ExecuterCompleted As EventHandler(Of DelegateCommandEjecutadoEventArgs)

    Public Sub Execute(parameter As Object) Implements System.Windows.Input.ICommand.Execute

        EstaEjecutandose = True

        If Not DispararEventosExecuterStartCompleted Then
            ' Without the start and completed events, exceptions from the action reach the caller
            ' directly.
            _executeAction.Invoke(parameter)
        Else
            ' 1 - Disparo el evento de inicio
            ' 2 - Ejecuto el comando
            ' 3 - Disparo el evento de fin
            Dim lvEx As Exception = Nothing

            ' If OnExecuteStart throws, the action does not run, but ExecuterCompleted still fires
            ' with that exception.
            Try
                OnExecuteStart(parameter)
                _executeAction.Invoke(parameter)
            Catch ex As Exception
                ' Only one level is unwrapped, preferring the inner exception. The exception is
                ' reported, never rethrown.
                If ex.InnerException Is Nothing Then
                    lvEx = ex
                Else
                    lvEx = ex.InnerException
                End If
            Finally
                ' Runs on success and on failure; a Nothing exception means the action completed.
                OnExecuteCompleted(parameter, lvEx)
            End Try
        End If

        EstaEjecutandose = False

    End Sub


    Protected Friend Sub OnCanExecuteChanged()
        RaiseEvent CanExecuteChanged(Me, System.EventArgs.Empty)
    End Sub

    Protected Friend Sub OnExecuteStart(parameter As Object)
        RaiseEvent ExecuteStart(Me, New DelegateCommandEjecutadoEventArgs(parameter, Nothing))
    End Sub

    Protected Friend Sub OnExecuteCompleted(parameter As Object, ex As Exception)
        RaiseEvent ExecuterCompleted(Me, New DelegateCommandEjecutadoEventArgs(parameter, ex))
    End Sub

#Region "IDisposable Support"
    Private campoDisposedValue As Boolean ' To detect redundant calls

    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(paramQuienMeLLama As Boolean)
        If Not campoDisposedValue Then
            ' Only the explicit path clears state. Dispose(False) leaves the object untouched and
            ' still disposable later.
            If paramQuienMeLLama Then
                campoDisposedValue = True

                ' Dropping the delegates releases the references they hold to their target object.
                If _executeAction IsNot Nothing Then _executeAction = Nothing
                If _canExecuteAction IsNot Nothing Then _canExecuteAction = Nothing
                If KeyGesture IsNot Nothing Then KeyGesture = Nothing

                ComandoNombre = Nothing
                ComandoDescripcion = Nothing
                DispararEventosExecuterStartCompleted = False
                EstaEjecutandose = False
                TextoParaInterfazUsuario = Nothing
            End If
        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
