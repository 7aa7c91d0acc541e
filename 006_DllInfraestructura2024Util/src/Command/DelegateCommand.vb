Imports System.Windows.Controls
Imports System.Windows.Input

Namespace Command

    ''' <summary>
    ''' Clase que implementa la interfaz ICommand para las muchas opciones
    ''' que ofrece hacia el usuario.
    ''' 
    ''' La propia interfaz tiene opciones avanzadas que no me interesan en
    ''' muchos de los casos en que se use.
    ''' 
    ''' </summary>
    Public Class DelegateCommand : Implements ICommand, IDisposable

        Public Property ComandoNombre As String = String.Empty

        ''' <summary>
        ''' Cumple dos funciones:
        ''' ** Así sabemos que hace ("Comments")
        ''' ** La iremos disponiendo como un Tooltip en la botonera que 
        ''' los carga.
        ''' </summary>
        ''' <returns></returns>
        Public Property ComandoDescripcion As String = String.Empty

        ''' <summary>
        ''' Si tiene un valor, lo indica en el ToolTip
        ''' </summary>
        ''' <returns></returns>
        Public Property KeyGesture As System.Windows.Input.KeyGesture = Nothing

        ''' <summary>
        ''' When True, Execute raises ExecuteStart and ExecuterCompleted around the action and
        ''' swallows its exceptions. When False, no events are raised and exceptions reach the
        ''' caller.
        ''' </summary>
        Public Property DispararEventosExecuterStartCompleted As Boolean = False

        ''' <summary>
        ''' Si está en marcha o no. Siempre se debe cargar en
        ''' false para que sea "marcado" con VERDADERO desde los
        ''' comandos.
        ''' </summary>
        ''' <returns></returns>
        Public Property EstaEjecutandose As Boolean = False

        ''' <summary>
        ''' Establece un valor o no en el interfaz de usuario.
        ''' </summary>
        ''' <returns></returns>
        Public Property TextoParaInterfazUsuario As String = String.Empty

        ''' <summary>
        ''' Returns this same instance typed as ICommand, for bindings that expect the interface.
        ''' </summary>
        Public ReadOnly Property GetCommand As ICommand
            Get
                Return Me
            End Get
        End Property

#Region "Constructores"

        ''' <summary>
        ''' Leaves both delegates empty. A derived class must assign campoExecuteAction before
        ''' Execute runs. It must also assign campoCanExecuteAction before anything subscribes to
        ''' CanExecuteChanged.
        ''' </summary>
        Protected Sub New()
            campoExecuteAction = Nothing
            campoCanExecuteAction = Nothing
        End Sub

        ''' <summary>
        ''' Espera un deegado con el cuerpo del proceso que
        ''' va a ejecutar, ejecuta interno con todos los controles
        ''' habituales. 
        ''' </summary>
        Public Sub New(ByVal paramAction As Action(Of Object))
            ' With no predicate, CanExecute is always True and CanExecuteChanged subscriptions are
            ' not forwarded.
            Me.New(paramAction, Nothing)
        End Sub

        ''' <summary>
        ''' Espera un deegado con el cuerpo del proceso que
        ''' va a ejecutar, ejecuta interno con todos los controles
        ''' habituales. En este caso también espera otra función para
        ''' saber el valor de CANEXECUTE
        ''' </summary>
        Public Sub New(ByVal paramAction As Action(Of Object),
                       ByVal paramExecFunc As Predicate(Of Object))

            MyBase.New()

            ' The action is required; the predicate may be Nothing.
            ArgumentNullException.ThrowIfNull(paramAction, NameOf(paramAction))

            campoExecuteAction = paramAction
            campoCanExecuteAction = paramExecFunc
        End Sub

#End Region

#Region "Manejadores Eventos Propios de la Interfaz ICommand"

        'Cuando alguien quiere estar avisado de algo en este objeto, que va pasando
        Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
            AddHandler(value As EventHandler)
                ' The predicate is checked at subscription time, so a handler added while it is
                ' Nothing is dropped, not queued.
                If Not IsNothing(Me.campoCanExecuteAction) Then AddHandler CommandManager.RequerySuggested, value
            End AddHandler
            RemoveHandler(value As EventHandler)
                ' Uses the same condition as AddHandler, so a handler is only removed where it was
                ' forwarded.
                If Not IsNothing(Me.campoCanExecuteAction) Then RemoveHandler CommandManager.RequerySuggested, value
            End RemoveHandler
            RaiseEvent(sender As Object, e As EventArgs)

            End RaiseEvent
        End Event

#End Region

#Region "Comprobando que se ejecutar"
        ''' <summary>
        ''' Last value returned by CanExecute. It starts True, so a first result of True raises
        ''' nothing.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True
        ''' <summary>
        ''' Define un delegado con la función de 
        ''' que devuelve un VERDADERO o FALSO, cargado durante
        ''' la inicialización y sólo será una "función delegada".
        ''' </summary>
        Protected campoCanExecuteAction As System.Predicate(Of Object) = Nothing
        Public Function CanExecute(ByVal parameter As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute
            Dim miResultado As Boolean = False

            'https://www.wintellect.com/a-programmers-guide-to-delegate-variance-in-c/
            'https://learn.microsoft.com/dotnet/csharp/programming-guide/concepts/tuples
            'https://learn.microsoft.com/en-us/previous-versions/visualstudio/visual-studio-2017/mt765267(v=vs.150)?redirectedfrom=MSDN
            'https://docs.microsoft.com/en-us/dotnet/csharp/programming-guide/delegates/generic-delegates

            If Me.campoCanExecuteAction Is Nothing Then
                miResultado = True
            Else
                miResultado = Me.campoCanExecuteAction.Invoke(parameter)
            End If

            ' OnCanExecuteChanged is called only when the result differs from the previous one,
            ' not on every query.
            If Not Equals(Me.campoCanExecuteAnterior, miResultado) Then
                Me.campoCanExecuteAnterior = miResultado
                OnCanExecuteChanged()
            End If

            Return miResultado

        End Function

#End Region

#Region "Como se ejecuta"
        ''' <summary>
        ''' Delegado que indica que reciber y 
        ''' como tiene que ejecutar.
        ''' </summary>
        Protected campoExecuteAction As System.Action(Of Object) = Nothing

#Region "Provider v2"
        ''' <summary>
        ''' EstaEjecutandose is set here, not by the action, and marks the span of this call.
        ''' </summary>
        Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
            'Los tiempos alla fuera son otros, no es como aquí adentro
            'La IA ya facilita mucho de esto en código.

            ' Es algo sencillo. Si el método es llamado quiere decir 
            ' que se está ejecutando. 
            _EstaEjecutandose = True

            'Si no va a disparar los eventos propios, 
            'ejecuta directo y controla exception la función destino
            'y repercute a hacia fuera
            If Not Me.DispararEventosExecuterStartCompleted Then
                ' Exceptions thrown by the action propagate straight to the caller on this path.
                Try
                    Me.campoExecuteAction.Invoke(parameter)
                Finally
                    _EstaEjecutandose = False
                End Try
            Else

                Dim miExceptionCapturada As Exception = Nothing

                ' If an ExecuteStart handler throws, the action does not run, but
                ' ExecuterCompleted is still raised with that exception. Nothing is rethrown on
                ' this path.
                Try

                    'Arranca el proceso start
                    OnExecuteStart(parameter)

                    Me.campoExecuteAction.Invoke(parameter)

                Catch ex As Exception
                    ' Only one level is unwrapped: a wrapper is reported as its InnerException,
                    ' and anything deeper stays nested.
                    If ex.InnerException Is Nothing Then
                        miExceptionCapturada = ex
                    Else
                        miExceptionCapturada = ex.InnerException
                    End If

                Finally

                    'Termina el proceso de ejecución
                    OnExecuteCompleted(parameter, miExceptionCapturada)

                End Try
            End If


            ' Importante, el proceso siempre terminará al hacer la salida del método.
            _EstaEjecutandose = False
        End Sub

#End Region

#End Region

#Region "Eventos 'Propios' - Fuera de la Interfaz ICommand"

        ''' <summary>
        ''' Esta integrado el heredado "Canexecute" para los eventos
        ''' Ejecutar
        ''' </summary>
        Public Event ExecuteStart As EventHandler(Of DelegateCommandEjecutadoEventArgs)

        ''' <summary>
        ''' La clase disparará este evento en todo momento que se
        ''' salga del [Execute]. Con el ex = NULL indica que todo fué bien.
        ''' </summary>
        Public Event ExecuterCompleted As EventHandler(Of DelegateCommandEjecutadoEventArgs)

        ''' <summary>
        ''' Protected Friend makes this reachable from derived classes and from the same assembly.
        ''' </summary>
        Protected Friend Sub OnCanExecuteChanged()

            '*** Importante ***
            'No, no se esta ejecutando solo, hay que ayudarle con algo
            '*** Importante ***

            RaiseEvent CanExecuteChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' En esta clase solo se puede llamar por interno ó por
        ''' quien herede directamente de ella, y nadie más. DETALLE IMPORTANTE
        ''' </summary>
        Protected Friend Sub OnExecuteStart(parameter As Object)
            ' The start event always carries Nothing as its exception.
            RaiseEvent ExecuteStart(Me, New DelegateCommandEjecutadoEventArgs(parameter, Nothing))
        End Sub

        ''' <summary>
        ''' En esta clase solo se puede llamar por interno ó por
        ''' quien herede directamente de ella, y nadie más. DETALLE IMPORTANTE
        ''' </summary>
        Protected Friend Sub OnExecuteCompleted(parameter As Object, ex As System.Exception)
            ' ex is Nothing when the action finished without throwing.
            RaiseEvent ExecuterCompleted(Me, New DelegateCommandEjecutadoEventArgs(parameter, ex))
        End Sub


#End Region

#Region "IDisposable Support"
        'Sistema Dispose estándar
        'https://docs.microsoft.com/en-us/dotnet/visual-basic/developing-apps/programming/computer-resources/how-to-implement-a-visual-basic-dispose-method

        ''' <summary>
        ''' Nos indican que libero todo.
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes.

        ''' <summary>
        ''' Flag for the Dispose(Boolean) overrides of the derived commands.
        ''' </summary>
        Protected _disposedValue As Boolean

        ' IDisposable
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            ' Makes a second Dispose call do nothing.
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    Me.campoDisposedValue = True

                    'Su está cargadas, libera la función
                    If Not Me.campoExecuteAction Is Nothing Then Me.campoExecuteAction = Nothing
                    ' From here on the command must not be executed, since the action delegate is
                    ' gone.
                    If Not Me.campoCanExecuteAction Is Nothing Then Me.campoCanExecuteAction = Nothing
                    If Not Me.KeyGesture Is Nothing Then Me.KeyGesture = Nothing

                    Me.ComandoNombre = Nothing
                    Me.ComandoDescripcion = Nothing
                    ' Assigning Nothing to a Boolean in Visual Basic stores False.
                    Me.DispararEventosExecuterStartCompleted = Nothing
                    Me.EstaEjecutandose = Nothing
                    Me.TextoParaInterfazUsuario = Nothing


                Else
                End If

            End If
        End Sub

        ' Visual Basic agrega este código para implementar correctamente el modelo descartable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en el método Dispose(ByVal disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub


#End Region

    End Class

End Namespace
