' Wraps a file search over a directory as a simple command: callers give a start directory and a
' recursion flag, call ExecuteTrabajo, then read the files that were found. ExecuteTrabajo first
' calls CanExecute, which validates the directory and stores the result in the base class. Only a
' valid object reaches EjecutarTareaBusquedaFicheros. That method hands the options, progress
' reporter and cancellation token to a BuscarFicherosGalvarelTask, calls its ExecuteTrabajo, and
' copies its files into this object's observable collection. It then replaces the stored
' validation result with a success or error report, while IsBusy and TaskStatus in the base class
' follow each run.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows.Controls

Imports Dll_Infraestructura2024.Util
Imports Dll_Infraestructura2024.Util.Lanzar
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Task
Imports Dll_Infraestructura2024.Util.Numeros

Imports Wpf_Dll_Libreria_2024.Util.Ficheros.Busquedas

''' <summary>
''' Uso de GALVAREL y validatable
''' </summary>
Public Class LecturaRecursivaFicherosTaskGALVAREL
    Inherits VariablesTaskBase
    Implements ICommandSencilla, IDisposable

#Region "Constructores"
    ''' <summary>
    ''' Sets every default that the public constructors rely on, since both chain here before
    ''' overriding anything: no directory, recursive search on, an empty result collection, no
    ''' progress reporter, a default token that cannot be cancelled, and the status
    ''' WaitingForActivation.
    ''' </summary>
    Protected Sub New()
        MyBase.New
        'Defino los valores por defecto
        Me.DirectorioInicialDeBusquedaDI = Nothing
        Me.PermitirBusquedasRecursivasEnSubdirectorios = True 'Por defecto busca recursivamente
        Me.campoObservableCollectionFicherosEncontradosFI = New ObservableCollection(Of System.IO.FileInfo)

        'Control del Task
        MyBase.Progress = Nothing
        MyBase.TokenCancelacion = New CancellationToken
        MyBase.IsBusy = False
        MyBase.TaskStatus = System.Threading.Tasks.TaskStatus.WaitingForActivation

        'Defino los valores de porcentajes por defecto
        MyBase.campoPorcentajeValor100x100Trabajo = 100
        MyBase.campoPorcentajeTareaRealizada = 0
        MyBase.campoPorcentajeTextoInformacion = String.Empty
        ' Builds the initial progress event from the values just set, so it starts at 0 of 100
        ' with empty text.
        MyBase.ProcentajeEvent = New PorcentajeRealizadoEventArgs(MyBase.campoPorcentajeTareaRealizada, MyBase.campoPorcentajeValor100x100Trabajo, MyBase.campoPorcentajeTextoInformacion)
    End Sub

    ''' <summary>
    ''' Returns an object that has no directory, so Validate fails until
    ''' DirectorioInicialDeBusquedaDI is set.
    ''' </summary>
    Public Shared Function CreateNew() As LecturaRecursivaFicherosTaskGALVAREL
        Return New LecturaRecursivaFicherosTaskGALVAREL
    End Function
    Public Shared Function Create(paramDirectorioInicialDeBusquedaDI As System.IO.DirectoryInfo, paramPermitirBusquedasRecursivasEnSubdirectorios As Boolean) As LecturaRecursivaFicherosTaskGALVAREL
        Return New LecturaRecursivaFicherosTaskGALVAREL With {
            .DirectorioInicialDeBusquedaDI = paramDirectorioInicialDeBusquedaDI,
            .PermitirBusquedasRecursivasEnSubdirectorios = paramPermitirBusquedasRecursivasEnSubdirectorios
            }
    End Function

    ''' <summary>
    ''' Sin barra de progreso, y sin cancelación
    ''' </summary>
    Public Sub New(paramDirectorioInicialDeBusquedaDI As System.IO.DirectoryInfo,
                   paramPermitirBusquedasRecursivasEnSubdirectorios As Boolean)
        ' Nothing for the CancellationToken structure gives its default value, which can never be
        ' cancelled.
        Me.New(paramDirectorioInicialDeBusquedaDI, paramPermitirBusquedasRecursivasEnSubdirectorios, Nothing, Nothing)

    End Sub

    Public Sub New(paramDirectorioInicialDeBusquedaDI As System.IO.DirectoryInfo,
                   paramPermitirBusquedasRecursivasEnSubdirectorios As Boolean,
                   paramProgress As IProgress(Of PorcentajeRealizadoEventArgs),
                   paramTokenCancelacion As CancellationToken)

        ' Runs the parameterless constructor first, so the defaults exist before the given values
        ' replace them.
        Me.New
        Me.DirectorioInicialDeBusquedaDI = paramDirectorioInicialDeBusquedaDI
        Me.PermitirBusquedasRecursivasEnSubdirectorios = paramPermitirBusquedasRecursivasEnSubdirectorios
        'Control del Task
        MyBase.Progress = paramProgress
        MyBase.TokenCancelacion = paramTokenCancelacion

    End Sub

#End Region

    Public Property DirectorioInicialDeBusquedaDI As System.IO.DirectoryInfo
    Public Property PermitirBusquedasRecursivasEnSubdirectorios As Boolean
    ''' <summary>
    ''' Protected so derived classes can fill it. Each run clears it and refills it; it is not
    ''' replaced while the object is in use.
    ''' </summary>
    Protected campoObservableCollectionFicherosEncontradosFI As ObservableCollection(Of System.IO.FileInfo)

    ''' <summary>
    ''' Returns the live collection and not a copy, so a bound view sees Clear and Add as they
    ''' happen during a run.
    ''' </summary>
    Public ReadOnly Property ColeccionFicherosObservableFI As ObservableCollection(Of System.IO.FileInfo)
        Get
            Return campoObservableCollectionFicherosEncontradosFI
        End Get
    End Property

    ''' <summary>
    ''' Devuelve una Lista Normal con las Ficheros Encontrados
    ''' Hay que tener en cuenta que el proceso de creación de la lista puede ser costoso
    ''' </summary>
    Public ReadOnly Property ListaFicherosOfFileInfo As List(Of System.IO.FileInfo)
        Get
            Dim laListaFicheros As List(Of System.IO.FileInfo)
            laListaFicheros = New List(Of System.IO.FileInfo)
            ' Copies the references one by one, so the list keeps the current files even if a
            ' later run clears the observable collection.
            For Each elemento As System.IO.FileInfo In campoObservableCollectionFicherosEncontradosFI
                laListaFicheros.Add(elemento)
            Next

            Return laListaFicheros
        End Get
    End Property

#Region "Acciones que se van a realizar "
    ''' <summary>
    ''' Reached only through ExecuteTrabajo after CanExecute has passed. That guarantees a directory
    ''' that is not Nothing and exists when the run starts, which the FullName reads below depend
    ''' on.
    ''' </summary>
    Private Sub EjecutarTareaBusquedaFicheros()

        MyBase.IsBusy = True
        MyBase.TaskStatus = System.Threading.Tasks.TaskStatus.Running

        Try
            ' Results must be copied inside this Using block, because the searcher is disposed
            ' when the block ends.
            Using objBuscaFiles As New BuscarFicherosGalvarelTask(OpcionesDeBusquedaVO.CreateNew, Me.DirectorioInicialDeBusquedaDI)

                objBuscaFiles.OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios = Me.PermitirBusquedasRecursivasEnSubdirectorios

                'BEGIN: copio los valores para controlar el progress y el token
                objBuscaFiles.Progress = MyBase.Progress
                ' Passing on the same reporter and token lets the caller's progress handler and
                ' cancellation act on the inner search.
                objBuscaFiles.TokenCancelacion = MyBase.TokenCancelacion
                'END: copio los valores para controlar el progress y el token

                objBuscaFiles.ExecuteTrabajo()

                If Me.campoObservableCollectionFicherosEncontradosFI Is Nothing Then
                    Me.campoObservableCollectionFicherosEncontradosFI = New ObservableCollection(Of System.IO.FileInfo)
                End If
                ' Clears the collection instead of creating a new one, so bindings to
                ' ColeccionFicherosObservableFI stay attached across repeated runs.
                Me.campoObservableCollectionFicherosEncontradosFI.Clear()

                For Each laSubCarpeta As System.IO.FileInfo In objBuscaFiles.ColeccionFicherosObservableFI
                    Me.campoObservableCollectionFicherosEncontradosFI.Add(laSubCarpeta)
                Next

                Dim msgTodoCorrecto As String
                Using sr As New System.IO.StringWriter
                    sr.WriteLine()
                    sr.WriteLine("Clase [{0}] ", "Lectura Recursiva Ficheros Task GALVAREL")

                    sr.WriteLine("Todo correcto")
                    sr.WriteLine("*Valor [Permitir Búsquedas Recursivas En Subdirectorios] [{0}]", Me.PermitirBusquedasRecursivasEnSubdirectorios)
                    sr.WriteLine("*Valor del directorio inicial: [{0}]", Me.DirectorioInicialDeBusquedaDI.FullName)
                    ' The directory count comes from the inner searcher's own directory search,
                    ' not from this class.
                    sr.WriteLine("*Encontrados [{0}] Directorios", objBuscaFiles.ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count)
                    sr.WriteLine("*Encontrados [{0}] Ficheros", objBuscaFiles.ColeccionFicherosObservableFI.Count)

                    sr.Flush()
                    msgTodoCorrecto = sr.ToString
                End Using

                MyBase.IsBusy = False
                MyBase.TaskStatus = System.Threading.Tasks.TaskStatus.RanToCompletion
                ' Overwrites the result stored by Validate, so after a run ResultadoValidacion
                ' holds the run report, not the validation text.
                MyBase.SetResultadoValidacion = New ValidationResult(True, msgTodoCorrecto)
            End Using

        Catch ex As Exception
            MyBase.IsBusy = False
            MyBase.TaskStatus = System.Threading.Tasks.TaskStatus.Faulted

            Dim msgError As String
            Using sr As New System.IO.StringWriter
                sr.WriteLine()
                sr.WriteLine("Clase [{0}] ", "Lectura Recursiva Ficheros Task GALVAREL")
                sr.WriteLine("Ha ocurrido un ERROR [{0}]", ex.GetType)
                sr.WriteLine("Mensaje [{0}]", ex.Message)
                sr.WriteLine("*Valor [Permitir Búsquedas Recursivas En Subdirectorios] [{0}]", Me.PermitirBusquedasRecursivasEnSubdirectorios)
                sr.WriteLine("*Valor del directorio inicial: [{0}]", Me.DirectorioInicialDeBusquedaDI.FullName)
                sr.Flush()
                msgError = sr.ToString
            End Using

            MyBase.SetResultadoValidacion = New ValidationResult(False, msgError)

        End Try

    End Sub
#End Region

#Region "Validación"
    ''' <summary>
    ''' Stores the result in the base class before returning it. CanExecute and
    ''' AuxDisparararErrorExecute read it from there.
    ''' </summary>
    Public Function Validate() As ValidationResult
        MyBase.SetResultadoValidacion = AuxFuncionValidadora()
        Return MyBase.ResultadoValidacion
    End Function

    ''' <summary>
    ''' Checks three cases in order: the directory is Nothing, the directory does not exist on disk,
    ''' or it is valid. The recursion flag is reported but never makes the result invalid.
    ''' </summary>
    Private Function AuxFuncionValidadora() As ValidationResult
        Dim logicaOK As Boolean = True
        Dim resultadoValidacion As ValidationResult = ValidationResult.ValidResult
        Dim msg As String

        Using sw As New System.IO.StringWriter
            sw.WriteLine("Clase [{0}] ", "Lectura Recursiva Ficheros Task GALVAREL")
            sw.WriteLine("Esta clase lee los ficheros de un directorio, y devuelve una lista (Observable) con los ficheros")
            sw.WriteLine("Recibe  como parámetros [un directorio], que se va a explorar")
            sw.WriteLine("y un valor Boolean que indica si la [búsqueda es recursiva] no")

            If Me.DirectorioInicialDeBusquedaDI Is Nothing Then
                sw.WriteLine("Ha ocurrido un error")
                sw.WriteLine("*Valor [Permitir Búsquedas Recursivas En Subdirectorios] [{0}]", Me.PermitirBusquedasRecursivasEnSubdirectorios)
                sw.WriteLine("*Valor del directorio: [El directorio tiene un valor NULL (no esta declarado)]")
                logicaOK = False
            ElseIf Me.DirectorioInicialDeBusquedaDI.Exists = False Then
                sw.WriteLine("Ha ocurrido un error")
                sw.WriteLine("*Valor [Permitir Búsquedas Recursivas En Subdirectorios] [{0}]", Me.PermitirBusquedasRecursivasEnSubdirectorios)
                sw.WriteLine("*Valor del directorio: [El directorio no existe en el disco]")
                logicaOK = False
            Else
                sw.WriteLine("Todo correcto")
                sw.WriteLine("*Valor [Permitir Búsquedas Recursivas En Subdirectorios] [{0}]", Me.PermitirBusquedasRecursivasEnSubdirectorios)
                sw.WriteLine("*Valor del directorio: [{0}]", Me.DirectorioInicialDeBusquedaDI.FullName)
                logicaOK = True
            End If

            sw.Flush()
            msg = sw.ToString
        End Using

        resultadoValidacion = New ValidationResult(logicaOK, msg)
        Return resultadoValidacion

    End Function
#End Region

#Region "Interface ICommandKD"
    Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged
    ''' <summary>
    ''' Starts at True. A first check that passes raises no event; a first check that fails does.
    ''' </summary>
    Dim campoCanExecuteAnterior As Boolean = True  'El valor de las comprobaciones anteriores de Candidato a Ejecutar
    ''' <summary>
    ''' Runs the full validation on every call, including a disk check. A result that differs from
    ''' the previous one updates the stored value and raises CanExecuteChanged once.
    ''' </summary>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
        Dim canEjecutar As Boolean = True
        Me.Validate()
        canEjecutar = MyBase.IsValid

        'Codigo recomendable
        If Not (Object.Equals(Me.campoCanExecuteAnterior, canEjecutar)) Then
            Me.campoCanExecuteAnterior = canEjecutar
            RaiseEvent CanExecuteChanged(Me, New System.EventArgs())
        End If

        Return canEjecutar

    End Function

    ''' <summary>
    ''' An invalid object does not just return: it is logged, shown and thrown by
    ''' AuxDisparararErrorExecute.
    ''' </summary>
    Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
        If Not CanExecute() Then
            AuxDisparararErrorExecute()
        Else
            'Lanzamos la logica de negocio que debe ejecutar
            EjecutarTareaBusquedaFicheros()
        End If

    End Sub
    ''' <summary>
    ''' Uses the message stored by the Validate call that CanExecute just made. It writes that
    ''' message to the application log and shows it in Notepad, then throws it as an
    ''' ArgumentException, so the caller of ExecuteTrabajo gets the exception after both side
    ''' effects.
    ''' </summary>
    Private Sub AuxDisparararErrorExecute()
        Dim msg As String = MyBase.ResultadoValidacion.ErrorContent.ToString

        Using _Log As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
            _Log.WriteEntryError(msg, "D:\NET\Definitivos2024\SolucionWpf_Dll_Libreria_2024\Dll_Libreria_2024\03_Vistas_Layer\UC_Wpf_OpenFolderDialog2024\03_Vistas_Layer\LecturaRecursivaFicherosTaskGALVAREL.vb")
        End Using

        WpfLanzarNotepad.MostarTextoToNotePad(msg)
        Throw New ArgumentException(msg)

    End Sub

#End Region

#Region "Disposable Interface"

    Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' The flag makes repeated Dispose calls do nothing after the first.
        If Not Me.campoDisposedValue Then
            If paramQuienMeLLama Then
                ' Despose está siendo invocado por el código del usuario
                ' Se pueden liberar los recursos gestionados y los no gestionados
                Me.campoDisposedValue = True

                If Me.DirectorioInicialDeBusquedaDI IsNot Nothing Then
                    Me.DirectorioInicialDeBusquedaDI = Nothing
                End If

                If Me.campoObservableCollectionFicherosEncontradosFI IsNot Nothing Then
                    ' Releases the collection reference. The file list is no longer reachable
                    ' through this object after Dispose.
                    Me.campoObservableCollectionFicherosEncontradosFI = Nothing
                End If

                Me.PermitirBusquedasRecursivasEnSubdirectorios = False

                ' The base class is disposed only on the explicit Dispose path, never from the
                ' finalizer branch.
                MyBase.Dispose()

            Else
                ' Despose está siendo invocado por el GC (Garbage Collector)
                ' Sólo se deben liberar los recursos no gestionados.

            End If
        End If
    End Sub

    ' Visual Basic agrega este código para implementar correctamente el modelo desechable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en Dispose (desechando como Boolean).
        Dispose(True)
        ' Tells the garbage collector that no finalization is needed for this object, because
        ' Dispose(True) has already released everything.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
