' A WPF user control that renames the immediate subfolders of a chosen folder by a
' regular-expression search and replace. A path in the folder control loads its subfolders into
' ColeccionDirectoriosOriginales. They are copied into the working set
' ColeccionDirectoriosParaReemplazarNombre, which both side-by-side lists show. The user then runs
' three steps in order: a match search, a name-collision check and the rename. Each step runs a
' separate task object, and boolean flags enable the next command only when the step before it
' succeeded. Any edit of the search or replace text resets the flags and the working set. All
' three tasks share one Progress object that feeds the report box and a token from one
' CancellationTokenSource.
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports Dll_Infraestructura2024.Util.Numeros
Imports H_DirectoriosRulesRenameRegEx.LayerAccesoDatos
Imports H_DirectoriosRulesRenameRegEx.LayerModelo
Imports Wpf_Dll_Libreria_2024

''' <summary>
''' The commands, the two lists and the two scroll viewers are wired in XAML. Data flows one way:
''' originals, then working set, then task output. The lists are rebound after every step instead of
''' being kept in sync by notifications.
''' </summary>
Public Class Uc_BuscarReemplazarNombresDirectorios

#Region "Eventos que elevara este control"
    ''' <summary>
    ''' Handlers attached here are stored against the routed event registered further down, so a
    ''' parent element can also subscribe through bubbling. Raising goes through
    ''' ZOnBotonAceptarPulsado, not through the RaiseEvent block.
    ''' </summary>
    Public Custom Event ZBotonAceptarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonAceptarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonAceptarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' Raises the bubbling routed event with this control as its source, so it travels from here up
    ''' the element tree to any ancestor handler.
    ''' </summary>
    Protected Sub ZOnBotonAceptarPulsado()
        Dim newEventArgs As RoutedEventArgs = New RoutedEventArgs(ZBotonAceptarPulsadoEventArgs)
        MyBase.RaiseEvent(newEventArgs)
    End Sub
    ''' <summary>
    ''' Same pattern as the accept event. It is raised by BotonCancelarCmd_Executed only after the
    ''' cancel and the form reset have run.
    ''' </summary>
    Public Custom Event ZBotonCancelarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' Bubbles the cancel notification so that a hosting window can react after the control has
    ''' already restored its own state.
    ''' </summary>
    Protected Sub ZOnBotonCancelarPulsado()
        Dim newEventArgs As RoutedEventArgs = New RoutedEventArgs(ZBotonCancelarPulsadoEventArgs)
        MyBase.RaiseEvent(newEventArgs)
    End Sub
    ''' <summary>
    ''' Raised by the Close command. The control closes nothing itself; the host must handle this
    ''' event.
    ''' </summary>
    Public Custom Event ZBotonClosePulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonClosePulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonClosePulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' Bubbles the close request. BotonCloseCmd_CanExecute returns False while a rename is running,
    ''' so the request cannot be sent then.
    ''' </summary>
    Protected Sub ZOnBotonClosePulsado()
        Dim newEventArgs As RoutedEventArgs = New RoutedEventArgs(ZBotonClosePulsadoEventArgs)
        MyBase.RaiseEvent(newEventArgs)
    End Sub
    'Definicion de RoutedEvent
    Private Shared ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonAceptarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_BuscarReemplazarNombresDirectorios))
    ''' <summary>
    ''' The routed events are registered once per type in shared initializers, under names that must
    ''' stay unique for this owner type. All three use the plain RoutedEventHandler signature and
    ''' bubble upwards.
    ''' </summary>
    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_BuscarReemplazarNombresDirectorios))
    Private Shared ReadOnly ZBotonClosePulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonClosePulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_BuscarReemplazarNombresDirectorios))

#End Region

#Region "Barra progreso"
    ''' <summary>
    ''' Progress(Of T) captures the synchronization context of the thread that builds the control,
    ''' the UI thread, so reports sent from worker tasks run ZActualizaDatos back on that thread.
    ''' The same instance is handed to the search, collision and rename tasks.
    ''' </summary>
    Private ReadOnly progress As New Progress(Of PorcentajeRealizadoEventArgs)(
        Sub(porcentaje) ControlTextBoxInformesDelProceso.ZActualizaDatos(porcentaje)
        )
    ''' <summary>
    ''' Replaced by a new source at the start of each match search. The collision check and the
    ''' rename reuse the token of the last search, and AccionBotonCancelar cancels whichever source
    ''' is current.
    ''' </summary>
    Private sourceCancellationToken As New CancellationTokenSource()
    ''' <summary>
    ''' Field initializers run in declaration order, so the source above already exists when its
    ''' token is read here.
    ''' </summary>
    Private _TokenCancelacion As CancellationToken = sourceCancellationToken.Token
    ''' <summary>
    ''' A token assigned from outside replaces the one handed to the tasks. The Cancel button,
    ''' however, only cancels sourceCancellationToken, so it reaches only tokens taken from that
    ''' source.
    ''' </summary>
    Property TokenCancelacion As CancellationToken
        Get
            Return _TokenCancelacion
        End Get
        Set(value As CancellationToken)
            _TokenCancelacion = value
        End Set
    End Property
    ''' <summary>
    ''' Default values for the progress event: a total of 100 and 0 done, which ZClear restores.
    ''' </summary>
    Protected campoPorcentajeValor100x100Trabajo As Long = 100
    Protected campoPorcentajeTareaRealizada As Long = 0
    ''' <summary>
    ''' Field initializers run inside the constructor, so GetCurrentMethod here returns the
    ''' constructor, whose name is ".ctor".
    ''' </summary>
    Protected campoPorcentajeTextoInformacion As String = Reflection.MethodBase.GetCurrentMethod().Name
    ''' <summary>
    ''' A snapshot built from the three fields at construction. Later changes to those fields do not
    ''' reach it, so ZClear builds a new one after resetting them.
    ''' </summary>
    Protected Friend ProcentajeEvent As New PorcentajeRealizadoEventArgs(campoPorcentajeTareaRealizada, campoPorcentajeValor100x100Trabajo, campoPorcentajeTextoInformacion)
#End Region

#Region "Log"
    ''' <summary>
    ''' Copied into each task's SeEscribeElLog when that task is set up. Changing it has no effect
    ''' on a task that is already running.
    ''' </summary>
    Private _SeEscribenFicherosLog As Boolean = False
    Public Property SeEscribenFicherosLog As Boolean
        Get
            Return _SeEscribenFicherosLog
        End Get
        Set(value As Boolean)
            _SeEscribenFicherosLog = value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Holds the immediate subfolders of the chosen path. AccionCargaDirectorios creates it lazily
    ''' and afterwards clears and refills the same instance. It is the source that the working set
    ''' is copied from.
    ''' </summary>
    Public Property ColeccionDirectoriosOriginales As ColeccionDirectoriosOriginalesCO


    ''' <summary>
    ''' The working set that the lists show, that the context menu's Remove edits and that the
    ''' collision check and the rename consume. It is replaced either by a fresh copy of the
    ''' originals or by the match search's output collection.
    ''' </summary>
    Public Property ColeccionDirectoriosParaReemplazarNombre As ColeccionDirectoriosParaReemplazarNombreCO


#Region "Semaforos del proceso"
    ''' <summary>
    ''' True only after a match search found at least one folder. It gates the repeated-names
    ''' command and is reset by every text edit, by ZClear and by the rename.
    ''' </summary>
    Private semaforoBuscarCoincidencias As Boolean = False
    ''' <summary>
    ''' True only after the collision check reported its task as valid. It is the sole condition of
    ''' the Aceptar command, so the rename cannot start before the check has passed.
    ''' </summary>
    Private semaforoResultadoBotonBuscarNombresRepetidos As Boolean = False

    Private semaforoPuedoEjecutarReemplazar As Boolean = False

    ''' <summary>
    ''' These two values are what the Cancel and Close commands report. During a rename, Cancel is
    ''' True and Close is False; otherwise Cancel is False and Close is True.
    ''' </summary>
    Private valorCanExecuteBotonCancelar As Boolean = False
    Private valorCanExecuteBotonTerminar As Boolean = True
#End Region

    ''' <summary>
    ''' Holds the rename task of the current run. It is a field, not a local like the other two
    ''' tasks, and it is replaced on each run and read by the status loop in
    ''' AccionSoloRenameDirectorios.
    ''' </summary>
    Private WithEvents ObjRename As RenameDirectoriosSeleccionadosGalvarelTask
    ''' <summary>
    ''' A re-entrancy flag shared by the scroll handlers and the selection handlers. Moving or
    ''' selecting in one list raises the same event on the other list, and the flag makes that
    ''' second call skip its work.
    ''' </summary>
    Private SemaforoScrollChanged As Boolean

#Region "Construcciones funciones normales"
    Public Sub New()

        ' Llamada necesaria para diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        ' Lists the folder that PathPredefinido wrote while InitializeComponent was running.
        AccionCargaDirectorios()

    End Sub

#End Region

#Region "Comandos xaml del control"
    ''' <summary>
    ''' Re-reads the folder from disk, for example after folders were changed outside this control.
    ''' This also discards any search result, because the working set is copied from the originals
    ''' again.
    ''' </summary>
    Private Sub BotonRecargarDirectoriosOriginalesCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionCargaDirectorios()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' While ControlOpenFolder is still Nothing during InitializeComponent, the event is left
    ''' unhandled and the command stays disabled by default.
    ''' </summary>
    Private Sub BotonRecargarDirectoriosOriginalesCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If ControlOpenFolder IsNot Nothing Then
            If ControlOpenFolder.ZText.Length > 0 Then
                e.CanExecute = True
            Else
                e.CanExecute = False
            End If
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Runs the match search synchronously. The UI thread stays blocked until the search task
    ''' finishes.
    ''' </summary>
    Private Sub BotonBuscarCoincidenciasCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionBuscarCoincidencias()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' WPF requeries CanExecute often, on focus and keyboard changes, so the full validator runs on
    ''' every requery. While the input is invalid, each requery rewrites the report box: an empty
    ''' description goes to ZTextoInformes and a real one replaces ZText. The success summary is not
    ''' written here.
    ''' </summary>
    Private Sub BotonBuscarCoincidenciasCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If ControlTextBoxInformesDelProceso IsNot Nothing Then
            Dim resultado As ValidationResult = AccionFuncionValidadoraDatosControl()
            If resultado IsNot Nothing Then
                If Not resultado.IsValid Then
                    If resultado.ErrorContent Is Nothing OrElse String.IsNullOrWhiteSpace(resultado.ErrorContent.ToString) Then
                        ControlTextBoxInformesDelProceso.ZTextoInformes = "No hay descripcion"
                    Else
                        ControlTextBoxInformesDelProceso.ZText = resultado.ErrorContent.ToString
                    End If
                    e.CanExecute = False
                Else
                    e.CanExecute = True
                End If
            End If
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Runs the collision check on the current working set. Like the search, it blocks until its
    ''' task finishes.
    ''' </summary>
    Private Sub BotonRCBotonBuscarNombresRepetidosCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionBuscarNombresRepetidos()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Example: a search that matched 3 folders leaves Count at 3 and the flag True, so the command
    ''' is enabled. Editing the search text sets the flag back to False and disables it, even though
    ''' the working set is rebuilt with items.
    ''' </summary>
    Private Sub BotonRCBotonBuscarNombresRepetidosCmdCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If ColeccionDirectoriosParaReemplazarNombre IsNot Nothing AndAlso ColeccionDirectoriosParaReemplazarNombre.Count > 0 AndAlso semaforoBuscarCoincidencias Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If
        e.Handled = True
    End Sub

    ''' <summary>
    ''' AccionBotonEjecutar returns a task that is not awaited here. The command handler returns at
    ''' its first Await while the rename continues, and the control's own buttons stay disabled
    ''' until it ends.
    ''' </summary>
    Private Sub BotonAceptarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionBotonEjecutar()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Enabled only by a successful collision check. This handler does not set e.Handled, unlike
    ''' most of the others.
    ''' </summary>
    Private Sub BotonAceptarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If semaforoResultadoBotonBuscarNombresRepetidos Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If
    End Sub

    ''' <summary>
    ''' The order matters. The token is cancelled and the form reset first, so a parent that handles
    ''' the bubbling event already sees the reset state. The Cancel command is then disabled again.
    ''' </summary>
    Private Sub BotonCancelarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionBotonCancelar()
        ZOnBotonCancelarPulsado()
        valorCanExecuteBotonCancelar = False
        e.Handled = True
    End Sub
    Private Sub BotonCancelarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Set to True only inside AccionBotonEjecutar, so outside a rename the command stays
        ' disabled.
        e.CanExecute = valorCanExecuteBotonCancelar
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Only raises the bubbling close event. Nothing is cancelled or cleared here.
    ''' </summary>
    Private Sub BotonCloseCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ZOnBotonClosePulsado()
    End Sub
    Private Sub BotonCloseCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = valorCanExecuteBotonTerminar
    End Sub

    ''' <summary>
    ''' Manual mode empties both pattern boxes. The ZValueChanged handlers below act only on
    ''' non-empty text, so the emptied boxes do not trigger a reset. The validator then rejects the
    ''' empty texts and disables the search.
    ''' </summary>
    Private Sub RadioButtonManual_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonManual.Checked
        If TextBoxTextoBuscar IsNot Nothing AndAlso TextBoxReemplazarPor IsNot Nothing Then
            TextBoxTextoBuscar.ZText = String.Empty
            TextBoxReemplazarPor.ZText = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Fills both boxes with the predefined patterns kept in GlobalCodigosRegEx. The null guard
    ''' covers Checked firing while InitializeComponent has not yet created the text boxes.
    ''' </summary>
    Private Sub RadioButtonFechasMasTexto_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonFechasMasTexto.Checked
        If TextBoxTextoBuscar IsNot Nothing AndAlso TextBoxReemplazarPor IsNot Nothing Then
            TextBoxTextoBuscar.ZText = H_FotosComprobarEstandarNombres2024.LayerAccesoDatos.GlobalCodigosRegEx.PatronRegExBuscarDirectorioGuiones
            TextBoxReemplazarPor.ZText = H_FotosComprobarEstandarNombres2024.LayerAccesoDatos.GlobalCodigosRegEx.PatronRegExReemplazarPorDirectorio
        End If
    End Sub

#End Region

#Region "Metodos Acceso a Datos"
    ''' <summary>
    ''' Rebuilds the working set from the originals and shows it on the left. The right list is
    ''' emptied because any earlier preview no longer applies. Dispatcher.Invoke lets this run from
    ''' worker threads too.
    ''' </summary>
    Private Sub AccionMostrarDirectoriosOriginalesListView()

        '***** Importante, hay que hacer una segunda copia de la coleccion, para que sean objetos independientes. (Si no es asi, son el mismo objeto)
        ColeccionDirectoriosParaReemplazarNombre = ColeccionDirectoriosParaReemplazarNombreCO.Create(ColeccionDirectoriosOriginales)

        Me.Dispatcher.Invoke(
            Sub()
                ListViewListaDirectoriosOriginales.ItemsSource = ColeccionDirectoriosParaReemplazarNombre
                TituloColumnaIzquierdo.Header = "Lista de Directorios del directorio"

                ListViewListaDirectoriosConNombreConvertido.ItemsSource = Nothing
            End Sub
        )
    End Sub
    ''' <summary>
    ''' Both lists get the same collection. The left list binds DirectorioViejoDI.Name and the right
    ''' list binds DirectorioNuevoDI.Name, so row N on each side is the same item. The guard tests
    ''' the field, not the parameter.
    ''' </summary>
    Private Sub AccionMostrardirectorioseleccionadosToListView(paramColeccionDirectoriosParaReemplazarNombre As ColeccionDirectoriosParaReemplazarNombreCO)
        If ColeccionDirectoriosParaReemplazarNombre IsNot Nothing Then
            ' Dispatcher.Invoke blocks the caller until the UI thread has applied both sources.
            ' When it is called from the UI thread, the delegate runs inline.
            Me.Dispatcher.Invoke(
                Sub()
                    ListViewListaDirectoriosOriginales.ItemsSource = paramColeccionDirectoriosParaReemplazarNombre
                    ListViewListaDirectoriosConNombreConvertido.ItemsSource = paramColeccionDirectoriosParaReemplazarNombre
                End Sub
            )

        End If

    End Sub

#End Region

#Region "Metodos"
    ''' <summary>
    ''' Restores inputs, lists, report, progress fields and flags to their initial state. It neither
    ''' clears the two collections nor cancels the token. Callers that want to keep the path and the
    ''' texts save them before the call and write them back afterwards.
    ''' </summary>
    Public Sub ZClear()

        ControlOpenFolder.ZClear()
        ' Checking Manual raises its Checked handler when it was not already checked, and that
        ' handler also empties both pattern boxes.
        RadioButtonManual.IsChecked = True
        TextBoxTextoBuscar.ZClear()
        TextBoxReemplazarPor.ZClear()

        ListViewListaDirectoriosOriginales.ItemsSource = Nothing
        ListViewListaDirectoriosConNombreConvertido.ItemsSource = Nothing

        ControlTextBoxInformesDelProceso.ZClear()

        'Semaforos del proceso
        campoPorcentajeValor100x100Trabajo = 100
        campoPorcentajeTareaRealizada = 0
        campoPorcentajeTextoInformacion = String.Empty
        ' The progress event is rebuilt because it holds copies of the three fields, not
        ' references to them.
        ProcentajeEvent = New PorcentajeRealizadoEventArgs(campoPorcentajeTareaRealizada, campoPorcentajeValor100x100Trabajo, campoPorcentajeTextoInformacion)

        semaforoBuscarCoincidencias = False
        semaforoResultadoBotonBuscarNombresRepetidos = False

        semaforoPuedoEjecutarReemplazar = False

        valorCanExecuteBotonCancelar = False
        valorCanExecuteBotonTerminar = True

    End Sub

#End Region

#Region "Eventos de Zona de definicion Imagen origen  y Destino"
    ''' <summary>
    ''' Any edit of the search pattern invalidates earlier search and collision results, so all
    ''' flags drop and the working set is copied again from the originals. The condition uses the
    ''' Integer Length as a Boolean: typing "a" gives 1, which is True and runs the reset, while an
    ''' empty text gives 0 and skips it.
    ''' </summary>
    Private Sub TextBoxTextoBuscar_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles TextBoxTextoBuscar.ZValueChanged
        If ControlTextBoxInformesDelProceso IsNot Nothing AndAlso TextBoxTextoBuscar IsNot Nothing AndAlso TextBoxTextoBuscar.ZText IsNot Nothing AndAlso TextBoxTextoBuscar.ZText.Length Then
            ' ErrorContent holds the "Validacion Ok" summary on success as well as the error list
            ' on failure, so the report box shows one or the other.
            Dim resultado As ValidationResult = AccionFuncionValidadoraDatosControl()

            If resultado.ErrorContent Is Nothing OrElse String.IsNullOrWhiteSpace(resultado.ErrorContent.ToString) Then
                ControlTextBoxInformesDelProceso.ZTextoInformes = "No hay descripcion"
            Else
                ControlTextBoxInformesDelProceso.ZTextoInformes = resultado.ErrorContent.ToString
            End If
            semaforoBuscarCoincidencias = False
            semaforoResultadoBotonBuscarNombresRepetidos = False
            semaforoPuedoEjecutarReemplazar = False

            valorCanExecuteBotonCancelar = False
            valorCanExecuteBotonTerminar = True

            AccionMostrarDirectoriosOriginalesListView()

        End If
    End Sub
    ''' <summary>
    ''' Same reset as for the search pattern. A changed replacement changes every proposed new name,
    ''' so the match results and the collision check both have to be redone.
    ''' </summary>
    Private Sub TextBoxReemplazarPor_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles TextBoxReemplazarPor.ZValueChanged
        If ControlTextBoxInformesDelProceso IsNot Nothing AndAlso TextBoxReemplazarPor IsNot Nothing AndAlso TextBoxReemplazarPor.ZText IsNot Nothing AndAlso TextBoxReemplazarPor.ZText.Length Then
            Dim resultado As ValidationResult = AccionFuncionValidadoraDatosControl()
            If resultado.ErrorContent Is Nothing OrElse String.IsNullOrWhiteSpace(resultado.ErrorContent.ToString) Then
                ControlTextBoxInformesDelProceso.ZTextoInformes = "No hay descripcion"
            Else
                ControlTextBoxInformesDelProceso.ZTextoInformes = resultado.ErrorContent.ToString
            End If

            semaforoBuscarCoincidencias = False
            semaforoResultadoBotonBuscarNombresRepetidos = False
            semaforoPuedoEjecutarReemplazar = False

            valorCanExecuteBotonCancelar = False
            valorCanExecuteBotonTerminar = True

            AccionMostrarDirectoriosOriginalesListView()

        End If
    End Sub
    ''' <summary>
    ''' Checks every rule and collects all the failures instead of stopping at the first one. The
    ''' rules are: a folder path that is set and exists, a non-empty originals collection, both
    ''' patterns not blank, and both patterns different. Exactly one of the two closing blocks runs,
    ''' so the initial "no realizado" result is always replaced.
    ''' </summary>
    Private Function AccionFuncionValidadoraDatosControl() As ValidationResult
        Dim resultadoFuncionValidadoraDatosControl As New ValidationResult(False, "Proceso [Validación datos del control] no realizado")

        Dim listaErrores As New List(Of String)
        ' OrElse short-circuits, so ZText is only read when the folder control exists.
        If ControlOpenFolder Is Nothing OrElse ControlOpenFolder.ZText.Length = 0 Then
            Dim mensajeError As String
            Using salidaMensajeError As New StringWriter()

                salidaMensajeError.WriteLine()
                salidaMensajeError.WriteLine("ERROR - Regla de negocio")
                salidaMensajeError.WriteLine("El [Directorio inicial de búsqueda], esta vacío [Empty]")
                salidaMensajeError.WriteLine("El control no tiene ninguna ruta declarada")
                salidaMensajeError.Flush()
                mensajeError = salidaMensajeError.ToString()
            End Using

            listaErrores.Add(mensajeError)
        Else
            Dim dirOriginal As DirectoryInfo = New DirectoryInfo(ControlOpenFolder.ZText)
            If Not dirOriginal.Exists Then
                Dim mensajeError As String
                Using salidaMensajeError As New StringWriter()

                    salidaMensajeError.WriteLine()
                    salidaMensajeError.WriteLine("ERROR - Regla de negocio")
                    salidaMensajeError.WriteLine("El [Directorio inicial de búsqueda], Tiene que existrir en el disco")
                    salidaMensajeError.WriteLine("Problema: No existe en el disco")
                    salidaMensajeError.Flush()
                    mensajeError = salidaMensajeError.ToString()
                End Using

                listaErrores.Add(mensajeError)
            End If
        End If


        ' This checks the collection loaded earlier, not the disk. A folder without subfolders, or
        ' one not loaded yet, fails here.
        If ColeccionDirectoriosOriginales Is Nothing OrElse ColeccionDirectoriosOriginales.Count = 0 Then
            Dim mensajeError As String
            Using salidaMensajeError As New StringWriter()

                salidaMensajeError.WriteLine()
                salidaMensajeError.WriteLine("ERROR - Regla de negocio")
                salidaMensajeError.WriteLine("Colección Observable Directorios ORIGINALES Del Directorio esta vacía [Empty]")
                salidaMensajeError.WriteLine("Problema: No existen subdirectorios en la ruta elegida")
                salidaMensajeError.Flush()
                mensajeError = salidaMensajeError.ToString()
            End Using

            listaErrores.Add(mensajeError)
        End If

        ' These single-line messages carry no line break of their own, unlike the StringWriter
        ' blocks, which begin with an empty line and end each line with one.
        If TextBoxTextoBuscar Is Nothing OrElse String.IsNullOrWhiteSpace(TextBoxTextoBuscar.ZText) Then listaErrores.Add("ERROR - Regla de negocio, El texto [Buscar] No puede tener un valor NULL, Empty o WhiteSpace")
        If TextBoxReemplazarPor Is Nothing OrElse String.IsNullOrWhiteSpace(TextBoxReemplazarPor.ZText) Then listaErrores.Add("ERROR - Regla de negocio, El texto  [Reemplazar Por] No puede tener un valor NULL, Empty o WhiteSpace")

        ' The comparison ignores case under the invariant culture. For example, "Foto" and "FOTO"
        ' count as equal and are rejected. Two blank patterns such as "   " and "   " also count
        ' as equal, which gives three errors: one per blank text plus this one.
        If String.Equals(TextBoxTextoBuscar.ZText, TextBoxReemplazarPor.ZText, StringComparison.InvariantCultureIgnoreCase) Then
            Dim mensajeError As String
            Using salidaMensajeError As New StringWriter()

                salidaMensajeError.WriteLine()
                salidaMensajeError.WriteLine("ERROR - Regla de negocio")
                salidaMensajeError.WriteLine("Los Textos  [Buscar] y [Reemplazar Por] deben ser DIFERENTES")
                salidaMensajeError.WriteLine("Problema: son IGUALES")
                salidaMensajeError.Flush()
                mensajeError = salidaMensajeError.ToString()
            End Using

            listaErrores.Add(mensajeError)
        End If


        ' The "{0,-36}" format left-aligns each label in 36 characters, so the bracketed values
        ' line up in one column.
        If listaErrores.Count = 0 Then
            Dim mensaje As String
            Using salidaMensaje As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                salidaMensaje.WriteLine("----")
                salidaMensaje.WriteLine("Funcion Validadora de datos del Form.")
                salidaMensaje.WriteLine("Validacion Ok.")
                If ControlOpenFolder IsNot Nothing Then salidaMensaje.WriteLine("{0,-36} [{1}]", "Nombre Directorio original", ControlOpenFolder.ZText)
                If ColeccionDirectoriosOriginales IsNot Nothing Then salidaMensaje.WriteLine("{0,-36} [{1}]", "Número de Directorios del directorio", ColeccionDirectoriosOriginales.Count)
                salidaMensaje.WriteLine("{0,-36} [{1}]", "Texto Buscar", TextBoxTextoBuscar.ZText)
                salidaMensaje.WriteLine("{0,-36} [{1}]", "Texto Reemplazar por", TextBoxReemplazarPor.ZText)
                salidaMensaje.WriteLine("/Eof")
                salidaMensaje.Flush()
                mensaje = salidaMensaje.ToString()
            End Using
            resultadoFuncionValidadoraDatosControl = New ValidationResult(True, mensaje)
        End If
        If listaErrores.Count > 0 Then
            Dim mensaje As String
            Using salidaMensaje As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                salidaMensaje.WriteLine("----")
                salidaMensaje.WriteLine("Funcion Validadora de datos del Form.")
                salidaMensaje.WriteLine("PROBLEMAS - PROBLEMAS - En la Validacion")
                ' Write is used instead of WriteLine because the block messages already contain
                ' their line breaks. The total count follows the list.
                For Each elemento As String In listaErrores
                    salidaMensaje.Write(elemento)
                Next
                salidaMensaje.WriteLine("Encontrados  {0}", listaErrores.Count)
                salidaMensaje.WriteLine("/Eof")
                salidaMensaje.Flush()
                mensaje = salidaMensaje.ToString()
            End Using
            resultadoFuncionValidadoraDatosControl = New ValidationResult(False, mensaje)
        End If
        Return resultadoFuncionValidadoraDatosControl
    End Function
#End Region

#Region "Control OpenFolder Directorio Original"
    ''' <summary>
    ''' Clears everything, then writes the message, so that ZClear does not wipe it.
    ''' </summary>
    Private Sub ControlOpenFolder_ZBotonBorrarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolder.ZBotonBorrarPulsado
        ZClear()
        ControlTextBoxInformesDelProceso.ZText = "[Directorio Inicial] - Borrado por el usuario"
    End Sub
    Private Sub ControlDirectorioDeBusqueda_ZValueChanged(sender As Object, e As RoutedEventArgs)
        ' PathPredefinido writes the text while InitializeComponent is still building the screen,
        ' before the report box and the lists exist; that first value is loaded by the constructor.
        If ControlTextBoxInformesDelProceso Is Nothing Then Return
        AccionCargaDirectorios()
    End Sub
    ''' <summary>
    ''' Returns a failed result without touching the lists when the path is blank. Otherwise it
    ''' refills the originals with the top-level subfolders only (EnumerateDirectories does not
    ''' recurse) and rebuilds the working set from them. For example, a folder with 4 subfolders
    ''' reports "Cargados [4] directorios": the left list shows the 4 copies and the right list is
    ''' emptied. The callers in this control ignore the returned result.
    ''' </summary>
    Private Function AccionCargaDirectorios() As ValidationResult
        Dim respuesta As New ValidationResult(False, "Proceso no ejecutado")

        If String.IsNullOrWhiteSpace(ControlOpenFolder.ZText) Then
            Return respuesta
        Else
            If ColeccionDirectoriosOriginales Is Nothing Then
                ColeccionDirectoriosOriginales = ColeccionDirectoriosOriginalesCO.CreateNew()
            End If

            ' A path that does not exist (for example one still being typed) loads nothing and empties the lists.
            Dim dirOriginal As DirectoryInfo = New DirectoryInfo(ControlOpenFolder.ZText)

            ' The folder is enumerated twice. Any only checks that at least one subfolder exists,
            ' and the loop performs a second enumeration to fill the collection.
            If dirOriginal.Exists AndAlso dirOriginal.EnumerateDirectories.Any Then
                ' Clear keeps the same collection instance. The working set is a separate copy
                ' built afterwards by AccionMostrarDirectoriosOriginalesListView.
                ColeccionDirectoriosOriginales.Clear()
                For Each d As DirectoryInfo In dirOriginal.EnumerateDirectories
                    ColeccionDirectoriosOriginales.Add(d)
                Next
                ControlTextBoxInformesDelProceso.ZText = $"Cargados [{ColeccionDirectoriosOriginales.Count}] directorios "
                respuesta = New ValidationResult(True, $"Cargados [{ColeccionDirectoriosOriginales.Count}] directorios ")
                AccionMostrarDirectoriosOriginalesListView()
            Else
                ' An existing folder without subfolders and a missing path both end here. The
                ' originals become empty, so the validator rejects them until a folder with
                ' subfolders is loaded.
                ColeccionDirectoriosOriginales.Clear()
                AccionMostrarDirectoriosOriginalesListView()
                respuesta = New ValidationResult(False, "El direcorio no tiene ningun subdirectorio")
                ControlTextBoxInformesDelProceso.ZText = respuesta.ErrorContent.ToString
            End If
            Return respuesta
        End If

    End Function

#End Region


#Region "Boton [Buscar Coincidencias]"
    ''' <summary>
    ''' Configures the match task with the originals and both patterns, runs it on a pool thread and
    ''' blocks on Wait. Because the UI thread is blocked, progress reports posted through progress
    ''' only run after this method returns. The result decides whether the working set becomes the
    ''' list of matches.
    ''' </summary>
    Private Function AccionBuscarCoincidencias() As ValidationResult
        semaforoBuscarCoincidencias = False

        Dim resultado As ValidationResult = New ValidationResult(False, "Proceso [Buscar Coincidencias] no ejecutado")

        ' Each search gets a new source, so a cancel from an earlier run does not affect this one.
        ' The collision check and the rename later receive this same token.
        sourceCancellationToken = New CancellationTokenSource()
        TokenCancelacion = sourceCancellationToken.Token
        Dim ObjCambiarNombresDirectorios As BuscarCoincidenciasDirectoriosGalvarelTask = BuscarCoincidenciasDirectoriosGalvarelTask.CreateNew()
        ObjCambiarNombresDirectorios.ValorEntradaColeccionDirectoriosOriginales = ColeccionDirectoriosOriginales
        ObjCambiarNombresDirectorios.ValorEntradaPatronRegExCadenaBuscada = TextBoxTextoBuscar.ZText
        ObjCambiarNombresDirectorios.ValorEntradaPatronRegExReemplazarPor = TextBoxReemplazarPor.ZText

        ObjCambiarNombresDirectorios.SeEscribeElLog = SeEscribenFicherosLog
        ObjCambiarNombresDirectorios.Progress = progress
        ObjCambiarNombresDirectorios.TokenCancelacion = _TokenCancelacion

        Dim tareaEnOtroHilo As New Task(Of ValidationResult)(Function()
                                                                                            ObjCambiarNombresDirectorios.ExecuteTrabajo()
                                                                                            Return ObjCambiarNombresDirectorios.ResultadoValidacion
                                                                                        End Function)

        tareaEnOtroHilo.Start()
        tareaEnOtroHilo.Wait()
        ' The task returns ResultadoValidacion after ExecuteTrabajo, so Result carries the task's
        ' own message, and this method rewraps it in its own result.
        resultado = tareaEnOtroHilo.Result

        ' Empties the collection the lists are currently showing. It is refilled or replaced below
        ' only in the RanToCompletion branch.
        ColeccionDirectoriosParaReemplazarNombre.Clear()

        Dim encontradoFinTarea As Boolean = False
        ControlTextBoxInformesDelProceso.ZTextoInformes = $"Proceso [Buscar Coincidencias]  Esperando finalización"
        ' The loop reads TaskStatus from the task object, not from tareaEnOtroHilo. It stops at
        ' the first of the three terminal states it sees.
        Do
            Select Case ObjCambiarNombresDirectorios.TaskStatus

                Case TaskStatus.RanToCompletion
                    encontradoFinTarea = True
                    Dim informeProceso As String = String.Empty

                    'Hay que comprobar si quedan directorios para reemplazar
                    If ObjCambiarNombresDirectorios.ValorSalidaColeccionParaRenombrar.Count = 0 Then
                        semaforoPuedoEjecutarReemplazar = False

                        'Mostramos toda la lista de originales en la listview
                        AccionCargaDirectorios()

                        AccionMostrarDirectoriosOriginalesListView()

                        Me.TituloColumnaIzquierdo.Header = "Lista de Directorios [Buscar]"


                        Using salidaMensaje As StringWriter = New StringWriter()
                            salidaMensaje.WriteLine("Hay [{0}] Directorios en el directorio", ColeccionDirectoriosOriginales.Count)
                            salidaMensaje.WriteLine("NINGUN directorio cumple la condion [Buscar]")
                            salidaMensaje.WriteLine("Buscar........ [{0}]", TextBoxTextoBuscar.ZText)
                            salidaMensaje.WriteLine("Reemplazar por [{0}]", TextBoxReemplazarPor.ZText)

                            If resultado.ErrorContent Is Nothing OrElse String.IsNullOrWhiteSpace(resultado.ErrorContent.ToString) Then
                                ControlTextBoxInformesDelProceso.ZTextoInformes = "No hay descripcion"
                            Else
                                ControlTextBoxInformesDelProceso.ZTextoInformes = resultado.ErrorContent.ToString
                            End If

                            salidaMensaje.Flush()
                            informeProceso = salidaMensaje.ToString()
                        End Using
                        ControlTextBoxInformesDelProceso.ZTextoInformes = informeProceso

                        resultado = New ValidationResult(False, informeProceso)
                    Else
                        ' Example: with 10 originals of which 3 match, the working set becomes the
                        ' 3-item output collection. Both lists show it, with old names on the left
                        ' and new names on the right, and the True flag enables the collision
                        ' check.
                        semaforoBuscarCoincidencias = True
                        ColeccionDirectoriosParaReemplazarNombre = ObjCambiarNombresDirectorios.ValorSalidaColeccionParaRenombrar
                        AccionMostrardirectorioseleccionadosToListView(ObjCambiarNombresDirectorios.ValorSalidaColeccionParaRenombrar)
                        Me.TituloColumnaIzquierdo.Header = "Lista de Directorios [Buscar]"

                        Using salidaMensaje As StringWriter = New StringWriter()
                            salidaMensaje.WriteLine("Hay [{0}] Directorios en el directorio", ColeccionDirectoriosOriginales.Count)
                            salidaMensaje.WriteLine("Se han encontrado [{0}] Directorios que cumplen la condicon [Buscar]", ColeccionDirectoriosParaReemplazarNombre.Count)
                            salidaMensaje.WriteLine("Buscar........ [{0}]", TextBoxTextoBuscar.ZText)
                            salidaMensaje.WriteLine("Reemplazar por [{0}]", TextBoxReemplazarPor.ZText)


                            If resultado.ErrorContent Is Nothing OrElse String.IsNullOrWhiteSpace(resultado.ErrorContent.ToString) Then
                                salidaMensaje.WriteLine("No hay descripcion")
                            Else
                                salidaMensaje.WriteLine(resultado.ErrorContent.ToString)
                            End If
                            salidaMensaje.Flush()
                            informeProceso = salidaMensaje.ToString()
                        End Using
                        resultado = New ValidationResult(True, informeProceso)
                        ControlTextBoxInformesDelProceso.ZTextoInformes = informeProceso
                    End If
                    'Continuamos
                Case TaskStatus.Faulted
                    encontradoFinTarea = True
                    If resultado.ErrorContent Is Nothing OrElse String.IsNullOrWhiteSpace(resultado.ErrorContent.ToString) Then
                        ControlTextBoxInformesDelProceso.ZTextoInformes = "Excepcion no controlada no esta descrita"
                    Else
                        ControlTextBoxInformesDelProceso.ZTextoInformes = resultado.ErrorContent.ToString
                    End If
                Case TaskStatus.Canceled
                    encontradoFinTarea = True
                    If resultado.ErrorContent Is Nothing OrElse String.IsNullOrWhiteSpace(resultado.ErrorContent.ToString) Then
                        ControlTextBoxInformesDelProceso.ZTextoInformes = "El usuario ha cancelado la operacion y no descibe el motivo"
                    Else
                        ControlTextBoxInformesDelProceso.ZTextoInformes = resultado.ErrorContent.ToString
                    End If
            End Select
        Loop Until encontradoFinTarea

        Return resultado

    End Function
#End Region

#Region "Boton [Busqueda Nombres repetidos]"
    ''' <summary>
    ''' Hands the working set to the collision task, together with the shared progress and the token
    ''' from the last search, and blocks on Wait just as the search does. Only a task that reports
    ''' IsValid sets the flag that enables the rename.
    ''' </summary>
    Private Function AccionBuscarNombresRepetidos() As ValidationResult

        semaforoResultadoBotonBuscarNombresRepetidos = False

        Dim resultado As ValidationResult = New ValidationResult(False, "Proceso [Buscar Repetidos] no ejecutado")
        Dim objGalvarelTask As BuscarColisionesDeNombresDirectoriosGalvarelTask = BuscarColisionesDeNombresDirectoriosGalvarelTask.CreateNew()
        objGalvarelTask.ValorEntradaColeccionParaRenombrar = ColeccionDirectoriosParaReemplazarNombre

        objGalvarelTask.Progress = progress
        objGalvarelTask.TokenCancelacion = _TokenCancelacion

        objGalvarelTask.SeEscribeElLog = SeEscribenFicherosLog

        Dim tareaEnOtroHilo As New Task(Of ValidationResult)(Function()
                                                                                            objGalvarelTask.ExecuteTrabajo()
                                                                                            Return objGalvarelTask.ResultadoValidacion
                                                                                        End Function)

        tareaEnOtroHilo.Start()
        tareaEnOtroHilo.Wait()
        resultado = tareaEnOtroHilo.Result

        Dim encontradoFinTarea As Boolean = False
        ControlTextBoxInformesDelProceso.ZTextoInformes = $"Proceso [Buscar Repetidos]  Esperando finalización"

        ' Wait has already returned, so the status is final. The loop runs on the UI thread, which
        ' owns the rename flag and the working set, and the function returns the result it builds.
        Me.Dispatcher.Invoke(
            Sub()
                Do
                    Select Case objGalvarelTask.TaskStatus

                        ' Both lists get the task's input collection, the working set itself,
                        ' before the message and again after it. Both sides therefore show it
                        ' whatever the verdict.
                        Case TaskStatus.RanToCompletion
                            encontradoFinTarea = True

                            AccionMostrardirectorioseleccionadosToListView(objGalvarelTask.ValorEntradaColeccionParaRenombrar)

                            Dim informeProceso As String

                            ' The verdict comes from the task object's IsValid, not from
                            ' resultado.IsValid. resultado only supplies the description text.
                            If objGalvarelTask.IsValid Then
                                'Continuamos
                                Using salidaMensaje As StringWriter = New StringWriter()
                                    salidaMensaje.WriteLine("No hay problemas con los nombres ")
                                    If resultado.ErrorContent Is Nothing OrElse String.IsNullOrWhiteSpace(resultado.ErrorContent.ToString) Then
                                        salidaMensaje.WriteLine("No hay descripcion")
                                    Else
                                        salidaMensaje.WriteLine(resultado.ErrorContent.ToString)
                                    End If
                                    salidaMensaje.Flush()
                                    informeProceso = salidaMensaje.ToString()
                                End Using
                                resultado = New ValidationResult(True, informeProceso)
                                ControlTextBoxInformesDelProceso.ZText = informeProceso


                                semaforoResultadoBotonBuscarNombresRepetidos = True
                            End If
                            If Not objGalvarelTask.IsValid Then
                                'No continuamos
                                Using salidaMensaje As StringWriter = New StringWriter()
                                    salidaMensaje.WriteLine("PROBLEMA - hay problemas con los nombres ")
                                    If resultado.ErrorContent Is Nothing OrElse String.IsNullOrWhiteSpace(resultado.ErrorContent.ToString) Then
                                        salidaMensaje.WriteLine("No hay descripcion")
                                    Else
                                        salidaMensaje.WriteLine(resultado.ErrorContent.ToString)
                                    End If
                                    salidaMensaje.Flush()
                                    informeProceso = salidaMensaje.ToString()
                                End Using
                                resultado = New ValidationResult(False, informeProceso)
                                ControlTextBoxInformesDelProceso.ZText = informeProceso
                            End If
                            AccionMostrardirectorioseleccionadosToListView(objGalvarelTask.ValorEntradaColeccionParaRenombrar)


                        ' After a fault or cancellation the working set is copied again from the
                        ' originals, which discards the search matches.
                        ' semaforoBuscarCoincidencias is left unchanged here.
                        Case TaskStatus.Faulted
                            encontradoFinTarea = True
                            If resultado.ErrorContent Is Nothing OrElse String.IsNullOrWhiteSpace(resultado.ErrorContent.ToString) Then
                                ControlTextBoxInformesDelProceso.ZText = "Excepcion no controlada no esta descrita"
                            Else
                                ControlTextBoxInformesDelProceso.ZText = resultado.ErrorContent.ToString
                            End If
                            AccionMostrarDirectoriosOriginalesListView()

                        Case TaskStatus.Canceled
                            encontradoFinTarea = True
                            If resultado.ErrorContent Is Nothing OrElse String.IsNullOrWhiteSpace(resultado.ErrorContent.ToString) Then
                                ControlTextBoxInformesDelProceso.ZText = "El usuario ha cancelado la operacion y no descibe el motivo"
                            Else
                                ControlTextBoxInformesDelProceso.ZText = resultado.ErrorContent.ToString
                            End If
                            AccionMostrarDirectoriosOriginalesListView()

                    End Select
                Loop Until encontradoFinTarea
            End Sub
        )


        Return resultado


    End Function
#End Region

#Region "Boton Ejecutar"
    ''' <summary>
    ''' Sets up the rename task with the working set, the log flag, the progress and the token.
    ''' ExecuteTrabajo runs on a pool thread under Await, so the UI thread stays free and progress
    ''' appears while the rename runs. A second pool task then reads the final status.
    ''' RanToCompletion keeps the task's own IsValid, while Faulted and Canceled force a failed
    ''' result.
    ''' </summary>
    Private Async Function AccionSoloRenameDirectorios() As Task(Of ValidationResult)
        Dim resultado As ValidationResult = New ValidationResult(False, "Proceso [RenameDirectorios] no ejecutado")

        ControlTextBoxInformesDelProceso.ZTextoInformes = "Proceso [RenameDirectorios]  Iniciado"

        Me.ObjRename = RenameDirectoriosSeleccionadosGalvarelTask.CreateNew()

        ObjRename.ValorEntradaColeccionDirectoriosParaReemplazarNombre = ColeccionDirectoriosParaReemplazarNombre
        ObjRename.SeEscribeElLog = Me.SeEscribenFicherosLog
        ObjRename.Progress = progress
        ' This is the token of the last search's source, which the Cancel button cancels, as long
        ' as the property has not been reassigned from outside.
        ObjRename.TokenCancelacion = TokenCancelacion

        Await Task.Run(Sub() ObjRename.ExecuteTrabajo())

        ControlTextBoxInformesDelProceso.ZTextoInformes = $"Proceso [RenameDirectorios]  Esperando finalización"

        Await Task.Run(
          Sub()
              Dim encontradoFinTarea As Boolean = False
              Do
                  Select Case ObjRename.TaskStatus
                      Case TaskStatus.RanToCompletion
                          Dim mensaje As String

                          If ObjRename.ResultadoValidacion.ErrorContent Is Nothing OrElse String.IsNullOrWhiteSpace(ObjRename.ResultadoValidacion.ErrorContent.ToString) Then
                              mensaje = "Proceso [RenameDirectorios] Ok"
                          Else
                              mensaje = ObjRename.ResultadoValidacion.ErrorContent.ToString
                          End If
                          ControlTextBoxInformesDelProceso.ZTextoInformes = mensaje
                          ' A run that completes can still report failure, because IsValid is
                          ' taken from the task's own result and not assumed True.
                          resultado = New ValidationResult(ObjRename.ResultadoValidacion.IsValid, mensaje)
                          encontradoFinTarea = True

                      Case TaskStatus.Faulted
                          Dim mensaje As String

                          If ObjRename.ResultadoValidacion.ErrorContent Is Nothing OrElse String.IsNullOrWhiteSpace(ObjRename.ResultadoValidacion.ErrorContent.ToString) Then
                              mensaje = "[RenameDirectorios] Excepcion no controlada no esta descrita"
                          Else
                              mensaje = ObjRename.ResultadoValidacion.ErrorContent.ToString
                          End If
                          ControlTextBoxInformesDelProceso.ZText = mensaje
                          resultado = New ValidationResult(False, mensaje)
                          encontradoFinTarea = True
                      Case TaskStatus.Canceled
                          Dim mensaje As String

                          If ObjRename.ResultadoValidacion.ErrorContent Is Nothing OrElse String.IsNullOrWhiteSpace(ObjRename.ResultadoValidacion.ErrorContent.ToString) Then
                              mensaje = "[RenameDirectorios] El usuario ha cancelado la operacion y no descibe el motivo"
                          Else
                              mensaje = ObjRename.ResultadoValidacion.ErrorContent.ToString
                          End If
                          ControlTextBoxInformesDelProceso.ZText = mensaje
                          resultado = New ValidationResult(False, mensaje)
                          encontradoFinTarea = True
                  End Select

              Loop Until encontradoFinTarea

          End Sub
        )

        Return resultado

    End Function
    ''' <summary>
    ''' Validates again, locks every button except Cancel, clears the flags and awaits the rename.
    ''' Afterwards it re-enables the buttons, resets the form while keeping the path and both
    ''' patterns, reloads from disk and shows the rename's message. If validation fails, nothing is
    ''' locked and only the errors are shown.
    ''' </summary>
    Private Async Function AccionBotonEjecutar() As Task(Of ValidationResult)

        Dim resultadoFuncionValidadoraDatosControl As ValidationResult = AccionFuncionValidadoraDatosControl()
        If resultadoFuncionValidadoraDatosControl.IsValid Then
            Me.ButtonRecargarDirectorios.IsEnabled = False
            Me.ButtonBuscarCoincidencias.IsEnabled = False
            Me.ButtonBuscarNombresRepetidos.IsEnabled = False
            Me.ButtonRename.IsEnabled = False
            Me.ButtonCancelar.IsEnabled = True
            Me.ButtonClose.IsEnabled = False

            valorCanExecuteBotonCancelar = True

            semaforoBuscarCoincidencias = False
            semaforoResultadoBotonBuscarNombresRepetidos = False
            semaforoPuedoEjecutarReemplazar = False


            valorCanExecuteBotonCancelar = True
            valorCanExecuteBotonTerminar = False

            ' The Await resumes on the UI thread, because the call started there and no
            ' ConfigureAwait is used, so the control updates that follow run on the right thread.
            resultadoFuncionValidadoraDatosControl = Await AccionSoloRenameDirectorios()
            valorCanExecuteBotonCancelar = False

            Me.ButtonRecargarDirectorios.IsEnabled = True
            Me.ButtonBuscarCoincidencias.IsEnabled = True
            Me.ButtonBuscarNombresRepetidos.IsEnabled = True
            Me.ButtonRename.IsEnabled = True
            Me.ButtonCancelar.IsEnabled = True
            Me.ButtonClose.IsEnabled = True

            Dim rutaDirectorio As String = ControlOpenFolder.ZText
            Dim textoBuscar As String = TextBoxTextoBuscar.ZText
            Dim textoReemplazarPor As String = TextBoxReemplazarPor.ZText
            ' ZClear empties the path and the patterns, and the saved values are written back
            ' right after. The restored pattern texts reach the ZValueChanged handlers, which
            ' reset the flags again.
            ZClear()

            ControlOpenFolder.ZText = rutaDirectorio
            TextBoxTextoBuscar.ZText = textoBuscar
            TextBoxReemplazarPor.ZText = textoReemplazarPor

            ' Reads the folder from disk again, so the originals and the working set now carry the
            ' new names, not the DirectoryInfo objects from before the rename.
            Me.AccionCargaDirectorios()
            ' Written last, so the reload and the restored texts do not overwrite it. Every path in
            ' AccionSoloRenameDirectorios builds a result with a message, so ErrorContent is set here.
            Me.ControlTextBoxInformesDelProceso.ZText = resultadoFuncionValidadoraDatosControl.ErrorContent.ToString

        Else
            ' No button was disabled on this path, so only the validator's error text needs to be
            ' shown.
            Me.ControlTextBoxInformesDelProceso.ZText = resultadoFuncionValidadoraDatosControl.ErrorContent.ToString
        End If

        Return resultadoFuncionValidadoraDatosControl

    End Function

#End Region
#Region "Boton [Cancelar]"
    ''' <summary>
    ''' Cancellation is cooperative: Cancel only signals the token, and the reset below runs at
    ''' once, whether or not the task has stopped. During a rename, AccionBotonEjecutar still
    ''' resumes after its Await and does its own reset and reload, replacing this message with the
    ''' rename result. ZClear drops the flags, so the next run has to start with a search, which
    ''' creates a new source.
    ''' </summary>
    Private Sub AccionBotonCancelar()
        sourceCancellationToken.Cancel()

        Me.ButtonRecargarDirectorios.IsEnabled = True
        Me.ButtonBuscarCoincidencias.IsEnabled = True
        Me.ButtonBuscarNombresRepetidos.IsEnabled = True
        Me.ButtonRename.IsEnabled = True
        Me.ButtonCancelar.IsEnabled = True
        Me.ButtonClose.IsEnabled = True

        valorCanExecuteBotonCancelar = False

        ' The path and both patterns are saved so that the user does not have to type them again
        ' after ZClear.
        Dim rutaDirectorio As String = ControlOpenFolder.ZText
        Dim textoBuscar As String = TextBoxTextoBuscar.ZText
        Dim textoReemplazarPor As String = TextBoxReemplazarPor.ZText
        ZClear()

        ControlOpenFolder.ZText = rutaDirectorio
        TextBoxTextoBuscar.ZText = textoBuscar
        TextBoxReemplazarPor.ZText = textoReemplazarPor

        ControlTextBoxInformesDelProceso.ZActualizaDatosProcesoTerminado(Nothing)
        ControlTextBoxInformesDelProceso.ZText = "Boton Cancelar pulsado."

    End Sub

#End Region

#Region "Gestion del Menu de ListView Izquierdo"
    ''' <summary>
    ''' UseShellExecute passes the folder path to the shell, which opens it in the default file
    ''' browser. Disposing the Process object afterwards releases only the handle, not the window
    ''' that was opened. The path is the old one, from DirectorioViejoDI.
    ''' </summary>
    Private Sub ListViewListaDirectoriosOriginales_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles ListViewListaDirectoriosOriginales.MouseDoubleClick
        Dim elementoDelModeloSeleccionado As UnItemColeccionDirectorios = CType(CType(sender, ListView).SelectedItem, UnItemColeccionDirectorios)
        If elementoDelModeloSeleccionado Is Nothing Then Return
        Me.ControlTextBoxInformesDelProceso.ZText = elementoDelModeloSeleccionado.ToInforme

        Using p As New Process()
            With p
                .StartInfo.FileName = elementoDelModeloSeleccionado.DirectorioViejoDI.FullName
                .StartInfo.UseShellExecute = True
                .StartInfo.CreateNoWindow = True
                .Start()
            End With
        End Using
        e.Handled = True
    End Sub
    ''' <summary>
    ''' The same action as a double-click, taken from the left list's selection. Because the
    ''' selections are mirrored, a row chosen on the right is selected here too.
    ''' </summary>
    Private Sub EditLVCM_Click(sender As Object, e As RoutedEventArgs)
        Dim elementoDelModeloSeleccionado As UnItemColeccionDirectorios = CType(ListViewListaDirectoriosOriginales.SelectedItem, UnItemColeccionDirectorios)
        If elementoDelModeloSeleccionado Is Nothing Then Return
        Me.ControlTextBoxInformesDelProceso.ZText = elementoDelModeloSeleccionado.ToInforme

        Using p As New Process()
            With p
                .StartInfo.FileName = elementoDelModeloSeleccionado.DirectorioViejoDI.FullName
                .StartInfo.UseShellExecute = True
                .StartInfo.CreateNoWindow = True
                .Start()
            End With
        End Using
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Copies the old folder name into the search box through ZSelectedText, so the user can build
    ''' a pattern from a real name.
    ''' </summary>
    Private Sub BuscarLVCM_Click(sender As Object, e As RoutedEventArgs)
        Dim elementoDelModeloSeleccionado As UnItemColeccionDirectorios = CType(ListViewListaDirectoriosOriginales.SelectedItem, UnItemColeccionDirectorios)
        If elementoDelModeloSeleccionado Is Nothing Then Return
        Me.ControlTextBoxInformesDelProceso.ZText = elementoDelModeloSeleccionado.ToInforme

        Me.TextBoxTextoBuscar.ZSelectedText = elementoDelModeloSeleccionado.DirectorioViejoDI.Name

    End Sub
    ''' <summary>
    ''' Removes the item from the working set only. The originals keep it, so a reload or a pattern
    ''' edit brings it back. Both lists are rebound to the working set, and the flags are not
    ''' changed.
    ''' </summary>
    Private Sub RemoveLVCM_Click(sender As Object, e As RoutedEventArgs)
        Dim listview As ListView = ListViewListaDirectoriosOriginales
        If listview.SelectedItem IsNot Nothing Then
            Dim elementoDelModeloSeleccionado As UnItemColeccionDirectorios = CType(listview.SelectedItem, UnItemColeccionDirectorios)
            ' Remove returns False when the selected object is not in the working set. In that
            ' case the lists are left as they are.
            If ColeccionDirectoriosParaReemplazarNombre.Remove(elementoDelModeloSeleccionado) Then
                AccionMostrardirectorioseleccionadosToListView(ColeccionDirectoriosParaReemplazarNombre)
            End If
        End If
    End Sub
#End Region

#Region "Sincronizacion de los scrollbar entre las 2 listas"
    ''' <summary>
    ''' Copies both offsets of the original list's viewer onto the other viewer. The flag makes the
    ''' resulting ScrollChanged on the other viewer skip, and Handled stops the event from bubbling
    ''' to outer elements.
    ''' </summary>
    Private Sub ScrollViewerListaOriginal_ScrollChanged(sender As Object, e As ScrollChangedEventArgs) Handles ScrollViewerListaOriginal.ScrollChanged
        If Not SemaforoScrollChanged Then
            SemaforoScrollChanged = True
            If TypeOf sender Is ScrollViewer AndAlso CType(sender, ScrollViewer) Is ScrollViewerListaOriginal Then ScrollViewerListaModificada.ScrollToVerticalOffset(e.VerticalOffset)
            If TypeOf sender Is ScrollViewer AndAlso CType(sender, ScrollViewer) Is ScrollViewerListaOriginal Then ScrollViewerListaModificada.ScrollToHorizontalOffset(e.HorizontalOffset)
            SemaforoScrollChanged = False
            e.Handled = True 'Since multiple ones may be subscribed & ScrollChanged event is quite overused
        End If
    End Sub

    ''' <summary>
    ''' The mirror of the handler above: scrolling the converted list moves the original list. The
    ''' same shared flag guards both directions.
    ''' </summary>
    Private Sub ScrollViewerListaModificada_ScrollChanged(sender As Object, e As ScrollChangedEventArgs) Handles ScrollViewerListaModificada.ScrollChanged
        If Not SemaforoScrollChanged Then
            SemaforoScrollChanged = True
            If TypeOf sender Is ScrollViewer AndAlso CType(sender, ScrollViewer) Is ScrollViewerListaModificada Then ScrollViewerListaOriginal.ScrollToVerticalOffset(e.VerticalOffset)
            If TypeOf sender Is ScrollViewer AndAlso CType(sender, ScrollViewer) Is ScrollViewerListaModificada Then ScrollViewerListaOriginal.ScrollToHorizontalOffset(e.HorizontalOffset)
            SemaforoScrollChanged = False
            e.Handled = True 'Since multiple ones may be subscribed & ScrollChanged event is quite overused
        End If
    End Sub

#Region "Sincronizacion de las vistas al seleccionar los elementos"
    ''' <summary>
    ''' Selecting a row on the left selects the same object on the right. This works because both
    ''' lists bind one collection after a search or a Remove. When the right list has no source, the
    ''' assignment selects nothing there.
    ''' </summary>
    Private Sub ListViewListaDirectoriosOriginales_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ListViewListaDirectoriosOriginales.SelectionChanged
        If Not SemaforoScrollChanged Then
            SemaforoScrollChanged = True
            Dim view As ListView = CType(sender, ListView)

            ListViewListaDirectoriosConNombreConvertido.SelectedItem = view.SelectedItem

            SemaforoScrollChanged = False
            e.Handled = True 'Just kind of aggressively reducing subsequent calls
        End If
    End Sub
    ''' <summary>
    ''' Mirrors a selection made on the right list onto the left list. The shared flag stops the
    ''' left handler from echoing it back.
    ''' </summary>
    Private Sub ListViewListaDirectoriosConNombreConvertido_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ListViewListaDirectoriosConNombreConvertido.SelectionChanged
        If Not SemaforoScrollChanged Then
            SemaforoScrollChanged = True
            Dim view As ListView = CType(sender, ListView)

            Dim objetoElegido As UnItemColeccionDirectorios = CType(view.SelectedItem, UnItemColeccionDirectorios)

            ListViewListaDirectoriosOriginales.SelectedItem = view.SelectedItem

            SemaforoScrollChanged = False
            e.Handled = True 'Just kind of aggressively reducing subsequent calls
        End If
    End Sub

#End Region

#End Region

End Class
