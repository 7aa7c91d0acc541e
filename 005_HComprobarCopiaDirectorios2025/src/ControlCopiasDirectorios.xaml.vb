' Lets the user enter an original directory and its copy, validates both entries, and runs a
' comparison of the two trees on a background task. Each directory change re-runs validation. Its
' result is shown in ControlInformacionProceso and, through IsValid, gates the Ejecutar command.
' Three Boolean flags, switched together by AuxActivarElButonCancelar, drive the CanExecute
' handlers so that Ejecutar, Cancelar, Terminar and New follow an idle or running state. A run
' reports progress back to the panel, can be stopped through a CancellationTokenSource rebuilt per
' run, and ends by colouring the panel and playing a sound chosen by final status. Button actions
' also raise bubbling routed events for containing elements.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports Dll_Infraestructura2024.LayerAccesoDatos
Imports Dll_Infraestructura2024.Util.Numeros
Imports Wpf_Dll_Libreria_2024


Public Class ControlCopiasDirectorios

#Region "EventosConPropiedadesDeClasePropietario"

#Region "Declaracion de eventos"


    ''' <summary>
    ''' Registered once per type with the Bubble strategy, so the event travels from this control up
    ''' through its ancestors and any parent element can handle it.
    ''' </summary>
    Private Shared ReadOnly ZBotonEjecutarPulsadoEventArgs As RoutedEvent =
    EventManager.RegisterRoutedEvent("ZBotonEjecutarPulsado",
        RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(ControlCopiasDirectorios))

    ''' <summary>
    ''' The RaiseEvent block is empty, so raising goes through OnBotonEjecutarPulsado, which calls
    ''' UIElement.RaiseEvent with the registered identifier.
    ''' </summary>
    Public Custom Event ZBotonEjecutarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](ZBotonEjecutarPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](ZBotonEjecutarPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As EventArgs)

        End RaiseEvent
    End Event


    Protected Sub OnBotonEjecutarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonEjecutarPulsadoEventArgs))
    End Sub


    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent =
EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado",
    RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(ControlCopiasDirectorios))

    ''' <summary>
    ''' Same pattern as ZBotonEjecutarPulsado; raised by AccionButtonCancelar after the token has
    ''' been cancelled.
    ''' </summary>
    Public Custom Event ZBotonCancelarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As EventArgs)

        End RaiseEvent
    End Event

    Protected Sub OnBotonCancelarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonCancelarPulsadoEventArgs))
    End Sub

    Private Shared ReadOnly ZBotonTerminarPulsadoEventArgs As RoutedEvent =
    EventManager.RegisterRoutedEvent("ZBotonTerminarPulsado",
        RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(ControlCopiasDirectorios))

    ''' <summary>
    ''' Same pattern again; raised by AccionButtonTerminar, reached through the Close command
    ''' binding.
    ''' </summary>
    Public Custom Event ZBotonTerminarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](ZBotonTerminarPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](ZBotonTerminarPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As EventArgs)

        End RaiseEvent
    End Event

    Protected Sub OnBotonTerminarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonTerminarPulsadoEventArgs))
    End Sub

#End Region


#Region "EventosInternosDeControl"

    ''' <summary>
    ''' Written only in the Ejecutar CanExecute handler, from IsValid, and read straight afterwards.
    ''' </summary>
    Private campoLosDatosSonCorrectosParaActivarBotonEjecutar As Boolean = True

    '  https://www.mooict.com/wpf-vb-net-create-a-progress-bar-and-background-worker-component/#:~:text=To%20create%20a%20background%20worker,the%20progress%20bar%20control%20part.
    Private ReadOnly progress As New Progress(Of PorcentajeRealizadoEventArgs)(
    Sub(SubPorcentajeRealizado As PorcentajeRealizadoEventArgs)
        ' Progress(Of T) captures the synchronization context current when the control is built,
        ' so this callback runs on the UI thread even though reports come from the background run,
        ' and it can set the panel's properties directly.
        ControlInformacionProceso.ZProgressBarValueString = SubPorcentajeRealizado.ProcentajeRealizado.ToString
        ControlInformacionProceso.ZText = SubPorcentajeRealizado.Identificador
        ControlInformacionProceso.ZTextBoxElementosRestantes = SubPorcentajeRealizado.ValorParcialNoRealizado.ToString
        ControlInformacionProceso.ZTextBoxTiempoRestante = SubPorcentajeRealizado.TiempoRestanteParaAcabarToString
    End Sub)

    ''' <summary>
    ''' Replaced with a fresh source at the start of every run, so a cancel from an earlier run
    ''' cannot leave the next run already cancelled.
    ''' </summary>
    Private sourceCancellationToken As New CancellationTokenSource()
    Private tokenCancellation As CancellationToken = sourceCancellationToken.Token


    ''' <summary>
    ''' Holds the checker of the most recent run. Both report actions read from it, so they show
    ''' that run's reports and only play a sound before any run.
    ''' </summary>
    Protected Friend WithEvents objComprobadorCopiaDirectorios As TrabajoComprobacionCopiasDirectoriosTaskGALVAREL


    ''' <summary>
    ''' Idle state: Ejecutar and Terminar enabled, Cancelar disabled. AuxActivarElButonCancelar
    ''' keeps Cancelar opposite to the other two.
    ''' </summary>
    Private campoElBotonEjecutarEstaActivado As Boolean = True
    Private campoElBotonCancelarEstaActivado As Boolean = False
    Private campoElBotonTerminarEstaActivado As Boolean = True

    ''' <summary>
    ''' Starts invalid, so Ejecutar stays disabled until Validate has run at least once.
    ''' </summary>
    Public Property ResultadoValidacion As ValidationResult = New ValidationResult(False, "Proceso [Validate] no ejecutado")


#End Region

#End Region

#Region "Constructores"
    Public Sub New()

        ' Llamada necesaria para inicializar los componentes.
        InitializeComponent()

    End Sub


#End Region


#Region "Funciones Para Validate"

    ''' <summary>
    ''' Validates once at start-up so the panel shows the initial status or problem list before any
    ''' input.
    ''' </summary>
    Private Sub ControlCopiasDirectorios_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Call AuxValidacionInicial()
    End Sub


    Private Sub ControlDirectorioOriginal_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlDirectorioOriginal.ZValueChanged
        Call AuxValidacionInicial()
    End Sub
    Private Sub ControlDirectorioCopiado_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlDirectorioCopiado.ZValueChanged
        Call AuxValidacionInicial()
    End Sub

    Private Sub AuxValidacionInicial()
        If Not (ControlInformacionProceso Is Nothing) Then
            Dim res As ValidationResult = Validate()
            ControlInformacionProceso.ZText = res.ErrorContent.ToString
        End If

    End Sub


#End Region

#Region "Propiedades"

    Public Property ZDirectorioOrigen As String
        Get
            ' Returns an empty string instead of throwing before the XAML part exists.
            If ControlDirectorioOriginal Is Nothing Then Return String.Empty
            Return ControlDirectorioOriginal.ZText
        End Get
        Private Set(value As String)
            ArgumentException.ThrowIfNullOrWhiteSpace(NameOf(value))
            ControlDirectorioOriginal.ZText = value

        End Set
    End Property

    Public Property ZDirectorioDestino As String
        Get
            If ControlDirectorioCopiado Is Nothing Then Return String.Empty
            Return ControlDirectorioCopiado.ZText
        End Get
        Private Set(value As String)
            ArgumentException.ThrowIfNullOrWhiteSpace(NameOf(value))
            ControlDirectorioCopiado.ZText = value

        End Set
    End Property


#End Region

#Region "Funciones"

    Public Sub ZClear()

        ControlDirectorioOriginal.ZClear()
        ControlDirectorioCopiado.ZClear()
        ControlInformacionProceso.ZClear()

    End Sub

    Public Function ZIsEmpty() As Boolean

        ' True only when both boxes are empty; one filled box makes it False.
        If ControlDirectorioOriginal.IsEmpty AndAlso ControlDirectorioCopiado.IsEmpty Then
            Return True
        Else
            Return False

        End If

    End Function

#Region "MenuEdicion"

    Private Sub MenuEdicionCortar()

        ' Cut plays a beep here and another in MenuEdicionCopiar, then clears both directories and
        ' the panel.
        System.Media.SystemSounds.Beep.Play()
        MenuEdicionCopiar()
        ZClear()

    End Sub
    Public Sub MenuEdicionCopiar()

        System.Media.SystemSounds.Beep.Play()

    End Sub
    Private Sub MenuEdicionCopyAll()

        System.Media.SystemSounds.Beep.Play()

    End Sub
    Private Sub MenuEdicionSelectAll()

        System.Media.SystemSounds.Beep.Play()

    End Sub
    Public Sub MenuEdicionPaste()

        System.Media.SystemSounds.Beep.Play()

    End Sub

#End Region

#Region "MenuArchivo"
    ' https://learn.microsoft.com/en-us/archive/msdn-magazine/2006/february/wpf-the-commanding-features-of-microsoft-windows-presentation-foundation
    Private Sub NewCommandBinding_Executed(
            ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        AccionMenuArchivoNuevo

    End Sub


    Private Sub NewCommandBinding_CanExecute(
            ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)

        ' New is enabled only while Terminar is, so the fields cannot be cleared while a run is
        ' going.
        e.CanExecute = campoElBotonTerminarEstaActivado

    End Sub

    Public Sub AccionMenuArchivoNuevo()

        System.Media.SystemSounds.Beep.Play()
        ZClear()

    End Sub

    Public Sub AccionMenuArchivoImprimirInforme()

        ' No run yet, no report object, or blank report text each play the asterisk sound and
        ' return without opening a window.
        If objComprobadorCopiaDirectorios Is Nothing Then
            System.Media.SystemSounds.Asterisk.Play()
            Return
        End If

        If objComprobadorCopiaDirectorios.SalidaInformeProcesoComprobacion Is Nothing Then
            System.Media.SystemSounds.Asterisk.Play()
            Return
        End If
        Dim info As String = objComprobadorCopiaDirectorios.SalidaInformeProcesoComprobacion.ToString
        If String.IsNullOrWhiteSpace(info) Then
            System.Media.SystemSounds.Asterisk.Play()
            Return
        End If

        Dim winVisorTextosPaginable As Window = New WindowsVisorDeUnTexto With {
            .ZSpellCheck = False,
            .ZText = info
        }

        ' Show is non-modal: it returns at once, and each call opens another viewer.
        winVisorTextosPaginable.Show()

    End Sub

    ''' <summary>
    ''' Same checks and viewer as AccionMenuArchivoImprimirInforme, applied to the file-copy error
    ''' log.
    ''' </summary>
    Public Sub AccionMenuArchivoImprimirInformeErrores()

        If objComprobadorCopiaDirectorios Is Nothing Then
            System.Media.SystemSounds.Asterisk.Play()
            Return
        End If

        If objComprobadorCopiaDirectorios.SalidaInformeLogErroresEnCopiaFicheros Is Nothing Then
            System.Media.SystemSounds.Asterisk.Play()
            Return
        End If

        Dim info As String = objComprobadorCopiaDirectorios.SalidaInformeLogErroresEnCopiaFicheros.ToString
        If String.IsNullOrWhiteSpace(info) Then
            System.Media.SystemSounds.Asterisk.Play()
            Return
        End If

        Dim winVisorTextosPaginable As Window = New WindowsVisorDeUnTexto With {
            .ZSpellCheck = False,
            .ZText = info
        }

        winVisorTextosPaginable.Show()

    End Sub

#End Region

#Region "BOTONES"

    Public Sub ZAccionButtonEjecutar()

        System.Media.SystemSounds.Beep.Play()
        ControlInformacionProceso.ZClear()
        ' This Async Sub returns at its first Await, so the event below is raised while the check
        ' is still running.
        AccionButtonEjecutarTaskAsync()

        OnBotonEjecutarPulsado()
    End Sub

    Private Sub AccionButtonCancelar()

        AccionButtonCancelarTask

        OnBotonCancelarPulsado()

    End Sub

    Private Sub AccionButtonTerminar()

        ' AccionButtonTerminarTask has an empty body, so raising ZBotonTerminarPulsado is the only
        ' effect.
        AccionButtonTerminarTask()
        OnBotonTerminarPulsado()

    End Sub

#End Region

#Region "TASK"

    Private Async Sub AccionButtonEjecutarTaskAsync()

        sourceCancellationToken = New CancellationTokenSource()
        tokenCancellation = sourceCancellationToken.Token

        ' Both paths become absolute with exactly one trailing separator: C:\Datos becomes
        ' C:\Datos\, and C:\ is trimmed to C: and rebuilt as C:\. A relative entry is resolved
        ' against the current directory.
        objComprobadorCopiaDirectorios = New TrabajoComprobacionCopiasDirectoriosTaskGALVAREL(
            New DirectoryInfo(Path.GetFullPath(ControlDirectorioOriginal.ZText).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar),
            New DirectoryInfo(Path.GetFullPath(ControlDirectorioCopiado.ZText).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar),
            progress,
            tokenCancellation)

        ' The checker works on a thread-pool thread; the Await resumes on the UI thread, so the
        ' panel updates below are made there.
        Await Task.Run(Sub() objComprobadorCopiaDirectorios.HacerLaTareaTask())

        ControlInformacionProceso.ZClear()

        ' Status comes from the checker's own TaskStatus, not from the Task.Run task. Every branch
        ' shows the checker's result message; only colour and sound differ: green for completion,
        ' tomato for Faulted, yellow for Canceled, red for anything else.
        Select Case objComprobadorCopiaDirectorios.TaskStatus
            Case TaskStatus.RanToCompletion
                ControlInformacionProceso.ZActualizaDatosProcesoTerminado(objComprobadorCopiaDirectorios.ResultadoValidacion.ErrorContent.ToString)
                Dim colorFondo As New SolidColorBrush(Colors.LightGreen)
                ControlInformacionProceso.ZTextoInformesBackground = colorFondo
                Using sonido As ReproducirUnSonidoGALVAREL = ReproducirUnSonidoGALVAREL.CreateNew()
                    ' The sound file is looked up under the 06_Sonidos\ folder, and the player is
                    ' disposed when the Using block ends.
                    sonido.EntradaRutaLocalLayerEnSolucion = "06_Sonidos\"
                    sonido.EntradaSoloNombreMasExtensionficheroMusicaString = "TerminadoTodoBien.mp3"
                    sonido.ExecuteTrabajo()
                End Using

            Case TaskStatus.Faulted
                ControlInformacionProceso.ZActualizaDatosProcesoTerminado(objComprobadorCopiaDirectorios.ResultadoValidacion.ErrorContent.ToString)
                Dim colorFondo As New SolidColorBrush(Colors.Tomato)
                ControlInformacionProceso.ZTextoInformesBackground = colorFondo
                Using sonido As ReproducirUnSonidoGALVAREL = ReproducirUnSonidoGALVAREL.CreateNew()
                    sonido.EntradaRutaLocalLayerEnSolucion = "06_Sonidos\"
                    sonido.EntradaSoloNombreMasExtensionficheroMusicaString = "TerminadoError.mp3"
                    sonido.ExecuteTrabajo()
                End Using

            Case TaskStatus.Canceled
                ControlInformacionProceso.ZActualizaDatosProcesoTerminado(objComprobadorCopiaDirectorios.ResultadoValidacion.ErrorContent.ToString)
                Dim colorFondo As New SolidColorBrush(Colors.Yellow)
                ControlInformacionProceso.ZTextoInformesBackground = colorFondo
                Using sonido As ReproducirUnSonidoGALVAREL = ReproducirUnSonidoGALVAREL.CreateNew()
                    sonido.EntradaRutaLocalLayerEnSolucion = "06_Sonidos\"
                    sonido.EntradaSoloNombreMasExtensionficheroMusicaString = "Cancelar.mp3"
                    sonido.ExecuteTrabajo()
                End Using

            Case Else
                ControlInformacionProceso.ZActualizaDatosProcesoTerminado(objComprobadorCopiaDirectorios.ResultadoValidacion.ErrorContent.ToString)
                Dim colorFondo As New SolidColorBrush(Colors.Red)
                ControlInformacionProceso.ZTextoInformesBackground = colorFondo
                Using sonido As ReproducirUnSonidoGALVAREL = ReproducirUnSonidoGALVAREL.CreateNew()
                    sonido.EntradaRutaLocalLayerEnSolucion = "06_Sonidos\"
                    sonido.EntradaSoloNombreMasExtensionficheroMusicaString = "TerminadoDangerSirenAlarm.mp3"
                    sonido.ExecuteTrabajo()
                End Using
        End Select

        ' Returns to the idle state whatever the final status.
        Call AuxActivarElButonCancelar(False)

    End Sub

    Private Sub AccionButtonCancelarTask()
        ' Cancellation only signals the token handed to the checker; the run stops only if the
        ' checker observes it.
        sourceCancellationToken.Cancel() 'cancel the token
    End Sub

    Private Sub AccionButtonTerminarTask()


    End Sub

#End Region


#End Region

#Region "CommadBindings"

#Region "Comandos Definidos STOP SALVAR PLAY"


    Private Sub BotonEjecutarCommandBinding_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' Trabajo interno

        'https://www.tutorialspoint.com/dispatcher-class-wpf

        Me.Dispatcher.Invoke(
            Sub()

                ' Switches to the running state before the run starts, so CanExecute disables
                ' Ejecutar, Terminar and New and enables Cancelar. This handler already runs on
                ' the UI thread, so Invoke runs the delegate synchronously.
                Call AuxActivarElButonCancelar(True)

            End Sub)

        '   Accion del comando
        ZAccionButtonEjecutar()
        ' Marks the command handled so it stops routing to outer bindings.
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' Trabajo interno
        '   Accion del comando : CANCEL
        AccionButtonCancelar()
        ' Only Cancelar is disabled here. The background run may still be finishing, so Ejecutar
        ' and Terminar are re-enabled by the run itself once it has ended.
        campoElBotonCancelarEstaActivado = False
        e.Handled = True

    End Sub

    Private Sub BotonCloseCommandBinding_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' Trabajo interno

        Call AuxActivarElButonCancelar(False)
        ' The flags were just reset to idle, so closing also re-enables Ejecutar.
        AccionButtonTerminar()
        e.Handled = True

    End Sub


    ''' <summary>
    ''' True means running (Cancelar on, Ejecutar and Terminar off); False means idle.
    ''' </summary>
    Private Sub AuxActivarElButonCancelar(valor As Boolean)
        campoElBotonEjecutarEstaActivado = Not valor
        campoElBotonCancelarEstaActivado = valor
        campoElBotonTerminarEstaActivado = Not valor
    End Sub

    Private Sub BotonEjecutarCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)

        ' IsValid holds the last stored validation, refreshed at start-up and on each directory
        ' change, and no new validation runs here. Both it and the Ejecutar flag must be True.
        campoLosDatosSonCorrectosParaActivarBotonEjecutar = Me.IsValid

        If campoLosDatosSonCorrectosParaActivarBotonEjecutar = True AndAlso campoElBotonEjecutarEstaActivado = True Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)

        e.CanExecute = campoElBotonCancelarEstaActivado
        e.Handled = True

    End Sub
    Private Sub BotonCloseCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)

        e.CanExecute = campoElBotonTerminarEstaActivado
        e.Handled = True
    End Sub

#End Region

#End Region

#Region "Parte Implementacion Validate"
    Public Function Validate() As ValidationResult

        ' Stores the result so that IsValid and the Ejecutar CanExecute handler see it.
        ResultadoValidacion = AuxFuncionValidadora()
        Return ResultadoValidacion

    End Function

    Public ReadOnly Property IsValid As Boolean
        Get
            ' ResultadoValidacion has a public setter, so Nothing is possible and counts as
            ' invalid.
            If ResultadoValidacion Is Nothing Then
                Return False
            Else
                Return ResultadoValidacion.IsValid
            End If
        End Get

    End Property


    Private Function AuxFuncionValidadora() As ValidationResult

        ' Before the XAML parts are assigned, validation fails with a fixed message instead of
        ' throwing.
        If ControlDirectorioOriginal Is Nothing Then Return New ValidationResult(False, "Controles aun sin declarar")
        If ControlDirectorioCopiado Is Nothing Then Return New ValidationResult(False, "Controles aun sin declarar")

        Dim listaProblemas As New Generic.List(Of String)
        Dim res As ValidationResult = ControlDirectorioOriginal.ZValidate()
        If res.IsValid = False Then
            ' {0,-30} pads the label on the right to 30 characters so the -- separators line up.
            listaProblemas.Add(String.Format("{0,-30} -- {1}", "PROBLEMA. Directorio Original ", res.ErrorContent.ToString))
        End If

        res = ControlDirectorioCopiado.ZValidate()
        If res.IsValid = False Then
            listaProblemas.Add(String.Format("{0,-30} -- {1}", "PROBLEMA. Directorio Copia ", res.ErrorContent.ToString))
        End If

        ' Ordinal, case-sensitive comparison of the raw texts: C:\A and c:\a, or C:\A and C:\A\,
        ' count as different directories.
        If String.Equals(ControlDirectorioOriginal.ZText, ControlDirectorioCopiado.ZText) Then
            listaProblemas.Add(String.Format("{0,-30} -- {1}", "PROBLEMA. Directorios iguales ", "El directorio origen y el directorio copia son el mismo"))
        End If

        res = New ValidationResult(True, "Todo correcto")

        If listaProblemas.Count > 0 Then

            Dim sMensajeError As String

            Using informeErrores = New StringWriter(CultureInfo.CurrentCulture)

                informeErrores.WriteLine("----")
                informeErrores.WriteLine("PROBLEMAS DE VALIDACION ")
                ' The count line appears only for two or more problems: both directories invalid
                ' gives ----, PROBLEMAS DE VALIDACION, Encontrados  2, then the two problem lines.
                If listaProblemas.Count > 1 Then
                    informeErrores.WriteLine("Encontrados  {0}", listaProblemas.Count)
                End If
                For Each sProblema As String In listaProblemas
                    informeErrores.WriteLine(sProblema)
                Next
                informeErrores.Flush()
                sMensajeError = informeErrores.ToString()
            End Using

            ' The whole multi-line report becomes ErrorContent, which AuxValidacionInicial writes
            ' to the panel.
            res = New ValidationResult(False, sMensajeError)

        End If
        Return res
    End Function

#End Region


End Class
