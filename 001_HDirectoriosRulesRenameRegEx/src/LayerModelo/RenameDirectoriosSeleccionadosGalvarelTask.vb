' Renames a batch of directories taken from an input collection, one at a time, and writes a text
' report of the run in a folder derived from the first item's old directory. Callers build the
' task through Create or a constructor, then call ExecuteTrabajo, which checks CanExecute and
' blocks until the async AccionRenameDirectorios finishes. That method hands each accepted item's
' old and new directory to one reused DirectorioRename2024Galvarel, logs and counts the outcome,
' and reports progress. The run's outcome is left in the inherited ResultadoValidacion and
' TaskStatus, and a flag makes a call made during a run return at once.
Imports System.IO
Imports System.Threading
Imports Dll_Infraestructura2024
Imports Dll_Infraestructura2024.Util
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Task
Imports Dll_Infraestructura2024.Util.Interfaces
Imports System.Windows.Controls '<---- para [ValidationResult]

Namespace LayerModelo
    '''<summary>
    ''' Esta clase la utilizo en las pruebas del metodo CanExecute
    ''' </summary>
    Public Class RenameDirectoriosSeleccionadosGalvarelTask
        Inherits VariablesTaskBase
        Implements ICommandSencilla

#Region "Declaraciones Generales"
        ''' <summary>
        ''' Input for the run. While it is Nothing or has no items, CanExecute returns False and
        ''' AccionRenameDirectorios renames nothing. Dispose clears the collection object and then
        ''' drops this reference.
        ''' </summary>
        Public Property ValorEntradaColeccionDirectoriosParaReemplazarNombre() As LayerAccesoDatos.ColeccionDirectoriosParaReemplazarNombreCO = Nothing

        Private Const ESCRIBO_EL_INFORME_LOG As Boolean = True
        ''' <summary>
        ''' Replaced at the start of each run, so every run gets its own report, and closed in that
        ''' run's Finally block.
        ''' </summary>
        Private Log As ILogSencillo2020
        ''' <summary>
        ''' True while an AccionRenameDirectorios run is in progress.
        ''' </summary>
        Private campoEjecutandose As Boolean
        Private _SeEscribeElLog As Boolean = True
        ''' <summary>
        ''' Read once at the start of each run. False selects LogSencillo2020Null instead of the
        ''' file-backed LogSencillo2020, so no report file is opened for that run.
        ''' </summary>
        Public Property SeEscribeElLog() As Boolean
            Get
                Return _SeEscribeElLog
            End Get
            Set(ByVal value As Boolean)
                _SeEscribeElLog = value
            End Set
        End Property

        ''' <summary>
        '''  NO se usa el tipo generico, porque esta clase solo habra una, por tanto no necesito 
        ''' que sea generico
        ''' </summary>
        Public Shared Shadows Function CreateNew() As RenameDirectoriosSeleccionadosGalvarelTask
            ' The task built here has no collection, so CanExecute stays False until
            ' ValorEntradaColeccionDirectoriosParaReemplazarNombre is set.
            Return New RenameDirectoriosSeleccionadosGalvarelTask()
        End Function
        Public Shared Shadows Function Create(ByVal paramValorEntradaColeccionDirectoriosParaReemplazarNombre As LayerAccesoDatos.ColeccionDirectoriosParaReemplazarNombreCO) As RenameDirectoriosSeleccionadosGalvarelTask
            Return New RenameDirectoriosSeleccionadosGalvarelTask() With {
                                .ValorEntradaColeccionDirectoriosParaReemplazarNombre = paramValorEntradaColeccionDirectoriosParaReemplazarNombre
                                }
        End Function
        ''' <summary>
        ''' Protected, so outside code has to go through CreateNew, Create or the constructor that
        ''' takes the collection.
        ''' </summary>
        Protected Sub New()
            ValorEntradaColeccionDirectoriosParaReemplazarNombre() = Nothing
        End Sub
        ''' <summary>
        ''' Chains to the protected constructor first, so the collection given here is the value
        ''' left in the property.
        ''' </summary>
        Public Sub New(paramValorEntradaColeccionDirectoriosParaReemplazarNombre As LayerAccesoDatos.ColeccionDirectoriosParaReemplazarNombreCO)
            Me.New()
            ValorEntradaColeccionDirectoriosParaReemplazarNombre = paramValorEntradaColeccionDirectoriosParaReemplazarNombre
        End Sub
#End Region

#Region "Patron Commnad"
        Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged

        ''' <summary>
        ''' Starts True, so the first CanExecute call on an empty task raises CanExecuteChanged,
        ''' while the first call on a filled task raises nothing.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Dim Resultado As Boolean = True
            '"Esta verificacion no tiene sentido, ya que me
            ''puede llegar el valor NULL en el valor de 
            ''entrada y tambien puede llegar [NOTHING]"
            If ValorEntradaColeccionDirectoriosParaReemplazarNombre Is Nothing OrElse
                ValorEntradaColeccionDirectoriosParaReemplazarNombre.Count = 0 Then
                Resultado = False
            End If

            ' The event fires only when the answer differs from the previous call. For example,
            ' the calls True, True, False, False, True raise it twice, on the third call and on
            ' the fifth.
            If Not Object.Equals(campoCanExecuteAnterior, Resultado) Then
                campoCanExecuteAnterior = Resultado
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If
            Return Resultado
        End Function

        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
            ' Nothing runs when the collection is null or empty, and this check may itself raise
            ' CanExecuteChanged. It waits for the renames, so ResultadoValidacion and TaskStatus hold
            ' this run's outcome on return, and an exception reaches the caller.
            If CanExecute() Then
                AccionRenameDirectorios().GetAwaiter().GetResult()
            End If
        End Sub
#End Region


#Region "IsDisposed"
        ''' <summary>
        ''' Needs ResultadoValidacion.ErrorContent to be set, because ToString on Nothing throws. It
        ''' writes the message to the application log, shows it in Notepad, and then always throws
        ''' an ArgumentException that carries the same text.
        ''' </summary>
        Private Sub AuxDisparararErrorExecute()
            Dim mensaje As String = ResultadoValidacion.ErrorContent.ToString
            Using logAplicacion As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                logAplicacion.WriteEntryError(mensaje)
            End Using

            Lanzar.WpfLanzarNotepad.MostarTextoToNotePad(mensaje)

            Throw New ArgumentException(mensaje)
        End Sub
        ''' <summary>
        ''' Cleanup runs only on the first call and only when called with True. That path empties
        ''' the shared collection object before releasing it, and then passes disposal on to the
        ''' base class.
        ''' </summary>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.IsDisposed Then
                If paramQuienMeLLama Then
                    If ValorEntradaColeccionDirectoriosParaReemplazarNombre IsNot Nothing Then
                        ValorEntradaColeccionDirectoriosParaReemplazarNombre.Clear()
                        ValorEntradaColeccionDirectoriosParaReemplazarNombre = Nothing
                    End If

                    MyBase.Dispose(True)
                End If
            End If
        End Sub
#End Region

        ''' <summary>
        ''' Returns the same ValidationResult that it also publishes through SetResultadoValidacion,
        ''' except on the two early returns, which publish nothing and leave TaskStatus and the log
        ''' untouched.
        ''' </summary>
        Private Async Function AccionRenameDirectorios() As System.Threading.Tasks.Task(Of ValidationResult)
            ' Returned unchanged when a run is already in progress, so a caller cannot tell that
            ' case from a run that never started except by this text.
            Dim resultadoProceso As ValidationResult = New ValidationResult(False, "Proceso [RenameDirectorios] aun no se ha ejecutado ")

            ' This repeats the CanExecute test, which lets Item(0) below assume at least one
            ' element.
            If Me.ValorEntradaColeccionDirectoriosParaReemplazarNombre Is Nothing OrElse
                Me.ValorEntradaColeccionDirectoriosParaReemplazarNombre.Count = 0 Then
                Dim mensaje = "Proceso [RenameDirectorios] no ejecutado. la coleccion tiene valor NULL o EMPTY "

                Return New ValidationResult(False, mensaje)
            End If

            ' Set only on the line just before the Try and cleared only in Finally, so the flag
            ' covers the whole loop, including a cancelled or faulted run.
            If campoEjecutandose Then
                Return resultadoProceso
            End If

            ' The report location comes from the first item alone, so every item in the run writes
            ' to one report file in that folder.
            Dim resultRutaSeparada = Directorios.UtilDirectorios.RutaExtraerLaUltimaCarpeta(Me.ValorEntradaColeccionDirectoriosParaReemplazarNombre.Item(0).DirectorioViejoDI.FullName)
            Dim rutaSalida As String = resultRutaSeparada.RutaAntesDeLaUltimaCarpeta
            rutaSalida = Directorios.UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(rutaSalida)
            Dim rutaNombreFicheroInforme = "InformeProceso_RenameDirectorios"
            Dim extensionfichero = "LandavelLog"
            ' With rutaSalida "C:\Fotos\", the report is
            ' "C:\Fotos\InformeProceso_RenameDirectorios.LandavelLog"; the separator added on the
            ' line above keeps the file name from joining the last folder name.
            Dim ficheroInforme As New FileInfo($"{rutaSalida}{rutaNombreFicheroInforme}.{extensionfichero}")

            If Me.SeEscribeElLog Then
                ' An exception here or in the lines above escapes before the Try, with the run
                ' flag still False and TaskStatus unchanged.
                Me.Log = New LogSencillo2020(ficheroInforme)
            Else
                Me.Log = New LogSencillo2020Null()
            End If

            Me.Log.WriteEntry("----")
            Me.Log.WriteEntry($" Proceso  Rename los Directorios que estan en la coleccion de entrada")
            Me.Log.WriteEntry($" Los item de la coleccion contienen ")
            Me.Log.WriteEntry($" Un objeto [FileInfo] con el nombre viejo del fichero")
            Me.Log.WriteEntry($" Un objeto [FileInfo] con el nombre nuevo del fichero")
            Me.Log.WriteEntry($" Un [semaforo] que indica si se puede cambiar el nombre o no")
            Me.Log.WriteEntry("----")

            ' Tallies items as treated, accepted or rejected, plus the named success and failure
            ' counters. Finally writes them to the report and disposes them.
            Dim MyDiccionarioContadores As Numeros.DiccionarioContadores
            MyDiccionarioContadores = Numeros.DiccionarioContadores.CreateNew()

            ' One rename object serves every item. Its two input properties are overwritten before
            ' each call, and its ResultadoValidacion is read right after that call.
            Dim MyRename2024 As Directorios.DirectorioRename2024Galvarel = Directorios.DirectorioRename2024Galvarel.CreateNew
            Me.TaskStatus = System.Threading.Tasks.TaskStatus.Created
            Me.IsBusy = True
            Me.Log.WriteEntry($"TaskStatus..: [{Me.TaskStatus.ToString}] ")

            campoEjecutandose = True
            Try
                Me.TaskStatus = System.Threading.Tasks.TaskStatus.Running
                Me.IsBusy = True
                Me.Log.WriteEntry($"Inicio del proceso Rename ")
                Me.Log.WriteEntry($"----")

                'valor porcentaje
                campoPorcentajeTareaRealizada = 0
                ' The progress total is the full item count, but the partial count advances only
                ' for accepted items, plus one step at the end. With 3 items of which 1 is
                ' rejected, the reports are 0/3, 1/3, 2/3 and then 3/3.
                campoPorcentajeValor100x100Trabajo = Me.ValorEntradaColeccionDirectoriosParaReemplazarNombre.Count
                If Progress IsNot Nothing Then
                    ProcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                    ProcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                    ProcentajeEvent.Identificador = String.Empty '<--para que no me lo muestre en el informe msgbox

                    Progress.Report(ProcentajeEvent)
                End If

                ' Set by a rejected item or by a failed rename, and any such item makes the final
                ' result invalid even if all the others succeeded.
                Dim hayAlgunNoCambiado = False
                For Each itemDirectorio As LayerAccesoDatos.UnItemColeccionDirectorios In Me.ValorEntradaColeccionDirectoriosParaReemplazarNombre
                    ' Cancelar stops the run before the next folder. The result is published before
                    ' the status the caller polls; Return inside the Try still runs Finally.
                    If TokenCancelacion.IsCancellationRequested Then
                        resultadoProceso = New ValidationResult(False, "Tarea cancelada por el usuario")
                        Me.SetResultadoValidacion = resultadoProceso
                        Me.TaskStatus = System.Threading.Tasks.TaskStatus.Canceled
                        Me.IsBusy = False
                        Return resultadoProceso
                    End If
                    ' Counted before the semaphore check, so the treated total equals accepted
                    ' plus rejected for the items processed before any cancellation.
                    MyDiccionarioContadores.SumarUnoTotalTratados()

                    If itemDirectorio.SemaforoPuedoCambiarElNombre Then
                        MyDiccionarioContadores.SumarUnoTotalAceptados()

                        MyRename2024.ValorEntradaNombreDirectorioViejoFI = itemDirectorio.DirectorioViejoDI
                        MyRename2024.ValorEntradaNombreDirectorioNuevoFI = itemDirectorio.DirectorioNuevoDI

                        ' The rename runs on a thread-pool thread, and awaiting it keeps the items
                        ' strictly in sequence. It resumes on the pool, not on the caller's thread,
                        ' which ExecuteTrabajo keeps waiting.
                        Await System.Threading.Tasks.Task.Run(Sub() MyRename2024.ExecuteTrabajo()).ConfigureAwait(False)

                        Dim msgError As String
                        ' On success, a non-blank message from the rename object is logged as is.
                        ' Otherwise a generic Ok line naming the old directory is logged.
                        If MyRename2024.ResultadoValidacion.IsValid Then
                            MyDiccionarioContadores.SumarUno("Aceptados-NombreCambiado")

                            If MyRename2024.ResultadoValidacion.ErrorContent Is Nothing OrElse
                                String.IsNullOrWhiteSpace(MyRename2024.ResultadoValidacion.ErrorContent.ToString) Then
                                msgError = $"Proceso [RenameDirectorios] - Ok - Rename fichero [{itemDirectorio.DirectorioViejoDI.FullName}] finalizado Ok "
                            Else
                                msgError = MyRename2024.ResultadoValidacion.ErrorContent.ToString
                            End If

                            Me.Log.WriteEntryInfo(msgError)
                        Else
                            ' A rename that ran but failed is counted as accepted and not as
                            ' rejected, and it is told apart only by the
                            ' "Aceptados-Nombre-NO-Cambiado" counter.
                            hayAlgunNoCambiado = True
                            MyDiccionarioContadores.SumarUno("Aceptados-Nombre-NO-Cambiado")

                            If MyRename2024.ResultadoValidacion.ErrorContent Is Nothing OrElse
                                String.IsNullOrWhiteSpace(MyRename2024.ResultadoValidacion.ErrorContent.ToString) Then
                                msgError = $"Proceso [RenameDirectorios] - ERROR - Rename fichero [{itemDirectorio.DirectorioViejoDI.FullName}]  Con un error no definido"
                            Else
                                msgError = MyRename2024.ResultadoValidacion.ErrorContent.ToString
                            End If

                            Me.Log.WriteEntryWarning(msgError)
                        End If

                        ' The item's log message travels in Identificador, so a progress listener
                        ' receives each accepted item's outcome text.
                        campoPorcentajeTareaRealizada += 1
                        If Progress IsNot Nothing Then
                            ProcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                            ProcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                            ProcentajeEvent.Identificador = msgError

                            Progress.Report(ProcentajeEvent)
                        End If

                    Else
                        ' Items whose semaphore is False are never passed to the rename object.
                        ' Their report entry combines a fixed first line with the item's own
                        ' validation error, or "Error sin definir" when that error is blank.
                        MyDiccionarioContadores.SumarUnoTotalRechazados()
                        hayAlgunNoCambiado = True

                        ''Supuestamente esto NUNCA lo voy a trataraar 
                        ''por que el comando del dataGrid tiene en cuenta 
                        ''si puedo cambiar un fichero o no 
                        ''NUNCA lo prodria ejecutar
                        Dim msgError As String = String.Empty
                        Using sw As New StringWriter()
                            sw.WriteLine("Proceso [RenameDirectorios] - ERROR - El fichero [{0}] no cumple las reglas de validacion y no se cambia de nombre", itemDirectorio.DirectorioViejoDI.FullName)
                            If itemDirectorio.ResultadoValidacion.ErrorContent Is Nothing OrElse
                                String.IsNullOrWhiteSpace(itemDirectorio.ResultadoValidacion.ErrorContent.ToString) Then
                                sw.WriteLine($"Error sin definir")
                            Else
                                sw.WriteLine(itemDirectorio.ResultadoValidacion.ErrorContent.ToString)
                            End If

                            sw.Flush()
                            msgError = sw.ToString()
                        End Using

                        Me.Log.WriteEntryWarning(msgError)
                    End If
                Next

                Dim msgFinal As String
                ' One unrenamed item is enough to make the whole run report failure, even though
                ' TaskStatus still ends as RanToCompletion.
                If hayAlgunNoCambiado Then
                    msgFinal = $"Proceso [RenameDirectorios] - ERROR - Ha habido algunos fichros que no se cambiaron de nombre"

                    resultadoProceso = New ValidationResult(False, msgFinal)
                    Me.Log.WriteEntryWarning(msgFinal)
                Else
                    msgFinal = $"Proceso  [RenameDirectorios] - Ok - Proceso finalizado Ok"

                    resultadoProceso = New ValidationResult(True, msgFinal)
                    Me.Log.WriteEntryInfo(msgFinal)
                End If

                campoPorcentajeTareaRealizada += 1
                If Progress IsNot Nothing Then
                    ProcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                    ProcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                    ProcentajeEvent.Identificador = String.Empty '<--para que no me lo muestre en el informe msgbox

                    Progress.Report(ProcentajeEvent)
                End If

                ' Published before the status, since the caller reads it as soon as it sees
                ' RanToCompletion.
                Me.SetResultadoValidacion = resultadoProceso
                Me.TaskStatus = System.Threading.Tasks.TaskStatus.RanToCompletion
                Me.IsBusy = False

            Catch ex As Exception
                Me.TaskStatus = System.Threading.Tasks.TaskStatus.Faulted
                Me.IsBusy = False
                resultadoProceso = New ValidationResult(False, ex.Message)
                Me.Log.WriteEntryError(ex.Message)
            Finally
                Me.Log.WriteEntry("/Eof - proceso")
                Me.IsBusy = False
                Me.Log.WriteEntry(MyDiccionarioContadores.ToInforme)
                Me.Log.Close()
                MyDiccionarioContadores.Dispose()
                Me.SetResultadoValidacion = resultadoProceso
                ' Cleared last, so a new run can start only after the report file has been closed.
                campoEjecutandose = False
            End Try

            Return resultadoProceso
        End Function

    End Class
End Namespace
