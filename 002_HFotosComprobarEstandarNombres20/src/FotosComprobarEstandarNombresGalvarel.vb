' Checks that folder and file names under a start folder follow a naming standard, and writes a
' report listing every name that fails. HacerElTrabajo validates the input, opens the report log
' inside the start folder and writes the rules. It then walks the folders through
' HacerElTrabajoRecursivamente, writes the counter summaries and releases the counters. Each
' folder name is tested with one regular expression and each file name with another, while report
' files are accepted by their extension. Four counter dictionaries, shared by the walk and the
' parallel file loops, hold totals, folders, files checked in sequence and files checked in
' parallel. ExecuteTrabajo runs the walk only when CanExecute is True; otherwise it logs the
' validation error, shows it and throws it.
#Region "Referencias del proyecto"
Imports System
Imports System.Globalization
Imports System.IO

Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Windows.Controls

Imports H_FotosComprobarEstandarNombres2024.LayerAccesoDatos

Imports Dll_Infraestructura2024
Imports Dll_Infraestructura2024.Util
Imports Dll_Infraestructura2024.Util.Directorios
Imports Dll_Infraestructura2024.Util.Lanzar
Imports Dll_Infraestructura2024.Util.IO
Imports Dll_Infraestructura2024.Util.Numeros
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Task

Imports System.Threading.Tasks

#End Region

Public Class FotosComprobarEstandarNombresGalvarel
    Inherits VariablesTaskBase
    Implements ICommandSencilla


    ''' <summary>
    ''' Returns the text of the report file named in ValorSalida_NombreFicheroLOG_FI, read through
    ''' FileLoadTxtGalvarel2024. It returns an empty string when no report file is set or the file
    ''' does not exist, for example before HacerElTrabajo has run or when the log was not written.
    ''' </summary>
    Public Function ValorSalidaTextoLogSencillo() As String
        Dim rstFuncion As String = String.Empty

        Try

            If Me.ValorSalida_NombreFicheroLOG_FI IsNot Nothing Then
                If Me.ValorSalida_NombreFicheroLOG_FI.Exists Then
                    'Leer el contenido del fichero de texto y devolverlo

                    Using cargarFichero As New FileLoadTxtGalvarel2024
                        cargarFichero.ValorEntradaNombreFicheroFI = Me.ValorSalida_NombreFicheroLOG_FI

                        cargarFichero.ExecuteTrabajo()
                        rstFuncion = cargarFichero.ValorSalidaTextoLeidoDelFichero

                    End Using


                End If
            End If

        Catch ex As Exception
            ' A failure while reading becomes a short message ending in "/Eof", so the caller gets
            ' text instead of an exception.
            Using sw As New StringWriter
                sw.WriteLine("Proceso de comprobacion del estandar de nombres de ficheros y directorios")
                sw.WriteLine("PROBLEMA Ha ocurrido un error")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                rstFuncion = sw.ToString
            End Using
        End Try


        Return rstFuncion
    End Function


    ''' <summary>
    ''' Starts with no start folder, no recursion, no progress sink, no cancellation token and no
    ''' counters; HacerElTrabajo creates the counters when it runs.
    ''' </summary>
    Public Sub New()
        Me.campoDirectorioInicialDI = Nothing
        Me.ValorEntradaPermitirBusquedasRecursivasEnSubdirectorios = False

        Me.Progress = Nothing
        Me.TokenCancelacion = Nothing
        Me.IContadoresTotales = Nothing
        Me.IContadoresDirectorios = Nothing
        Me.IContadoresFicheros = Nothing
        Me.IContadoresFicherosTPL = Nothing
        Me.campoIsMatch = False

    End Sub

    ''' <summary>
    ''' Crea una nueva Instancia del comando
    ''' </summary>
    Public Overloads Shared Function CreateNew() As FotosComprobarEstandarNombresGalvarel

        Return New FotosComprobarEstandarNombresGalvarel

    End Function

    ''' <summary>
    ''' Builds a fresh DirectoryInfo from the argument's FullName, so the command holds its own
    ''' object; a Nothing argument throws NullReferenceException when FullName is read.
    ''' </summary>
    Public Overloads Shared Function Create(paramDirectorioInicialDI As DirectoryInfo) As FotosComprobarEstandarNombresGalvarel


        Return New FotosComprobarEstandarNombresGalvarel With {.ValorEntradaDirectorioInicialDI = New DirectoryInfo(paramDirectorioInicialDI.FullName)}
    End Function

    ''' <summary>
    ''' Copies the folder in the same way as Create; recursion stays off.
    ''' </summary>
    Public Sub New(paramDirectorioInicialDI As DirectoryInfo)
        Me.New()

        Me.ValorEntradaDirectorioInicialDI = New DirectoryInfo(paramDirectorioInicialDI.FullName)
    End Sub
    ''' <summary>
    ''' Also sets whether subfolders are walked; with False, only the start folder's own files are
    ''' checked.
    ''' </summary>
    Public Sub New(paramDirectorioInicialDI As DirectoryInfo, paramValorEntradaPermitirBusquedasRecursivasEnSubdirectorios As Boolean)

        Me.New()

        Me.ValorEntradaDirectorioInicialDI = New DirectoryInfo(paramDirectorioInicialDI.FullName)
        Me.ValorEntradaPermitirBusquedasRecursivasEnSubdirectorios = paramValorEntradaPermitirBusquedasRecursivasEnSubdirectorios

    End Sub


    ''' <summary>
    ''' Holds the last name test result from the folder test or from the sequential file loop; the
    ''' parallel loop uses its own local variable instead.
    ''' </summary>
    Private campoIsMatch As Boolean

#Region "Atributos del comando"

    ''' <summary>
    ''' When True, HacerElTrabajoRecursivamente goes into every subfolder, depth first; the
    ''' constructor sets it to False.
    ''' </summary>
    Public Property ValorEntradaPermitirBusquedasRecursivasEnSubdirectorios As Boolean

    Private campoDirectorioInicialDI As DirectoryInfo
    ''' <summary>
    ''' The setter stores a new DirectoryInfo built from the value's FullName, not the caller's
    ''' object, and Nothing clears the stored folder.
    ''' </summary>
    Public Property ValorEntradaDirectorioInicialDI As DirectoryInfo
        Get
            If campoDirectorioInicialDI Is Nothing Then
                Return Nothing
            Else
                Return campoDirectorioInicialDI
            End If
        End Get
        Set(value As DirectoryInfo)
            Dim cambiosEnElValor As Boolean = False

            If campoDirectorioInicialDI Is Nothing AndAlso value Is Nothing Then
                cambiosEnElValor = False
            End If

            If campoDirectorioInicialDI Is Nothing AndAlso value IsNot Nothing Then
                'asigno el nuevo valor
                campoDirectorioInicialDI = New DirectoryInfo(value.FullName)
                cambiosEnElValor = True
            End If

            If campoDirectorioInicialDI IsNot Nothing AndAlso value Is Nothing Then
                'asigno el nuevo valor
                cambiosEnElValor = True
                campoDirectorioInicialDI = Nothing
            End If

            ' Two paths that differ only in case, in the current culture, count as equal, so
            ' C:\Fotos and c:\fotos keep the existing instance.
            If campoDirectorioInicialDI IsNot Nothing AndAlso value IsNot Nothing Then
                'si son iguales no hago nada
                If String.Equals(campoDirectorioInicialDI.FullName, value.FullName, StringComparison.CurrentCultureIgnoreCase) = False Then
                    'asigno el nuevo valor
                    campoDirectorioInicialDI = New DirectoryInfo(value.FullName)
                    cambiosEnElValor = True
                End If
            End If

            If cambiosEnElValor Then
            End If

        End Set
    End Property


#End Region

#Region "Variables en Ejecucion"

    ''' <summary>
    ''' Pattern for folder names, tested only against DirectoryInfo.Name, so the parent folders in
    ''' the path do not affect the result.
    ''' </summary>
    Private ReadOnly ValorEntradaPatronRegExDirectoryInfo As String = GlobalCodigosRegEx.PatronRegExBuscarDirectorioSubrayados
    ''' <summary>
    ''' Pattern for file names, tested against FileInfo.Name including its extension; files whose
    ''' extension contains LandavelLog skip this test.
    ''' </summary>
    Private ReadOnly ValorEntradaPatronRegExFileInfo As String = GlobalCodigosRegEx.PatronRegExBuscarNomficMasNumeroSubrayados
    ''' <summary>
    ''' Totals for folders and files together; each folder and each file adds one processed item and
    ''' then one accepted or one rejected.
    ''' </summary>
    Private IContadoresTotales As IDiccionarioContadores
    ''' <summary>
    ''' Counts folders only, with the same processed, accepted and rejected split as the totals.
    ''' </summary>
    Private IContadoresDirectorios As IDiccionarioContadores
    ''' <summary>
    ''' Counts files from folders checked one by one, which are folders holding 20 files or fewer.
    ''' </summary>
    Private IContadoresFicheros As IDiccionarioContadores

    ''' <summary>
    ''' Counts files from folders checked with Parallel.ForEach, which are folders holding more than
    ''' 20 files, so the report shows each path's counts apart.
    ''' </summary>
    Private IContadoresFicherosTPL As IDiccionarioContadores


    ''' <summary>
    ''' Scratch text for the warning line being built; it is cleared before and after each use.
    ''' </summary>
    Private textoMensajeParaProcentajeEventIdentificador As String = String.Empty
    ''' <summary>
    ''' Depth of the HacerElTrabajoRecursivamente calls in progress; when it drops below 1, the walk
    ''' is marked RanToCompletion.
    ''' </summary>
    Private contadorSubprocesosRecursivos As Integer = 0

#End Region

#Region "Ejecutar Trabajo"

    ''' <summary>
    ''' Runs one full check: it validates, builds the report path, opens the log and writes the
    ''' rules. Then it either logs the validation errors or walks the folders and writes the counter
    ''' summaries. Progress reports go to the Progress property, and paramProgress and
    ''' paramTokenCancelacion are passed on to the walk.
    ''' </summary>
    Public Sub HacerElTrabajo(paramProgress As IProgress(Of PorcentajeRealizadoEventArgs),
                              paramTokenCancelacion As CancellationToken)

        'Valido los datos de Entrada
        Me.Validate()

        ' Stops before any counter or log is created when no validation result was stored.
        If Me.ResultadoValidacion Is Nothing Then
            Throw New NotImplementedException(" falta por declarar la variable [ResultadoValidacion]")
        End If

        ' TaskStatus passes through Created and WaitingForActivation before the counters exist;
        ' IsBusy stays True until the run ends.
        Me.TaskStatus = Tasks.TaskStatus.Created
        Me.IsBusy = True

        Me.TaskStatus = Tasks.TaskStatus.WaitingForActivation
        Me.IsBusy = True

        ' Each run gets new counters. The Finally block below disposes them and sets the fields to
        ' Nothing, so a later run starts from zero.
        Me.IContadoresTotales = DiccionarioContadores.CreateNew
        Me.IContadoresDirectorios = DiccionarioContadores.CreateNew
        Me.IContadoresFicheros = DiccionarioContadores.CreateNew

        'Contadores para la memoria
        Me.IContadoresFicherosTPL = DiccionarioContadores.CreateNew

        ' The report goes inside the start folder. For example, D:\Fotos gives
        ' D:\Fotos\InformeProceso_FotosComprobarEstandarNombres.LandavelLog.
        Dim rutaRootMasUnidadSeparatorChar As String = Me.ValorEntradaDirectorioInicialDI.FullName

        ' Makes sure the folder path ends with a separator before the report name is appended.
        rutaRootMasUnidadSeparatorChar = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(rutaRootMasUnidadSeparatorChar)
        Dim nombreBase As String = "InformeProceso_FotosComprobarEstandarNombres"
        Dim ExtensionLog As String = "LandavelLog"
        Me.ValorSalida_NombreFicheroLOG_FI = New FileInfo(String.Format("{0}{1}.{2}", rutaRootMasUnidadSeparatorChar, nombreBase, ExtensionLog))


        ' With logging on, the file that LogSencillo2020 actually uses replaces the planned name,
        ' so ValorSalidaTextoLogSencillo reads that same file. Otherwise a LogSencillo2020Null
        ' takes the log's place, and the WriteEntry calls below run unchanged.
        If Me.ValorEntradaSeEscribeElLog Then
            Me.ILog = New LogSencillo2020(Me.ValorSalida_NombreFicheroLOG_FI)
            Me.ValorSalida_NombreFicheroLOG_FI = CType(Me.ILog, LogSencillo2020).NombreDeFicheroLogUsadoFI
        Else
            Me.ILog = New LogSencillo2020Null
        End If


        ' The header with the naming rules is written before the validation outcome, so both
        ' outcomes start the report in the same way.
        Me.ILog.WriteEntry("----")
        Me.ILog.WriteEntry(" Inicio del proceso  Comprobar los nombres de directorio y ficheros ")
        Me.ILog.WriteEntry(" Reglas de validación")
        Me.ILog.WriteEntry(" A) Los directorios tienen que ajustase al siguiente estandar")
        Me.ILog.WriteEntry(" yyyy_mm_dd_Texto,  ejemplo 2024_03_25_Farasdues")
        Me.ILog.WriteEntry("")
        Me.ILog.WriteEntry(" B) Los ficheros tienen que ajustase al siguiente estandar")
        Me.ILog.WriteEntry(" yyyy_mm_dd_000_Texto, ejemplo 2024_05_26_024_Texto")

        Me.ILog.WriteEntry("----")
        Me.ILog.WriteEntry("- ")

        Me.ILog.WriteEntry("- ")

        ' The result of the Validate above is tested here, with the log already open, so validation
        ' problems are written to the report file. Validating again would count that report as the
        ' folder's file.
        If Me.ResultadoValidacion.IsValid = False Then
            ' On failed validation, the run ends Faulted and not busy, the errors are written as
            ' warnings and the log is closed. The counters created above stay until Dispose.
            Me.TaskStatus = Tasks.TaskStatus.Faulted
            Me.IsBusy = False

            If Me.ResultadoValidacion.IsValid = False Then

                ' A result with no ErrorContent still leaves a warning in the report.
                If Me.ResultadoValidacion.ErrorContent Is Nothing Then
                    Me.ILog.WriteEntryWarning("Proceso de validación no informa de cual es el problema con los parámetros")
                Else
                    Me.ILog.WriteEntryWarning(Me.ResultadoValidacion.ErrorContent.ToString)
                End If

            End If

            Me.ILog.Close()

        Else
            ' Progress starts at 0 of 100; the file loops raise the denominator as items are
            ' counted.
            Me.textoMensajeParaProcentajeEventIdentificador = String.Empty
            Me.campoPorcentajeTareaRealizada = 0
            Me.campoPorcentajeValor100x100Trabajo = 100

            If Me.Progress IsNot Nothing Then
                ProcentajeEvent.Valor100Por100 = Me.campoPorcentajeValor100x100Trabajo
                ProcentajeEvent.ValorParcial = Me.campoPorcentajeTareaRealizada
                ProcentajeEvent.Identificador = String.Empty
                Me.Progress.Report(ProcentajeEvent)
            End If
            Me.TaskStatus = Tasks.TaskStatus.Running
            Me.IsBusy = True

            Try
                Me.ILog.WriteEntry("Grupo de subprocesos - Inicio")

                ' Resets the depth count so that this run's outermost call is the one that marks
                ' completion.
                Me.contadorSubprocesosRecursivos = 0

                ' The walk runs on this thread and returns after every folder has been visited or
                ' after cancellation stops it.
                HacerElTrabajoRecursivamente(Me.ValorEntradaDirectorioInicialDI, Me.ValorEntradaPermitirBusquedasRecursivasEnSubdirectorios, paramProgress, paramTokenCancelacion)

                Me.ILog.WriteEntry("Grupo de subprocesos -  Esperando finalización")

                ' Starts a task that loops on TaskStatus until it reaches RanToCompletion, Faulted
                ' or Canceled, and writes a warning for the last two. The task is kept in an
                ' Object and is not awaited, so the Finally block runs as soon as the walk
                ' returns. If the token is already cancelled, Task.Run does not start the body.
                Dim hecho As Boolean = False
                Dim ValorSalidaPausaGrupoSubprocesosRecursivos As Object = System.Threading.Tasks.Task.Run(
                    Sub()
                        Do
                            Select Case Me.TaskStatus
                                Case System.Threading.Tasks.TaskStatus.RanToCompletion
                                    hecho = True
                                Case System.Threading.Tasks.TaskStatus.Faulted
                                    hecho = True
                                    Me.ILog.WriteEntryWarning("Grupo de subprocesos - Error")
                                Case System.Threading.Tasks.TaskStatus.Canceled
                                    hecho = True
                                    Me.ILog.WriteEntryWarning("Grupo de subprocesos - Cancelados por le usuario")
                            End Select
                        Loop Until hecho
                    End Sub, paramTokenCancelacion)

            Catch ex As Exception
                ' An exception from the walk marks the run Faulted and not busy; the counters keep
                ' what was counted up to that point.
                Me.TaskStatus = Tasks.TaskStatus.Faulted
                Me.IsBusy = False
                ' The report says the walk stopped, so the totals below are not read as complete.
                Me.ILog.WriteEntryError(String.Format("Grupo de subprocesos - Error, recorrido incompleto [{0}]", ex.Message))
            Finally
                ' Runs whether the walk ended normally or with an exception, so the report gets
                ' its summary and the closing "/Eof" line in both cases.
                Me.ILog.WriteEntry("Grupo de subprocesos - Finalizado")
                Me.ILog.WriteEntry("------------------------------------")
                Me.ILog.WriteEntry("Contadores Totales")
                Me.ILog.WriteEntry(Me.IContadoresTotales.ToInforme)

                ' A detail section is written only when it counted at least one item; for example,
                ' if every folder held 20 files or fewer, the TPL section is left out.
                If IContadoresDirectorios.GetValorTotalTratados > 0 Then
                    Me.ILog.WriteEntry("------------------------------------")
                    Me.ILog.WriteEntry("Contadores de Directorios")
                    Me.ILog.WriteEntry(Me.IContadoresDirectorios.ToInforme)
                End If

                If IContadoresFicheros.GetValorTotalTratados > 0 Then
                    Me.ILog.WriteEntry("------------------------------------")
                    Me.ILog.WriteEntry("Contadores de Ficheros")
                    Me.ILog.WriteEntry(Me.IContadoresFicheros.ToInforme)
                End If


                'Contadores para la memoria
                If IContadoresFicherosTPL.GetValorTotalTratados > 0 Then
                    Me.ILog.WriteEntry("------------------------------------")
                    Me.ILog.WriteEntry("Contadores de Ficheros [TPL]")
                    Me.ILog.WriteEntry(Me.IContadoresFicherosTPL.ToInforme)
                End If

                Me.ILog.WriteEntry("/Eof")
                Me.ILog.Flush()


                ' The final report sets the partial value equal to the denominator, so progress
                ' shows 100 percent.
                textoMensajeParaProcentajeEventIdentificador = Me.IContadoresTotales.ToInforme
                If Me.Progress IsNot Nothing Then
                    ProcentajeEvent.Valor100Por100 = Me.campoPorcentajeValor100x100Trabajo
                    ProcentajeEvent.ValorParcial = Me.campoPorcentajeValor100x100Trabajo
                    ProcentajeEvent.Identificador = String.Empty
                    Me.Progress.Report(ProcentajeEvent)
                End If
                textoMensajeParaProcentajeEventIdentificador = String.Empty


                ' IsBusy is cleared before the log closes; TaskStatus keeps whatever value the
                ' walk or the Catch set.
                Me.IsBusy = False

                Me.ILog.Close()

                ' The counters are released and set to Nothing, so the null checks in
                ' Dispose(True) skip them later.
                If Me.IContadoresTotales.IsDisposed = False Then
                    Me.IContadoresTotales.Dispose()
                    Me.IContadoresTotales = Nothing
                End If


                If Me.IContadoresDirectorios.IsDisposed = False Then
                    Me.IContadoresDirectorios.Dispose()
                    Me.IContadoresDirectorios = Nothing
                End If

                If Me.IContadoresFicheros.IsDisposed = False Then
                    Me.IContadoresFicheros.Dispose()
                    Me.IContadoresFicheros = Nothing
                End If

                If Me.IContadoresFicherosTPL.IsDisposed = False Then
                    Me.IContadoresFicherosTPL.Dispose()
                    Me.IContadoresFicherosTPL = Nothing
                End If
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Checks one folder: first its name, then its own files, then, when recursion is allowed, each
    ''' subfolder depth first. Example: a start folder with 25 files and one subfolder with 3 files
    ''' adds 1 + 25 + 1 + 3 = 30 processed items to the totals. The 25 go to the TPL counters and
    ''' the 3 go to the file counters.
    ''' </summary>
    Public Sub HacerElTrabajoRecursivamente(paramDirectorioDI As DirectoryInfo,
                                            paramPermitirBusquedasRecursivasEnSubdirectorios As Boolean,
                                            paramProgress As IProgress(Of PorcentajeRealizadoEventArgs),
                                            paramTokenCancelacion As CancellationToken)


        ' The count goes up on entry and down at the end, so only the outermost call sees the
        ' depth fall below 1.
        Me.contadorSubprocesosRecursivos += 1

        ' A default token equals Nothing and is not checked; a cancelled token stops the call
        ' before this folder is counted.
        If paramTokenCancelacion <> Nothing Then
            If paramTokenCancelacion.IsCancellationRequested Then Return
        End If

        Me.textoMensajeParaProcentajeEventIdentificador = String.Empty
        ' Only the last segment of the path is tested; for D:\Fotos\2024_03_25_Viaje, the name
        ' tested is 2024_03_25_Viaje.
        Me.campoIsMatch = Regex.IsMatch(paramDirectorioDI.Name, Me.ValorEntradaPatronRegExDirectoryInfo)

        ' The folder counts as processed once and then as rejected or accepted below, so processed
        ' always equals accepted plus rejected.
        Me.IContadoresTotales.SumarUnoTotalTratados()
        Me.IContadoresDirectorios.SumarUnoTotalTratados()

        If Me.campoIsMatch = False Then

            'No es una ruta válida
            Me.IContadoresTotales.SumarUnoTotalRechazados()
            Me.IContadoresDirectorios.SumarUnoTotalRechazados()

            ' The bracketed number is the count of rejections so far, right-aligned in six
            ' characters with the current culture's group separator, followed by the full path.
            Me.textoMensajeParaProcentajeEventIdentificador = String.Format("[DI ] | [{0,6:N0}] | Directorio | Valid = False | [{1}]",
                                                                           Me.IContadoresTotales.GetValorTotalRechazados, paramDirectorioDI.FullName)
            Me.ILog.WriteEntryWarning(Me.textoMensajeParaProcentajeEventIdentificador)

        Else
            Me.IContadoresTotales.SumarUnoTotalAceptados()
            Me.IContadoresDirectorios.SumarUnoTotalAceptados()
        End If

        'Informo de la evolucion del trabajo
        Me.campoPorcentajeTareaRealizada = Me.IContadoresTotales.GetValorTotalTratados
        ' Progress before the files uses the running total as the partial value against the
        ' current denominator.
        If Me.Progress IsNot Nothing Then
            ProcentajeEvent.Valor100Por100 = Me.campoPorcentajeValor100x100Trabajo
            ProcentajeEvent.ValorParcial = Me.campoPorcentajeTareaRealizada
            ProcentajeEvent.Identificador = String.Empty
            Me.Progress.Report(ProcentajeEvent)
        End If

        Me.textoMensajeParaProcentajeEventIdentificador = String.Empty

        ' Only the files directly in this folder; subfolders are reached through the recursion. A
        ' folder that cannot be read throws here, and the exception reaches the Catch in
        ' HacerElTrabajo, which sets Faulted and writes the error to the report.
        Dim ficheros As FileInfo() = paramDirectorioDI.GetFiles
        ' Extension text that marks report files; such files are accepted without the name test,
        ' so the report written into the start folder is not listed as a bad name.
        Dim TextoEXT As String = "LandavelLog"

        ' Folders with up to 20 files are checked one by one on this thread, and larger folders go
        ' through Parallel.ForEach. Parallel.ForEach returns only after every file body has
        ' finished, so subfolders are never started while files of this folder are still being
        ' checked.
        If ficheros.Length <= 20 Then

            'proceso secuencial

            'Cuando tiene pocos ficheros
            Me.textoMensajeParaProcentajeEventIdentificador = String.Empty
            ' Each file counts once as processed and then once as accepted or rejected, in the
            ' totals and in the sequential file counters.
            For Each FI In ficheros

                textoMensajeParaProcentajeEventIdentificador = String.Empty

                Me.IContadoresTotales.SumarUnoTotalTratados()
                Me.IContadoresFicheros.SumarUnoTotalTratados()

                ' FileInfo.Extension includes the dot, for example ".LandavelLog". A Contains test
                ' accepts any extension holding the text, ignoring case.
                If FI.Extension.Contains(TextoEXT, StringComparison.CurrentCultureIgnoreCase) Then

                    Me.IContadoresTotales.SumarUnoTotalAceptados()
                    Me.IContadoresFicheros.SumarUnoTotalAceptados()

                Else

                    ' The pattern is tested against the whole file name, extension included.
                    Me.campoIsMatch = Regex.IsMatch(FI.Name, Me.ValorEntradaPatronRegExFileInfo)

                    If Not Me.campoIsMatch Then

                        Me.IContadoresTotales.SumarUnoTotalRechazados()
                        Me.IContadoresFicheros.SumarUnoTotalRechazados()

                        ' Same layout as the folder warning, tagged FI, using the running total of
                        ' rejections across folders and files.
                        textoMensajeParaProcentajeEventIdentificador = String.Format("[FI ] | [{0,6:N0}] | Fichero....| Valid = False | [{1}]",
                                                                         Me.IContadoresTotales.GetValorTotalRechazados, FI.FullName)
                        Me.ILog.WriteEntryWarning(textoMensajeParaProcentajeEventIdentificador)

                    Else
                        Me.IContadoresTotales.SumarUnoTotalAceptados()
                        Me.IContadoresFicheros.SumarUnoTotalAceptados()
                    End If

                End If


                'Informo de la evolucion del trabajo
                Me.campoPorcentajeTareaRealizada = Me.IContadoresTotales.GetValorTotalTratados

                ' The denominator grows by 200 each time the count reaches it. Example: starting
                ' from 100, the 100th item raises it to 300, so progress falls from 100 to about
                ' 33 percent; the 300th item raises it to 500.
                If Me.campoPorcentajeTareaRealizada >= Me.campoPorcentajeValor100x100Trabajo Then
                    Me.campoPorcentajeValor100x100Trabajo += 200
                End If

                If Me.Progress IsNot Nothing Then
                    ProcentajeEvent.Valor100Por100 = Me.campoPorcentajeValor100x100Trabajo
                    ProcentajeEvent.ValorParcial = Me.campoPorcentajeTareaRealizada
                    ProcentajeEvent.Identificador = String.Empty
                    Me.Progress.Report(ProcentajeEvent)
                End If

                Me.textoMensajeParaProcentajeEventIdentificador = String.Empty
                ' Cancellation is checked after each file. Return leaves this folder, so its
                ' subfolders are not visited and this call does not mark the walk complete.
                If paramTokenCancelacion <> Nothing Then
                    If paramTokenCancelacion.IsCancellationRequested Then Return
                End If

            Next FI
        Else

            'Proceso en parrallel
            Me.textoMensajeParaProcentajeEventIdentificador = String.Empty

            ' The body runs on thread pool threads. The message and the name test are the body's
            ' own variables; the counters and the log are shared and safe from several threads.
            Dim hilosTPL As ParallelLoopResult = Parallel.ForEach(ficheros, Sub(FI)

                                                    ' Each iteration has its own message text, so bodies
                                                    ' on different threads do not share it.
                                                    Dim textoMensajeTPL As String = String.Empty

                                                    Me.IContadoresTotales.SumarUnoTotalTratados()
                                                    Me.IContadoresFicherosTPL.SumarUnoTotalTratados()

                                                    ' Uses the same report-file test as the sequential
                                                    ' path, but the counts go to the TPL counters.
                                                    If FI.Extension.Contains(TextoEXT, StringComparison.CurrentCultureIgnoreCase) Then

                                                        Me.IContadoresTotales.SumarUnoTotalAceptados()
                                                        Me.IContadoresFicherosTPL.SumarUnoTotalAceptados()

                                                    Else

                                                        Dim isMatchTPL As Boolean = Regex.IsMatch(FI.Name, Me.ValorEntradaPatronRegExFileInfo)

                                                        If Not isMatchTPL Then

                                                            Me.IContadoresTotales.SumarUnoTotalRechazados()
                                                            Me.IContadoresFicherosTPL.SumarUnoTotalRechazados()

                                                            textoMensajeTPL = String.Format("[TPL] | [{0,6:N0}] | Fichero....| Valid = False | [{1}]",
                                                                                             Me.IContadoresTotales.GetValorTotalRechazados, FI.FullName)
                                                            Me.ILog.WriteEntryWarning(textoMensajeTPL)

                                                        Else
                                                            Me.IContadoresTotales.SumarUnoTotalAceptados()
                                                            Me.IContadoresFicherosTPL.SumarUnoTotalAceptados()
                                                        End If

                                                        ' Return here ends only the current file's body, and
                                                        ' the other files still run; report files skip this
                                                        ' check because it sits inside the Else branch.
                                                        If paramTokenCancelacion <> Nothing Then
                                                            If paramTokenCancelacion.IsCancellationRequested Then Return
                                                        End If

                                                        'Informo de la evolucion del trabajo
                                                        Me.campoPorcentajeTareaRealizada = Me.IContadoresTotales.GetValorTotalTratados

                                                        ' The progress fields are written from several
                                                        ' threads here, with the same rule of growing the
                                                        ' denominator by 200 as the sequential loop.
                                                        If Me.campoPorcentajeTareaRealizada >= Me.campoPorcentajeValor100x100Trabajo Then
                                                            Me.campoPorcentajeValor100x100Trabajo += 200
                                                        End If

                                                        If Me.Progress IsNot Nothing Then
                                                            ProcentajeEvent.Valor100Por100 = Me.campoPorcentajeValor100x100Trabajo
                                                            ProcentajeEvent.ValorParcial = Me.campoPorcentajeTareaRealizada
                                                            ProcentajeEvent.Identificador = String.Empty
                                                            Me.Progress.Report(ProcentajeEvent)
                                                        End If

                                                        textoMensajeTPL = String.Empty

                                                    End If
                                                End Sub)
        End If

        ' Subfolders are visited after this folder's files, each with the same flag, so the whole
        ' tree is walked depth first.
        If paramPermitirBusquedasRecursivasEnSubdirectorios = True Then
            'Busco el resto de los subdirectorios
            For Each DI As DirectoryInfo In paramDirectorioDI.GetDirectories
                HacerElTrabajoRecursivamente(DI, paramPermitirBusquedasRecursivasEnSubdirectorios, paramProgress, paramTokenCancelacion)
            Next DI

        End If

        ' Undoes the entry count; when the outermost call reaches this point, the walk is marked
        ' RanToCompletion and not busy, which is the state the polling task in HacerElTrabajo
        ' waits for.
        Me.contadorSubprocesosRecursivos -= 1

        If Me.contadorSubprocesosRecursivos < 1 Then
            Me.TaskStatus = Tasks.TaskStatus.RanToCompletion
            Me.IsBusy = False
        End If

    End Sub

#End Region

#Region "Validar"


    ''' <summary>
    ''' Stores and returns the result of AuxFuncionValidadora; HacerElTrabajo calls it once, before
    ''' the report file is created.
    ''' </summary>
    Public Function Validate() As ValidationResult
        Me.SetResultadoValidacion = Me.AuxFuncionValidadora

        Return Me.ResultadoValidacion
    End Function

    ''' <summary>
    ''' Collects every rule break in a list and then folds them into one text with a header giving
    ''' the class, the method and the local time in the full date pattern. It returns
    ''' ValidationResult.ValidResult when the list is empty.
    ''' </summary>
    Private Function AuxFuncionValidadora() As ValidationResult

        'Funcion interna
        ' No comprobar en datos opcionales

        Dim ListaErrores As New List(Of String)

        ' A missing folder skips the existence and content checks, so only one error is listed.
        If Me.ValorEntradaDirectorioInicialDI Is Nothing Then
            'Campo No opcional
            ListaErrores.Add(String.Format("{0} -- {1}", "El directorio (ValorEntradaDirectorioInicialDI) donde se buscaran los ficheros tiene un valor NULL ", "ERROR - Regla de negocio, La colección No puede tener un valor [NULL]"))
        Else

            If Me.ValorEntradaDirectorioInicialDI.Exists = False Then
                ListaErrores.Add(String.Format("{0} -- {1}", "El directorio (ValorEntradaDirectorioInicialDI) donde se buscaran los ficheros  no existe", "ERROR - Regla de negocio, El directorio tiene que existir"))
            Else
                ' Only files placed directly in the folder count, so a folder that has subfolders
                ' but no files of its own fails this rule even when recursion is on.
                If Me.ValorEntradaDirectorioInicialDI.GetFiles.Length = 0 Then
                    ListaErrores.Add(String.Format("{0} -- {1}", "El directorio (ValorEntradaDirectorioInicialDI) donde se buscaran los ficheros  no tiene ningún fichero", "ERROR - Regla de negocio, El directorio no puede estar vacío"))
                End If
            End If

        End If

        Dim rst As ValidationResult = ValidationResult.ValidResult
        If ListaErrores.Count > 0 Then
            Dim errorGlobal As String

            Using sw As New StringWriter(CultureInfo.CurrentCulture)

                sw.WriteLine("----")
                sw.WriteLine("{0,-11} [{1}]", "Clase", MethodBase.GetCurrentMethod.DeclaringType.Name)
                sw.WriteLine("{0,-11} [{1}]", "Función", MethodBase.GetCurrentMethod.Name)
                sw.WriteLine("{0,-11} [{1}]", "Fecha local", Date.Now.ToString("F"))
                sw.WriteLine("----")

                sw.WriteLine("PROBLEMAS DE VALIDACION ")
                ' The count line appears only when there are two or more errors.
                If ListaErrores.Count > 1 Then
                    sw.WriteLine("Encontrados  {0}", ListaErrores.Count)
                End If

                For Each item In ListaErrores
                    sw.WriteLine(item)
                Next

                sw.Flush()
                errorGlobal = sw.ToString
            End Using

            ' The invalid result carries the full text as ErrorContent, which HacerElTrabajo and
            ' AuxDisparararErrorExecute write out.
            rst = New ValidationResult(False, errorGlobal)

        End If

        Return rst

    End Function

#End Region

#Region "ICommandSencilla"


    ''' <summary>
    ''' Shadows hides any base member with this name; CanExecute raises this event.
    ''' </summary>
    Public Shadows Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged
    ''' <summary>
    ''' Starts as True, so the first CanExecute that returns False raises CanExecuteChanged, and a
    ''' first True does not.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True

    ''' <summary>
    ''' The result comes from IsValid, and the event fires only when it differs from the previous
    ''' result. Example: the results False, False, True raise the event twice.
    ''' </summary>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
        'Indica si puede ser ejecutado el comando.
        Dim rstFuncion As Boolean

        rstFuncion = Me.IsValid

        If Object.Equals(Me.campoCanExecuteAnterior, rstFuncion) = False Then
            Me.campoCanExecuteAnterior = rstFuncion
            RaiseEvent CanExecuteChanged(Me, New EventArgs)
        End If

        Return rstFuncion
    End Function

    ''' <summary>
    ''' Runs HacerElTrabajo synchronously with the Progress and TokenCancelacion properties when
    ''' CanExecute is True.
    ''' </summary>
    Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo

        If Me.CanExecute Then
            'Ejecuto el proceso
            Me.HacerElTrabajo(Me.Progress, Me.TokenCancelacion)

        Else
            Me.AuxDisparararErrorExecute()
        End If

    End Sub

#End Region

#Region "Error Validacion control "

    ''' <summary>
    ''' Writes the validation text to the application log named after the module, shows it in
    ''' Notepad through WpfLanzarNotepad, then throws an ArgumentException with the same text.
    ''' ResultadoValidacion and its ErrorContent must be set before this method is called.
    ''' </summary>
    Private Sub AuxDisparararErrorExecute()
        '
        ' Si devuelve FALSE es porque ha habido un error de validación
        '
        Dim msgError_1 As String = Me.ResultadoValidacion.ErrorContent.ToString
        Using LogAplicacionError_1 As New LogAplicacion2020(MethodInfo.GetCurrentMethod.Module.Name)
            LogAplicacionError_1.WriteEntryError(msgError_1)
        End Using

        'Muestro el error
        WpfLanzarNotepad.MostarTextoToNotePad(msgError_1)

        'Lanzo una execpcion
        Throw New ArgumentException(msgError_1)

    End Sub

#End Region

#Region "Region Dispossable"

    ''' <summary>
    ''' Releases resources once, and only when called with True; only that path reaches
    ''' MyBase.Dispose(True). The null checks allow for counters already released by the Finally
    ''' block in HacerElTrabajo.
    ''' </summary>
    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)

        If Not Me.IsDisposed Then

            If paramQuienMeLLama Then

                If Me.ValorEntradaDirectorioInicialDI IsNot Nothing Then
                    Me.ValorEntradaDirectorioInicialDI = Nothing
                End If

                If Me.IContadoresTotales IsNot Nothing AndAlso Me.IContadoresTotales.IsDisposed = False Then
                    Me.IContadoresTotales.Dispose()
                    Me.IContadoresTotales = Nothing
                End If

                If Me.IContadoresDirectorios IsNot Nothing AndAlso Me.IContadoresDirectorios.IsDisposed = False Then
                    Me.IContadoresDirectorios.Dispose()
                    Me.IContadoresDirectorios = Nothing
                End If

                If Me.IContadoresFicheros IsNot Nothing AndAlso Me.IContadoresFicheros.IsDisposed = False Then
                    Me.IContadoresFicheros.Dispose()
                    Me.IContadoresFicheros = Nothing
                End If

                If Me.IContadoresFicherosTPL IsNot Nothing AndAlso Me.IContadoresFicherosTPL.IsDisposed = False Then
                    Me.IContadoresFicherosTPL.Dispose()
                    Me.IContadoresFicherosTPL = Nothing
                End If

                MyBase.Dispose(True)

            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Runs the synchronous HacerElTrabajo on a thread pool thread with the Progress and
    ''' TokenCancelacion properties. As an Async Sub it gives the caller nothing to wait on, so the
    ''' caller learns of the end through TaskStatus, IsBusy or Progress.
    ''' </summary>
    Public Async Sub HacerElTrabajo()
        Await System.Threading.Tasks.Task.Run(Sub() Me.HacerElTrabajo(Me.Progress, Me.TokenCancelacion))
    End Sub

    ''' <summary>
    ''' Writes the text as one line only when it holds visible characters; null, empty or blank text
    ''' writes nothing.
    ''' </summary>
    Private Shared Async Sub WriteTextoAsync(paramEscritor As StringWriter, texto As String)
        If Not String.IsNullOrWhiteSpace(texto) Then
            Await paramEscritor.WriteLineAsync(texto)
        End If
    End Sub

End Class
