' Checks a collection of directory rename entries for name collisions by handing it to
' ColeccionObsevableDirectoriosParaCambioDeNombreValidationRule, and stores the outcome as the
' task's validation result. ExecuteTrabajo first calls CanExecute, which requires a non-null,
' non-empty collection. If that fails, it stores an error result, logs it, shows it in Notepad and
' throws. Otherwise BusquedaDeColisionesDeNombres opens a log, moves TaskStatus through Created
' and Running to RanToCompletion or Faulted, reports progress, and in Finally closes the log and
' stores the result. The collection comes from Create, the constructor or the property, and
' Dispose clears it.
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports H_FotosComprobarEstandarNombres2024.FotosClass
Imports H_FotosComprobarEstandarNombres2024.FotosClass.FicherosExtensiones
Imports H_DirectoriosRulesRenameRegEx.LayerAccesoDatos
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.Tags
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Libreria_2024.Usual.DiccionariosExtensiones
Imports Dll_Infraestructura2024.Util.Numeros
Imports Dll_Infraestructura2024.Util.Directorios
Imports Dll_Infraestructura2024.Util.Lanzar
Imports System.ComponentModel


Public Class BuscarColisionesDeNombresDirectoriosGalvarelTask
    Inherits Dll_Infraestructura2024.Util.Task.VariablesTaskBase
    Implements Dll_Infraestructura2024.Util.Interfaces.ICommandSencilla
    Implements IDisposable


    Public Property ValorEntradaColeccionParaRenombrar As ColeccionDirectoriosParaReemplazarNombreCO

    Const ESCRIBO_EL_INFORME_LOG As Boolean = True
    Dim Log As ILogSencillo2020

    Public Property SeEscribeElLog As Boolean = True

    ''' <summary>
    ''' Leaves the collection unset, so CanExecute stays False until the property is assigned.
    ''' </summary>
    Protected Sub New()
        ValorEntradaColeccionParaRenombrar = Nothing
    End Sub

    Public Shared Function CreateNew() As BuscarColisionesDeNombresDirectoriosGalvarelTask
        Return New BuscarColisionesDeNombresDirectoriosGalvarelTask

    End Function

    ''' <summary>
    ''' Unlike the public constructor, this factory does no null check; a null collection is caught
    ''' later by CanExecute.
    ''' </summary>
    Public Shared Function Create(paramValorEntradaColeccionParaRenombrar As ColeccionDirectoriosParaReemplazarNombreCO) As BuscarColisionesDeNombresDirectoriosGalvarelTask
        Dim ColeccionTMP As BuscarColisionesDeNombresDirectoriosGalvarelTask = New BuscarColisionesDeNombresDirectoriosGalvarelTask
        ColeccionTMP.ValorEntradaColeccionParaRenombrar = paramValorEntradaColeccionParaRenombrar

        Return ColeccionTMP


    End Function

    Sub New(paramValorEntradaColeccionParaRenombrar As ColeccionDirectoriosParaReemplazarNombreCO)

        Me.New()
        If paramValorEntradaColeccionParaRenombrar Is Nothing Then
            ArgumentNullException.ThrowIfNull(NameOf(paramValorEntradaColeccionParaRenombrar))
        End If

        ValorEntradaColeccionParaRenombrar = paramValorEntradaColeccionParaRenombrar

    End Sub

    ''' <summary>
    ''' Compruebo que no haya colisiones entre los nombres de los directorios
    ''' </summary>
    Public Sub BusquedaDeColisionesDeNombres()


        ' Called directly, this exits before any log exists and without setting a validation
        ' result; only ExecuteTrabajo stores an error message for this case.
        If CanExecute() = False Then
            TaskStatus = Tasks.TaskStatus.Faulted
            IsBusy = False

            Return
        End If

        '---INICIO Crear el log
        Dim DirBaseLogs As String = ValorEntradaColeccionParaRenombrar(0).DirectorioViejoDI.FullName
        ' The trailing separator puts the log inside the first item's old directory. For example,
        ' "C:\Fotos\A" gives
        ' "C:\Fotos\A\InformeProceso_BuscarColisionesDeNombresDirectoriosGalvarelTask.LandavelLog".
        DirBaseLogs = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(DirBaseLogs)

        Const TextoDeLog = "InformeProceso_{0}"
        Const ExtensionDeLog = "LandavelLog"


        ' DeclaringType.Name resolves to this class's name, so the log file is named after the
        ' task and not after the method.
        Dim NombreCompletoLog As String =
       String.Format(TextoDeLog, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)

        Dim NombreLog As FileInfo = New FileInfo(String.Format("{0}{1}.{2}", DirBaseLogs, NombreCompletoLog, ExtensionDeLog))

        ' The null log takes the same calls as the real one, so the rest of the method writes and
        ' closes the log without checking SeEscribeElLog.
        If SeEscribeElLog Then
            Log = New LogSencillo2020(NombreLog)
        Else
            Log = New LogSencillo2020Null()
        End If

        '---FIN construirlo

        Log.WriteEntry("----")
        Log.WriteEntry("Inicio del proceso  Comprobar los choques de nombres ")
        Log.WriteEntry(" Reglas de validación")
        Log.WriteEntry(" A) Control de existencia de valores en la colección para cambios de nombre")

        Log.WriteEntry(" B) Hacer la validación interna de cada item")
        Log.WriteEntry(" C) Comprobar nombres [Originales] no hay nombres repetidos")

        Log.WriteEntry(" D) Comprobar que en los [Nombres Generados] no hay nombres repetidos")

        Log.WriteEntry(" E) los viejos y los nuevos diferentes todos")

        Log.WriteEntry(" F) Los nuevos no deben existir en el disco")
        Log.WriteEntry("----")


        'Este contador lo voy a usar para contabilizar cuantos ficheros cambio de formato o valido
        Dim ContadorGlobal As DiccionarioContadores = DiccionarioContadores.CreateNew

        ' This placeholder is stored as the result only if neither Validate nor the Catch block
        ' replaces it.
        Dim ValidacionGlobal = New ValidationResult(False, "Tarea no iniciada")

        Me.TaskStatus = Tasks.TaskStatus.Created
        Me.IsBusy = True
        Log.WriteEntry(String.Format("TaskStatus..: [{0}] ", TaskStatus.ToString))

        Try
            '---Le comunico que ha empezado a trabajar
            Me.TaskStatus = Tasks.TaskStatus.Running
            Me.IsBusy = True
            Log.WriteEntry(String.Format("TaskStatus..: [{0}] ", TaskStatus.ToString))

            '---Inicio del proceso

            Log.WriteEntry("Inicio del proceso Comprobacion de colisiones de nombres ")

            Log.WriteEntry("----")


            '--Envio el valor cero como que estoy trabajando
            campoPorcentajeTareaRealizada = 0
            ' The 100% mark is the number of entries. For example, 5 entries give a report of 0 of
            ' 5 now and 5 of 5 once validation ends.
            campoPorcentajeValor100x100Trabajo = ValorEntradaColeccionParaRenombrar.Count

            If (Progress IsNot Nothing) Then

                ProcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                ProcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                ProcentajeEvent.Identificador = String.Empty

                Me.Progress.Report(ProcentajeEvent)
            End If

            Using validacion = ColeccionObsevableDirectoriosParaCambioDeNombreValidationRule.CreateNew

                '---Hago la configuración del add-in
                validacion.Progress = Me.Progress
                ' The rule receives this task's progress sink and cancellation token, so it can
                ' report and stop on its own while validating.
                validacion.TokenCancelacion = Me.TokenCancelacion

                ' All collision rules A to F listed in the log are checked inside this single
                ' Validate call. Its result becomes the task result in Finally.
                ValidacionGlobal = validacion.Validate(ValorEntradaColeccionParaRenombrar, Globalization.CultureInfo.CurrentCulture)


                ' The error content is written as a warning whether validation passed or failed,
                ' so the log always shows the rule's message.
                Dim BufferError As String = ValidacionGlobal.ErrorContent.ToString
                'Escribo la información = Interesa ver que es lo que voy a hacer
                Log.WriteEntryWarning(BufferError)

                If (Progress IsNot Nothing) Then

                    ProcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                    ProcentajeEvent.ValorParcial = campoPorcentajeValor100x100Trabajo
                    ProcentajeEvent.Identificador = String.Empty

                    Me.Progress.Report(ProcentajeEvent)
                End If

            End Using

            '--Realizada la tarea

            Me.TaskStatus = Tasks.TaskStatus.RanToCompletion
            Me.IsBusy = False
            Log.WriteEntry(String.Format("TaskStatus..: [{0}] ", TaskStatus.ToString))

            ' Returning inside Try still runs Finally, which closes the log and stores the result.
            Return

        Catch ex As Exception


            Me.TaskStatus = Tasks.TaskStatus.Faulted
            Me.IsBusy = False
            ' Kept in ValidacionGlobal, which Finally stores as the result.
            ValidacionGlobal = New ValidationResult(False, ex.Message)

        Finally



            '---Trabajo realizado
            Log.WriteEntry("/Eof - proceso")
            Me.IsBusy = False

            ' The counter report is written before the log is closed, and the counter is disposed
            ' straight after.
            Log.WriteEntry(ContadorGlobal.ToInforme)

            '-Cierro el log
            Log.Close()
            ContadorGlobal.Dispose()


            ' This runs on success and on failure, so the caller always sees either the rule's
            ' result or the exception message.
            SetResultadoValidacion = ValidacionGlobal


        End Try


    End Sub

    Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged
    ''' <summary>
    ''' Starts at True, so the first call on a null or empty collection counts as a change and
    ''' raises CanExecuteChanged.
    ''' </summary>
    Dim campoCanExecuteAnterior As Boolean = True


    ''' <summary>
    ''' Indica si se puede o no ejecutar el comando
    ''' </summary>
    ''' <returns></returns>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
        Dim CanExecuteTopTmp As Boolean = True


        If (ValorEntradaColeccionParaRenombrar Is Nothing) Then
            CanExecuteTopTmp = False
        ElseIf ValorEntradaColeccionParaRenombrar.Count = 0 Then
            CanExecuteTopTmp = False
        End If

        ' The event fires only on a transition. For example, an empty collection gives True to
        ' False and raises it once; a second call on the same empty collection raises nothing.
        If Object.Equals(campoCanExecuteAnterior, CanExecuteTopTmp) = False Then
            ' canExecute ha cambiado dispara el evento
            campoCanExecuteAnterior = CanExecuteTopTmp
            RaiseEvent CanExecuteChanged(Me, New EventArgs)
        End If
        Return CanExecuteTopTmp
    End Function

    ''' <summary>
    ''' Ejecuta el trabajo
    ''' </summary>
    Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo

        If CanExecute() = False Then
            ' The message is stored first because AuxDisparararErrorExecute reads its text back
            ' from ResultadoValidacion.
            SetResultadoValidacion = New Controls.ValidationResult(False, "la coleccion tiene un error, o es NULL, o esta vacia (Empty)")

            AuxDisparararErrorExecute()
            Return
        End If

        BusquedaDeColisionesDeNombres()

    End Sub

    ''' <summary>
    ''' Writes the error to an application log named after the module, opens it in Notepad, and then
    ''' throws, so ExecuteTrabajo never returns normally on invalid input.
    ''' </summary>
    Private Sub AuxDisparararErrorExecute()
        Dim CadenaError As String

        CadenaError = ResultadoValidacion.ErrorContent.ToString
        Using LogTemporalLocal As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)


            LogTemporalLocal.WriteEntryError(CadenaError)
        End Using

        WpfLanzarNotepad.MostarTextoToNotePad(CadenaError)

        'Lanzo una excepcion
        Throw New ArgumentException(CadenaError)

    End Sub

#Region "IDisposable Support"
    Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get

    End Property

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' A second call returns at once. A call with False does nothing and leaves the flag unset.
        If campoDisposedValue Then Return
        If Not paramQuienMeLLama Then Return


        ' The flag is set before cleanup, so IsDisposed is already True while the collection is
        ' cleared and the base is disposed.
        campoDisposedValue = True


        'Método de liberación
        If (Me.ValorEntradaColeccionParaRenombrar IsNot Nothing) Then
            ' Clear runs on the stored collection object before this task drops its reference to
            ' it.
            Me.ValorEntradaColeccionParaRenombrar.Clear()
            Me.ValorEntradaColeccionParaRenombrar = Nothing
        End If

        MyBase.Dispose()

    End Sub


    ' Visual Basic agrega este código para implementar correctamente el patrón descartable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. coloque el código de limpieza en el Dispose(paramQuienMeLLama As Boolean).
        Dispose(True)
        ' Suppresses finalization because Dispose(True) has already done all the cleanup.
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
