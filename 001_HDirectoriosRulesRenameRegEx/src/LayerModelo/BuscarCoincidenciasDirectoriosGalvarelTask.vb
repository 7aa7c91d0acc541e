Option Explicit On
Option Strict On
Imports System.Text.RegularExpressions
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Directorios
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.Numeros
Imports H_DirectoriosRulesRenameRegEx.LayerAccesoDatos

Namespace LayerModelo


    ''' <summary>
    ''' Builds the list of old/new folder names for a rename without renaming anything on disk. It
    ''' is driven as a command: CanExecute validates, and ExecuteTrabajo runs.
    ''' </summary>
    Public Class BuscarCoincidenciasDirectoriosGalvarelTask
        Inherits Dll_Infraestructura2024.Util.Task.VariablesTaskBase
        Implements ICommandSencilla
        Implements IDisposable


        Public Property ValorEntradaColeccionDirectoriosOriginales As ColeccionDirectoriosOriginalesCO
        Public Property ValorEntradaPatronRegExCadenaBuscada As String
        Public Property ValorEntradaPatronRegExReemplazarPor As String
        Public Property ValorSalidaColeccionParaRenombrar As ColeccionDirectoriosParaReemplazarNombreCO

        ''' <summary> - 
        ''' ESCRIBO_EL_INFORME_LOG  Declaro la constante con el valor elegido
        ''' Es una constante True/False que se usa para indicar -si se escribe el log o no-
        ''' Resuelvo el dilema que me ha surgido de elegir: ¿el proceso VA A ESCRIBIR el LOG o NO ?.
        ''' El proceso considero que VA A ESCRIBIR el LOG.
        ''' Digo que VA A ESCRIBIR el LOG, porque es más facil eliminar la escritura y su Log vacio, 
        ''' que crear los procesos desde 0 para escribir un LOG.
        ''' La preparación para escribir el LOG la hago, pongo todo el código y las llamadas de llenado de datos, 
        ''' pero solo en el momento de escribir uso el valor lógico (True/False) de la constante, (ver en las funciones de escritura del LOG).
        ''' </summary>
        Private Const ESCRIBO_EL_INFORME_LOG As Boolean = True
        ''' <summary>
        ''' Created anew at each BuscarCoincidenciasTask run and closed in its Finally, so it is
        ''' valid only during a run.
        ''' </summary>
        Private Log As Dll_Infraestructura2024.Util.Log.ILogSencillo2020

        ''' <summary>
        ''' True while a BuscarCoincidenciasTask run is in progress.
        ''' </summary>
        Private campoEjecutandose As Boolean

        ''' <summary> - 
        ''' Poner esta variable a True DentroEscribira si se escribe el log, 
        ''' Poner esta variable a False No ESCRIBIRA el log, 
        ''' lo exijo porque hay procesos <Task> que internamente usan otros procesos <TASK>, 
        ''' 1.- Para que no haya problemas, habran variables <TaskStatus> de varios procesos, (del <MAIN/PADRE> y del <HIJO>) 
        ''' 2.- Se requiere tener SOLO UNA VARIABLE <TaskStatus> que respete el estado del proceso <PADRE>.
        ''' 2.- Claro, mientras dura la ejecución del <HIJO> tiene afectar a la variable <TaskStatus> del <PADRE> 
        ''' ni ha de cambiarle el estado, ni ha de escribir en el LOG mientras se ejecuta el <PROCESO HIJO>. 
        ''' </summary>
        Public Property SeEscribeElLog As Boolean = True



        ''' <summary>
        ''' Protected, so outside code builds instances only through CreateNew, Create or the public
        ''' constructor. Inputs start empty and the output starts as Nothing.
        ''' </summary>
        Protected Sub New()
            ValorEntradaColeccionDirectoriosOriginales = Nothing
            ValorEntradaPatronRegExCadenaBuscada = String.Empty
            ValorEntradaPatronRegExReemplazarPor = String.Empty
            ValorSalidaColeccionParaRenombrar = Nothing

        End Sub



        ''' <summary>
        ''' Returns an instance with no inputs. They must be set before CanExecute can pass.
        ''' </summary>
        Public Shared Function CreateNew() As BuscarCoincidenciasDirectoriosGalvarelTask
            Return New BuscarCoincidenciasDirectoriosGalvarelTask()
        End Function

        Public Shared Function Create(
                        paramValorEntradaColeccionDirectoriosOriginales As ColeccionDirectoriosOriginalesCO,
                        paramValorEntradaPatronRegExCadenaBuscada As String,
                        paramValorEntradaPatronRegExReemplazarPor As String
                        ) As BuscarCoincidenciasDirectoriosGalvarelTask

            Return New BuscarCoincidenciasDirectoriosGalvarelTask With {
            .ValorEntradaColeccionDirectoriosOriginales = paramValorEntradaColeccionDirectoriosOriginales,
            .ValorEntradaPatronRegExCadenaBuscada = paramValorEntradaPatronRegExCadenaBuscada,
            .ValorEntradaPatronRegExReemplazarPor = paramValorEntradaPatronRegExReemplazarPor
            }
        End Function


        Public Sub New(
                        paramValorEntradaColeccionDirectoriosOriginales As ColeccionDirectoriosOriginalesCO,
                        paramValorEntradaPatronRegExCadenaBuscada As String,
                        paramValorEntradaPatronRegExReemplazarPor As String)
            ' Runs the defaults first. The three inputs are then overwritten, and the output stays
            ' Nothing until a run creates it.
            MyClass.New()

            ValorEntradaColeccionDirectoriosOriginales = paramValorEntradaColeccionDirectoriosOriginales
            ValorEntradaPatronRegExCadenaBuscada = paramValorEntradaPatronRegExCadenaBuscada
            ValorEntradaPatronRegExReemplazarPor = paramValorEntradaPatronRegExReemplazarPor

        End Sub


        ''' <summary>
        ''' Proceso que recibe la lista con los nombres de los directorios y usando RegEx
        ''' Se buscan aquellos directorios que cumplen la condición que se le indica desde la interfaz.
        ''' En realidad se usa el método Regex.Replace y si existe una coincidencia, entonces
        ''' Regex.Replace() devuelve una nueva cadena con la modificación, si la cadena es igual 
        ''' es decir no se hace ningún cambio, entonces no hay coincidencia.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub BuscarCoincidencias()

            ' An empty or blank replacement is refused here and in the validation, so a pattern
            ' cannot be replaced by nothing to remove text.
            If String.IsNullOrWhiteSpace(ValorEntradaPatronRegExCadenaBuscada) Then
                SetResultadoValidacion =
                      New ValidationResult(False,
                                           "PROBLEMA: El valor de la cadena REGEX [Buscar] no se ha pasado a la clase")
                Return
            End If

            If String.IsNullOrWhiteSpace(ValorEntradaPatronRegExReemplazarPor) Then
                SetResultadoValidacion =
                      New ValidationResult(False,
                                           "PROBLEMA: El valor de la cadena REGEX [Reemplazar Por] no se ha pasado a la clase")
                Return
            End If

            If ValorSalidaColeccionParaRenombrar Is Nothing Then
                ValorSalidaColeccionParaRenombrar =
                   ColeccionDirectoriosParaReemplazarNombreCO.CreateNew
            End If
            ValorSalidaColeccionParaRenombrar.Clear()


            '-----------------
            '- PROCESO:
            '- Voy a evaluar cada Directorio (nombre completo), con 
            '-   - El patron reGex de BUSCAR y 
            '-   - Si hay coincidencia creo/calculo el nombre de salida.
            '-   - Crear objeto (con nombre antiguo, nombre nuevo), añadirlo a la colección con los nombres nuevos.
            '-----------------

            Dim elemento As UnItemColeccionDirectorios

            For Each directorio As System.IO.DirectoryInfo In ValorEntradaColeccionDirectoriosOriginales

                ' This variant has no logging, progress or cancellation. It tests the pattern on
                ' the last folder name and then applies it to that segment only.
                If Regex.IsMatch(input:=directorio.Name,
                                    pattern:=ValorEntradaPatronRegExCadenaBuscada) Then
                    Dim divisionRuta As UtilDirectorios.ResultadoRutaSeparadaUltimaCarpetaStruct =
                        UtilDirectorios.RutaExtraerLaUltimaCarpeta(directorio.FullName)
                    Dim nombreNuevoDirectorio As String = UtilDirectorios.RutaCombine(divisionRuta.RutaAntesDeLaUltimaCarpeta,
                                                                 Regex.Replace(input:=divisionRuta.UltimaCarpeta,
                                                                 pattern:=ValorEntradaPatronRegExCadenaBuscada,
                                                                 replacement:=ValorEntradaPatronRegExReemplazarPor))

                    ' Unlike the task version, SemaforoPuedoCambiarElNombre is not set here.
                    elemento = New UnItemColeccionDirectorios(directorio, New System.IO.DirectoryInfo(nombreNuevoDirectorio))

                    ValorSalidaColeccionParaRenombrar.Add(elemento)
                End If
            Next

        End Sub


        ''' <returns>ValidationResult</returns>
        Friend Function Validate() As ValidationResult
            ' Stores the result in the base class as well as returning it, so ExecuteTrabajo can
            ' read the error text later.
            SetResultadoValidacion = FuncionValidadora()
            Return ResultadoValidacion
        End Function


        ''' <summary>
        ''' Función que se llama a sí mismo, para ver si el trabajo está preparado para ejecutarse
        ''' </summary>
        ''' <returns>ValidationResult</returns>
        Private Function FuncionValidadora() As ValidationResult

            ' Collects every failing rule so one message reports all of them at once.
            Dim listaErrores As New List(Of String)

            If ValorEntradaColeccionDirectoriosOriginales Is Nothing Then
                Const MENSAJE_ERROR As String =
                                           "Parámetro Colección Observable Directorios Del Directorio "
                listaErrores.Add(String.Format("{0} -- {1}",
                                  MENSAJE_ERROR,
                                 "ERROR - Regla de negocio, La colección No puede tener un valor [NULL]"))

            ElseIf ValorEntradaColeccionDirectoriosOriginales.Count = 0 Then
                Const MENSAJE_ERROR As String =
                                           "Parámetro Colección Observable Directorios Del Directorio "
                listaErrores.Add(String.Format("{0} -- {1}",
                                  MENSAJE_ERROR,
                                 "ERROR - Regla de negocio, La colección No puede estar vacía [Empty]"))

            End If

            If String.IsNullOrWhiteSpace(ValorEntradaPatronRegExCadenaBuscada) Then
                Const MENSAJE_ERROR As String =
                                          "Parámetro - Texto a [Buscar]"
                listaErrores.Add(String.Format("{0} -- {1}",
                                 MENSAJE_ERROR,
                                 "ERROR - Regla de negocio, El texto a [Buscar] No puede tener un valor [NULL]"))
            End If

            If String.IsNullOrWhiteSpace(ValorEntradaPatronRegExReemplazarPor) Then
                Const MENSAJE_ERROR As String = "Parámetro - Texto [Reemplazar Por]"
                listaErrores.Add(String.Format(
                                 "{0} -- {1}",
                                 MENSAJE_ERROR,
                                 "ERROR - Regla de negocio, El texto [Reemplazar Por] No puede tener un valor [NULL]"))
            End If

            '- no pueden ser iguales
            If String.Equals(ValorEntradaPatronRegExCadenaBuscada, ValorEntradaPatronRegExReemplazarPor, StringComparison.InvariantCultureIgnoreCase) Then
                ' Reached when both texts are equal ignoring case, so "foto" and "FOTO" are
                ' refused even though as patterns they behave differently.
                Const MENSAJE_ERROR As String = "Parámetros [Buscar], [Reemplazar Por]"
                listaErrores.Add(String.Format(
                                 "{0} -- {1}",
                                 MENSAJE_ERROR,
                                 "ERROR - Regla de negocio, El texto  [Buscar] y el texto [Reemplazar Por] tienen que ser DIFERENTES"))
            End If


            Dim resultadoValidacionRetorno As ValidationResult = ValidationResult.ValidResult
            Dim mensaje As String

            If listaErrores.Count > 0 Then

                Using sw As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)

                    sw.WriteLine("----")
                    sw.WriteLine("{0,-11} [{1}]", "Función", System.Reflection.MethodInfo.GetCurrentMethod.Name)

                    sw.WriteLine("PROBLEMAS DE VALIDACION ")
                    ' The count line is written only for two or more errors. A single error shows
                    ' just its own line.
                    If listaErrores.Count > 1 Then
                        sw.WriteLine("Encontrados  {0}", listaErrores.Count)
                    End If

                    For Each linea In listaErrores
                        sw.WriteLine(linea)
                    Next

                    sw.WriteLine("/Eof")
                    sw.Flush()
                    mensaje = sw.ToString()
                End Using

                resultadoValidacionRetorno = New ValidationResult(False, mensaje)
            End If

            Return resultadoValidacionRetorno

        End Function


#Region "Implementacion interface ICommand"

        Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged

        ''' <summary>
        ''' Variable de ámbito clase que almacena el resultado que tuvo la función CanExecute() cuando se llamó
        ''' </summary>
        ''' <remarks></remarks>
        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' Devuelve un valor que indica si se puede ejecutar el "comando", nuestro proceso.
        ''' :::: Si devuelve TRUE: Se activa el botón que tiene asignado este [Command]
        ''' :::: Si devuelve FALSE: Se desactiva el botón que tiene asignado este [Command]
        ''' Se llama muchas veces
        ''' </summary>
        ''' <returns>Boolean</returns>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute

            '- La función llamará a la Validación  ("93_BridgeValidateSegundoArgumento.png")
            '- Que en la clase usará la interfaz IDataErrorInfo ("93_IDataErrorInfo.png")

            '— Si devuelve TRUE:
            '-   Se activa el botón que tiene asignado este [Command]

            '— Si devuelve FALSE:
            '-   Se desactiva el botón que tiene asignado este [Command]
            '-----------
            '- La convención es:
            '- Para Habilitar el botón, Cumplir-> TODAS las condiciones
            '- Para Des-Habilitar el botón, Cumplir-> UNA, SOLO UNA, o se cumple-> NADA
            '-----------


            Validate()

            ' Validate must run first so ResultadoValidacion holds the current result before
            ' IsValid is read.
            Dim accionesCanExecuteResultado As Boolean = MyBase.IsValid


            'este patron lo recuerdo porque en WPF
            'Es la forma de elevar el evento
            If Not Equals(campoCanExecuteAnterior, accionesCanExecuteResultado) Then
                campoCanExecuteAnterior = accionesCanExecuteResultado
                RaiseEvent CanExecuteChanged(Me, New EventArgs)
            End If
            Return accionesCanExecuteResultado

        End Function

#End Region

        ''' <summary>
        ''' Creo una función que dispara la ejecución del Task
        ''' Una llamada que llama al Execute(objeto)
        ''' </summary>
        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
            ' On invalid input this logs the message, opens it in Notepad and then throws
            ' ArgumentException, so callers must be ready to catch it.
            If CanExecute() = False Then
                AuxDisparararErrorExecute()
                Return
            End If

            BuscarCoincidenciasTask()

        End Sub

        Private Sub AuxDisparararErrorExecute()
            ' Mensaje de error
            Dim mensaje As String = MyBase.ResultadoValidacion.ErrorContent.ToString

            Using log As Dll_Infraestructura2024.Util.Log.LogAplicacion2020 =
                New Dll_Infraestructura2024.Util.Log.LogAplicacion2020(System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
                log.WriteEntryError(mensaje)
            End Using

            Dll_Infraestructura2024.Util.Lanzar.WpfLanzarNotepad.MostarTextoToNotePad(mensaje)

            ' Thrown after the message is logged and shown, so the text reaches the user even if
            ' the caller swallows the exception.
            Throw New ArgumentException(mensaje)

        End Sub

#Region "IDisposable Support"

        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property
        Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes


        ''' <summary>
        ''' The collections are the caller's own objects, not copies, so Clear empties them for
        ''' whoever still holds them, including a view bound to the output. The flag is set only on
        ''' the True path.
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

            If Not campoDisposedValue Then
                If paramQuienMeLLama Then
                    campoDisposedValue = True

                    If ValorEntradaColeccionDirectoriosOriginales IsNot Nothing Then
                        ValorEntradaColeccionDirectoriosOriginales.Clear()
                        ValorEntradaColeccionDirectoriosOriginales = Nothing
                    End If

                    If ValorSalidaColeccionParaRenombrar IsNot Nothing Then
                        ValorSalidaColeccionParaRenombrar.Clear()
                        ValorSalidaColeccionParaRenombrar = Nothing
                    End If

                    ValorEntradaPatronRegExCadenaBuscada = Nothing  'añadida variable de cadena de "parámetro de entrada"
                    ValorEntradaPatronRegExReemplazarPor = Nothing

                End If
            End If
        End Sub


        Public Sub Dispose() Implements IDisposable.Dispose

            'No cambie este código. Coloque el código de limpieza en Dispose(paramQuienMeLLama As Boolean).
            Dispose(paramQuienMeLLama:=True)

            GC.SuppressFinalize(Me)
        End Sub


#End Region

        ''' <summary>
        ''' Async Sub means callers cannot await this method. ExecuteTrabajo returns at the first
        ''' Await, before the loop has finished. Callers learn the outcome only through TaskStatus,
        ''' IsBusy, ResultadoValidacion, Progress and ValorSalidaColeccionParaRenombrar.
        ''' </summary>
        Public Async Sub BuscarCoincidenciasTask()

            If campoEjecutandose Then
                Return
            End If

            ' Same checks as BuscarCoincidencias. These return with ResultadoValidacion set, but
            ' TaskStatus and IsBusy are left unchanged.
            If String.IsNullOrWhiteSpace(ValorEntradaPatronRegExCadenaBuscada) Then
                SetResultadoValidacion =
                      New ValidationResult(False,
                                           "PROBLEMA: El valor de la cadena REGEX [Buscar] no se ha pasado a la clase")
                Return
            End If

            If String.IsNullOrWhiteSpace(ValorEntradaPatronRegExReemplazarPor) Then
                SetResultadoValidacion =
                      New ValidationResult(False,
                                           "PROBLEMA: El valor de la cadena REGEX [Reemplazar Por] no se ha pasado a la clase")
                Return
            End If


            ' CanExecute runs Validate: collection not Nothing and not empty, both texts not
            ' blank, and the texts different ignoring case. A failure is reported as Faulted with
            ' no log file created.
            If CanExecute() = False Then
                TaskStatus = Threading.Tasks.TaskStatus.Faulted
                IsBusy = False
                Return
            End If
            campoEjecutandose = True


            'CONFIGURAR LA RUTA Y NOMBRE del fichero LOG (para escibir el log)
            '===========================
            '#       [directorioDeTrabajo] + [nombreLog]

            Dim directorioDeTrabajo As String =
                    ValorEntradaColeccionDirectoriosOriginales(0).FullName
            ' The file name is appended directly, so the folder path needs a trailing separator
            ' first. C:\Fotos\A becomes C:\Fotos\A\InformeProceso_BuscarCoincidenciasTask.JmsLog.
            directorioDeTrabajo = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(directorioDeTrabajo)
            Const nombreModuloLog As String = "InformeProceso_BuscarCoincidenciasTask"
            Const extensionFicheroParaLog As String = "JmsLog"
            '=ruta+archivo

            Dim nombreFicheroLog As New System.IO.FileInfo(
                        String.Format("{0}{1}.{2}",
                                        directorioDeTrabajo,
                                        nombreModuloLog,
                                        extensionFicheroParaLog))

            ' When False, a null log is used, so every WriteEntry below can stay unconditional. A
            ' child task can then run without writing to the parent's log.
            If SeEscribeElLog Then
                'ESCRIBIR EL LOG
                Log = New Dll_Infraestructura2024.Util.Log.LogSencillo2020(nombreFicheroLog)
            Else
                'esta NO ESCRIBE el LOG el sistema vale igualmente
                Log = New Dll_Infraestructura2024.Util.Log.LogSencillo2020Null
            End If

            Log.WriteEntry("--------")
            Log.WriteEntry("Proceso [BuscarCoincidenciasTask]")
            Log.WriteEntry("--------")
            Log.WriteEntry("Este proceso se encarga de buscar las coincidencias de Directorios")
            Log.WriteEntry("Recibe la colección con los Directorios leídos del directorio")
            Log.WriteEntry("Busca en la lista de Directorios leídos del directorio")
            Log.WriteEntry("Mediante REGEX (Expresiones regulares), y selecciona ")
            Log.WriteEntry("  los Directorios de entrada (los que coinciden con el patron de búsqueda) ")
            Log.WriteEntry("También usando RegEx cambia el nombre del DIchero creándose el nombre nuevo")
            Log.WriteEntry("Pero no los reemplaza, solo los carga la colección (el nombre viejo y el nombre nuevo) ")
            Log.WriteEntry("Por cada DIchero seleccionado crea un objeto [UnItemColeccionDirectorios]")
            Log.WriteEntry("  con el nombre viejo y el nombre nuevo")
            Log.WriteEntry("Carga los [item] en la colección [ColeccionDirectoriosParaReemplazarNombreCO]")
            Log.WriteEntry("--------")
            Log.WriteEntry("Se van a tratar ...... [{0}] Directorios", ValorEntradaColeccionDirectoriosOriginales.Count)
            Log.WriteEntry("Texto [Buscar] ....... [{0}]", ValorEntradaPatronRegExCadenaBuscada)
            Log.WriteEntry("Texto [Reemplazar por] [{0}]", ValorEntradaPatronRegExReemplazarPor)
            Log.WriteEntry("--------")


            '- Control del progreso que se publicará "externamente":
            '-   - Contador para ver la consistencia de los datos
            '-     De cuantos IDirectorioInfo se van trataron,
            '-     Cuantos han quedado aceptado (se añaden a la colección - ColeccionDirectoriosParaReemplazarNombreCO, 
            '-     Cuantos han sido rechazados (no se añaden a la colección - ColeccionDirectoriosParaReemplazarNombreCO,
            Dim DiccionarioContadorInterno As DiccionarioContadores = DiccionarioContadores.CreateNew

            ' cambio de estado del proceso: "arranque"
            TaskStatus = TaskStatus.Created
            ' Created and then Running are set back to back. Created is only visible in the log.
            IsBusy = True

            Log.WriteEntry($"TaskStatus..: [{TaskStatus.ToString}] ")


            Try
                ' cambio de estado del proceso: "Ejecutándose un Hilo"
                TaskStatus = TaskStatus.Running
                IsBusy = True

                Log.WriteEntry($"TaskStatus..: [{TaskStatus.ToString}] ")
                Log.WriteEntry("Inicio del proceso Carga directorio")
                Log.WriteEntry("----")

                Dim InicioMensajeTaskStatus As String =
                    Dll_Infraestructura2024.Util.Interfaces.ImplementacionValidationResult.ComponerMensajeParaErrorContent(True,
                                "Ejecutándose un Hilo",
                                Nothing,
                                Nothing, "La descripción de lo que está pasando")


                '- Valor para hacer reset del procentaje del trabajo realizado
                'Para rapasar el valor del progreso del trabajo realizado, (al enviar el evento) 
                'cuando llamo a la función "ReportarValores()"
                campoPorcentajeTareaRealizada = 0
                ' The 100% value is the number of input folders. ValorParcial goes up once per
                ' folder whether or not it matched, so with 40 folders the 10th folder reports
                ' 10/40. After a cancellation it stays below the total.
                campoPorcentajeValor100x100Trabajo = ValorEntradaColeccionDirectoriosOriginales.Count

                ' Reports 0 before the loop so a bar left over from an earlier run is reset.
                If Progress IsNot Nothing Then
                    ProcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                    ProcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                    ProcentajeEvent.Identificador = String.Empty
                    Progress.Report(ProcentajeEvent)
                End If

                ' The output is reused and cleared so a second run does not append to the results
                ' of the first.
                If ValorSalidaColeccionParaRenombrar Is Nothing Then
                    ValorSalidaColeccionParaRenombrar =
                       ColeccionDirectoriosParaReemplazarNombreCO.CreateNew
                End If
                ValorSalidaColeccionParaRenombrar.Clear()


                '-----------------
                '- PROCESO:
                '- Voy a evaluar cada Directorio (nombre completo), con 
                '-   - El patron reGex de BUSCAR y 
                '-   - Si hay coincidencia creo/calculo el nombre de salida.
                '-   - Crear objeto (con nombre antiguo, nombre nuevo), añadirlo a la colección con los nombres nuevos.
                '-----------------

                Dim elemento As UnItemColeccionDirectorios
                Dim mensajeEscribirEnLog As String

                For Each directorio As System.IO.DirectoryInfo In ValorEntradaColeccionDirectoriosOriginales

                    ' The folder is counted before the cancellation check. If the run is cancelled
                    ' at the 5th folder, the report shows 5 tratados but only 4 split between
                    ' aceptados and rechazados. Otherwise tratados = aceptados + rechazados.
                    DiccionarioContadorInterno.SumarUnoTotalTratados()


                    ' Nothing here is the default token, which can never be cancelled, so the
                    ' check is only made for a real token.
                    If Not TokenCancelacion = Nothing Then
                        'en el Procesado, si existe el token entonces 
                        'compruebo a ver si se ha cancelado
                        If TokenCancelacion.IsCancellationRequested Then
                            ' https://learn.microsoft.com/es-es/dotnet/api/system.threading.cancellationtoken.throwifcancellationrequested
                            ' Note: You can also use ThrowIfCancellationRequested method here instead  
                            ' of manually throwing the exception if IsCancellationRequested returns true.
                            TaskStatus = TaskStatus.Canceled
                            IsBusy = False
                            SetResultadoValidacion =
                                  New ValidationResult(False,
                                                       "Tarea cancelada por el usuario")
                            ' Return inside the Try still runs Finally, so the log gets the
                            ' counters and is closed. The output collection keeps only the folders
                            ' handled before the cancellation.
                            Return
                        End If
                    End If

                    ' evaluo si el directorio cumple la condición
                    Dim divisionRutaSeparadoUltimaCarpetaStruct As UtilDirectorios.ResultadoRutaSeparadaUltimaCarpetaStruct

                    divisionRutaSeparadoUltimaCarpetaStruct = UtilDirectorios.RutaExtraerLaUltimaCarpeta(directorio.FullName)
                    ' This run matches only the last folder name (directorio.Name).
                    ' BuscarCoincidencias does the same.
                    If Regex.IsMatch(
                                     input:=directorio.Name,
                                     pattern:=ValorEntradaPatronRegExCadenaBuscada) Then

                        DiccionarioContadorInterno.SumarUnoTotalAceptados()
                        mensajeEscribirEnLog = String.Format("Es valido [True] -->-- [{0}]",
                                                                directorio.FullName)
                        Log.WriteEntryWarning(mensajeEscribirEnLog)

                        ' creo un objeto de la clase UnItemColeccionDirectorios                   
                        Dim nombreNuevoDirectorio As String = Await System.Threading.Tasks.Task.Run(Function()
                                                                                                        Return Regex.Replace(
                                                                                                                input:=divisionRutaSeparadoUltimaCarpetaStruct.UltimaCarpeta,
                                                                                                                pattern:=ValorEntradaPatronRegExCadenaBuscada,
                                                                                                                replacement:=ValorEntradaPatronRegExReemplazarPor)
                                                                                                    End Function)

                        ' The new name is the parent path plus the replaced last folder, so only
                        ' the final segment can change. Example: C:\Fotos\IMG_2020 with Buscar
                        ' "IMG_" and Reemplazar "Foto_" gives C:\Fotos\Foto_2020. Replace changes
                        ' every match in the name, not just the first.
                        nombreNuevoDirectorio = UtilDirectorios.RutaCombine(divisionRutaSeparadoUltimaCarpetaStruct.RutaAntesDeLaUltimaCarpeta, nombreNuevoDirectorio)
                        elemento = New UnItemColeccionDirectorios(directorio,
                                                                  New System.IO.DirectoryInfo(nombreNuevoDirectorio)
                                                                  ) With {
                                                                    .SemaforoPuedoCambiarElNombre = True
                                                                  }
                        'Agrego ese objeto a mi colección de objetos de <<UnItemColeccionDirectorios>>
                        ValorSalidaColeccionParaRenombrar.Add(elemento)

                    Else

                        ' Si el Directorio no cumple la condición lo "salto"
                        ' - No hago ninguna acción, escribo un LOG para saber que aqui NO ha habido nada
                        DiccionarioContadorInterno.SumarUnoTotalRechazados()
                        mensajeEscribirEnLog = String.Format("Es valido [False ] -->-- [{0}]",
                                                                directorio.FullName)
                        Log.WriteEntry(mensajeEscribirEnLog)

                    End If

                    campoPorcentajeTareaRealizada += 1
                    If Progress IsNot Nothing Then
                        ProcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                        ProcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                        ProcentajeEvent.Identificador = String.Empty
                        Progress.Report(ProcentajeEvent)
                    End If

                Next directorio

                ' cambio de estado del proceso: "MayBeCompleted"
                TaskStatus = TaskStatus.RanToCompletion
                IsBusy = False

                Log.WriteEntry($"TaskStatus..: [{TaskStatus.ToString}] ")

                Log.WriteEntry("/Eof - proceso")

            Catch ex As Exception
                ' Errors inside the loop do not propagate out of the Async Sub. They are only
                ' stored as Faulted plus the message in ResultadoValidacion.
                TaskStatus = TaskStatus.Faulted
                IsBusy = False
                SetResultadoValidacion =
                      New ValidationResult(False,
                                           ex.Message)
            Finally

                '- Si llega este final, haya ido bien o haya ido mal, 
                '- el proceso ya ha terminado, 
                '- Por eso reseteo el semáforo que dice que se está  "¡ejecutando!"
                '- Tengo que resetear la variable de estado "ocupado"
                IsBusy = False

                campoEjecutandose = False
                ' Runs on success, cancellation and error alike, so the counter report is the last
                ' entry of every log.
                Log.WriteEntry(DiccionarioContadorInterno.ToInforme)
                Log.Close()
                ' The counters are disposed here and must not be used after this point.
                DiccionarioContadorInterno.Dispose()
            End Try

        End Sub


    End Class

End Namespace
