' Checks that a copy of a directory tree matches its origin. It lists the directories and files of
' the origin and copy folders, pairs them by path relative to each start folder, and writes every
' match, missing item, orphan and size difference to two reports. CanExecute runs validation and
' raises CanExecuteChanged when the outcome changes; ExecuteTrabajo calls it, and only on valid
' input runs HacerLaTareaTask, which returns once the whole comparison has finished. Progress goes
' to an optional IProgress, and cancellation is polled from a CancellationToken; both are given
' only through the four-argument constructor. ResultadoValidacion keeps the outcome of the last
' validation or run, while TaskStatus and IsBusy mirror the run's stage for the UI.
Imports System.IO
Imports System.Threading
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Directorios
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Numeros
Imports Wpf_Dll_Libreria_2024.Util.Ficheros.Busquedas

''' <summary>
''' GALVAREL: Command Query Separation
''' TAP: TaskBasedAsynchronousPattern - patrón asíncrono basado en tareas(1)
''' EAP: EventBasedAsynchronousPattern - patrón asíncrono basado en eventos(2)
''' </summary>
Public Class TrabajoComprobacionCopiasDirectoriosTaskGALVAREL
    Implements ICommandSencilla
    Implements IDisposable

    ''' <summary>
    ''' Start folders of the comparison. File paths are made relative to their FullName in
    ''' HacerLaTareaTask, so both must be set before a run.
    ''' </summary>
    Public Property EntradaDirectorioOrigen As DirectoryInfo
    Public Property EntradaDirectorioDestino As DirectoryInfo

    ''' <summary>
    ''' Main report. Every stage, match and problem is written here; it is reset at the start of
    ''' each run and saved in Finally.
    ''' </summary>
    Private _SalidaInformeProcesoComprobacion As ILogParaInformes2025
    Public ReadOnly Property SalidaInformeProcesoComprobacion As ILogParaInformes2025
        Get
            Return Me._SalidaInformeProcesoComprobacion
        End Get
    End Property

    ''' <summary>
    ''' Second report that receives only failure audits and errors, so a run that finds no problem
    ''' writes no entries to it.
    ''' </summary>
    Private _SalidaInformeLogErroresEnCopiaFicheros As ILogParaInformes2025
    Public ReadOnly Property SalidaInformeLogErroresEnCopiaFicheros As ILogParaInformes2025
        Get
            Return Me._SalidaInformeLogErroresEnCopiaFicheros
        End Get
    End Property

    ''' <summary>
    ''' Flushes the main report before ToString so the text includes entries still buffered. After
    ''' Dispose the report is Nothing, and this getter throws a NullReferenceException.
    ''' </summary>
    Public ReadOnly Property SalidaInformeResumen As String
        Get
            Me.SalidaInformeProcesoComprobacion.Flush()
            Return Me.SalidaInformeProcesoComprobacion.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Plain properties set step by step inside HacerLaTareaTask; no Task object stands behind
    ''' them.
    ''' </summary>
    Public Property TaskStatus As TaskStatus
    Public Property IsBusy As Boolean
    Public Property ProcentajeEvento As PorcentajeRealizadoEventArgs

    ''' <summary>
    ''' Base constructor used by every other constructor and factory. Field initializers run before
    ''' this body, so TokenCancelacion first holds the token of the private source and is then set
    ''' to Nothing. For the CancellationToken structure, Nothing is the default token, which can
    ''' never be canceled.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
        'Create Task Estado Inicial
        Me.EntradaDirectorioOrigen = Nothing
        Me.EntradaDirectorioDestino = Nothing

        ' Each instance creates its own pair of reports once, here; later runs reuse them through
        ' Reset.
        Me._SalidaInformeProcesoComprobacion = InformeLogCopiaDirectorios.CreateNew()
        Me._SalidaInformeLogErroresEnCopiaFicheros = InformeLogErroresEnCopiaDirectorios.CreateNew()

        'Task
        Me.InformeProgreso = Nothing
        ' Only the four-argument constructor replaces this default token and the Nothing progress
        ' reporter. Objects built by CreateNew, Create or the two-argument constructor therefore
        ' run without progress reports and cannot be canceled.
        Me.TokenCancelacion = Nothing
        Me.TaskStatus = TaskStatus.WaitingForActivation
        Me.IsBusy = False

    End Sub
    ''' <summary>
    ''' Creates an instance with no folders; both must be assigned before a run, because
    ''' HacerLaTareaTask reads their FullName.
    ''' </summary>
    Public Shared Function CreateNew() As TrabajoComprobacionCopiasDirectoriosTaskGALVAREL
        Return New TrabajoComprobacionCopiasDirectoriosTaskGALVAREL()
    End Function
    ''' <summary>
    ''' Factory equivalent of the two-argument constructor, needed because the parameterless
    ''' constructor is Protected.
    ''' </summary>
    Public Shared Function Create(paramEntradaDirectorioOrigen As DirectoryInfo, paramEntradaDirectorioDestino As DirectoryInfo) As TrabajoComprobacionCopiasDirectoriosTaskGALVAREL
        Dim resultado = New TrabajoComprobacionCopiasDirectoriosTaskGALVAREL()
        resultado.EntradaDirectorioOrigen = paramEntradaDirectorioOrigen
        resultado.EntradaDirectorioDestino = paramEntradaDirectorioDestino
        Return resultado
    End Function
    Public Sub New(paramEntradaDirectorioOrigen As DirectoryInfo, paramEntradaDirectorioDestino As DirectoryInfo)
        Me.New()
        Me.EntradaDirectorioOrigen = paramEntradaDirectorioOrigen
        Me.EntradaDirectorioDestino = paramEntradaDirectorioDestino
    End Sub
    ''' <summary>
    ''' The only constructor that wires progress and cancellation. The token is stored as given,
    ''' polled by HacerLaTareaTask, and passed to each of the four searchers.
    ''' </summary>
    Public Sub New(paramEntradaDirectorioOrigen As DirectoryInfo, paramEntradaDirectorioDestino As DirectoryInfo,
                   paramProgress As IProgress(Of PorcentajeRealizadoEventArgs), paramTokenCancelacion As CancellationToken)
        Me.New()
        Me.EntradaDirectorioOrigen = paramEntradaDirectorioOrigen
        Me.EntradaDirectorioDestino = paramEntradaDirectorioDestino
        'Objeto comunicacion
        Me.InformeProgreso = paramProgress
        Me.TokenCancelacion = paramTokenCancelacion
    End Sub

    Private sourceCancellationToken As New System.Threading.CancellationTokenSource()
    ''' <summary>
    ''' Initialized before the constructor body runs. The base constructor then sets it to Nothing,
    ''' so this initial value does not survive construction.
    ''' </summary>
    Private TokenCancelacion As CancellationToken = Me.sourceCancellationToken.Token

    ''' <summary>
    ''' Starts invalid with a "not executed" message, so IsValid is False until Validate or
    ''' HacerLaTareaTask replaces it.
    ''' </summary>
    Public Property ResultadoValidacion As New ValidationResult(False, "Proceso [Validate] no ejecutado")
    ''' <summary>
    ''' Validación solo de los datos de entrada 
    ''' </summary>
    Public Function Validate() As ValidationResult
        Dim resultado As ValidationResult
        ' The rule receives this whole object and the current culture. The Using block disposes
        ' the rule right afterwards; only its ValidationResult is kept.
        Using miRegla = New TrabajoComprobacionCopiasDirectoriosValidationRule()
            resultado = miRegla.Validate(Me, System.Globalization.CultureInfo.CurrentCulture)
        End Using
        ' Stored here because IsValid and AuxDisparararErrorExecute read the result from this
        ' property afterwards.
        Me.ResultadoValidacion = resultado
        Return Me.ResultadoValidacion
    End Function

    Public ReadOnly Property IsValid As Boolean
        Get
            ' ResultadoValidacion has a public setter and can be set to Nothing by a caller; that
            ' case counts as invalid.
            If Me.ResultadoValidacion Is Nothing Then
                Return False
            Else
                Return Me.ResultadoValidacion.IsValid
            End If
        End Get
    End Property
    Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged
    ''' <summary>
    ''' Remembers the last CanExecute outcome. It starts True, so the first call that finds invalid
    ''' input raises CanExecuteChanged, while a first call that finds valid input raises nothing.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True
    ''' <summary>
    ''' Always re-runs Validate, so each call also overwrites ResultadoValidacion. CanExecuteChanged
    ''' fires only when the outcome differs from the previous call, e.g. True then False raises it
    ''' once, and False then False raises nothing.
    ''' </summary>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
        Dim resultado As Boolean = True
        Me.Validate()
        resultado = Me.IsValid
        If Not Equals(Me.campoCanExecuteAnterior, resultado) Then
            Me.campoCanExecuteAnterior = resultado
            RaiseEvent CanExecuteChanged(Me, New EventArgs)
        End If
        Return resultado
    End Function

    ''' <summary>
    '''  Objeto de comunicacion "Hilo->Interfaz Usr"(2) 
    ''' </summary>
    Private ReadOnly InformeProgreso As IProgress(Of PorcentajeRealizadoEventArgs)

    ''' <summary>
    ''' Se hace las cosas BIEN 
    ''' TAP: TaskBasedAsynchronousPattern - patrón asíncrono basado en tareas(1)
    ''' </summary>
    Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
        ' Invalid input never reaches the comparison, because AuxDisparararErrorExecute throws. On
        ' valid input the ValidationResult returned by HacerLaTareaTask is discarded here, so
        ' callers read it from ResultadoValidacion.
        If Not Me.CanExecute() Then
            Me.AuxDisparararErrorExecute()
            Return
        End If
        HacerLaTareaTask()
    End Sub
    ''' <summary>
    ''' Reports a validation failure three ways, in this order: an error entry in the application
    ''' log, a message window, then an ArgumentException with the same text. It relies on
    ''' ResultadoValidacion having just been set by Validate inside CanExecute.
    ''' </summary>
    Private Sub AuxDisparararErrorExecute()
        Dim mensajeError = Me.ResultadoValidacion.ErrorContent.ToString()
        'Incluida en el LOgging
        Using miLoginSencillo = New LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod().Module.Name)
            ' A log instance is created per call, named after the module that contains this
            ' method, and disposed right after the single entry.
            miLoginSencillo.WriteEntryError(mensajeError)
        End Using

        Dim miMensajeError = New Wpf_Dll_Libreria_2024.WindowMuestraMensaje() With {
                                                                                 .ZMensaje = mensajeError
                                                                                }
        miMensajeError.Show()

        ' The window is shown before the throw, so it has already been opened when the caller
        ' receives the exception.
        Throw New ArgumentException(mensajeError)
    End Sub

    ''' <summary>
    ''' Runs the comparison without validating first, so a direct call bypasses CanExecute. Steps in
    ''' order: reset both reports, read four listings, drop the two start folders, pair directories,
    ''' report leftovers, and then, only when no directory problem was found, pair files and check
    ''' their sizes. Every exit goes through Finally, including cancellation by Exit Try and
    ''' exceptions; Finally clears IsBusy, saves both reports and stores the result.
    ''' </summary>
    Public Function HacerLaTareaTask() As ValidationResult
        Dim resultado As New ValidationResult(False, "Proceso [HacerLaTarea] no ejecutado")
        Dim esHuboError As Boolean = False
        Dim mensajeCadena As String = String.Empty

        Dim valorParcial As Integer = 0
        Dim valor100Por100 As Integer = 100
        ' A single progress object is created here and then updated and reported again for every
        ' event. valorParcial counts the reported events, and valor100Por100 is the moving
        ' maximum.
        Dim miProcentaje = New PorcentajeRealizadoEventArgs(valorParcial, valor100Por100, mensajeCadena)
        ' Both reports are cleared before anything is written, so each run starts from empty logs;
        ' the previous run's entries remain only in what Finally saved then.
        Me.SalidaInformeProcesoComprobacion.Reset()
        Me.SalidaInformeLogErroresEnCopiaFicheros.Reset()
        Me.SalidaInformeProcesoComprobacion.WriteEntryInfo("Borrando los informes")

        'Muestra el estado del ultimo proceso
        Me.TaskStatus = TaskStatus.Created
        Me.IsBusy = True
        ' The status enum name, e.g. "Created", is logged so the report records each stage of the
        ' run.
        mensajeCadena = Me.TaskStatus.ToString()
        Me.SalidaInformeProcesoComprobacion.WriteEntryInfo(mensajeCadena)

        'Modificado el estado a WaitingTo para que pueda aparecer en en la UI 
        'Necesario porque la UI no puede verlo usando la variable .IsBusy
        Me.TaskStatus = TaskStatus.WaitingToRun
        Me.TaskStatus = TaskStatus.WaitingToRun
        Me.IsBusy = True
        mensajeCadena = Me.TaskStatus.ToString()
        Me.SalidaInformeProcesoComprobacion.WriteEntryInfo(mensajeCadena)

        'Inicia tarea
        Try
            Me.TaskStatus = TaskStatus.Running
            Me.IsBusy = True
            mensajeCadena = Me.TaskStatus.ToString()
            Me.SalidaInformeProcesoComprobacion.WriteEntryInfo(mensajeCadena)

            ' ------------------------------------------------------------------------------------
            'Leemos los ficheros y directorios del directorio ORIGEN: 
            ' ------------------------------------------------------------------------------------
            '   Leemos los directorios 
            Dim paramOpcionesDeBusqueda = OpcionesDeBusquedaVO.CreateNew()
            ' Each searcher gets fresh default search options, the same progress reporter and the
            ' same token. Its collection is read right after ExecuteTrabajo, so that call is
            ' expected to have filled it by the time it returns.
            Dim miBuscadorDirectoriosOrigen As New BuscarDirectoriosGalvarelTask(paramOpcionesDeBusqueda,
                                                                     Me.EntradaDirectorioOrigen,
                                                                     Me.InformeProgreso, Me.TokenCancelacion)
            miBuscadorDirectoriosOrigen.ExecuteTrabajo()
            ' Counts are taken before any removal and are the totals written to the report below.
            ' The collections themselves are consumed by the pairing loops that follow.
            Dim cuantosDirectoriosOrigen = miBuscadorDirectoriosOrigen.ColeccionDirectoriosObservableDI.Count
            '-----------
            '   Leemos los ficheros 
            paramOpcionesDeBusqueda = OpcionesDeBusquedaVO.CreateNew()
            Dim miBuscadorFicherosOrigen As New BuscarFicherosGalvarelTask(paramOpcionesDeBusqueda,
                                                               Me.EntradaDirectorioOrigen,
                                                               Me.InformeProgreso, Me.TokenCancelacion)
            miBuscadorFicherosOrigen.ExecuteTrabajo()
            Dim cuantosFicherosOrigen = miBuscadorFicherosOrigen.ColeccionFicherosObservableFI.Count

            ' ------------------------------------------------------------------------------------
            'Leemos los ficheros y directorios del directorio COPIA 
            ' ------------------------------------------------------------------------------------
            '   Leemos los directorios 
            paramOpcionesDeBusqueda = OpcionesDeBusquedaVO.CreateNew()
            Dim miBuscadorDirectoriosDestino As New BuscarDirectoriosGalvarelTask(paramOpcionesDeBusqueda,
                                                      Me.EntradaDirectorioDestino,
                                                      Me.InformeProgreso, Me.TokenCancelacion)
            miBuscadorDirectoriosDestino.ExecuteTrabajo()
            Dim cuantosDirectoriosDestino = miBuscadorDirectoriosDestino.ColeccionDirectoriosObservableDI.Count
            ' -------------------
            '   Leemos los ficheros 
            paramOpcionesDeBusqueda = OpcionesDeBusquedaVO.CreateNew()
            Dim miBuscadorFicherosDestino As New BuscarFicherosGalvarelTask(paramOpcionesDeBusqueda,
                                        Me.EntradaDirectorioDestino,
                                        Me.InformeProgreso, Me.TokenCancelacion)
            miBuscadorFicherosDestino.ExecuteTrabajo()
            Dim cuantosFicherosDestino = miBuscadorFicherosDestino.ColeccionFicherosObservableFI.Count

            ' Cancellation is checked only after all four listings. With the default token the
            ' first condition is False, so the check is skipped. Exit Try jumps straight to
            ' Finally, leaving TaskStatus as Canceled and skipping the summary.
            If Me.TokenCancelacion <> Nothing AndAlso Me.TokenCancelacion.IsCancellationRequested Then
                esHuboError = True
                Me.TaskStatus = TaskStatus.Canceled
                mensajeCadena = Me.TaskStatus.ToString()
                Me.SalidaInformeProcesoComprobacion.WriteEntryInfo(mensajeCadena)
                mensajeCadena = "Proceso [HacerLaTareaTask] Cancelado por el usuario"
                resultado = New ValidationResult(False, mensajeCadena)
                Me.SalidaInformeProcesoComprobacion.WriteEntryInfo(mensajeCadena)
                Me.SalidaInformeProcesoComprobacion.WriteEntryWarning(mensajeCadena)
                Exit Try
            End If


            ' The composite format {0,6} right-aligns the count in six characters, e.g. 42 is
            ' written as "    42".
            Me.SalidaInformeProcesoComprobacion.WriteEntryInfo("[Origen] Leídos  [{0,6}] directorios ", cuantosDirectoriosOrigen)
            Me.SalidaInformeProcesoComprobacion.WriteEntryInfo("[Origen] Leídos  [{0,6}] ficheros    ", cuantosFicherosOrigen)
            Me.SalidaInformeProcesoComprobacion.WriteEntryInfo("[Copia ] Leídos  [{0,6}] directorios ", cuantosDirectoriosDestino)
            Me.SalidaInformeProcesoComprobacion.WriteEntryInfo("[Copia ] Leídos  [{0,6}] ficheros    ", cuantosFicherosDestino)

            ' ------------------------------------------------------------------------------------------------------
            ' BORRADO DE SOBRANTES en directorios 
            ' ------------------------------------------------------------------------------------------------------
            '    - Borramos el directorio raiz de las dos colecciones
            esHuboError = False
            Dim nowDirectoria As DirectoryInfo = Nothing
            Dim nowCopiaDirectoria As DirectoryInfo = Nothing
            Dim esEncontradaYBorrada As Boolean

            ' If a listing contains its own start folder, that entry is removed so that only
            ' subfolders are paired, since the two start folders never share a relative name. The
            ' loop only records the match and exits; removal happens after it, because changing a
            ' collection while For Each walks it throws.
            For Each item In miBuscadorDirectoriosOrigen.ColeccionDirectoriosObservableDI
                nowDirectoria = item
                If UtilDirectorios.Equals(nowDirectoria, miBuscadorDirectoriosOrigen.DirectorioInicialDeBusquedaDI) Then
                    esEncontradaYBorrada = True
                    Exit For
                End If
            Next
            If esEncontradaYBorrada Then
                ' A False return means the item just found was not removed; this is raised as an
                ' exception and ends the run in the Catch block.
                If miBuscadorDirectoriosOrigen.ColeccionDirectoriosObservableDI.Remove(nowDirectoria) = False Then
                    Throw New ArgumentException("[Control paranoico (1)] no se ha borrado un directorio de una colección de directorios ")
                End If
            End If

            ' Reset because the flag still holds the result of the origin search above.
            esEncontradaYBorrada = False
            For Each item In miBuscadorDirectoriosDestino.ColeccionDirectoriosObservableDI
                nowCopiaDirectoria = item
                If UtilDirectorios.Equals(nowCopiaDirectoria, miBuscadorDirectoriosDestino.DirectorioInicialDeBusquedaDI) Then
                    esEncontradaYBorrada = True
                    Exit For
                End If
            Next
            If esEncontradaYBorrada Then
                If miBuscadorDirectoriosDestino.ColeccionDirectoriosObservableDI.Remove(nowCopiaDirectoria) = False Then
                    Throw New ArgumentException("[Control paranoico (2)] no se ha borrado un directorio de una colección de directorios ")
                End If
            End If

            ' -----------------------------------------------------------------------
            ' Bucle para comparar las dos colecciones de directorios 
            ' -----------------------------------------------------------------------
            esHuboError = False
            esEncontradaYBorrada = False
            Dim esEncontradoItemYBorrado As Boolean
            ' The outer loop ends once a whole scan finds no matching pair; both flags start as
            ' False, the default Boolean value.
            Dim esFin As Boolean

            ' Each outer pass removes at most one matching pair, then starts over from the first
            ' origin directory, with a cancellation check before every pass. Example: origin {A,
            ' B} and copy {B, C}. Pass one compares A with B and C, then B with B, and removes
            ' both B entries. Pass two compares A with C, finds nothing and sets esFin, so A is
            ' reported as not copied and C as an orphan.
            Do
                'Comprobamos si nos han cancelado 
                If Me.TokenCancelacion <> Nothing AndAlso Me.TokenCancelacion.IsCancellationRequested Then
                    esHuboError = True
                    Me.TaskStatus = TaskStatus.Canceled
                    mensajeCadena = Me.TaskStatus.ToString()
                    Me.SalidaInformeProcesoComprobacion.WriteEntryInfo(mensajeCadena)
                    mensajeCadena = "Proceso [HacerLaTareaTask] Cancelado por el usuario"
                    resultado = New ValidationResult(False, mensajeCadena)
                    Me.SalidaInformeProcesoComprobacion.WriteEntryInfo(mensajeCadena)
                    Me.SalidaInformeProcesoComprobacion.WriteEntryWarning(mensajeCadena)
                    Exit Try
                End If

                ' This inner Do runs exactly one scan per outer pass: a match sets
                ' esEncontradoItemYBorrado, and a scan with no match sets it together with esFin.
                ' The progress maximum is recomputed at each scan as the product of the remaining
                ' counts, e.g. 3 origin and 4 copy directories give 12.
                Do
                    ' --------------------------------------------------------------------------
                    ' --> 1.- Actualizamos el máximo del progreso 
                    valor100Por100 = miBuscadorDirectoriosOrigen.ColeccionDirectoriosObservableDI.Count * miBuscadorDirectoriosDestino.ColeccionDirectoriosObservableDI.Count
                    'Variables control flujo 
                    esEncontradoItemYBorrado = False
                    esEncontradaYBorrada = False

                    For Each itemDirectorio In miBuscadorDirectoriosOrigen.ColeccionDirectoriosObservableDI

                        nowDirectoria = itemDirectorio
                        ' Set True before the inner loop so that an empty copy list leaves the
                        ' outer For at the first origin item. The inner loop resets the flag to
                        ' False as soon as it compares anything.
                        esEncontradoItemYBorrado = True

                        For Each itemCopiaDi In miBuscadorDirectoriosDestino.ColeccionDirectoriosObservableDI

                            nowCopiaDirectoria = itemCopiaDi
                            esEncontradoItemYBorrado = False

                            ' Both names are relative to their own start folder, so a subfolder
                            ' X\Y in the origin pairs with X\Y in the copy wherever each tree
                            ' sits.
                            Dim nombreRelativoLongDirectorio = UtilDirectorios.QuitarDirectorioInicial(miBuscadorDirectoriosOrigen.DirectorioInicialDeBusquedaDI, nowDirectoria)
                            Dim nombreRelativoLongCopiaDirectorio = UtilDirectorios.QuitarDirectorioInicial(miBuscadorDirectoriosDestino.DirectorioInicialDeBusquedaDI, nowCopiaDirectoria)

                            ' Case is ignored under the invariant culture, so "Docs" and "DOCS"
                            ' pair up. Both matched items are removed at once, so both For Each
                            ' loops must be left immediately afterwards, before they advance over
                            ' the changed collections.
                            If String.Equals(nombreRelativoLongDirectorio, nombreRelativoLongCopiaDirectorio, StringComparison.InvariantCultureIgnoreCase) Then
                                'Borramos para que no puedan seguirse repitiendo 
                                miBuscadorDirectoriosOrigen.ColeccionDirectoriosObservableDI.Remove(nowDirectoria)
                                miBuscadorDirectoriosDestino.ColeccionDirectoriosObservableDI.Remove(nowCopiaDirectoria)

                                'La devolucion de llamada redefinida 
                                mensajeCadena = String.Format("Copiado OK - Directorio [{0}]", nowDirectoria.FullName)
                                ' Progress is sent only when a reporter was given; the report
                                ' entry below is written in either case.
                                If InformeProgreso IsNot Nothing Then
                                    'Implementación 'TAP: TaskBasedAsynchronousPattern - progreso'
                                    'https://learn.microsoft.com/es-es/dotnet/standard/asynchronous-programming-patterns/task-based-asynchronous-pattern-tap#progress-and-cancellation

                                    valorParcial = valorParcial + 1
                                    miProcentaje.ValorParcial = valorParcial

                                    ' When the event count reaches the maximum, the maximum is
                                    ' raised by 200. Example: with 3 directories on each side, the
                                    ' first scan sets the maximum to 9. After two pairs the counts
                                    ' are 1 and 1, so the next scan sets it to 1. The third pair
                                    ' makes valorParcial 3, and because 1 <= 3 the maximum becomes
                                    ' 201.
                                    If valor100Por100 <= valorParcial Then
                                        valor100Por100 = valor100Por100 + 200
                                    End If
                                    miProcentaje.Valor100Por100 = valor100Por100
                                    miProcentaje.Identificador = mensajeCadena
                                    InformeProgreso.Report(miProcentaje)
                                End If
                                Me.SalidaInformeProcesoComprobacion.WriteEntrySuccessAudit(mensajeCadena)

                                esEncontradaYBorrada = True
                                esEncontradoItemYBorrado = True

                                ' Leaves only the inner loop; the check below uses the same flag
                                ' to leave the outer loop.
                                Exit For
                            End If
                        Next
                        If esEncontradoItemYBorrado = True Then
                            Exit For
                        End If
                    Next

                    'Detecta sin ningun elemento de la lista 
                    If Not esEncontradaYBorrada Then
                        ' A whole scan found no pair, or a list is empty: both Do loops end, and
                        ' whatever remains in either list is unmatched.
                        esFin = True
                        esEncontradoItemYBorrado = True
                    End If

                Loop Until esEncontradoItemYBorrado
                ' ---------------------------------------------------------- 
            Loop Until esFin

            ' ---------------------------------------------------------------------------------------
            '     Quedan directorios NO COPIADOS EN EL DESCTINO 
            ' ---------------------------------------------------------------------------------------
            If miBuscadorDirectoriosOrigen.ColeccionDirectoriosObservableDI.Count > 0 Then
                ' Origin directories left after pairing have no counterpart in the copy. Each one
                ' marks the run as failed and is written to both reports.
                For Each noCopiadosAlDestino In miBuscadorDirectoriosOrigen.ColeccionDirectoriosObservableDI
                    esHuboError = True
                    ' Only the folder's leaf Name is written, not its relative path, so two
                    ' unmatched folders with the same name in different places look alike.
                    mensajeCadena = String.Format("Problema - [No copiado] DIRECTORIO [{0}] NO se ha copiado en directorio [Copia] ",
                                   noCopiadosAlDestino.Name)
                    If InformeProgreso IsNot Nothing Then
                        'Implementación 'TAP: TaskBasedAsynchronousPattern - progreso'
                        'https://learn.microsoft.com/es-es/dotnet/standard/asynchronous-programming-patterns/task-based-asynchronous-pattern-tap#progress-and-cancellation
                        valorParcial = valorParcial + 1
                        miProcentaje.ValorParcial = valorParcial

                        If valor100Por100 <= valorParcial Then
                            valor100Por100 = valor100Por100 + 200
                        End If
                        miProcentaje.Valor100Por100 = valor100Por100
                        miProcentaje.Identificador = mensajeCadena
                        InformeProgreso.Report(miProcentaje)
                    End If
                    Me.SalidaInformeProcesoComprobacion.WriteEntryFailureAudit(mensajeCadena)
                    Me.SalidaInformeLogErroresEnCopiaFicheros.WriteEntryFailureAudit(mensajeCadena)
                Next
            End If

            If miBuscadorDirectoriosDestino.ColeccionDirectoriosObservableDI.Count > 0 Then
                ' Copy directories left after pairing exist only in the copy; each one also fails
                ' the run and goes to both reports.
                For Each copiadoExtraEnDestino In miBuscadorDirectoriosDestino.ColeccionDirectoriosObservableDI
                    esHuboError = True
                    mensajeCadena = String.Format("Problema - [Huérfano  ] DIRECTORIO [{0}] SOLO existe en el directorio [Copia]. NO EXISTE en el directorio [Origen] ",
                                                  copiadoExtraEnDestino.Name)
                    If InformeProgreso IsNot Nothing Then
                        'Implementación 'TAP: TaskBasedAsynchronousPattern - progreso'
                        'https://learn.microsoft.com/es-es/dotnet/standard/asynchronous-programming-patterns/task-based-asynchronous-pattern-tap#progress-and-cancellation
                        valorParcial = valorParcial + 1
                        miProcentaje.ValorParcial = valorParcial

                        If valor100Por100 <= valorParcial Then
                            valor100Por100 = valor100Por100 + 200
                        End If
                        miProcentaje.Valor100Por100 = valor100Por100
                        miProcentaje.Identificador = mensajeCadena
                        InformeProgreso.Report(miProcentaje)
                    End If
                    Me.SalidaInformeProcesoComprobacion.WriteEntryFailureAudit(mensajeCadena)
                    Me.SalidaInformeLogErroresEnCopiaFicheros.WriteEntryFailureAudit(mensajeCadena)
                Next
            End If

            ' -------------------------------------------------------------------------------
            '  Preparamos el bucle para los ficheros 
            ' -------------------------------------------------------------------------------
            If esHuboError = False Then

                ' File pairing runs only when no directory was missing or orphaned. Any directory
                ' problem skips every file check, so the result then lists directory problems
                ' only.
                Do
                    'Comprobamos si nos han cancelado 
                    If Me.TokenCancelacion <> Nothing AndAlso Me.TokenCancelacion.IsCancellationRequested Then
                        esHuboError = True
                        Me.TaskStatus = TaskStatus.Canceled
                        mensajeCadena = Me.TaskStatus.ToString()
                        Me.SalidaInformeProcesoComprobacion.WriteEntryInfo(mensajeCadena)
                        mensajeCadena = "Proceso [HacerLaTareaTask] Cancelado por el usuario"
                        resultado = New ValidationResult(False, mensajeCadena)
                        Me.SalidaInformeProcesoComprobacion.WriteEntryInfo(mensajeCadena)
                        Me.SalidaInformeProcesoComprobacion.WriteEntryWarning(mensajeCadena)
                        Exit Try
                    End If

                    ' esFin still holds True from the directory loop. It must be reset here, or
                    ' the outer loop would end after a single file pair.
                    esEncontradaYBorrada = False
                    esFin = False

                    ' -----------------------------------------------------------------------
                    ' Bucle para comparar las dos colecciones de fichero 
                    ' -----------------------------------------------------------------------
                    Do
                        'Variables control flujo 
                        esEncontradoItemYBorrado = False
                        esEncontradaYBorrada = False

                        ' Same one-pair-per-scan pattern as the directory loop, with the same flag
                        ' set before the inner loop to cover an empty copy list. Unlike that loop,
                        ' the progress maximum is not recomputed here, so it keeps its last value
                        ' and only grows in steps of 200.
                        For Each itemFicheroOrigen In miBuscadorFicherosOrigen.ColeccionFicherosObservableFI

                            esEncontradoItemYBorrado = True

                            For Each itemFicheroCopia In miBuscadorFicherosDestino.ColeccionFicherosObservableFI
                                esEncontradoItemYBorrado = False

                                ' Files are paired on their path relative to each start folder,
                                ' compared with InvariantCultureIgnoreCase, so files sharing a
                                ' name in different folders are never paired.
                                If String.Equals(Path.GetRelativePath(Me.EntradaDirectorioOrigen.FullName, itemFicheroOrigen.FullName), Path.GetRelativePath(Me.EntradaDirectorioDestino.FullName, itemFicheroCopia.FullName), StringComparison.InvariantCultureIgnoreCase) Then

                                    ' Only the byte length is compared, so files of equal size
                                    ' count as "Copiado OK" whatever their contents. Example: an
                                    ' origin file of 1024 bytes and a copy of 1000 bytes gives a
                                    ' size-difference problem that lists both lengths.
                                    If itemFicheroOrigen.Length = itemFicheroCopia.Length Then
                                        mensajeCadena = String.Format("Copiado OK - Fichero [{0}]", itemFicheroOrigen.Name)
                                        If InformeProgreso IsNot Nothing Then
                                            'Implementación 'TAP: TaskBasedAsynchronousPattern - progreso'
                                            'https://learn.microsoft.com/es-es/dotnet/standard/asynchronous-programming-patterns/task-based-asynchronous-pattern-tap#progress-and-cancellation

                                            valorParcial = valorParcial + 1
                                            miProcentaje.ValorParcial = valorParcial

                                            If valor100Por100 <= valorParcial Then
                                                valor100Por100 = valor100Por100 + 200
                                            End If
                                            miProcentaje.Valor100Por100 = valor100Por100
                                            miProcentaje.Identificador = mensajeCadena
                                            InformeProgreso.Report(miProcentaje)
                                        End If
                                        Me.SalidaInformeProcesoComprobacion.WriteEntrySuccessAudit(mensajeCadena)
                                    Else
                                        ' A size difference fails the run but still consumes the
                                        ' pair, so the file is not also reported as missing or
                                        ' orphaned.
                                        esHuboError = True
                                        mensajeCadena = String.Format("Problema - Fichero Copiado PERO tienen un TAMAÑO DIRERENTE - Fichero [{0}] Origen [{1}] Destino [{2}]",
                                                                       itemFicheroOrigen.Name,
                                                                       itemFicheroOrigen.Length,
                                                                       itemFicheroCopia.Length)
                                        If InformeProgreso IsNot Nothing Then
                                            'Implementación 'TAP: TaskBasedAsynchronousPattern - progreso'
                                            'https://learn.microsoft.com/es-es/dotnet/standard/asynchronous-programming-patterns/task-based-asynchronous-pattern-tap#progress-and-cancellation
                                            valorParcial = valorParcial + 1
                                            miProcentaje.ValorParcial = valorParcial

                                            If valor100Por100 <= valorParcial Then
                                                valor100Por100 = valor100Por100 + 200
                                            End If
                                            miProcentaje.Valor100Por100 = valor100Por100
                                            miProcentaje.Identificador = mensajeCadena
                                            InformeProgreso.Report(miProcentaje)
                                        End If
                                        Me.SalidaInformeProcesoComprobacion.WriteEntryFailureAudit(mensajeCadena)
                                        Me.SalidaInformeLogErroresEnCopiaFicheros.WriteEntryFailureAudit(mensajeCadena)
                                    End If
                                    'Si no hay que elimianrlos de la lista 
                                    miBuscadorFicherosOrigen.ColeccionFicherosObservableFI.Remove(itemFicheroOrigen)
                                    miBuscadorFicherosDestino.ColeccionFicherosObservableFI.Remove(itemFicheroCopia)

                                    ' Removal has just changed both collections, so both For Each
                                    ' loops must be left now, before they advance.
                                    esEncontradaYBorrada = True
                                    esEncontradoItemYBorrado = True
                                    Exit For
                                End If
                            Next
                            If esEncontradoItemYBorrado = True Then
                                Exit For
                            End If

                        Next
                        'Detecta sin ningun elemento de la lista 
                        If Not esEncontradaYBorrada Then
                            esFin = True
                            esEncontradoItemYBorrado = True
                        End If
                    Loop Until esEncontradoItemYBorrado
                    ' --------------------------- 
                Loop Until esFin '  --> el primero

                'Todos los ficheros SE han borrado en el destino  
                'y los que queden NO se han copiado 
                If miBuscadorFicherosOrigen.ColeccionFicherosObservableFI.Count > 0 Then
                    ' After pairing, what remains in the origin list has no file with the same
                    ' relative path in the copy.
                    For Each item In miBuscadorFicherosOrigen.ColeccionFicherosObservableFI
                        esHuboError = True
                        ' Only the file's Name is written, so missing files with the same name in
                        ' different subfolders appear identical in the report.
                        mensajeCadena = String.Format("Problema - [No copiado] FICHERO [{0}] NO se ha copiado en directorio [Copia] ",
                                       item.Name)
                        If InformeProgreso IsNot Nothing Then
                            'Implementación 'TAP: TaskBasedAsynchronousPattern - progreso'
                            'https://learn.microsoft.com/es-es/dotnet/standard/asynchronous-programming-patterns/task-based-asynchronous-pattern-tap#progress-and-cancellation
                            valorParcial = valorParcial + 1
                            miProcentaje.ValorParcial = valorParcial

                            If valor100Por100 <= valorParcial Then
                                valor100Por100 = valor100Por100 + 200
                            End If
                            miProcentaje.Valor100Por100 = valor100Por100
                            miProcentaje.Identificador = mensajeCadena
                            InformeProgreso.Report(miProcentaje)
                        End If
                        Me.SalidaInformeProcesoComprobacion.WriteEntryFailureAudit(mensajeCadena)
                        Me.SalidaInformeLogErroresEnCopiaFicheros.WriteEntryFailureAudit(mensajeCadena)
                    Next
                End If

                'Todos los ficheros SE han borrado en el origen  
                'y los que queden NO se han copiado 
                If miBuscadorFicherosDestino.ColeccionFicherosObservableFI.Count > 0 Then
                    ' What remains in the copy list has no file with the same relative path in the
                    ' origin.
                    For Each item In miBuscadorFicherosDestino.ColeccionFicherosObservableFI
                        esHuboError = True
                        ' As above, only the leaf name of the orphaned copy file is written.
                        mensajeCadena = String.Format("Problema - [Huérfano  ] FICHERO [{0}] SOLO existe en el directorio [Copia]. NO EXISTE en el directorio [Origen] ",
                         item.Name)
                        If InformeProgreso IsNot Nothing Then
                            'Implementación 'TAP: TaskBasedAsynchronousPattern - progreso'
                            'https://learn.microsoft.com/es-es/dotnet/standard/asynchronous-programming-patterns/task-based-asynchronous-pattern-tap#progress-and-cancellation
                            valorParcial = valorParcial + 1
                            miProcentaje.ValorParcial = valorParcial

                            If valor100Por100 <= valorParcial Then
                                valor100Por100 = valor100Por100 + 200
                            End If
                            miProcentaje.Valor100Por100 = valor100Por100
                            miProcentaje.Identificador = mensajeCadena
                            InformeProgreso.Report(miProcentaje)
                        End If
                        Me.SalidaInformeProcesoComprobacion.WriteEntryFailureAudit(mensajeCadena)
                        Me.SalidaInformeLogErroresEnCopiaFicheros.WriteEntryFailureAudit(mensajeCadena)
                    Next
                End If
            End If

            ' --------------------------------------------------------------------------------------------------------
            '    Devolvemos + ValidationResult  
            ' --------------------------------------------------------------------------------------------------------
            If Not esHuboError Then
                'MENSAJE
                mensajeCadena = String.Empty
                ' The success text points to the report by the directory and file name taken from
                ' NombreDeFicheroLogUsadoFI; the report itself is written to disk later, by Save
                ' in Finally.
                Using escritor = New StringWriter()
                    escritor.WriteLine("Todo correcto.")
                    escritor.WriteLine("La copia del directorio esta bien hecha.")
                    escritor.WriteLine("Mas información en el informe que esta en el directorio de trabajo")
                    escritor.WriteLine("Ruta....[{0}]", Me.SalidaInformeProcesoComprobacion.NombreDeFicheroLogUsadoFI.DirectoryName)
                    escritor.WriteLine("Fichero.[{0}]", Me.SalidaInformeProcesoComprobacion.NombreDeFicheroLogUsadoFI.Name)
                    escritor.Flush()
                    mensajeCadena = escritor.ToString()
                End Using

                ' RanToCompletion is set only here. Cancellation leaves the Try by Exit Try and
                ' exceptions go to Catch, so neither path reaches this branch.
                resultado = New ValidationResult(True, mensajeCadena)
                Me.TaskStatus = TaskStatus.RanToCompletion
                Me.IsBusy = False
                mensajeCadena = Me.TaskStatus.ToString()
                ' The successful path sets IsBusy back to False here; Finally does it for every path.
                Me.SalidaInformeProcesoComprobacion.WriteEntryInfo(mensajeCadena)
            Else
                mensajeCadena = "Hay errores en la copia de directorios"
                mensajeCadena &= Environment.NewLine
                ' The failure text appends the main report's counters, formatted by ToInforme,
                ' after a newline.
                mensajeCadena &= Me.SalidaInformeProcesoComprobacion.Contadores.ToInforme()
                resultado = New ValidationResult(False, mensajeCadena)
                Me.TaskStatus = TaskStatus.Faulted
                mensajeCadena = Me.TaskStatus.ToString()
                Me.SalidaInformeProcesoComprobacion.WriteEntryError(mensajeCadena)
                Me.SalidaInformeLogErroresEnCopiaFicheros.WriteEntryError(mensajeCadena)
            End If

        Catch ex As Exception
            ' Any exception, including the two Remove checks above and errors thrown by the
            ' searchers, ends the run as Faulted with the exception message as the result text.
            esHuboError = True

            mensajeCadena = ex.Message
            Me.SalidaInformeProcesoComprobacion.WriteEntryError(mensajeCadena)
            Me.SalidaInformeLogErroresEnCopiaFicheros.WriteEntryError(mensajeCadena)

            If InformeProgreso IsNot Nothing Then
                'Implementación 'TAP: TaskBasedAsynchronousPattern - progreso'
                'https://learn.microsoft.com/es-es/dotnet/standard/asynchronous-programming-patterns/task-based-asynchronous-pattern-tap#progress-and-cancellation
                valorParcial = valorParcial + 1
                miProcentaje.ValorParcial = valorParcial
                ' The maximum is sent unchanged here, without the 200-step adjustment used on the
                ' other progress paths.
                miProcentaje.Valor100Por100 = valor100Por100
                miProcentaje.Identificador = mensajeCadena
                InformeProgreso.Report(miProcentaje)
            End If

            resultado = New ValidationResult(False, mensajeCadena)
            Me.TaskStatus = TaskStatus.Faulted
            mensajeCadena = Me.TaskStatus.ToString()
            Me.SalidaInformeProcesoComprobacion.WriteEntryInfo(mensajeCadena)
            Me.SalidaInformeLogErroresEnCopiaFicheros.WriteEntryError(mensajeCadena)
            Me.SalidaInformeProcesoComprobacion.WriteEntryError(ex.Message)
        Finally
            Me.IsBusy = False
            ' Both reports are saved on every exit, so the entries of a canceled or failed run are
            ' kept as well.
            Me.SalidaInformeProcesoComprobacion.Save()
            Me.SalidaInformeLogErroresEnCopiaFicheros.Save()
            ' A new ValidationResult is built from the local result, so the stored object is
            ' separate from the one built inside the Try.
            Me.ResultadoValidacion = New ValidationResult(resultado.IsValid, resultado.ErrorContent)
        End Try
        Return Me.ResultadoValidacion
    End Function

#Region "Dispose"
    ''' <summary>
    ''' Set on the first Dispose(True); any later call sees it and does nothing.
    ''' </summary>
    Private campoDisposedValue As Boolean
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Only the True branch does any work; Dispose(False) releases nothing. Reports are Reset, not
    ''' saved, before being dropped; the token returns to the default token, and TaskStatus returns
    ''' to Created. Afterwards the report properties are Nothing, so a further run fails at its
    ''' first Reset.
    ''' </summary>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Not Me.campoDisposedValue Then
            If paramQuienMeLLama Then
                'Marca la llamada
                Me.campoDisposedValue = True

                'Objetos con referencia
                If Me.EntradaDirectorioOrigen IsNot Nothing Then
                    Me.EntradaDirectorioOrigen = Nothing
                End If
                If Me.EntradaDirectorioDestino IsNot Nothing Then
                    Me.EntradaDirectorioDestino = Nothing
                End If
                If Me.SalidaInformeProcesoComprobacion IsNot Nothing Then
                    Me.SalidaInformeProcesoComprobacion.Reset()
                    Me._SalidaInformeProcesoComprobacion = Nothing
                End If
                If Me.SalidaInformeLogErroresEnCopiaFicheros IsNot Nothing Then
                    Me.SalidaInformeLogErroresEnCopiaFicheros.Reset()
                    Me._SalidaInformeLogErroresEnCopiaFicheros = Nothing
                End If

                If Me.InformeProgreso IsNot Nothing Then
                    'Campo de solo lectura
                End If
                If Me.sourceCancellationToken IsNot Nothing Then
                    Me.sourceCancellationToken = Nothing
                End If
                ' Comparing with Nothing tests against the default token, and assigning Nothing
                ' stores the default token, because CancellationToken is a structure.
                If Me.TokenCancelacion <> Nothing Then 'System.Threading.CancellationToken
                    Me.TokenCancelacion = Nothing
                End If
                If Me.ProcentajeEvento IsNot Nothing Then
                    Me.ProcentajeEvento = Nothing
                End If

                'Estado de la tarea  
                Me.TaskStatus = System.Threading.Tasks.TaskStatus.Created
                Me.IsBusy = False
            End If
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en el método "Dispose(disposing As Boolean)".
        Me.Dispose(True)
        ' Suppresses finalization; this has an effect only if a derived class adds a finalizer.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
