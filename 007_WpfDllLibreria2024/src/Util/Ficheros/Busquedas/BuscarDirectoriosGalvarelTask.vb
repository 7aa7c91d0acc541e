' Walks a directory tree from a starting directory, checks each directory against the search
' options with a shared validator and collects the accepted ones into an observable collection,
' while counters record how many were treated, accepted and rejected and why. ExecuteTrabajo calls
' CargarDirectorios, which checks the start directory, validates it, adds it and, if recursion is
' allowed, hands each subdirectory to CargarDirectoriosRecursiva. The validator and log fields are
' created inside CargarDirectorios and reused by the recursive method and
' AuxAñadirDirectorioALaLista, so those two only work during a run. The outcome is left in the
' task status and validation result rather than thrown, and optional progress reports and
' cancellation come from the objects given to the constructor.
Imports System.Globalization
Imports Dll_Infraestructura2024.Util.Directorios
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Numeros
Imports Dll_Infraestructura2024.Util.Task

Namespace Util.Ficheros.Busquedas

''' <summary>
''' CargarDirectorios never empties ColeccionDirectoriosObservableDI or resets the counters, so
''' running the same instance twice appends the second run's directories and counts to the first.
''' </summary>
Public Class BuscarDirectoriosGalvarelTask
    Inherits VariablesTaskBase
    Implements ICommandSencilla

    ''' <summary>
    ''' Handed to the validator on each run; its PermitirBusquedasRecursivasEnSubdirectorios flag
    ''' alone decides whether anything below the start directory is visited.
    ''' </summary>
    Public Property OpcionesDeBusqueda As OpcionesDeBusquedaVO

    Public Property DirectorioInicialDeBusquedaDI As IO.DirectoryInfo

    ''' <summary>
    ''' Filled in depth-first pre-order, so each parent appears before its children; every item is
    ''' the DirectoryInfo the validator produced, not one built from the path string.
    ''' </summary>
    Public Property ColeccionDirectoriosObservableDI As New ObjectModel.ObservableCollection(Of IO.DirectoryInfo)

    ''' <summary>
    ''' Read-only to callers and assigned through its backing field in the constructor; besides the
    ''' total, accepted and rejected counts it holds one extra counter per rejection problem type.
    ''' </summary>
    Public ReadOnly Property Contadores As IDiccionarioContadores

    ''' <summary>
    ''' Se escribe el informe de LOG (Registro)
    ''' </summary>
    Public Property SeEscribeElLog As Boolean

    ''' <summary>
    ''' Every public constructor chains here, so default options and a counter dictionary always
    ''' exist; CreateNew is the only public way to reach this one.
    ''' </summary>
    Protected Sub New()
        OpcionesDeBusqueda = New OpcionesDeBusquedaVO
        _Contadores = DiccionarioContadores.CreateNew
        Contadores.ValorEntradaNombreDeEsteContador = "Directorios"
    End Sub


    Public Shared Function CreateNew() As BuscarDirectoriosGalvarelTask
        Return New BuscarDirectoriosGalvarelTask
    End Function

    ''' <summary>
    ''' Passing Nothing for the token gives the default CancellationToken, which never reports
    ''' cancellation.
    ''' </summary>
    Public Sub New(ByVal paramOpcionesBusqueda As OpcionesDeBusquedaVO, paramDirectorioInicialDeBusquedaDI As IO.DirectoryInfo)
        MyClass.New(paramOpcionesBusqueda, paramDirectorioInicialDeBusquedaDI, Nothing, Nothing)
    End Sub

    Public Sub New(ByVal paramOpcionesBusqueda As OpcionesDeBusquedaVO)
        MyClass.New(paramOpcionesBusqueda, Nothing, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The options are only stored, despite ByRef, and replace the defaults built by the
    ''' parameterless constructor.
    ''' </summary>
    Public Sub New(ByRef paramOpcionesBusqueda As OpcionesDeBusquedaVO, paramDirectorioInicialDeBusquedaDI As IO.DirectoryInfo, paramProgress As IProgress(Of PorcentajeRealizadoEventArgs), paramTokenCancelacion As Threading.CancellationToken)
        MyClass.New()
        Me.Progress = paramProgress
        Me.TokenCancelacion = paramTokenCancelacion
        OpcionesDeBusqueda = paramOpcionesBusqueda
        DirectorioInicialDeBusquedaDI = paramDirectorioInicialDeBusquedaDI
    End Sub

    ''' <summary>
    ''' Created fresh in CargarDirectorios and shared by all recursive calls, so its
    ''' DirectorioQueSeAnalizaDI and ResultadoValidacion always describe the most recent Validate
    ''' call.
    ''' </summary>
    Private ObjValidaDirectorios As DirectorioStringValidationRule

    ''' <summary>
    ''' Para escribir el log
    ''' </summary>
    Private log As ILogSencillo2020

    ''' <summary>
    ''' Any failure after the start-directory checks is caught, so callers learn the outcome from
    ''' TaskStatus and SetResultadoValidacion, never from an exception.
    ''' </summary>
    Protected Sub CargarDirectorios()
        ' Establecer el resultado de la validacion a Ok
        Me.SetResultadoValidacion = System.Windows.Controls.ValidationResult.ValidResult
        Me.TaskStatus = TaskStatus.WaitingForActivation
        Me.IsBusy = True

        Try
            ' Comparing with Nothing compares with the default token; on this early exit the log
            ' is not yet assigned, which is why the Finally block checks it for Nothing.
            If Me.TokenCancelacion <> Nothing Then
                If Me.TokenCancelacion.IsCancellationRequested Then
                    Me.TaskStatus = TaskStatus.Canceled
                    Me.SetResultadoValidacion = New Windows.Controls.ValidationResult(False, "Tarea cancelada por el usuario")
                    Exit Sub
                End If
            End If

            ' Si existe el objeto de progress indicar al usuario el progreso. ( Report % )
            If Me.Progress IsNot Nothing Then
                campoPorcentajeTextoInformacion = "Iniciado"

                ' Progress always uses a scale of 100; the start is reported as 0.
                ProcentajeEvent.Valor100Por100 = 100
                ProcentajeEvent.ValorParcial = 0
                ProcentajeEvent.Identificador = campoPorcentajeTextoInformacion
                ' Lanzar el evento del progress para indicar que de empieza
                Me.Progress.Report(ProcentajeEvent)
            End If


            Me.TaskStatus = TaskStatus.Running

            If SeEscribeElLog = True Then
                log = New LogSencillo2020("Informe_CargaDirectorios")
            Else
                log = New LogSencillo2020Null
            End If

            ' A missing or non-existent start directory stops the run here before any validation;
            ' the report goes to progress, the log and the validation result.
            If DirectorioInicialDeBusquedaDI Is Nothing OrElse DirectorioInicialDeBusquedaDI.Exists = False Then
                Me.TaskStatus = TaskStatus.Faulted
                Dim informeError = ""
                Using mySw As New IO.StringWriter(CultureInfo.CurrentCulture)
                    mySw.WriteLine("----")
                    mySw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod.Module.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod.Name)
                    mySw.WriteLine($"Problema detectado: ")
                    mySw.WriteLine($"El directorio inicial recibido  Tiene un valor NULL. o no existe en el disco")
                    mySw.WriteLine($"La operación de búsqueda de directorios puede realizarse ")
                    mySw.WriteLine($"/ Eof")
                    mySw.Flush()
                    informeError = mySw.ToString
                End Using
                ' Lanzar el ERROR DE PROCESO
                If Me.Progress IsNot Nothing Then
                    Me.campoPorcentajeTextoInformacion = "Error"
                    ProcentajeEvent.Valor100Por100 = 100 : ProcentajeEvent.ValorParcial = 0
                    ProcentajeEvent.Identificador = informeError
                    Me.Progress.Report(ProcentajeEvent)
                End If
                log.WriteEntryError(informeError)
                Me.SetResultadoValidacion = New System.Windows.Controls.ValidationResult(False, informeError)
                log.Close()
                Exit Sub
            End If
            ' The same trailing-separator helper is applied to every subdirectory too, so all
            ' paths validated and logged share one form.
            Dim directorioEstandarString As String = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(DirectorioInicialDeBusquedaDI.FullName)

            ' Validating the start directory also sets the validator's DirectorioQueSeAnalizaDI,
            ' which AuxAñadirDirectorioALaLista adds just below.
            ObjValidaDirectorios = New DirectorioStringValidationRule(Me.OpcionesDeBusqueda)
            ObjValidaDirectorios.Validate(directorioEstandarString)
            log.WriteEntry("Cargado el objeto validador de directorios")
            log.WriteEntry("{0,-35}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", ObjValidaDirectorios.OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios)
            log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", ObjValidaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades)
            log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios ReadOnly                ", ObjValidaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosReadOnly)
            log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Ocultos                 ", ObjValidaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosOcultos)
            log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Vacíos                  ", ObjValidaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosVacios)
            log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", ObjValidaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco)

            log.WriteEntry("Comprobar si el directorio inicial es valido")
            log.WriteEntry("{0,-35}: [{1}]", " - Directorio Inicial De Búsqueda               ", ObjValidaDirectorios.DirectorioQueSeAnalizaString)
            ' The ArgumentException thrown here is caught by the Catch below, so the detailed text
            ' ends up only in the "Message:" line of the generic error report.
            If ObjValidaDirectorios.IsValid = False Then
                Dim informeError = String.Empty
                Using mySw As New IO.StringWriter
                    mySw.WriteLine(".")
                    mySw.WriteLine($"Problema detectado: ")
                    mySw.WriteLine($"El directorio inicial no es válido.")
                    mySw.WriteLine(ObjValidaDirectorios.ResultadoValidacion.ErrorContent.ToString)
                    mySw.WriteLine($"La operación de búsqueda de directorios puede realizarse ")
                    mySw.WriteLine($" /Eof")
                    mySw.Flush()
                    informeError = mySw.ToString
                End Using
                ' Lanzar el ERROR DE PROCESO
                log.WriteEntry(MyEventLogEntryType.Error, informeError)
                Throw New ArgumentException(informeError)
            End If
            log.WriteEntry("{0,-35}: [{1}]", " - Directorio Inicial De Búsqueda", "Ok")
            log.WriteEntry("{0,-35}", "Iniciando búsqueda y comprobación de directorios")
            ' The start directory is counted as treated here, while each recursive call counts
            ' itself on entry, so the total is the start plus every subdirectory visited.
            AuxAñadirDirectorioALaLista(directorioEstandarString)
            Contadores.SumarUnoTotalTratados()

            If Me.TokenCancelacion <> Nothing Then
                If Me.TokenCancelacion.IsCancellationRequested Then
                    Me.TaskStatus = TaskStatus.Canceled
                    Me.SetResultadoValidacion = New Windows.Controls.ValidationResult(False, "Tarea cancelada por el usuario")
                    log.WriteEntryWarning("Tarea cancelada por el usuario")
                    Exit Sub
                End If
            End If

            ' Si existe el objeto de progress indicar al usuario el progreso. ( Report % )
            If Me.Progress IsNot Nothing Then
                campoPorcentajeTextoInformacion = "Iniciado"
                ProcentajeEvent.Valor100Por100 = 100
                ' ValorParcial only cycles and does not measure completion: starting at 0 it runs
                ' 1 to 98, then 98 plus 1 gives 99, which is above 98 and wraps to 0.
                ProcentajeEvent.ValorParcial += 1
                If ProcentajeEvent.ValorParcial > 98 Then
                    ProcentajeEvent.ValorParcial = 0
                End If

                ' The count is right-aligned in four characters, so a count of 7 shows as
                ' "Directorio (   7) - " followed by the path.
                ProcentajeEvent.Identificador = $"Directorio ({Contadores.GetValor(Contadores.CONTADOR_TOTAL_TRATADOS),4}) - {directorioEstandarString}"
                ' Lanzar el evento del progress para indicar que de empieza
                Me.Progress.Report(ProcentajeEvent)
            End If

            ' Without recursion only the start directory is collected; with it, each child goes
            ' straight to the recursive method, which validates it itself.
            If OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios = True Then
                ' An exception from GetDirectories at any depth unwinds through every recursive
                ' call to the Catch below, ending the whole run as Faulted while directories
                ' already added stay in the collection.
                Dim ArrayDirs As String() = IO.Directory.GetDirectories(directorioEstandarString)
                For Each directorio As String In ArrayDirs
                    directorio = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(directorio)
                    CargarDirectoriosRecursiva(directorio)
                Next
            End If

            log.WriteEntry(Contadores.ToInforme)
            ' Recursive calls mark cancellation without throwing and their sibling loops keep
            ' calling, each new call exiting at once, so this check keeps a Canceled status set
            ' deep in the tree from being overwritten.
            If Me.TaskStatus <> TaskStatus.Canceled Then Me.TaskStatus = TaskStatus.RanToCompletion
        Catch ex As Exception
            ' The report records local time, module, type and method names, and the exception's
            ' type and message, and replaces any earlier result.
            Me.TaskStatus = TaskStatus.Faulted
            Dim informeError = ""
            Using mySw As New IO.StringWriter(CultureInfo.CurrentCulture)
                mySw.WriteLine("----")
                mySw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                mySw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod.Module.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod.Name)
                mySw.WriteLine("Error no previsto en el proceso (TASK) de búsqueda de directorios.")
                mySw.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    mySw.WriteLine("Problema, el valor de la excepción recibida es Null")

                Else
                    If ex.GetType Is Nothing Then
                        mySw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        mySw.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    mySw.WriteLine("Message: [{0}]", ex.Message)
                End If

                mySw.WriteLine("/ Eof")
                mySw.Flush()
                informeError = mySw.ToString
            End Using
            If Me.Progress IsNot Nothing Then
                Me.campoPorcentajeTextoInformacion = "Error"
                ProcentajeEvent.Valor100Por100 = 100
                ProcentajeEvent.ValorParcial = 0
                ProcentajeEvent.Identificador = informeError
                Me.Progress.Report(ProcentajeEvent)
            End If
            log.WriteEntryError(informeError)
            Me.SetResultadoValidacion = New Windows.Controls.ValidationResult(False, informeError)
        Finally
            ' Runs on every exit, including the Exit Sub paths above, so IsBusy is always cleared
            ' when the method returns.
            If log IsNot Nothing Then log.Close()
            Me.IsBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' The visit is counted before the cancellation check, so a call that stops for cancellation
    ''' still adds one to the treated total; a rejected directory is logged as a warning, counted by
    ''' problem type and its subtree is skipped.
    ''' </summary>
    Protected Sub CargarDirectoriosRecursiva(ByVal paramDirectorioString As String)
        Contadores.SumarUnoTotalTratados()

        If Me.TokenCancelacion <> Nothing Then
            If Me.TokenCancelacion.IsCancellationRequested Then
                Me.TaskStatus = TaskStatus.Canceled
                Me.SetResultadoValidacion = New Windows.Controls.ValidationResult(False, "Tarea cancelada por el usuario")
                Exit Sub
            End If
        End If
        ' Si existe el objeto de progress indicar al usuario el progreso. ( Report % )
        If Me.Progress IsNot Nothing Then
            campoPorcentajeTextoInformacion = "Carga recursiva"
            ProcentajeEvent.Valor100Por100 = 100
            ProcentajeEvent.ValorParcial += 1
            If ProcentajeEvent.ValorParcial > 98 Then
                ProcentajeEvent.ValorParcial = 0
            End If

            ProcentajeEvent.Identificador = $"Directorio ({Contadores.GetValor(Contadores.CONTADOR_TOTAL_TRATADOS),4}) - {paramDirectorioString}"
            ' Lanzar el evento del progress para indicar que de empieza
            Me.Progress.Report(ProcentajeEvent)
        End If

        ObjValidaDirectorios.Validate(paramDirectorioString)
        If ObjValidaDirectorios.IsValid = False Then
            Dim lineaLog = New LineaLog2020(MyEventLogEntryType.Warning, ObjValidaDirectorios.ResultadoValidacion.ErrorContent.ToString)
            log.WriteEntry(lineaLog)
            ' The problem type's text is the counter key, so each distinct kind of rejection gets
            ' its own count next to the overall rejected total.
            Contadores.SumarUno(ObjValidaDirectorios.ResultadoValidacion.TipoProblema.ToString)
            Contadores.SumarUnoTotalRechazados()
            Exit Sub
        Else
            AuxAñadirDirectorioALaLista(paramDirectorioString)

            ' Recursion depth follows the depth of the directory tree, one call per accepted
            ' level.
            Dim ArrayDirs As String() = IO.Directory.GetDirectories(paramDirectorioString)
            For Each directorio As String In ArrayDirs
                directorio = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(directorio)
                CargarDirectoriosRecursiva(directorio)
            Next

        End If
    End Sub

    ''' <summary>
    ''' The item added comes from the validator, not from the string argument, which is only logged,
    ''' so this must follow a successful Validate of that same path.
    ''' </summary>
    Protected Sub AuxAñadirDirectorioALaLista(ByVal paramDirectorioString As String)
        ColeccionDirectoriosObservableDI.Add(ObjValidaDirectorios.DirectorioQueSeAnalizaDI)
        log.WriteEntry(" {0} ", paramDirectorioString)
        Contadores.SumarUnoTotalAceptados()
    End Sub

#Region "Implementacion de ICommandSencilla"
    ''' <summary>
    ''' Ocurre cuando cambia la operación de ejecución o la capacidad del comando.
    ''' </summary>
    Public Event CanExecuteChanged(ByVal sender As Object, ByVal e As EventArgs) Implements ICommandSencilla.CanExecuteChanged


    ''' <summary>
    ''' Holds the last computed result; starting at True means the first CanExecute call with no
    ''' start directory raises CanExecuteChanged.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True

    ''' <summary>
    ''' Define el método que determina si se puede ejecutar el comando.
    ''' </summary>
    ''' <returns>
    ''' true, si se puede ejecutar este comando. false, si no puede ejecutarse.
    ''' </returns>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
        ' Only checks that a start directory was given; whether it exists is checked later in
        ' CargarDirectorios. For example, a first call with Nothing computes False, differs from
        ' the stored True, raises the event and stores False, and a second such call raises
        ' nothing.
        Dim valorCalculado As Boolean = True
        '  Si el usuario ha indicado un directorio de busqueda puede empezar
        If (DirectorioInicialDeBusquedaDI Is Nothing) Then
            valorCalculado = False
        End If

        If Object.Equals(campoCanExecuteAnterior, valorCalculado) = False Then
            campoCanExecuteAnterior = valorCalculado
            RaiseEvent CanExecuteChanged(Me, New EventArgs)
        End If

        Return valorCalculado
    End Function

    ''' <summary>
    ''' Este método siempre se llama a un método ejecutado.
    ''' </summary>
    Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
        ' Runs the whole search on the caller's thread; progress and cancellation take effect only
        ' through the objects given to the constructor.
        CargarDirectorios()
    End Sub
#End Region


    ''' <summary>
    ''' Expects DirectorioInicialDeBusquedaDI to be set, since its FullName is read directly; the
    ''' counter summary is written only when at least one directory was collected.
    ''' </summary>
    Public Function ToInforme() As String
        Dim informeASt = ""
        Using mySw As New IO.StringWriter(CultureInfo.CurrentCulture)
            mySw.WriteLine("----")
            mySw.WriteLine("{0,-50}: [{1}]", " Clase", Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
            mySw.WriteLine("{0,-50}: [{1}]", " - Fecha local ", DateTime.Now.ToString("F"))
            mySw.WriteLine("{0,-50}: [{1}]", " - Se escribe el informe Log                    ", SeEscribeElLog)
            mySw.WriteLine("-------------------------------------")
            mySw.WriteLine("{0,-50}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios)
            mySw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades)
            mySw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios ReadOnly                ", OpcionesDeBusqueda.PermitirDirectoriosReadOnly)
            mySw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Ocultos                 ", OpcionesDeBusqueda.PermitirDirectoriosOcultos)
            mySw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Vacíos                  ", OpcionesDeBusqueda.PermitirDirectoriosVacios)
            mySw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco)
            mySw.WriteLine("{0,-50}: [{1}]", " - Directorio Inicial De Búsqueda               ", DirectorioInicialDeBusquedaDI.FullName)
            mySw.WriteLine("-------------------------------------")

            If ColeccionDirectoriosObservableDI Is Nothing OrElse ColeccionDirectoriosObservableDI.Count < 1 Then
                mySw.WriteLine("No hay directorios listados")
            Else
                mySw.WriteLine("Lista de directorios")
                For Each element In ColeccionDirectoriosObservableDI
                    mySw.WriteLine(" - {0}", element.FullName)
                Next

                mySw.WriteLine(Contadores.ToInforme)
            End If
            mySw.WriteLine(" /Eof")
            mySw.Flush()
            informeASt = mySw.ToString
        End Using
        Return informeASt
    End Function

#Region "Dispose"
    ''' <summary>
    ''' The options object passed to a constructor is disposed here too, so a caller must not keep
    ''' using it after disposing this task; clearing the collection before dropping it also notifies
    ''' any bound view that the list is now empty.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        If Not Me.IsDisposed Then
            ' Si el que me llama soy yo (el usuario)
            ' debo destruir yo los elementos gestionados por mi
            If paramQuienMeLLama Then


                If Me.log IsNot Nothing Then
                    Me.log.Dispose() : Me.log = Nothing
                End If

                If Me.OpcionesDeBusqueda IsNot Nothing Then
                    OpcionesDeBusqueda.Dispose()
                    OpcionesDeBusqueda = Nothing
                End If

                If ObjValidaDirectorios IsNot Nothing Then
                    ObjValidaDirectorios.Dispose()
                    ObjValidaDirectorios = Nothing
                End If


                If DirectorioInicialDeBusquedaDI IsNot Nothing Then
                    DirectorioInicialDeBusquedaDI = Nothing
                End If

                If ColeccionDirectoriosObservableDI IsNot Nothing Then
                    ColeccionDirectoriosObservableDI.Clear() : ColeccionDirectoriosObservableDI = Nothing
                End If
                Contadores?.Dispose()

            End If

            ' Setting a Boolean to Nothing stores False, so a disposed task reports no logging.
            SeEscribeElLog = Nothing

            MyBase.Dispose(True)
        End If
    End Sub
#End Region

End Class
End Namespace
