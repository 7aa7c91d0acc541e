' Builds a list of files by walking a starting directory, checking each file against the search
' options, and reporting progress, cancellation and a text log along the way. The work happens in
' CargarFicheros, which ExecuteTrabajo calls. It first hands the options, progress sink and token
' to a BuscarDirectoriosGalvarelTask, runs that directory search, then lists the files of each
' accepted directory and checks every name with one NombreFicheroStringValidationRule. Accepted
' files go into the observable collection, and the Contadores dictionary counts files treated,
' accepted and rejected. The outcome is left in the base class state (TaskStatus, validation
' result, IsBusy), and ToInforme and Dispose read or release what a run leaves behind.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Windows.Controls

Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.Numeros

Imports System.Collections.ObjectModel

Namespace Util.Ficheros.Busquedas

    ''' <summary>
    ''' A one-shot file search task. The directory walk is delegated to ObjBuscaDirectorios, while
    ''' this class only lists the files of each directory that was accepted and validates them.
    ''' </summary>
    Public Class BuscarFicherosGalvarelTask

        Inherits Dll_Infraestructura2024.Util.Task.VariablesTaskBase

        Implements ICommandSencilla


        ''' <summary>
        ''' Variable auxiliar para conocer el último valor devuelto por la función CanExecute
        ''' Para la interface ICommand
        ''' </summary>
        ''' <remarks></remarks>
        Private campoCanExecuteAnterior As Boolean = True '' Para que no salga Warning

        '' Variables básicas para la Task y la búsqueda de ficheros
        Property OpcionesDeBusqueda As New OpcionesDeBusquedaVO
        ''' <summary>
        ''' When this is Nothing, CanExecute returns False and CargarFicheros ends Faulted. A path
        ''' that does not exist on disk also ends Faulted.
        ''' </summary>
        Property DirectorioInicialDeBusquedaDI As DirectoryInfo = Nothing

        '' Buscar Ficheros > Buscar también (recursivamente) en los subdirectorios
        '' =========================================================================
        Property ObjBuscaDirectorios As BuscarDirectoriosGalvarelTask = Nothing

        '' Contadores para el modelo.
        '' Incluido ObjBuscaDirectorios.Contadores que se refiere a directorios
        '' ========================================================================
        ReadOnly Property Contadores As IDiccionarioContadores

        ''Propiedad tipo observable collection para mostrar la lista de ficheros
        ''encontrados. Los ficheros son de tipo FileInfo
        ''===========================
        Protected campoObservableCollectionFicherosEncontradosFI As New Global.System.Collections.ObjectModel.ObservableCollection(Of FileInfo)

        ''' <summary>
        ''' Returns the live collection, so anything bound to it sees each file as CargarFicheros
        ''' adds it. The change notifications are raised on the thread that runs the search.
        ''' </summary>
        ReadOnly Property ColeccionFicherosObservableFI As ObservableCollection(Of FileInfo)
            Get
                Return campoObservableCollectionFicherosEncontradosFI
            End Get
        End Property

        ''' <summary>
        ''' Builds a new list from the collection on every read. Adding to or removing from the
        ''' returned list does not change the found files.
        ''' </summary>
        ReadOnly Property ListaFicherosOfFileInfo As List(Of FileInfo)
            Get
                Dim lista As New List(Of FileInfo)
                For Each fichero As FileInfo In campoObservableCollectionFicherosEncontradosFI
                    lista.Add(fichero)
                Next
                Return lista
            End Get
        End Property


        ''' <summary>
        ''' Set to True by the constructor. CargarFicheros copies it to the directory searcher, and
        ''' when it is False both write to a log that discards entries.
        ''' </summary>
        Property SeEscribeElLog As Boolean

        ''' <summary>
        ''' Created again on each run of CargarFicheros and closed in its Finally block. Dispose
        ''' releases it if it is still set.
        ''' </summary>
        Dim log As ILogSencillo2020

#Region "    Constructor y otras propiedades para el control de errores "

        ''' <summary>
        ''' Holds the defaults that every public constructor reaches through Me.New: a valid result,
        ''' no progress sink, a default token, not busy, and a WaitingForActivation status.
        ''' </summary>
        Protected Sub New()

            '' Para que no salga el warning
            campoObservableCollectionFicherosEncontradosFI = New ObservableCollection(Of FileInfo)

            MyBase.SetResultadoValidacion = ValidationResult.ValidResult


            SeEscribeElLog = True

            '' Opciones de control de la ejecución de la tarea
            '' ---------------------------------
            MyBase.Progress = Nothing
            ' A token made with New is never cancelled, so the cancellation checks in
            ' CargarFicheros do nothing unless a real token is passed in later.
            MyBase.TokenCancelacion = New Threading.CancellationToken

            '' Para que no salga el warning
            MyBase.IsBusy = False  '' Añadido=19/06/2015
            MyBase.TaskStatus = Threading.Tasks.TaskStatus.WaitingForActivation

            '' Para la gestión del porcentaje
            campoPorcentajeValor100x100Trabajo = 100
            campoPorcentajeTareaRealizada = 0
            campoPorcentajeTextoInformacion = String.Empty '' No hace falta más
            ' This one event object is filled in and reported for every progress step below,
            ' rather than a new one being built each time.
            ProcentajeEvent = New Dll_Infraestructura2024.Util.Numeros.PorcentajeRealizadoEventArgs(campoPorcentajeTareaRealizada, campoPorcentajeValor100x100Trabajo, campoPorcentajeTextoInformacion)

            '' -----------------------------------------
            '' Contadores para el modelo de este objeto
            _Contadores = DiccionarioContadores.CreateNew
            ' Contadores is read-only, so it is set through its backing field. This entry gives
            ' the name that labels the file counters.
            Contadores.ValorEntradaNombreDeEsteContador = "Ficheros" '' El único y principal del modelo
            '' -----------------------------------------------------------------------

        End Sub

        ''' <summary>
        ''' Runs without a progress sink and with the default (never cancelled) token.
        ''' </summary>
        Public Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO,
                       paramDirectorioInicialDeBusquedaDI As DirectoryInfo)

            ''Llamamos al new general
            Me.New(paramOpcionesBusqueda, paramDirectorioInicialDeBusquedaDI, Nothing, Nothing)

        End Sub

        ''' <summary>
        ''' Leaves the starting directory as Nothing. It must be assigned before ExecuteTrabajo
        ''' runs, or the run ends Faulted.
        ''' </summary>
        Public Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO)

            ''Llamamos al new general
            Me.New(paramOpcionesBusqueda, Nothing, Nothing, Nothing)

        End Sub

        ''' <summary>
        ''' Calls the parameterless constructor first so the defaults exist, then overwrites
        ''' options, directory, progress and token with the given values.
        ''' </summary>
        Public Sub New(ByRef paramOpcionesBusqueda As OpcionesDeBusquedaVO,
                       paramDirectorioInicialDeBusquedaDI As DirectoryInfo,
                       paramProgress As IProgress(Of PorcentajeRealizadoEventArgs),
                       paramTokenCancelacion As Threading.CancellationToken)

            '' Llamamos al new general
            Me.New()

            Me.OpcionesDeBusqueda = paramOpcionesBusqueda
            Me.DirectorioInicialDeBusquedaDI = paramDirectorioInicialDeBusquedaDI

            Me.Progress = paramProgress
            Me.TokenCancelacion = paramTokenCancelacion


        End Sub

#End Region


#Region "     Cargar FICHEROS "



        ''' <summary>
        ''' Método básico para CARGAR LOS FICHEROS de los directorios encontrados en el disco
        ''' a partir del directorio inicial de búsqueda.
        ''' Los ficheros válidos se añaden a ColeccionFicherosObservableFI.
        ''' </summary>
        Protected Sub CargarFicheros()

            ' Clears the result left by an earlier run. The found-files collection is not cleared,
            ' so a second run adds its files after those of the first.
            MyBase.SetResultadoValidacion = ValidationResult.ValidResult


            ' The status starts as WaitingForActivation and becomes Running only after the first
            ' cancellation check and the "Iniciado" report.
            MyBase.TaskStatus = Threading.Tasks.TaskStatus.WaitingForActivation
            MyBase.IsBusy = True

            ' Every exit path below, including each Exit Sub, passes through Finally, which closes
            ' the log and sets IsBusy back to False.
            Try

                ' Comparing with Nothing means comparing with the default token. This check runs
                ' before the log is created, so a cancellation at this point is not written
                ' anywhere.
                If (MyBase.TokenCancelacion <> Nothing) _
                   AndAlso (MyBase.TokenCancelacion.IsCancellationRequested) Then

                    '' Indicar el estado
                    MyBase.TaskStatus = Threading.Tasks.TaskStatus.Canceled

                    '' Rellenar el Error de esta propiedad
                    MyBase.SetResultadoValidacion = New ValidationResult(False, "Tarea cancelada por el usuario")

                    '' salir
                    Exit Sub

                End If

                ' The first report is 0 of 100 with the text "Iniciado". Later reports switch the
                ' scale to the number of directories.
                If MyBase.Progress IsNot Nothing Then

                    campoPorcentajeTextoInformacion = "Iniciado"

                    ProcentajeEvent.Valor100Por100 = 100
                    ProcentajeEvent.ValorParcial = 0
                    ProcentajeEvent.Identificador = campoPorcentajeTextoInformacion
                    MyBase.Progress.Report(ProcentajeEvent)

                End If

                '' Ha empezado la tarea
                MyBase.TaskStatus = Threading.Tasks.TaskStatus.Running

                '' El fichero Log. La precaución de ponerlo al principio
                '' por si hay problemas con la lectura de los ficheros
                If SeEscribeElLog Then
                    ' The name given here becomes the log report. A new log object is made on
                    ' every run.
                    log = New LogSencillo2020("Informe_CargaFicheros")
                Else
                    '' Será un log nulo
                    log = New LogSencillo2020Null()
                End If


                ' Each condition ends the run before any directory search starts, so
                ' ObjBuscaDirectorios keeps whatever value an earlier run gave it.
                If (DirectorioInicialDeBusquedaDI Is Nothing) _
                   OrElse (DirectorioInicialDeBusquedaDI.Exists = False) Then

                    '' Informar al progress...
                    '' Indicar el estado
                    MyBase.TaskStatus = Threading.Tasks.TaskStatus.Faulted

                    ' One message is built here and used three times: in the progress report, in
                    ' the log, and in the validation result.
                    Dim cadenaError As String
                    Using sw As New StringWriter(CultureInfo.CurrentCulture)

                        sw.WriteLine("----")
                        ' The module, type and method names are taken by reflection, so the
                        ' message names this method without hard-coded text.
                        sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                        sw.WriteLine("Problema detectado: ")
                        sw.WriteLine("El directorio inicial recibido  Tiene un valor NULL. o no existe en el disco")
                        sw.WriteLine("La operación de búsqueda de directorios puede realizarse ")
                        sw.WriteLine("/ Eof")

                        sw.Flush()

                        cadenaError = sw.ToString()

                    End Using '' Using sw As New StringWriter()


                    ' The error report sets the scale back to 0 of 100 and carries the whole error
                    ' message as its identifier.
                    If MyBase.Progress IsNot Nothing Then

                        '' Para informar al IProgress
                        '' ------------------------------------------
                        '' ponemos el mensaje de error
                        '' ----------------------------------
                        campoPorcentajeTextoInformacion = "Error"
                        ProcentajeEvent.Valor100Por100 = 100
                        ProcentajeEvent.ValorParcial = 0
                        ProcentajeEvent.Identificador = cadenaError
                        MyBase.Progress.Report(ProcentajeEvent)

                    End If


                    '' Info log
                    log.WriteEntryError(cadenaError)

                    '' Rellenar el Error
                    MyBase.SetResultadoValidacion = New ValidationResult(False, cadenaError)

                    '' Se acabó
                    log.Close()

                    ' Finally still runs after this exit. It closes the log only when the log is
                    ' not already disposed.
                    Exit Sub

                End If

                '' Si hay ok, cargamos el objeto para la búsqueda de directorios

                '' ---------------------------------------------------------
                '' ATENCIÓN, PARTE DEL TRABAJO LO HARÁ EL BUSCADOR DE DIRECTORIOS
                '' ---------------------------------------------------------


                Me.ObjBuscaDirectorios = New BuscarDirectoriosGalvarelTask(OpcionesDeBusqueda,
                                                               DirectorioInicialDeBusquedaDI,
                                                               MyBase.Progress,
                                                               MyBase.TokenCancelacion)

                ' The directory searcher gets the same options object, progress sink and token, so
                ' one cancellation stops both stages. Copying the log flag makes it write its own
                ' report, or not, in the same way.
                Me.ObjBuscaDirectorios.SeEscribeElLog = SeEscribeElLog

                '' Él obtendrá la lista de directorios.
                '' Yo me quedaré con una copia del objeto para ver las opciones
                '' Cargadas y otros datos, números, etcétera.
                log.WriteEntry("Cargado el objeto BUSCADOR de directorios")

                ' Logs the directory options as the searcher sees them. The searcher received the
                ' same options instance, so these are the values this class is using too.
                log.WriteEntry("{0,-35}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios ReadOnly                ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosReadOnly)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Ocultos                 ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosOcultos)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Vacíos                  ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosVacios)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco)
                ' This cannot be Nothing here, because the check above has already returned in
                ' that case.
                log.WriteEntry("{0,-35}: [{1}]", " - Directorio Inicial De Búsqueda               ", ObjBuscaDirectorios.DirectorioInicialDeBusquedaDI.FullName)

                ' The searcher's collection and counters are read right after this call, so this
                ' method relies on the directory search being finished when the call returns.
                ObjBuscaDirectorios.ExecuteTrabajo()

                log.WriteEntry("--------")
                log.WriteEntry("Objeto Buscador directorio trabajo terminado.")
                log.WriteEntry("Encontraras mas información sobre la lectura de directorios ")
                log.WriteEntry(" en el informe [InformeCargaDirectorios]")
                log.WriteEntry(" que se encuentra en el mismo sitio que este informe que estas leyendo")
                ' Adds the searcher's own counter report to this log, so one report shows the
                ' directory totals as well.
                log.WriteEntry(ObjBuscaDirectorios.Contadores.ToInforme)
                log.WriteEntry("--------")

                ' Checked again after the directory search, because the shared token may have been
                ' cancelled while it ran. The log is already open here, so this check also writes
                ' a warning.
                If (MyBase.TokenCancelacion <> Nothing) _
                               AndAlso (MyBase.TokenCancelacion.IsCancellationRequested) Then

                    '' Indicar el estado
                    MyBase.TaskStatus = Threading.Tasks.TaskStatus.Canceled

                    '' Rellenar el Error de esta propiedad
                    MyBase.SetResultadoValidacion = New ValidationResult(False, "Tarea cancelada por el usuario")

                    '' Info log
                    log.WriteEntryWarning("Tarea cancelada por el usuario")

                    '' salir
                    Exit Sub

                End If

                ' The scale becomes the number of accepted directories. For example, with 12
                ' directories this reports 0 of 12 before any file is read.
                If MyBase.Progress IsNot Nothing Then

                    ProcentajeEvent.Valor100Por100 = ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count
                    ProcentajeEvent.ValorParcial = 0
                    ProcentajeEvent.Identificador = String.Format("{0,-35}: [{1,4}]", " - Total Directorios Aceptados ", ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count)
                    MyBase.Progress.Report(ProcentajeEvent)

                End If

                ' This count is the base for the "n of total" text in the loop below.
                log.WriteEntry("{0,-35}: [{1}]", " - Total Directorios Aceptados ", ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count)

                '' ----------------------------------------------------------------------------------
                '' Ahora cargaremos los ficheros del directorio en la ColFicheros.
                '' Para ello, usaremos el modelo de lectura y validación de NombreFicheroStringValidationRule

                Using regla As New NombreFicheroStringValidationRule(OpcionesDeBusqueda)

                    ' One validation rule object is reused for every file. Each file only replaces
                    ' NombreCompletoFicheroQueSeAnalizaString before Validate is called.
                    log.WriteEntry(" ---")
                    log.WriteEntry("Cargado el objeto VALIDADOR de Ficheros")
                    log.WriteEntry(" ---")

                    ' Logs the options as the rule sees them, which also shows that the rule
                    ' received the options of this task.
                    log.WriteEntry("{0,-35}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", regla.OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios)
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", regla.OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades)
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios ReadOnly                ", regla.OpcionesDeBusqueda.PermitirDirectoriosReadOnly)
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Ocultos                 ", regla.OpcionesDeBusqueda.PermitirDirectoriosOcultos)
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Vacíos                  ", regla.OpcionesDeBusqueda.PermitirDirectoriosVacios)
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", regla.OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco)

                    log.WriteEntry(" ---")
                    ' Only these four flags decide which files are accepted. The directory flags
                    ' above already acted during the directory search.
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Ficheros ReadOnly                   ", regla.OpcionesDeBusqueda.PermitirFicherosReadOnly)
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Ficheros Ocultos                    ", regla.OpcionesDeBusqueda.PermitirFicherosOcultos)
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Ficheros Vacíos                     ", regla.OpcionesDeBusqueda.PermitirFicherosVacios)
                    log.WriteEntry("{0,-35}: [{1}]", " - Permitir Ficheros Que No Existen En Disco    ", regla.OpcionesDeBusqueda.PermitirFicherosQueNoExistenEnDisco)

                    log.WriteEntry(" ---")

                    ' Holds the 1-based position of the current directory. It becomes the partial
                    ' value of every progress report inside the loop.
                    Dim Valor As Integer = 0

                    ' Sets the shared event to the directory scale before the loop starts, even
                    ' when no progress sink is set.
                    ProcentajeEvent.ValorParcial = 0
                    ProcentajeEvent.Valor100Por100 = ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count

                    log.WriteEntry("Obtener la lista de ficheros de la lista de directorios")

                    ' Recursion into subdirectories is left to the directory searcher. Here each
                    ' accepted directory gives only its own top-level files through
                    ' Directory.GetFiles.
                    For Each infoDir As DirectoryInfo In ObjBuscaDirectorios.ColeccionDirectoriosObservableDI


                        ' The count goes up before the cancellation check, so the first directory
                        ' reports as 1 of N.
                        Valor += 1

                        ' Checked once per directory, before any of its files are listed.
                        If (MyBase.TokenCancelacion <> Nothing) _
                                      AndAlso (MyBase.TokenCancelacion.IsCancellationRequested) Then

                            '' Indicar el estado
                            MyBase.TaskStatus = Threading.Tasks.TaskStatus.Canceled

                            '' Rellenar el Error de esta propiedad
                            MyBase.SetResultadoValidacion = New ValidationResult(False, "Tarea cancelada por el usuario")

                            '' Info log
                            log.WriteEntryWarning("Tarea cancelada por el usuario")

                            '' salir
                            Exit Sub

                        End If

                        If MyBase.Progress IsNot Nothing Then

                            ' The file count in this message comes from its own call to
                            ' Directory.GetFiles, separate from the listing the inner loop walks.
                            ' This line has the form "Tratando el directorio [   3 de   12] …".
                            campoPorcentajeTextoInformacion = String.Format("Tratando el directorio [{0,4} de {1,4}] - Con [{2,5}] Ficheros || [{3}] ", Valor, ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count, System.IO.Directory.GetFiles(infoDir.FullName).Length, infoDir.FullName)
                            ProcentajeEvent.ValorParcial = Valor
                            ProcentajeEvent.Identificador = campoPorcentajeTextoInformacion
                            MyBase.Progress.Report(ProcentajeEvent)

                        End If
                        ' The progress text is written to the log as well, as a separator before
                        ' each directory's files.
                        log.WriteEntry("--------")
                        log.WriteEntry(campoPorcentajeTextoInformacion)

                        ' Files come back as full path strings. The rule turns each one into the
                        ' FileInfo that gets added on acceptance.
                        For Each nombreFichero As String In System.IO.Directory.GetFiles(infoDir.FullName)

                            ' Counted before validation. A file that is cancelled after validation
                            ' is counted as treated but neither as accepted nor as rejected, so
                            ' then treated is greater than accepted plus rejected.
                            Contadores.SumarUnoTotalTratados()

                            '' Los datos
                            regla.NombreCompletoFicheroQueSeAnalizaString = nombreFichero

                            '' Validar
                            regla.Validate()

                            ' Checked after each file's validation, so a cancellation stops the
                            ' run within one file.
                            If (MyBase.TokenCancelacion <> Nothing) _
                                          AndAlso (MyBase.TokenCancelacion.IsCancellationRequested) Then

                                '' Indicar el estado
                                MyBase.TaskStatus = Threading.Tasks.TaskStatus.Canceled

                                '' Rellenar el Error de esta propiedad
                                MyBase.SetResultadoValidacion = New ValidationResult(False, "Tarea cancelada por el usuario")

                                '' Info log
                                log.WriteEntryWarning("Tarea cancelada por el usuario")

                                '' salir
                                Exit Sub

                            End If

                            ' One report per file. Its text gives only the file path, not the
                            ' directory position.
                            If MyBase.Progress IsNot Nothing Then

                                campoPorcentajeTextoInformacion = $"Tratando el fichero [{nombreFichero}] "

                                ' ValorParcial stays at the directory position for every file of
                                ' that directory. With 5 directories and 3 files in the second
                                ' one, the reports for that directory all read 2 against a total
                                ' of 5.
                                ProcentajeEvent.ValorParcial = Valor
                                ProcentajeEvent.Identificador = campoPorcentajeTextoInformacion
                                MyBase.Progress.Report(ProcentajeEvent)

                            End If


                            ' IsValid reflects the Validate call just above for this file name.
                            If regla.IsValid Then

                                '' Todo correcto
                                Contadores.SumarUnoTotalAceptados()

                                ' The FileInfo comes from the rule after validation, not from a
                                ' new object built from nombreFichero.
                                ColeccionFicherosObservableFI.Add(regla.NombreFicheroQueSeAnalizaFI)


                                ' The number shown is the running count of treated files. For
                                ' example, the seventh file reads [    7] whether or not earlier
                                ' files were rejected.
                                log.WriteEntry("[{0,5}] - Fichero tratado Ok - {1}", Contadores.GetValor(Contadores.CONTADOR_TOTAL_TRATADOS), nombreFichero)

                            Else

                                '' Problema más información
                                Contadores.SumarUnoTotalRechazados()

                                '' Para contar todos
                                '' Si solo quieres contar el primero elimina esta línea
                                Contadores.SumarUno(regla.ResultadoValidacion.TipoProblema.ToString)

                                ' Written as a warning with the rule's error text. It uses the
                                ' same running number as accepted files, so the log lines stay in
                                ' sequence.
                                log.WriteEntry(MyEventLogEntryType.Warning,
                                               "[{0,5}] - {1}",
                                               Contadores.GetValor(Contadores.CONTADOR_TOTAL_TRATADOS),
                                               regla.ResultadoValidacion.ErrorContent.ToString)

                            End If

                        Next '' For Each Fichero ...

                    Next '' For Each Directorio ... 

                End Using '' Using regla...
                ' ''================================================================================


                log.WriteEntry("--------")
                ' Reached only when both loops finish without a cancellation exit and without an
                ' exception.
                log.WriteEntry("Proceso de lectura de ficheros, terminado sin problemas.")

                log.WriteEntry("--------")
                log.WriteEntry("A modo de resumen")

                ' Directory totals come from the searcher's counters, and file totals come from
                ' this class's counters.
                log.WriteEntry("{0,-30}: [{1,4}]", " - Total Directorios Tratados  ", ObjBuscaDirectorios.Contadores.GetValorTotalTratados)
                log.WriteEntry("{0,-30}: [{1,4}]", " - Total Directorios Aceptados ", ObjBuscaDirectorios.Contadores.GetValorTotalAceptados)
                log.WriteEntry("{0,-30}: [{1,4}]", " - Total Directorios Rechazados", ObjBuscaDirectorios.Contadores.GetValorTotalRechazados)
                log.WriteEntry("--------")
                log.WriteEntry("{0,-30}: [{1,4}]", " - Total Ficheros Tratados     ", Contadores.GetValorTotalTratados)
                log.WriteEntry("{0,-30}: [{1,4}]", " - Total Ficheros Aceptados    ", Contadores.GetValorTotalAceptados)
                log.WriteEntry("{0,-30}: [{1,4}]", " - Total Ficheros Rechazados   ", Contadores.GetValorTotalRechazados)
                log.WriteEntry("--------")

                ' These last two reports change only the identifier. The partial and total values
                ' stay as the file loop left them, for example 12 of 12.
                If MyBase.Progress IsNot Nothing Then

                    Dim cadenaStr As String
                    cadenaStr = String.Format(" Proceso   | Total Directorios Tratados  [{0,4}] Aceptados [{1,4}], Rechazados [{2,4}]  ",
                                                               ObjBuscaDirectorios.Contadores.GetValorTotalTratados,
                                                               ObjBuscaDirectorios.Contadores.GetValorTotalAceptados,
                                                               ObjBuscaDirectorios.Contadores.GetValorTotalRechazados)


                    ProcentajeEvent.Identificador = cadenaStr
                    MyBase.Progress.Report(ProcentajeEvent)


                    cadenaStr = String.Format(" Terminado | Total Ficheros    Tratados  [{0,4}] Aceptados [{1,4}], Rechazados [{2,4}]  ",
                                                               Contadores.GetValorTotalTratados,
                                                               Contadores.GetValorTotalAceptados,
                                                               Contadores.GetValorTotalRechazados)

                    ProcentajeEvent.Identificador = cadenaStr
                    MyBase.Progress.Report(ProcentajeEvent)


                End If

                ''-------------------------

                '' Indicar el estado
                MyBase.TaskStatus = Threading.Tasks.TaskStatus.RanToCompletion

            Catch ex As Exception

                '' Rellenar el estado
                MyBase.TaskStatus = Threading.Tasks.TaskStatus.Faulted

                ' Same message format as the missing-directory case, plus the local time and the
                ' exception's type and message.
                Dim cadena As String
                Using sw As New StringWriter(CultureInfo.CurrentCulture)

                    sw.WriteLine("----")
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                    sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                    sw.WriteLine("Error no previsto en el proceso (TASK) de búsqueda de ficheros.")

                    sw.WriteLine("Mensaje de error del sistema:")

                    ' These branches keep the message complete even when no exception object or
                    ' type is available.
                    If ex Is Nothing Then

                        sw.WriteLine("Problema, el valor de la excepción recibida es Null")

                    Else

                        If ex.GetType Is Nothing Then
                            sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            sw.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                        End If

                        sw.WriteLine("Message: [{0}]", ex.Message)

                    End If


                    sw.WriteLine("/ Eof")

                    sw.Flush()

                    cadena = sw.ToString()

                End Using '' Using sw As New StringWriter()

                ' Like the missing-directory case, an exception sets the progress back to 0 of 100
                ' with the error text as identifier.
                If MyBase.Progress IsNot Nothing Then

                    ' Para informar al IProgress
                    ' ------------------------------------------
                    ' ponemos el mensaje de error
                    ' ----------------------------------
                    campoPorcentajeTextoInformacion = "Error"
                    ProcentajeEvent.Valor100Por100 = 100
                    ProcentajeEvent.ValorParcial = 0
                    ProcentajeEvent.Identificador = cadena

                    MyBase.Progress.Report(ProcentajeEvent)

                End If

                ''=======================================================================================================

                '' Informar del problema en el LOG
                ''====================================================================================

                log.WriteEntryError(cadena)

                ''====================================================================================

                '' Rellenar el Error de esta propiedad
                MyBase.SetResultadoValidacion = New ValidationResult(False, cadena)

            Finally

                '' ** Se acabó

                '' Cerrar el log
                If log IsNot Nothing _
                   AndAlso log.IsDisposed = False Then
                    ' This runs after the success path, the cancellation exits and the exceptions.
                    ' The IsDisposed test avoids closing a log that the missing-directory path has
                    ' already closed.
                    log.Close()
                End If

                ' Set back on every exit path, so callers that watch IsBusy always see the run
                ' end.
                MyBase.IsBusy = False

            End Try

        End Sub '' CargarFicheros

#End Region

#Region " Implementaciones de IDisposable y de la interface ICommand "

        ''' <summary>
        ''' Evento usado por la interface ICommandSencilla
        ''' Se lanza cuando cambia el valor devuelto por CanExecute
        ''' </summary>
        ''' <remarks></remarks>
        Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged

        ''' <summary>
        ''' Devuelve False si no hay directorio inicial de búsqueda
        ''' </summary>
        ''' <remarks></remarks>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute '' ICommand.CanExecute

            '' Leyendo los condicionantes
            '' ===========================
            Dim scanExecute As Boolean = True

            '' Directorio inicial lleno
            If DirectorioInicialDeBusquedaDI Is Nothing Then
                ' Only a null directory blocks execution here. A path that does not exist still
                ' returns True and then fails inside CargarFicheros.
                scanExecute = False
            End If

            ' The event is raised only when the result differs from the previous call. The field
            ' starts True, so the first call with no directory raises it, and repeated False
            ' results do not.
            If Not Object.Equals(campoCanExecuteAnterior, scanExecute) Then

                '' Para que otras que estén escuchando si les ha cambiado
                campoCanExecuteAnterior = scanExecute

                '' Lanzar el evento
                RaiseEvent CanExecuteChanged(Me, New EventArgs)

            End If

            ' Nothing here stops ExecuteTrabajo from running when this returns False.
            Return scanExecute

        End Function '' ICommand.CanExecute

        ''' <summary>
        ''' Runs the whole search on the calling thread and returns when CargarFicheros has finished
        ''' or exited.
        ''' </summary>
        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo '' ICommand.Execute

            CargarFicheros()

        End Sub '' ICommand.Execute 


        ''' <summary>
        ''' Devuelve una cadena indicando el estado en el que se encuentra esta instancia
        ''' </summary>
        ''' <remarks>Creado 20-octubre-2022</remarks>
        Public Function ToInforme() As String

            ' Builds a snapshot of options and totals and can be called before or after a run.
            Dim cadena As String
            Using sw As New StringWriter(CultureInfo.CurrentCulture)

                sw.WriteLine("----")
                ' The class name is read by reflection from this method, so it is the declaring
                ' class even when called through a derived instance.
                sw.WriteLine("{0,-50}: [{1}]", " Clase", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                sw.WriteLine("{0,-50}: [{1}]", " - Fecha local ", DateTime.Now.ToString("F"))
                ' Reports the log setting, which Dispose sets to False.
                sw.WriteLine("{0,-50}: [{1}]", " - Se escribe el informe Log                    ", Me.SeEscribeElLog)

                sw.WriteLine("-------------------------------------")
                sw.WriteLine("{0,-50}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios)
                sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades)
                sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios ReadOnly                ", OpcionesDeBusqueda.PermitirDirectoriosReadOnly)
                sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Ocultos                 ", OpcionesDeBusqueda.PermitirDirectoriosOcultos)
                sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Vacíos                  ", OpcionesDeBusqueda.PermitirDirectoriosVacios)
                sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco)
                ' Guarded because this report can be asked for before any directory has been
                ' assigned.
                sw.WriteLine("{0,-50}: [{1}]", " - Directorio Inicial De Búsqueda               ", If(DirectorioInicialDeBusquedaDI Is Nothing, String.Empty, DirectorioInicialDeBusquedaDI.FullName))
                sw.WriteLine("----")
                '' --------
                sw.WriteLine("{0,-50}: [{1}]", " - Permitir Ficheros ReadOnly                   ", OpcionesDeBusqueda.PermitirFicherosReadOnly)
                sw.WriteLine("{0,-50}: [{1}]", " - Permitir Ficheros Ocultos                    ", OpcionesDeBusqueda.PermitirFicherosOcultos)
                sw.WriteLine("{0,-50}: [{1}]", " - Permitir Ficheros Vacíos                     ", OpcionesDeBusqueda.PermitirFicherosVacios)
                sw.WriteLine("{0,-50}: [{1}]", " - Permitir Ficheros Que No Existen En Disco    ", OpcionesDeBusqueda.PermitirFicherosQueNoExistenEnDisco)
                sw.WriteLine("-------------------------------------")


                '' Información sobre el contenido
                '' ------------------------------------
                '' Contadores de directorios
                '' Añadido [05/08/2023]
                If ObjBuscaDirectorios Is Nothing _
                   OrElse ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count < 1 Then

                    ' This also prints when the searcher ran but accepted no directory, even if it
                    ' treated and rejected some.
                    sw.WriteLine("No hay directorios listados")

                Else

                    '' Rellenamos el estado
                    sw.WriteLine("{0,-30}: [{1,4}]", " - Total Directorios Tratados  ", ObjBuscaDirectorios.Contadores.GetValorTotalTratados)
                    ' The counters come from the searcher kept from the last run that reached the
                    ' directory stage.
                    sw.WriteLine("{0,-30}: [{1,4}]", " - Total Directorios Aceptados ", ObjBuscaDirectorios.Contadores.GetValorTotalAceptados)
                    sw.WriteLine("{0,-30}: [{1,4}]", " - Total Directorios Rechazados", ObjBuscaDirectorios.Contadores.GetValorTotalRechazados)

                    sw.WriteLine("--------")

                End If

                ' Contadores de ficheros
                '' -----------------------------------------
                If ColeccionFicherosObservableFI Is Nothing _
                   OrElse ColeccionFicherosObservableFI.Count < 1 Then

                    ' The test uses the accepted-files collection. If every file was rejected,
                    ' this text prints and the rejection counters are not shown.
                    sw.WriteLine("No hay ficheros listados")
                Else

                    '' Rellenamos el estado
                    sw.WriteLine("{0,-30}: [{1,4}]", " - Total Ficheros Tratados     ", Contadores.GetValorTotalTratados)
                    ' These counters add up over all runs, because nothing resets them between
                    ' runs.
                    sw.WriteLine("{0,-30}: [{1,4}]", " - Total Ficheros Aceptados    ", Contadores.GetValorTotalAceptados)
                    sw.WriteLine("{0,-30}: [{1,4}]", " - Total Ficheros Rechazados   ", Contadores.GetValorTotalRechazados)

                    sw.WriteLine("--------")

                End If
                '' --------------------------------

                sw.WriteLine(" /Eof")

                ' The text is taken after the writer is flushed and before the Using block
                ' disposes it.
                sw.Flush()
                cadena = sw.ToString()

            End Using '' Using sw As New StringWriter()

            ' Returns the built text; this method does not change any task state.
            Return cadena

        End Function '' ToInforme

#End Region '' Las implementaciones

#Region "IDisposable Support "

        ''' <summary>
        ''' Releases the log, the options, the directory searcher and the counters, then lets the
        ''' base class finish. The IsDisposed test makes a second call do nothing.
        ''' </summary>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)

            If MyBase.IsDisposed = False Then

                ' All managed cleanup happens only when called from Dispose(). With False, nothing
                ' of this class is touched.
                If paramQuienMeLLama Then

                    '' liberar recursos
                    If log IsNot Nothing Then
                        log.Dispose()
                        log = Nothing
                    End If

                    If OpcionesDeBusqueda IsNot Nothing Then
                        ' The options object was also given to the directory searcher, which is
                        ' disposed right after this.
                        OpcionesDeBusqueda.Dispose()
                        OpcionesDeBusqueda = Nothing
                    End If

                    If DirectorioInicialDeBusquedaDI IsNot Nothing Then
                        ' DirectoryInfo holds no resource to free; clearing it makes CanExecute
                        ' return False from now on.
                        DirectorioInicialDeBusquedaDI = Nothing
                    End If

                    If ObjBuscaDirectorios IsNot Nothing Then
                        ObjBuscaDirectorios.Dispose()
                        ObjBuscaDirectorios = Nothing
                    End If
                    If campoObservableCollectionFicherosEncontradosFI IsNot Nothing Then
                        ' After this, ColeccionFicherosObservableFI returns Nothing.
                        campoObservableCollectionFicherosEncontradosFI = Nothing
                    End If


                    '' liberar recursos
                    If Contadores IsNot Nothing Then
                        ' Contadores is read-only, so it is disposed but keeps its reference.
                        Contadores.Dispose()
                    End If


                    ' Cleared so that ToInforme after disposal does not report logging as on.
                    Me.SeEscribeElLog = False

                    ' Called last, so the base class sets its disposed state only after this class
                    ' has released its own members.
                    MyBase.Dispose(True)

                End If

            End If

        End Sub ''Fin del protected overrides Sub dispose(paramquienmellama As boolean)

#End Region

    End Class '' Fin de la clase

End Namespace
