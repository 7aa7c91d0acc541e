Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Controls

Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Extension
Imports Dll_Infraestructura2024.Util.Numeros
Imports Dll_Infraestructura2024.Util.Task
Imports Dll_Infraestructura2024.Util.Time

Namespace Directorios
''' <summary>
''' Su cometido es el de copiar los ficheros de un directorio a otro
''' </summary>
Public Class CopiarDirectorioGALVAREL
    Inherits VariablesTaskBase
    Implements ICommandSencilla
    Implements IDisposable

#Region "Tipos..."

    ''' <summary>
    ''' CopiarSoloUnDirectorio copies only the files directly in the source. CopiaRecursiva also
    ''' recreates each subdirectory under the destination and copies its files, to any depth.
    ''' </summary>
    Public Enum FormaDeHacerlaCopiaE
        CopiarSoloUnDirectorio

        CopiaRecursiva
    End Enum

#End Region

#Region "Variables Locales..."

    Private campoValorEntradaDirectorioOriginal As DirectoryInfo
    Private campoValorEntradaDirectorioCopia As DirectoryInfo

    ''' <summary>
    ''' The setter never keeps the caller's object; it stores a new DirectoryInfo built from
    ''' FullName, so the Refresh calls in this class do not touch the caller's instance.
    ''' </summary>
    Public Property ValorEntradaDirectorioOriginalDI As DirectoryInfo
        Get
            If Me.campoValorEntradaDirectorioOriginal Is Nothing Then
                Return Nothing
            Else
                Return Me.campoValorEntradaDirectorioOriginal
            End If
        End Get
        Set(value As DirectoryInfo)
            Dim hayCambios As Boolean = False
            If Me.campoValorEntradaDirectorioOriginal Is Nothing AndAlso value Is Nothing Then hayCambios = False
            If Me.campoValorEntradaDirectorioOriginal Is Nothing AndAlso value IsNot Nothing Then
                Me.campoValorEntradaDirectorioOriginal = New DirectoryInfo(value.FullName)
                hayCambios = True
            End If
            If Me.campoValorEntradaDirectorioOriginal IsNot Nothing AndAlso value Is Nothing Then
                hayCambios = True
                Me.campoValorEntradaDirectorioOriginal = Nothing
            End If
            If Me.campoValorEntradaDirectorioOriginal IsNot Nothing AndAlso value IsNot Nothing Then
                ' Paths that are equal under CurrentCultureIgnoreCase keep the stored instance.
                ' Assigning c:\datos over C:\Datos changes nothing, and the existing object keeps
                ' its cached state.
                If Not String.Equals(Me.campoValorEntradaDirectorioOriginal.FullName, value.FullName, StringComparison.CurrentCultureIgnoreCase) Then
                    Me.campoValorEntradaDirectorioOriginal = New DirectoryInfo(value.FullName)
                    hayCambios = True
                End If
            End If
            If hayCambios Then
            End If
        End Set
    End Property

    Public Property ValorEntradaDirectorioDestinoDI As DirectoryInfo
        Get
            If Me.campoValorEntradaDirectorioCopia Is Nothing Then
                Return Nothing
            Else
                Return Me.campoValorEntradaDirectorioCopia
            End If
        End Get
        Set(value As DirectoryInfo)
            Dim hayCambios As Boolean = False
            If Me.campoValorEntradaDirectorioCopia Is Nothing AndAlso value Is Nothing Then hayCambios = False
            If Me.campoValorEntradaDirectorioCopia Is Nothing AndAlso value IsNot Nothing Then
                Me.campoValorEntradaDirectorioCopia = New DirectoryInfo(value.FullName)
                hayCambios = True
            End If
            If Me.campoValorEntradaDirectorioCopia IsNot Nothing AndAlso value Is Nothing Then
                hayCambios = True
                Me.campoValorEntradaDirectorioCopia = Nothing
            End If
            If Me.campoValorEntradaDirectorioCopia IsNot Nothing AndAlso value IsNot Nothing Then
                ' Same rule as the source setter: a new instance is stored only when the path
                ' differs, ignoring case.
                If Not String.Equals(Me.campoValorEntradaDirectorioCopia.FullName, value.FullName, StringComparison.CurrentCultureIgnoreCase) Then
                    Me.campoValorEntradaDirectorioCopia = New DirectoryInfo(value.FullName)
                    hayCambios = True
                End If
            End If
            If hayCambios Then
            End If
        End Set
    End Property

    ''' <summary>
    ''' Forma en la que se realiza la copia de los directorios
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ValorEntradaFormaDeHacerlaCopiaE As FormaDeHacerlaCopiaE

    Private Const ESCRIBO_EL_INFORME_LOG As Boolean = True
    Private CampoLog As ILogSencillo2020
    ''' <summary>
    ''' Read only when a run starts; False swaps in LogSencillo2020Null for that run, and changing
    ''' it mid-run has no effect.
    ''' </summary>
    Public Property SeEscribeElLog As Boolean = True
    Protected NOMBRE_FICHERO_LOG_FI As FileInfo
    Private Contadores As DiccionarioContadores
    Private textoMensajeLogNumeroFicherosCopiados As String = String.Empty
    Private textoMensajeParaErrorContent As String = String.Empty
#End Region

    ''' <summary>
    ''' Callers reach this state through CreateNew, Create or the public constructor that chains
    ''' here. Both directories start as Nothing and the mode as CopiarSoloUnDirectorio.
    ''' </summary>
    Protected Sub New()
        ' ----------------------------------
        ' Inicializemos las variables locales
        ' ----------------------------------
        Me.SeEscribeElLog = True
        ' ----------------------------------
        ' Inicializemos las variables de esta clase
        ' -Variables del proceso..
        ' ----------------------------------

        Me.ValorEntradaDirectorioOriginalDI = Nothing
        Me.ValorEntradaDirectorioDestinoDI = Nothing
        Me.ValorEntradaFormaDeHacerlaCopiaE = FormaDeHacerlaCopiaE.CopiarSoloUnDirectorio

        ' Inside a constructor GetCurrentMethod().Name is ".ctor", so the message reads "Proceso
        ' [CopiarDirectorioGALVAREL-.ctor] aun no se ha ejecutado". Until a run, ResultadoValidacion is
        ' invalid.
        Me.SetResultadoValidacion =
            New ValidationResult(False,
                                 String.Format("Proceso [{0}-{1}] aun no se ha ejecutado ",
                                               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                               System.Reflection.MethodBase.GetCurrentMethod().Name))

    End Sub

    ''' <summary>
    ''' The instance has no directories; both must be set before ExecuteTrabajo, and the error
    ''' report treats a null directory as a rule breach.
    ''' </summary>
    Public Shared Function CreateNew() As CopiarDirectorioGALVAREL

        Return New CopiarDirectorioGALVAREL()

    End Function
    ''' <summary>
    ''' Create assigns through the property setters and checks nothing; a null directory only shows
    ''' up when validation runs.
    ''' </summary>
    Public Shared Function Create(ByVal paramDirectorioOriginalDI As DirectoryInfo,
                                  ByVal paramDirectorioDestinoDI As DirectoryInfo,
                                  ByVal paramFormaDeHacerlaCopiaE As FormaDeHacerlaCopiaE) As CopiarDirectorioGALVAREL

        Dim resultado As New CopiarDirectorioGALVAREL With {
                            .ValorEntradaDirectorioOriginalDI = paramDirectorioOriginalDI,
                            .ValorEntradaDirectorioDestinoDI = paramDirectorioDestinoDI,
                            .ValorEntradaFormaDeHacerlaCopiaE = paramFormaDeHacerlaCopiaE}
        Return resultado

    End Function

    ''' <summary>
    ''' Me.New() runs first so the defaults and the initial "not executed" result exist before the
    ''' arguments are stored.
    ''' </summary>
    Public Sub New(ByVal paramDirectorioOriginalDI As DirectoryInfo,
                   ByVal paramDirectorioDestinoDI As DirectoryInfo,
                    ByVal paramFormaDeHacerlaCopiaE As FormaDeHacerlaCopiaE)
        ' ----------------------------------
        ' Inicializemos las variables locales
        ' ----------------------------------
        Me.New()

        ' -------------------------
        ' Comprobamos los parámetgros entrada
        ' que no puede ser vacíos..
        ' -------------------------=
        ArgumentNullException.ThrowIfNull(paramDirectorioOriginalDI,
                                           NameOf(paramDirectorioOriginalDI))

        ' -------------------------
        ' Comprobamos los parámetgros entrada
        ' que no puede ser vacíos..
        ' -------------------------=
        ArgumentNullException.ThrowIfNull(paramDirectorioDestinoDI,
                                           NameOf(paramDirectorioDestinoDI))

        ' ----------------------------------
        ' Inicializemos las variables locales
        ' ----------------------------------
        Me.ValorEntradaDirectorioOriginalDI = paramDirectorioOriginalDI
        Me.ValorEntradaDirectorioDestinoDI = paramDirectorioDestinoDI
        Me.ValorEntradaFormaDeHacerlaCopiaE = paramFormaDeHacerlaCopiaE

    End Sub

    ''' <summary>
    ''' CopyDirectory starts AccionCopiarDirectorios and drops the returned Task without awaiting
    ''' it. Validation, log setup and the 25 ms sleep run on the calling thread. The copy itself
    ''' runs on a pool thread, and this method returns at the first Await. Any exception raised
    ''' inside the Async Function, including the ArgumentException from DisparararErrorExecute, is
    ''' stored in that Task and is not thrown here. The end of a run shows only through TaskStatus,
    ''' IsBusy, ResultadoValidacion and OnZTaskTerminada.
    ''' </summary>
    Public Sub CopyDirectory()

        Call AccionCopiarDirectorios()

    End Sub

    ''' <summary>
    ''' Su cometido es el de copiar un directorio de disco
    ''' Es llamado por un procedimiento DebuggerStepThrough
    ''' </summary>
    ''' <param name="paramDirectorioOriginalDI"></param>
    ''' <param name="paramDirectorioDestinoDI"></param>
    ''' <param name="paramFormaDeHacerlaCopiaE"></param>
    ''' <remarks></remarks>
    Private Sub AuxCopyDirectory(ByVal paramDirectorioOriginalDI As DirectoryInfo,
                                 ByVal paramDirectorioDestinoDI As DirectoryInfo,
                                 ByVal paramFormaDeHacerlaCopiaE As FormaDeHacerlaCopiaE)
        ' ----------------------------------
        ' Variables locales
        ' ----------------------------------
        Try

            ' DirectoryInfo.GetDirectories devuelve una matriz de objetos de tipo DirectoryInfo que coinciden con los criterios proporcionados
            ' Permite obtener el subDirectorios....
            Dim subDirectorios() As DirectoryInfo = paramDirectorioOriginalDI.GetDirectories

            ' Crea el directorio los directorioS  si no existen ( Recuerda que devuelve )
            Call Directory.CreateDirectory(paramDirectorioDestinoDI.FullName)


            ' Escribimos una línea (de registro).. para indicar que hemso iniciado a la preparación
            ' de las variables del progreso..
            Me.CampoLog.WriteEntry("--------")
            ' Directory.CreateDirectory does not fail when the folder exists, so this "Creado"
            ' line and the directory counters are written for an existing destination as well.
            ' Every directory visited adds one to TotalDirectoriosCopiados, TotalTratados and
            ' TotalAceptados.
            Me.textoMensajeParaErrorContent =
                String.Format("** Creado el directorio [{0}]", paramDirectorioDestinoDI.FullName)
            Me.CampoLog.WriteEntry("Iniciando el proceso de copia de los ficheros del directorio")
            Me.CampoLog.WriteEntry("--------")
            Me.CampoLog.WriteEntry(Me.textoMensajeParaErrorContent)

            ' -Recuerda que el primer contador es el del DIRECTORIO
            Me.Contadores.SumarUno("TotalDirectoriosCopiados")
            ' - Contabiliza el TOTAL de directorios TRATADOS
            Me.Contadores.SumarUnoTotalTratados()

            ' - Contabiliza el TOTAL de directorios ACEPTADOS
            Me.Contadores.SumarUnoTotalAceptados()

            ' ----------------------------------
            ' Escribimos una línea (de registro).. para indicar que hemso iniciado a la preparación
            ' de las variables del progreso..
            ' ----------------------------------
            Me.textoMensajeParaErrorContent = "** Iniciando la copia de los ficheros"
            Me.CampoLog.WriteEntry(Me.textoMensajeParaErrorContent)

            ' ----------------------------------
            ' Preparamos el ámbito del progreso
            ' que por supuesto inicialmente tendrá el valor 0%
            ' ----------------------------------
            Me.CampoLog.WriteEntry("Iniciando el proceso del copia del directorio")
            Me.CampoLog.WriteEntry("--------")

            ' This first scope uses the immediate subdirectories of the root source
            ' (ValorEntradaDirectorioOriginalDI, not the parameter) at every recursion level. Only
            ' a 0 is reported in it before the file scope below replaces it.
            Me.campoPorcentajeTareaRealizada = 0
            Me.campoPorcentajeValor100x100Trabajo = Me.ValorEntradaDirectorioOriginalDI.GetDirectories.Length
            Me.textoMensajeParaErrorContent = "Iniciando el proceso del copia del directorio"

            ' Nos Reportará el progreso..
            If Me.Progress IsNot Nothing Then
                Me.ProcentajeEvent.Valor100Por100 = Me.campoPorcentajeValor100x100Trabajo
                Me.ProcentajeEvent.ValorParcial = Me.campoPorcentajeTareaRealizada
                Me.ProcentajeEvent.Identificador = String.Empty
                Me.Progress.Report(Me.ProcentajeEvent)
            End If
            ' ----------------------------------
            ' Escribimos una línea de información (en el log) ... antes de Dormir el proceso .....
            ' ----------------------------------
            Call CampoLog.WriteEntryInfo(Me.textoMensajeParaErrorContent, "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_08_Directorios\CopiarDirectorioGALVAREL.vb")
            ' ----------------------------------
            ' Dormimos el proceso ... para permitir otros eventos..
            ' ----------------------------------
            System.Threading.Thread.Sleep(25)

            ' ----------------------------------
            ' Comprobamos si se nos está pidiendo
            ' la cancelación... por parte del úsuario..
            ' -------------------------
            If Me.TokenCancelacion <> Nothing AndAlso Me.TokenCancelacion.IsCancellationRequested Then
                ' Exit Sub here leaves only this call. No file of this directory has been copied
                ' yet, but its destination folder was already created and counted above.
                Me.TaskStatus = Tasks.TaskStatus.Canceled
                Me.IsBusy = False
                Me.SetResultadoValidacion =
                    New ValidationResult(False,
                                         "[copia del directorio] Tarea cancelada por el usuario")

                ' Interrumplimos la ejecución del código
                Exit Sub

            End If

            ' ----------------------------------------------
            ' Cambiamos el ámbito del progreso
            ' para la copia de ficheros.....
            ' ----------------------------------------------
            Me.textoMensajeParaErrorContent = "Copia de ficheros del directorio"

            ' The progress scope is now the files directly in this directory: with 4 files it
            ' reports 1/4 up to 4/4. Each recursive call restarts it at 0 with its own file count,
            ' so the bar restarts for every directory instead of running across the whole tree.
            Me.campoPorcentajeValor100x100Trabajo = paramDirectorioOriginalDI.GetFiles.Length
            Me.campoPorcentajeTareaRealizada = 0
            Dim elFichero As FileInfo

            For Each elFichero In paramDirectorioOriginalDI.GetFiles

                ' -------------------------------------------
                ' Hay que comprobar QUE no es el fichero de log del proceso
                ' incluso aunque para estar en otro directorio.
                ' incluso aunque (Irónico) esté en  otro distinto de este mismo proceso..
                ' -------------------------------------------
                If UtilExtension.Equals(elFichero, Me.NOMBRE_FICHERO_LOG_FI) Then

                    ' Es mi fichero LOG
                    ' -----------------------------------------------
                    ' EscribIr la salida estándar..
                    ' -----------------------------------------------
                    Me.textoMensajeParaErrorContent =
                            ImplementacionValidationResult.ComponerMensajeParaErrorContent(
                                False, "Copy fichero",
                                elFichero.Name, Nothing,
                                "Es un fichero LOG (mio) - No se copia")

                    ' The process's own log file is never copied; it counts as treated and
                    ' rejected under TotalLogRechazados, and still advances the progress.
                    Me.CampoLog.WriteEntryWarning(Me.textoMensajeParaErrorContent, "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_08_Directorios\CopiarDirectorioGALVAREL.vb")

                    ' -Contabilizamos
                    Me.Contadores.SumarUno("TotalLogRechazados")
                    Me.Contadores.SumarUnoTotalTratados()
                    Me.Contadores.SumarUnoTotalRechazados()
                Else
                    ' -Es un fichero normal


                    ' Cambiamos le prefijo
                    Dim rutaNueva As String = Path.Combine(paramDirectorioDestinoDI.FullName,
                                                                elFichero.Name)

                    ' CopyTo without the overwrite argument throws when the target file exists, so
                    ' an existing file is never replaced; it is counted under
                    ' FicherosCopiaFallida. Every step in this Try, the log write included, counts
                    ' as part of the copy: an exception from any of them sends the file to the
                    ' failure counters. TotalTratados is raised before the copy, so each file adds
                    ' one to TotalTratados and one to either TotalAceptados or TotalRechazados.
                    Try
                        ' - Contabiliza el TOTAL de ficheros TRATADOS
                        Me.Contadores.SumarUnoTotalTratados()

                        ' Realmente copiamos el fichero
                        elFichero.CopyTo(rutaNueva)

                        ' -----------------------------------------------
                        ' EscribIr la salida estándar..
                        ' -----------------------------------------------
                        Me.textoMensajeParaErrorContent =
                            ImplementacionValidationResult.ComponerMensajeParaErrorContent(
                                True, "Copy fichero",
                                elFichero.Name, Nothing,
                                String.Format("Copia Ok - TO  [{0}]", rutaNueva))

                        Me.CampoLog.WriteEntryInfo(Me.textoMensajeParaErrorContent, "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_08_Directorios\CopiarDirectorioGALVAREL.vb")

                        ' - Contabilizamos
                        Me.Contadores.SumarUno("TotalFicherosCopiados")
                        ' - Contabiliza el TOTAL de ficheros ACEPTADOS
                        Me.Contadores.SumarUnoTotalAceptados()
                    Catch ex As Exception
                        ' -----------------------------------------------
                        ' EscribIr la salida estándar..
                        ' -----------------------------------------------
                        Me.textoMensajeParaErrorContent =
                            ImplementacionValidationResult.ComponerMensajeParaErrorContent(
                                False, "Copy fichero",
                                elFichero.Name, ex.GetType.ToString,
                                String.Format("Copia Fallida - [{0}]", ex.Message))

                        Me.CampoLog.WriteEntryInfo(Me.textoMensajeParaErrorContent, "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_08_Directorios\CopiarDirectorioGALVAREL.vb")

                        ' - Contabilizamos
                        Me.Contadores.SumarUno("FicherosCopiaFallida")
                        ' - Contabiliza el TOTAL de ficheros RECHAZADOS
                        Me.Contadores.SumarUnoTotalRechazados()

                    End Try

                End If

                ' Añadimos el contador (de la tarea realizada)
                Me.campoPorcentajeTareaRealizada += 1

                ' Nos Reportará el progreso..
                If Me.Progress IsNot Nothing Then
                    Me.ProcentajeEvent.Valor100Por100 = Me.campoPorcentajeValor100x100Trabajo
                    Me.ProcentajeEvent.ValorParcial = Me.campoPorcentajeTareaRealizada
                    Me.ProcentajeEvent.Identificador = String.Empty
                    Me.Progress.Report(Me.ProcentajeEvent)
                End If

                ' ----------------------------------
                ' Comprobamos si se nos está pidiendo
                ' la cancelación... por parte del úsuario..
                ' -------------------------
                If Me.TokenCancelacion <> Nothing AndAlso Me.TokenCancelacion.IsCancellationRequested Then

                    Me.TaskStatus = Tasks.TaskStatus.Canceled
                    Me.IsBusy = False

                    Me.textoMensajeParaErrorContent =
                        ImplementacionValidationResult.ComponerMensajeParaErrorContent(
                            False, "Copy directorio", Nothing, Nothing,
                            "Tarea cancelada por el usuario")
                    Me.CampoLog.WriteEntryWarning(Me.textoMensajeParaErrorContent, "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_08_Directorios\CopiarDirectorioGALVAREL.vb")
                    Me.CampoLog.WriteEntryWarning(String.Format("TaskStatus..: [{0}] ",
                                                                       Me.TaskStatus.ToString),
                                                                       "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_08_Directorios\CopiarDirectorioGALVAREL.vb")


                    ' Interrumplimos la ejecución del código
                    Exit Sub
                End If

            Next

            ' -----------------------------------------------
            ' EscribIr la salida estándar..
            ' -----------------------------------------------
            Me.textoMensajeLogNumeroFicherosCopiados = String.Format("Copiados [{0}] fichero(s)",
                                                                        Me.campoPorcentajeTareaRealizada)
            ' The number written as "Copiados" is campoPorcentajeTareaRealizada, which went up for
            ' every file handled, the skipped log file and failed copies included. For example, 5
            ' files with 1 failure give "Copiados [5]". The counters hold the split.
            Me.CampoLog.WriteEntry(Me.textoMensajeLogNumeroFicherosCopiados)

            ' ----------------------------------
            ' Comprobamos si se nos está pidiendo
            ' la cancelación... por parte del úsuario..
            ' -------------------------
            If Me.TokenCancelacion <> Nothing AndAlso Me.TokenCancelacion.IsCancellationRequested Then
                Me.TaskStatus = Tasks.TaskStatus.Canceled
                Me.IsBusy = False

                Me.textoMensajeParaErrorContent =
                    ImplementacionValidationResult.ComponerMensajeParaErrorContent(
                        False, "Copy directorio", Nothing, Nothing,
                        "Tarea cancelada por el usuario")
                Me.CampoLog.WriteEntryWarning(Me.textoMensajeParaErrorContent, "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_08_Directorios\CopiarDirectorioGALVAREL.vb")
                Me.CampoLog.WriteEntryWarning(String.Format("TaskStatus..: [{0}] ",
                                                                   Me.TaskStatus.ToString),
                                                                       "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_08_Directorios\CopiarDirectorioGALVAREL.vb")
                ' Interrumplimos la ejecución del código
                Exit Sub

            End If

            ' Copiamos los subdirectorios...
            If paramFormaDeHacerlaCopiaE = FormaDeHacerlaCopiaE.CopiaRecursiva Then

                Dim subDirectorio As DirectoryInfo
                ' subDirectorios was read at the top, before the destination folder was created. A
                ' destination that did not exist before and was created inside the source at this
                ' level is therefore not in this list, and is not copied into itself.
                For Each subDirectorio In subDirectorios

                    ' Cambiamos le prefijo
                    Dim rutaNueva As String = Path.Combine(paramDirectorioDestinoDI.FullName,
                                                                subDirectorio.Name)
                    ' The new folder keeps the source subdirectory's Name under the current
                    ' destination, so origen\A\B maps to destino\A\B.
                    Dim directorioNuevoDI As New DirectoryInfo(rutaNueva)

                    Call AuxCopyDirectory(subDirectorio,
                                           directorioNuevoDI,
                                           FormaDeHacerlaCopiaE.CopiaRecursiva)

                Next

            End If

            ' Gestión de ResultadoValidacion.. que en caso de 
            ' ERROR ya cambiará por sus cauces...
            If Me.TaskStatus = Tasks.TaskStatus.Faulted OrElse Me.TaskStatus = Tasks.TaskStatus.Canceled Then Exit Sub
            Me.SetResultadoValidacion = ValidationResult.ValidResult
            Me.TaskStatus = Tasks.TaskStatus.RanToCompletion
            Me.IsBusy = False

            ' This second assignment replaces the ValidResult set just above. At the top level
            ' both are replaced again by the result set after the Await in
            ' AccionCopiarDirectorios.
            Me.SetResultadoValidacion =
                            New ValidationResult(True,
                                                 "[Auxiliar Copia del directorio] - Terminado sin problemas")

        Catch ex As Exception
            ' No exception leaves this method. Failures outside the per-file Try, such as
            ' GetDirectories on a missing or inaccessible folder, end here and are only recorded
            ' in TaskStatus and the validation result.
            Me.TaskStatus = Tasks.TaskStatus.Faulted
            Me.IsBusy = False

            Me.SetResultadoValidacion =
                            New ValidationResult(False,
                                                 ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Proceso asíncrono que prepara el log y los contadores
    ''' y realiza la copia del directorio
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Async Function AccionCopiarDirectorios() As System.Threading.Tasks.Task(Of ValidationResult)

        ' Everything up to the Await below runs synchronously on the caller's thread, Thread.Sleep
        ' included.
        Me.SetResultadoValidacion = New ValidationResult(False, "Proceso [AccionCopiarDirectorios] aun no se ha ejecutado ")

        ' ----------------------------------
        ' Comprobamos las reglas de negocio
        ' ----------------------------------
        Me.SetResultadoValidacion = Me.Validate()
        ' DisparararErrorExecute always throws, so the Return after it is never reached; inside
        ' this Async Function the exception faults the returned Task. Counters and log are not
        ' created on this path, and the Finally below is not entered.
        If Not Me.ResultadoValidacion.IsValid Then
            Me.TaskStatus = Tasks.TaskStatus.Faulted
            Me.IsBusy = False
            Me.SetResultadoValidacion = New ValidationResult(Me.ResultadoValidacion.IsValid,
                                                             Me.ResultadoValidacion.ErrorContent)
            Call DisparararErrorExecute()
            Return Me.ResultadoValidacion
        End If

        ' ----------------------------------
        ' Preparamos los contadores
        ' ----------------------------------
        Me.Contadores = DiccionarioContadores.CreateNew()
        ' The counters are created before the Try because the Finally writes their report and
        ' disposes them on every path that enters it.
        Me.Contadores.ValorEntradaNombreDeEsteContador = "Copia completa de directorios"

        Try
            ' ----------------------------------
            ' Preparamos el fichero de log
            ' ----------------------------------
            Dim nombreDirectorio As String = Me.ValorEntradaDirectorioOriginalDI.FullName
            Dim nombreInforme As String = "InformeProceso_AccionCopiarDirectorios"
            Dim extensionLog As String = "LandavelLog"
            ' The parts are joined with no path separator between the directory name and the
            ' report name. A FullName of C:\Origen gives
            ' C:\OrigenInformeProceso_AccionCopiarDirectorios, then a dot and the extension. The
            ' file loop compares each file against this FileInfo to skip the log.
            Me.NOMBRE_FICHERO_LOG_FI = New FileInfo(String.Format("{0}{1}.{2}", nombreDirectorio, nombreInforme, extensionLog))

            ' CampoLog is used without checks from here on, so one of the two instances must be
            ' assigned before AuxCopyDirectory runs.
            If Me.SeEscribeElLog Then
                Me.CampoLog = New LogSencillo2020(Me.NOMBRE_FICHERO_LOG_FI)
            Else
                Me.CampoLog = New LogSencillo2020Null()
            End If

            Me.CampoLog.WriteEntry("--------")
            Me.CampoLog.WriteEntry("Proceso [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
            Me.CampoLog.WriteEntry("Ejecutado el [{0:D} a las {0:T} ]", DateTime.Now)
            Me.CampoLog.WriteEntry("--------")
            Me.CampoLog.WriteEntry("Este proceso se encarga de copiar (recursivamente) un directorio")
            Me.CampoLog.WriteEntry("copiando unicamente un nivel o bien todo de forma recursiva")
            Me.CampoLog.WriteEntry("--------")
            Me.CampoLog.WriteEntry("Iniciando proceso [copia del directorio]")
            Me.CampoLog.WriteEntry("Origen. [{0}]", Me.ValorEntradaDirectorioOriginalDI.FullName)
            Me.CampoLog.WriteEntry("Destino [{0}]", Me.ValorEntradaDirectorioDestinoDI.FullName)
            Me.CampoLog.WriteEntry("Copia.. [{0}]", Me.ValorEntradaFormaDeHacerlaCopiaE.ToString)
            Me.CampoLog.WriteEntry("--------")

            ' ----------------------------------
            ' Estado de la tarea
            ' ----------------------------------
            Me.TaskStatus = Tasks.TaskStatus.Created
            ' IsBusy stays True from here until the Finally, which clears it on every outcome.
            Me.IsBusy = True
            Me.CampoLog.WriteEntry(String.Format("TaskStatus..: [{0}] ", Me.TaskStatus.ToString))

            Me.TaskStatus = Tasks.TaskStatus.Running
            Me.IsBusy = True
            Me.CampoLog.WriteEntry(String.Format("TaskStatus..: [{0}] ", Me.TaskStatus.ToString))

            ' ----------------------------------
            ' Preparamos el ámbito del progreso
            ' ----------------------------------
            Me.CampoLog.WriteEntry("Iniciando el proceso del [copia del directorio]")
            Me.CampoLog.WriteEntry("--------")

            Me.campoPorcentajeTareaRealizada = 0
            Me.campoPorcentajeValor100x100Trabajo = Me.ValorEntradaDirectorioOriginalDI.GetDirectories.Length
            Me.textoMensajeParaErrorContent = "Iniciando el proceso del [copia del directorio]"

            ' Nos Reportará el progreso..
            If Me.Progress IsNot Nothing Then
                Me.ProcentajeEvent.Valor100Por100 = Me.campoPorcentajeValor100x100Trabajo
                Me.ProcentajeEvent.ValorParcial = Me.campoPorcentajeTareaRealizada
                Me.ProcentajeEvent.Identificador = String.Empty
                Me.Progress.Report(Me.ProcentajeEvent)
            End If

            Me.CampoLog.WriteEntryInfo(Me.textoMensajeParaErrorContent, "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_08_Directorios\CopiarDirectorioGALVAREL.vb")

            ' ----------------------------------
            ' Dormimos el proceso ... para permitir otros eventos..
            ' ----------------------------------
            System.Threading.Thread.Sleep(25)

            ' ----------------------------------
            ' Comprobamos si se nos está pidiendo
            ' la cancelación... por parte del úsuario..
            ' -------------------------
            If Not Me.TokenCancelacion = Nothing Then
                ' Comparing a token with Nothing compares it with the default CancellationToken,
                ' which can never be cancelled, so the outer test only skips a token that was
                ' never set. The Exit Try below still runs the Finally, so on cancellation the log
                ' is closed, the counters are reported and OnZTaskTerminada is raised too.
                If Me.TokenCancelacion.IsCancellationRequested Then
                    Me.TaskStatus = Tasks.TaskStatus.Canceled
                    Me.IsBusy = False
                    Me.SetResultadoValidacion = New ValidationResult(False, " [copia del directorio] - Tarea cancelada por el usuario")

                    ' Interrumplimos la ejecución del código
                    Exit Try
                End If
            End If

            ' ----------------------------------
            ' Realizamos la copia
            ' ----------------------------------
            Await System.Threading.Tasks.Task.Run(Sub() AuxCopyDirectory(Me.ValorEntradaDirectorioOriginalDI,
                                                                          Me.ValorEntradaDirectorioDestinoDI,
                                                                          Me.ValorEntradaFormaDeHacerlaCopiaE))

            If Me.TaskStatus <> Tasks.TaskStatus.Faulted AndAlso Me.TaskStatus <> Tasks.TaskStatus.Canceled Then
                Me.TaskStatus = Tasks.TaskStatus.RanToCompletion
                Me.IsBusy = False
                Me.SetResultadoValidacion = New ValidationResult(True, "[copia del directorio] - Terminado sin problemas")
            End If

        Catch ex As Exception
            Me.TaskStatus = Tasks.TaskStatus.Faulted
            Me.IsBusy = False
            Me.SetResultadoValidacion = New ValidationResult(False, ex.Message)

        Finally
            ' The Finally runs after Exit Try, after an exception or after a normal end. The
            ' counter report must be written before Contadores.Dispose and before the log is
            ' closed. OnZTaskTerminada comes last, so listeners see IsBusy False and a closed log.
            Me.CampoLog.WriteEntry("/Eof - proceso")
            Me.CampoLog.WriteEntry(Me.Contadores.ToInforme())
            Me.CampoLog.Flush()
            Me.CampoLog.Close()
            Me.Contadores.Dispose()
            System.Threading.Thread.Sleep(50)
            Me.IsBusy = False
            Call Me.OnZTaskTerminada()
        End Try

        Return Me.ResultadoValidacion

    End Function

#Region "ICommandSencilla..."
    ' --------------------------
    ' Evento genérico..
    ' que se lanza desde cada uno de los ICommand
    ' --------------------------
    Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged
    ' --------------------------
    ' Variable de control que se usa para disparar el evento CanExecuteChanged
    ' No puede ser static - Puesto que se dispara desde un Método que no es Shared
    ' --------------------------
    Private campoCanExecuteAnterior As Boolean = True

    ''' <summary>
    ''' Proceso de solo de comprobación
    ''' averiguar si la o las variables del proceso han sido asignadas
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
        ' Validate also stores its result in ResultadoValidacion, so calling CanExecute overwrites
        ' the result of an earlier run. CanExecuteChanged is raised only when the answer differs
        ' from the previous call, starting from True: the answers True, False, False, True raise
        ' it twice. The stored value is updated before RaiseEvent, so a handler that calls
        ' CanExecute again gets no second event.
        Dim resultado As Boolean = True
        Dim resultadoValidacion As ValidationResult =
                        Validate()

        If Not resultadoValidacion.IsValid Then resultado = False

        ' ----------------------------------------------------
        ' Pudiera ser que la asignación de esta varible...
        ' ya hubiera disparado el evento... sin necesidad de llamar a este método
        ' con lo que el evento CanExecuteChanged sería redundante..
        ' ya que se dispararía automáticamente una SEGUNDA vez
        ' ----------------------------------------------------
        If Not Object.Equals(Me.campoCanExecuteAnterior, resultado) Then
            ' Actualizamos el valor para que el sigueinte 
            ' NO lazne el valor desde la comprobación anterior
            Me.campoCanExecuteAnterior = resultado

            ' Ahora si, Lanzamos el evento..
            RaiseEvent CanExecuteChanged(Me, New EventArgs)
        End If

        ' ----------------------------------------------------
        ' Devolvemos el resultado
        ' ----------------------------------------------------
        Return resultado

    End Function

    ''' <summary>
    ''' Proceso principal
    ''' </summary>
    ''' <exception cref="ArgumentException"></exception>
    ''' <remarks></remarks>
    Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
        ' ----------------------------------------------------------------
        ' Comprobamos QUE el proceso se pueda realizar.....
        ' Es decir las Reglas de negocio están OK...
        ' ----------------------------------------------------------------
        If Not CanExecute() Then
            ' El proceso no se puede ejecutar...
            ' ----------------------------------------------------------------
            Me.TaskStatus = Tasks.TaskStatus.Faulted
            ' ----------------------------------------------------------------
            ' Disparamos el error...
            Call DisparararErrorExecute()

        Else
            ' El proceso SI se puede llevar acabo....
            Me.CopyDirectory()

        End If

    End Sub

    ''' <summary>
    ''' Se dispara cuando ExecuteTrabajo NO se puede realizar por fallo en las Reglas de Negocio
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisparararErrorExecute()


        ' -----------------
        ' Vamos a disparar un texto de error 
        ' de las causas de la NO 
        Dim textoError As String
        Using campoStringWriterError As New StringWriter(CultureInfo.CurrentCulture)

            ' FUNCION
            campoStringWriterError.WriteLine("----")
            ' {0,-16} left-aligns the label in 16 characters; the later {0,-30} lines use 30.
            campoStringWriterError.WriteLine("{0,-16} [{1}]",
                                              "Fecha local ",
                                                DateTime.Now.ToString("F",
                                                System.Globalization.CultureInfo.CurrentCulture))
            ' GetCurrentMethod here names DisparararErrorExecute and this class, not the method
            ' whose validation failed.
            campoStringWriterError.WriteLine("ERROR {0} > {1} > {2}",
                                        System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                          System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                       System.Reflection.MethodBase.GetCurrentMethod().Name)
            campoStringWriterError.WriteLine("Esta FUNCION [{0}]",
                                             "ICommandSencilla.Execute")

            ' PROPÓSITO
            campoStringWriterError.WriteLine("Se encarga de copiar un directorio completo")
            campoStringWriterError.WriteLine("copiando unicamente un nivel o bien todo de forma recursiva")


            ' ----------------------------
            ' Entradas y Salidas
            ' ----------------------------
            campoStringWriterError.WriteLine("----")
            campoStringWriterError.WriteLine("Recibe por parámetro:")
            campoStringWriterError.WriteLine("Un objeto [DirectorioOriginalDI] ")

            campoStringWriterError.WriteLine("Un objeto [DirectorioDestinoDI] ")

            campoStringWriterError.WriteLine("Un objeto [Forma de hacer la copia] ")

            campoStringWriterError.WriteLine("----")

            ' ----------------------------
            ' PROBLEMAS DE LAS VARIABLES..
            ' ----------------------------
            campoStringWriterError.WriteLine("PROBLEMAS")
            campoStringWriterError.WriteLine("----")
            campoStringWriterError.WriteLine("Valores de las propiedades de la clase usadas por la función [ICommandSencilla.Execute]")

            ' ------------------------------------
            '  Volvemos a comprobar las dos variables
            ' ------------------------------------
            Me.ValorEntradaDirectorioOriginalDI?.Refresh()

            ' The Refresh just above makes Exists reflect the disk now; otherwise DirectoryInfo
            ' keeps the state read on first access. The report names a missing source or an
            ' existing destination as rule breaches.
            If Me.ValorEntradaDirectorioOriginalDI Is Nothing Then
                campoStringWriterError.WriteLine("{0,-30} [{1}]",
                                           "Parámetro DirectorioOriginalDI ",
                                           "ERROR - Regla de negocio, No puede tener un valor [NULL]")
            Else
                campoStringWriterError.WriteLine("{0,-30} [{1}]",
                                         "Parámetro DirectorioOriginalDI ",
                                         Me.ValorEntradaDirectorioOriginalDI.FullName)

                If Not Me.ValorEntradaDirectorioOriginalDI.Exists Then
                    campoStringWriterError.WriteLine("{0,-30} [{1}]",
                                            "Parámetro DirectorioOriginalDI ",
                                            "ERROR - Regla de negocio, TIENE que EXISTIR en el disco")
                End If
            End If

            ' ------------------------------------
            '  Volvemos a comprobar las dos variables
            ' ------------------------------------
            Me.ValorEntradaDirectorioDestinoDI?.Refresh()

            If Me.ValorEntradaDirectorioDestinoDI Is Nothing Then
                campoStringWriterError.WriteLine("{0,-30} [{1}]",
                                           "Parámetro DirectorioDestinoDI ",
                                           "ERROR - Regla de negocio, No puede tener un valor [NULL]")
            Else
                campoStringWriterError.WriteLine("{0,-30} [{1}]",
                                                 "Parámetro DirectorioDestinoDI ",
                             Me.ValorEntradaDirectorioDestinoDI.FullName)
                If Me.ValorEntradaDirectorioDestinoDI.Exists Then
                    campoStringWriterError.WriteLine("{0,-30} [{1}]",
                                            "Parámetro DirectorioDestinoDI ",
                                             "ERROR - Regla de negocio, No TIENE que existir en el disco")
                End If
            End If

            campoStringWriterError.WriteLine("{0,-30} [{1}]",
                                             "Forma de hacer la copia del directorio ",
                                             Me.ValorEntradaFormaDeHacerlaCopiaE.ToString)

            campoStringWriterError.WriteLine("----")
            campoStringWriterError.WriteLine("/ Eof")
            campoStringWriterError.Flush()
            textoError = campoStringWriterError.ToString

        End Using ' StringWriter
        ' The text goes to the application log before the throw, so it is kept whatever the caller
        ' does with the exception.
        Using logAplicacion As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Call logAplicacion.WriteEntryError(textoError, "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_08_Directorios\CopiarDirectorioGALVAREL.vb")
        End Using
        ' This method always ends by throwing; callers never continue past it.
        Throw New ArgumentException(textoError)

    End Sub

#End Region

#Region "Validación..."
    ''' <summary>
    ''' A new validation rule is created and disposed on each call, using the current culture. The
    ''' result is stored through SetResultadoValidacion as well as returned.
    ''' </summary>
    Public Function Validate() As ValidationResult
        Using campoValidacion As CopiarDirectorioValidationRule =
                                CopiarDirectorioValidationRule.CreateNew

            Me.SetResultadoValidacion =
                    campoValidacion.Validate(Me,
                                             System.Globalization.CultureInfo.CurrentCulture)
        End Using

        Return Me.ResultadoValidacion

    End Function
#End Region

#Region "Destructor.."

    ''' <summary>
    ''' Verficador de la correcta destrucción del Objeto..
    ''' </summary>
    ''' <remarks></remarks>
    Private campoDisposedValue As Boolean
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Shadows hides the base class Dispose instead of overriding it, so a call through a
    ''' VariablesTaskBase reference does not reach this code. The flag is set first, so a second
    ''' call does nothing.
    ''' </summary>
    Protected Overridable Shadows Sub Dispose(paramQuienMeLLama As Boolean)
        If Not Me.campoDisposedValue Then
            If paramQuienMeLLama Then
                ' liberar otros objetos gestionados
                Me.campoDisposedValue = True

                If Not Me.ValorEntradaDirectorioOriginalDI Is Nothing Then
                    Me.ValorEntradaDirectorioOriginalDI = Nothing
                End If

                If Not Me.ValorEntradaDirectorioDestinoDI Is Nothing Then
                    Me.ValorEntradaDirectorioDestinoDI = Nothing
                End If


                ' ----------------------------------
                ' Log del proceso
                ' ----------------------------------
                If Not Me.CampoLog Is Nothing Then
                    ' This runs only if a run created a log. After the log is disposed, the
                    ' calling thread sleeps for one second.
                    If Not Me.CampoLog.IsDisposed Then
                        Me.CampoLog.Flush()
                        Me.CampoLog.Dispose()
                        ' ----------------------------------------------
                        ' Proceso de DORMIR....
                        ' ----------------------------------------------
                        System.Threading.Thread.Sleep(1000)
                    End If
                End If


                ' Les cambio el valor para prevenir futuros errores de BUGS
                Me.ValorEntradaFormaDeHacerlaCopiaE = FormaDeHacerlaCopiaE.CopiarSoloUnDirectorio


            Else
                ' --------------------------------------------------------------------
                ' If disposing equals false, the method has been called by the 
                ' runtime from inside the finalizer and you should not reference 
                ' other objects. Only unmanaged resources can be disposed. 
                ' --------------------------------------------------------------------
            End If

        End If
    End Sub

    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        Call Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
End Namespace
