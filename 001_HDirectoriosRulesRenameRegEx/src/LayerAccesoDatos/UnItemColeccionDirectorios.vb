' Holds one pending directory rename as an old and a new DirectoryInfo, plus a flag that says
' whether the rename may proceed, and validates the pair through a companion WPF ValidationRule.
' When the item's Validate runs, it creates a UnItemColeccionDirectoriosValidationRule, passes the
' item itself in, stores the returned ValidationResult, and copies its IsValid into
' SemaforoPuedoCambiarElNombre, which raises PropertyChanged for bound views. The rule checks, in
' this order, that the value is not Nothing and that it casts to the item type. Then, on a task
' the caller waits for, it checks that the old directory exists, the new one does not, and the two
' are not equal. All error texts are joined into one message, and exceptions raised during the
' checks become a logged failing result rather than escaping to the caller.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Controls

Namespace LayerAccesoDatos

    ''' <summary>
    ''' Esta clase es una clase de datos para tener en una lista los nombres viejos, nuevos y el estado del directorio.
    ''' Usar la propiedad: IsValid para comprobar el resultado de la validación
    ''' Usar la propiedad: SemaforoPuedoCambiarElNombre a [True] para poder modificar el nombre del directorio.
    ''' </summary>
    <Serializable()>
    Public Class UnItemColeccionDirectorios
        Implements IDisposable, INotifyPropertyChanged

        ''' <summary>
        ''' Definimos el evento
        ''' </summary>
        <NonSerialized>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Procedimiento que Dispara el evento (y obliga a poner un valor especifico)
        ''' </summary>
        ''' <param name="e">Evento que provoca la llamada al evento PropertyChanged</param>
        Protected Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
            ' A Nothing argument is rejected before PropertyName is read, and the work is then
            ' handed to the string overload, so both overloads end in the same RaiseEvent.
            If e Is Nothing Then
                Throw New ArgumentException("No se admiten valores Nothing")
            End If
            ' The name is forwarded as it stands, so an args object with an empty or whitespace
            ' PropertyName raises nothing, because of the check in the string overload.
            OnPropertyChanged(e.PropertyName)
        End Sub

        ''' <summary>
        ''' Procedimiento que Dispara el evento (y permite que el value sea valor)
        ''' </summary>
        ''' <param name="nombreDeLaPropiedadChanged">Obligatorio, atención se acepta el valor que se le asigne</param>
        Protected Sub OnPropertyChanged(<Runtime.CompilerServices.CallerMemberName> Optional ByVal nombreDeLaPropiedadChanged As String = Nothing)
            ' Only a non-blank name raises the event, so a call with no usable name is silently
            ' dropped. With CallerMemberName, a call that omits the argument gets the name of the
            ' calling member filled in.
            If Not String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) Then
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
            End If
        End Sub

        ''' <summary>
        ''' Esta propiedad contiene el valor del directorio viejo
        ''' </summary>
        Public Property DirectorioViejoDI As DirectoryInfo

        ''' <summary>
        ''' Esta propiedad contiene el valor del directorio nuevo
        ''' </summary>
        Public Property DirectorioNuevoDI As DirectoryInfo

        ''' <summary>
        ''' Backing field for the flag, kept private so that every change from outside goes through
        ''' the setter and its change notification.
        ''' </summary>
        Private campoSemaforoPuedoCambiarElNombre As Boolean

        ''' <summary>
        ''' esta propiedad se usa para marcar si un ITEM se puede cambiar el nombre por el nuevo o no.
        ''' </summary>
        ''' <returns></returns>
        Public Property SemaforoPuedoCambiarElNombre As Boolean
            Get
                ' Reads the field directly, so reading the flag never raises an event.
                Return campoSemaforoPuedoCambiarElNombre
            End Get
            Set(value As Boolean)
                ' The event fires only on a real change, so setting True twice in a row notifies
                ' once.
                If campoSemaforoPuedoCambiarElNombre <> value Then
                    campoSemaforoPuedoCambiarElNombre = value
                    ' NameOf keeps the event name tied to the property name if the property is
                    ' ever renamed.
                    OnPropertyChanged(NameOf(SemaforoPuedoCambiarElNombre))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Parameterless construction leaves both directories at Nothing and the flag False.
        ''' </summary>
        Public Sub New()

            ' A failing result is seeded, so IsValid reads False, with the message "not executed",
            ' until Validate has run.
            Me.ResultadoValidacion = New ValidationResult(False, "Proceso [Validate] no ejecutado")

            ' These assignments go through the auto-properties and raise no PropertyChanged,
            ' because only the flag's setter notifies.
            DirectorioViejoDI = Nothing
            DirectorioNuevoDI = Nothing
            ' The field is written directly, so construction raises no event.
            campoSemaforoPuedoCambiarElNombre = False

        End Sub

        ''' <summary>
        ''' Factory that returns a fresh instance on each call, in the same state the parameterless
        ''' constructor leaves.
        ''' </summary>
        Public Shared Function CreateNew() As UnItemColeccionDirectorios

            Return New UnItemColeccionDirectorios()

        End Function

        ''' <summary>
        ''' Builds the item with the parameterless constructor and an object initializer, so it
        ''' starts with the seeded not-executed result and the flag False. The given DirectoryInfo
        ''' references are stored as passed.
        ''' </summary>
        Public Shared Function Create(paramDirectorioOriginalViejoFI As DirectoryInfo,
                                      paramDirectorioGeneradoNuevoFI As DirectoryInfo) As UnItemColeccionDirectorios

            ' The initializer assigns both properties after the constructor body has finished, so
            ' the seeded ResultadoValidacion is already in place.
            Return New UnItemColeccionDirectorios() With {
                .DirectorioViejoDI = paramDirectorioOriginalViejoFI,
                .DirectorioNuevoDI = paramDirectorioGeneradoNuevoFI
            }

        End Function

        ''' <summary>
        ''' Two-argument constructor that stores the given pair on top of the default state.
        ''' </summary>
        Public Sub New(paramDirectorioOriginalViejoFI As DirectoryInfo, paramDirectorioGeneradoNuevoFI As DirectoryInfo)
            ' Chaining to the parameterless constructor first sets the seeded ValidationResult and
            ' the False flag before the directories are assigned.
            Me.New()

            ArgumentNullException.ThrowIfNull(NameOf(paramDirectorioOriginalViejoFI),
                                              "NameOf(paramDirectorioOriginalViejoFI)")
            ArgumentNullException.ThrowIfNull(NameOf(paramDirectorioGeneradoNuevoFI),
                                              "NameOf(paramDirectorioGeneradoNuevoFI)")

            ' The DirectoryInfo references are stored directly. Nothing here touches the disk;
            ' existence is checked only when Validate runs.
            DirectorioViejoDI = paramDirectorioOriginalViejoFI
            DirectorioNuevoDI = paramDirectorioGeneradoNuevoFI

        End Sub

        ''' <summary>
        ''' Returns the item to an empty state. Unlike the constructor, it sets ResultadoValidacion
        ''' to Nothing, so ToInforme then reports that value as a NULL problem.
        ''' </summary>
        Public Sub Reset()

            Me.ResultadoValidacion = Nothing
            Me.DirectorioViejoDI = Nothing
            Me.DirectorioNuevoDI = Nothing
            ' The flag is cleared through the property, so listeners get PropertyChanged only if
            ' it was True.
            Me.SemaforoPuedoCambiarElNombre = False

        End Sub

        ''' <summary>
        ''' Each call returns a new instance from CreateNew, not a shared one, so changing the
        ''' returned item affects no other "empty" item.
        ''' </summary>
        Public Shared Function Empty() As UnItemColeccionDirectorios

            Return CreateNew()

        End Function

        ''' <summary>
        ''' Renders the item's current state as aligned text without validating it. Each Nothing
        ''' value is written as a PROBLEMA line instead of being dereferenced, so the report can be
        ''' built at any point in the item's life.
        ''' </summary>
        Friend Function ToInforme() As String
            ' The value stays empty only if the writer fails before ToString, in which case the
            ' exception leaves the method anyway.
            Dim aux As String = String.Empty

            ' The writer uses the current culture, so the Boolean values below are rendered
            ' through that culture's formatting.
            Using oSWriter As New StringWriter(Globalization.CultureInfo.CurrentCulture)

                oSWriter.WriteLine("----")

                ' The format {0,-25} left-aligns the label in 25 characters. For example, " -
                ' Directorio [Viejo]   " has 24 characters and gets one more space before the
                ' colon.
                If DirectorioViejoDI Is Nothing Then
                    oSWriter.WriteLine("{0,-25}: [{1}]", " - Directorio [Viejo]   ", "PROBLEMA: tiene un valor NULL")
                Else
                    oSWriter.WriteLine("{0,-25}: [{1}]", " - Directorio [Viejo]   ", DirectorioViejoDI.FullName)
                End If

                If DirectorioNuevoDI Is Nothing Then
                    oSWriter.WriteLine("{0,-25}: [{1}]", " - Directorio [Nuevo]   ", "PROBLEMA: tiene un valor NULL")
                Else
                    oSWriter.WriteLine("{0,-25}: [{1}]", " - Directorio [Nuevo]   ", DirectorioNuevoDI.FullName)
                End If

                ' ResultadoValidacion is checked for Nothing first, because IsValid and
                ' ErrorContent are read from it on the next lines.
                If ResultadoValidacion Is Nothing Then
                    oSWriter.WriteLine("{0,-25}: [{1}]", " - ResultadoValidacion", "PROBLEMA: tiene un valor NULL")
                Else
                    ' Me.IsValid is read only in this branch, where ResultadoValidacion is known
                    ' to be non-null.
                    oSWriter.WriteLine("{0,-25}: [{1}]", " - IsValid ", Me.IsValid)
                    ' ErrorContent is typed Object, so it is checked separately before ToString is
                    ' called on it.
                    If ResultadoValidacion.ErrorContent Is Nothing Then
                        oSWriter.WriteLine("{0,-25}: [{1}]", " - ErrorContent", "PROBLEMA: tiene un valor NULL")
                    Else
                        oSWriter.WriteLine("{0,-25}: [{1}]", " - ErrorContent   ", ResultadoValidacion.ErrorContent.ToString)
                    End If
                End If

                ' The flag is reported on its own, because callers can set it apart from the
                ' validation result.
                oSWriter.WriteLine("{0,-25}: [{1}]", " - PuedoCambiarElNombre ", Me.SemaforoPuedoCambiarElNombre)

                ' Flush comes before ToString so that the text read back is complete.
                oSWriter.Flush()
                ' The text is captured inside the Using, before the writer is disposed.
                aux = oSWriter.ToString
            End Using

            Return aux

        End Function

        ''' <summary>
        ''' Este atributo contiene el resultado de la validacion.
        ''' </summary>
        ''' <returns></returns>
        Public Property ResultadoValidacion As ValidationResult

        ''' <summary>
        ''' Esta rutina realiza el proceso de validación de los datos
        ''' </summary>
        ''' <returns></returns>
        Public Function Validate() As ValidationResult
            ' Each call creates a new rule and disposes of it, so no validation state is carried
            ' over between calls.
            Try
                Using oRuleRenameFicheroValidationRule As New UnItemColeccionDirectoriosValidationRule
                    ' The item passes itself, so the rule's Nothing check and type cast succeed.
                    ' The rule then checks the directories against the disk as it is at this
                    ' moment.
                    Me.ResultadoValidacion = oRuleRenameFicheroValidationRule.Validate(Me, System.Globalization.CultureInfo.CurrentCulture)
                End Using
            Catch ex As Exception
                ' An exception from the rule's constructor or its Validate is turned into a
                ' failing result that carries the exception message, so Validate itself does not
                ' throw from this block.
                Me.ResultadoValidacion = New ValidationResult(False, ex.Message)
            End Try

            'Modifico el valor del semaforo.
            SemaforoPuedoCambiarElNombre = Me.ResultadoValidacion.IsValid

            ' Returns the same instance that was stored, so the caller and ResultadoValidacion
            ' refer to one object.
            Return Me.ResultadoValidacion

        End Function

        ''' <summary>
        ''' Read-only shortcut to the stored result's IsValid.
        ''' </summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Me.ResultadoValidacion.IsValid
            End Get
        End Property

        ''' <summary>
        ''' Records whether Dispose has already run. IsDisposed exposes it.
        ''' </summary>
        Private campoDisposedValue As Boolean

        ''' <summary>
        ''' True once Dispose(True) has run on this instance.
        ''' </summary>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Para evitar el temido [warning]
        ''' ======================================================================================================
        ''' 
        '''         CA1063: Implement IDisposable Correctly
        '''
        ''' ======================================================================================================
        ''' </summary>
        ''' <param name="paramQuienMeLLama">boolean Parametro</param>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

            ' The disposed flag makes a second Dispose do nothing. Within this class the method is
            ' reached only from Dispose(), with True.
            If Not Me.campoDisposedValue Then
                ' The managed references are cleared only in the True path.
                If paramQuienMeLLama Then
                    ' Libera cualquier otro objeto gestionado aquí
                    Me.campoDisposedValue = True

                    ' The stored result and both DirectoryInfo references are dropped so they no
                    ' longer hold memory. ToInforme afterwards reports each as NULL.
                    If ResultadoValidacion IsNot Nothing Then ResultadoValidacion = Nothing
                    If Me.DirectorioViejoDI IsNot Nothing Then Me.DirectorioViejoDI = Nothing
                    If Me.DirectorioNuevoDI IsNot Nothing Then Me.DirectorioNuevoDI = Nothing
                    ' The flag is cleared through the property, so a True flag raises
                    ' PropertyChanged once, even during disposal.
                    Me.SemaforoPuedoCambiarElNombre = False

                End If

                '' Libera los recursos no administrados compartidos aquí
            End If

        End Sub


        ''' <summary>
        ''' Creamos un Dispose y colocamos bajo nuestro control y responsabilidad 
        ''' el tema de Liberar la cola de mensajes del sistema.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código, coloque el código de limpieza en el método Dispose(disposing As Boolean).
            Dispose(True)

            ''Indicamos al recolector de basura que no lance el destructor, si es que usamos el Dispose.
            GC.SuppressFinalize(Me)
        End Sub

    End Class

    ''' <summary>
    ''' Esta clase se usa para la validacion de las clases UnItemColeccionDirectorios
    ''' </summary>
    <Serializable()>
    Friend Class UnItemColeccionDirectoriosValidationRule
        Inherits ValidationRule
        Implements IDisposable

        ''' <summary>
        ''' Records whether Dispose has already run. IsDisposed exposes it.
        ''' </summary>
        Private campoDisposedValue As Boolean

        ''' <summary>
        ''' Esta propiedad contiene el último resultado de validación.
        ''' </summary>
        ''' <returns></returns>
        Public Property ResultadoValidacion As ValidationResult

        ''' <summary>
        ''' The result is seeded as failing with a "not executed" message, so IsValid reads False
        ''' before the first Validate call.
        ''' </summary>
        Public Sub New()
            Me.ResultadoValidacion = New ValidationResult(False, "Proceso [Validate] no ejecutado")

        End Sub

        ''' <summary>
        ''' Unlike the item's IsValid, this property checks for Nothing, so it returns False after
        ''' Dispose has cleared the result.
        ''' </summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                ' After disposal, ResultadoValidacion is Nothing, and False is returned instead of
                ' dereferencing it.
                If Me.ResultadoValidacion Is Nothing Then
                    Return False
                Else
                    Return Me.ResultadoValidacion.IsValid
                End If
            End Get
        End Property

        ''' <summary>
        ''' The checks run in stages, and each stage runs only while StringList is still empty. The
        ''' stages are a Nothing check, a type cast, and the directory checks on a task. Each error
        ''' is added as a text block. At the end, the list becomes either a failing result that
        ''' lists every block or a passing result that names both paths. The final result is stored
        ''' in ResultadoValidacion as well as being returned.
        ''' </summary>
        Public Overrides Function Validate(paramValue As Object, paramCultureInfo As Globalization.CultureInfo) As ValidationResult
            ' This initial value is replaced on every path through the Try, including the Catch
            ' path.
            Dim OKValidationResult As New ValidationResult(False, "Proceso [Validate] no ejecutado")
            Dim MsgError As String

            'Por aqui vamos metiendo los errores que vayamos encontrando
            Dim StringList As List(Of String) = New List(Of String)

            'En memObjTrabajo vamos a tener el objeto de trabajo
            Dim memObjTrabajo As New UnItemColeccionDirectorios

            ' Any exception in the stages below, including one from the task, is caught at the end
            ' of this Try and turned into a logged failing result.
            Try
                'Prevenimos el valor null en CultureInfo
                If paramCultureInfo Is Nothing Then
                    ' A Nothing culture falls back to the current culture, so the StringWriters
                    ' below always get a format provider.
                    paramCultureInfo = System.Globalization.CultureInfo.CurrentCulture
                End If

                'Prevenimos el valor nulo en el parámetro paramValue.
                If paramValue Is Nothing Then
                    ' The error text for a Nothing value is built with the given culture and added
                    ' as the only entry, which skips the cast and the directory stages.
                    Using oSWriter As New StringWriter(paramCultureInfo)
                        oSWriter.WriteLine("ERROR - Regla de negocio, El objeto a validar No puede tener un valor [NULL]")
                        oSWriter.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [UnItemColeccionDirectorios]")
                        oSWriter.WriteLine("y en realidad contiene un valor [Nothing] ")

                        oSWriter.Flush()
                        MsgError = oSWriter.ToString
                    End Using
                    ' Once this error is in the list, both later stages are skipped, because each
                    ' one requires an empty list.
                    StringList.Add(MsgError)
                End If

                ' The cast runs only when the value is not Nothing.
                If StringList.Count = 0 Then
                    'Intentamos la conversión de datos.
                    'Lo normal es que se produzca una excepción.
                    Try
                        ' With a class type, CType throws InvalidCastException for an object of
                        ' any other type. The exception is caught just below and recorded as an
                        ' error instead of being rethrown.
                        memObjTrabajo = CType(paramValue, UnItemColeccionDirectorios)
                    Catch exConverter As Exception
                        Using oSWriter As New StringWriter(paramCultureInfo)
                            oSWriter.WriteLine("Problemas de conversión")
                            oSWriter.WriteLine("ERROR - Regla de negocio, El objeto a validar Debe ser sel tipo [UnItemColeccionDirectorios]")
                            oSWriter.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [UnItemColeccionDirectorios]")
                            ' GetType is safe here, because a Nothing value never reaches this
                            ' stage.
                            oSWriter.WriteLine("Pero contiene un objeto del tipo : {0}", paramValue.GetType)
                            oSWriter.WriteLine("Problema: {0}", exConverter.Message)

                            oSWriter.Flush()
                            MsgError = oSWriter.ToString
                        End Using
                        ' A failed cast adds an error, so the directory checks are skipped for
                        ' values of the wrong type.
                        StringList.Add(MsgError)
                    End Try
                End If

                'Código del proceso asyncrono y multi hilo.
                If StringList.Count = 0 Then
                    'Vamos a realizar la llamada al procedimiento asyncrono.
                    Dim taskvalidateUnItemColeccionDirectorios As New Task(Sub()
                                                                               'Definimos la lista de problemas de los directorios
                                                                               Dim StringListDirectoriosFotos As New List(Of String)

                                                                               'Vamos a ver si el directorio original es un directorio existente.
                                                                               Using objCSharpValidation As Dll_Infraestructura2024.Util.Directorios.UnDirectoryInfoValidacionRule = Dll_Infraestructura2024.Util.Directorios.UnDirectoryInfoValidacionRule.CreateNew()
                                                                                   ' Inside the task, the rule's own
                                                                                   ' ResultadoValidacion briefly holds the directory
                                                                                   ' library's result for the old path. It is
                                                                                   ' overwritten again before Validate returns.
                                                                                   Me.ResultadoValidacion = objCSharpValidation.ValidateUnDirectoryInfo(memObjTrabajo.DirectorioViejoDI, "Ruta Original")

                                                                                   If Not Me.ResultadoValidacion.IsValid Then
                                                                                       ' Only the text of a failure is kept. A passing
                                                                                       ' result from the library adds nothing to the list.
                                                                                       StringListDirectoriosFotos.Add(Me.ResultadoValidacion.ErrorContent.ToString)
                                                                                   End If
                                                                               End Using
                                                                               'Vamos a ver si el directorio copia existe o no.
                                                                               Using objCSharpValidation As Dll_Infraestructura2024.Util.Directorios.UnDirectoryInfoValidacionRule = Dll_Infraestructura2024.Util.Directorios.UnDirectoryInfoValidacionRule.CreateNew()
                                                                                   ' The same library check is run on the new path,
                                                                                   ' under a different label, so the two messages can
                                                                                   ' be told apart.
                                                                                   Me.ResultadoValidacion = objCSharpValidation.ValidateUnDirectoryInfo(memObjTrabajo.DirectorioNuevoDI, "Ruta Copia")

                                                                                   If Not Me.ResultadoValidacion.IsValid Then
                                                                                       StringListDirectoriosFotos.Add(Me.ResultadoValidacion.ErrorContent.ToString)
                                                                                   End If
                                                                               End Using

                                                                               ' The old directory has to exist on disk; if it does
                                                                               ' not, error [21] is added. If DirectorioViejoDI is
                                                                               ' Nothing, reading Exists throws inside the task.
                                                                               ' Wait then rethrows the exception wrapped in an
                                                                               ' AggregateException, and the outer Catch handles
                                                                               ' it.
                                                                               If Not memObjTrabajo.DirectorioViejoDI.Exists Then
                                                                                   ' This writer has no culture argument, so it formats
                                                                                   ' with the current culture.
                                                                                   Using oSWriter As New StringWriter
                                                                                       oSWriter.WriteLine("")
                                                                                       oSWriter.WriteLine("[21] Problema: El Directorio original")
                                                                                       oSWriter.WriteLine("Original: [{0}]", memObjTrabajo.DirectorioViejoDI.FullName)
                                                                                       oSWriter.WriteLine("Regla de negocio: Tiene que existir en el disco")
                                                                                       oSWriter.WriteLine("/Eof")

                                                                                       oSWriter.Flush()
                                                                                       StringListDirectoriosFotos.Add(oSWriter.ToString)
                                                                                   End Using
                                                                               End If

                                                                               ' The rename target must not exist yet. An existing
                                                                               ' target adds error [22], so no directory is ever
                                                                               ' overwritten.
                                                                               If memObjTrabajo.DirectorioNuevoDI.Exists Then
                                                                                   Using oSWriter As New StringWriter
                                                                                       oSWriter.WriteLine("")
                                                                                       oSWriter.WriteLine("[22] Problema: El Directorio de la Copia (de seguridad)")
                                                                                       oSWriter.WriteLine("Copia...: [{0}]", memObjTrabajo.DirectorioNuevoDI.FullName)
                                                                                       oSWriter.WriteLine("YA EXISTE en el disco.")
                                                                                       oSWriter.WriteLine("(No se sobre escribe ningún valor)")
                                                                                       oSWriter.WriteLine("/Eof")

                                                                                       oSWriter.Flush()
                                                                                       StringListDirectoriosFotos.Add(oSWriter.ToString)
                                                                                   End Using
                                                                               End If

                                                                               ' When UtilDirectorios.Equals returns True for the
                                                                               ' pair, error [23] is added. The three disk checks
                                                                               ' run independently, so one item can collect several
                                                                               ' messages.
                                                                               If Dll_Infraestructura2024.Util.Directorios.UtilDirectorios.Equals(memObjTrabajo.DirectorioViejoDI, memObjTrabajo.DirectorioNuevoDI) Then
                                                                                   Using oSWriter As New StringWriter
                                                                                       oSWriter.WriteLine("")
                                                                                       oSWriter.WriteLine("[23] Problema: Directorios con el mismo nombre")
                                                                                       oSWriter.WriteLine("Original: [{0}]", memObjTrabajo.DirectorioViejoDI.FullName)
                                                                                       oSWriter.WriteLine("Copia...: [{0}]", memObjTrabajo.DirectorioNuevoDI.FullName)
                                                                                       oSWriter.WriteLine("El Directorio original y el directorio destino de la Copia (de seguridad) tienen el mismo nombre.")
                                                                                       oSWriter.WriteLine("(No se sobre escribe ningún valor)")
                                                                                       oSWriter.WriteLine("/Eof")

                                                                                       oSWriter.Flush()
                                                                                       StringListDirectoriosFotos.Add(oSWriter.ToString)
                                                                                   End Using
                                                                               End If

                                                                               ' The results are added to the shared list once, at
                                                                               ' the end of the task. The calling thread is blocked
                                                                               ' in Wait by then, so the list is never used by two
                                                                               ' threads at the same time.
                                                                               StringList.AddRange(StringListDirectoriosFotos)

                                                                           End Sub)
                    'Ponemos el asyncrono a funcionar.
                    taskvalidateUnItemColeccionDirectorios.Start()

                    'Esperamos que termine el procedimiento asyncrono.
                    taskvalidateUnItemColeccionDirectorios.Wait()
                End If

                ' A non-empty list means at least one stage failed, and all the collected texts go
                ' into one failing result.
                If StringList.Count > 0 Then
                    'Si es mayor que cero , es porque tenemos errores
                    Using oSWriter As New StringWriter(Globalization.CultureInfo.CurrentCulture)
                        ' The header is built with Write, so the old and new parts stay on one
                        ' line. Only the branch with a non-null new path ends that line before the
                        ' error blocks.
                        oSWriter.Write("Is Valid [False]")
                        ' The null checks let the header be built even when a path is missing.
                        If memObjTrabajo Is Nothing OrElse memObjTrabajo.DirectorioViejoDI Is Nothing Then
                            oSWriter.Write(" | Viejo [NULL]")
                        Else
                            ' The format {0,-35} pads a short path to 35 characters but never cuts
                            ' off a longer one. For example, an 8-character path gets 27 trailing
                            ' spaces.
                            oSWriter.Write(" | Viejo [{0,-35}]", memObjTrabajo.DirectorioViejoDI.FullName)
                        End If
                        If memObjTrabajo Is Nothing OrElse memObjTrabajo.DirectorioNuevoDI Is Nothing Then
                            oSWriter.Write(" | Nuevo [Null]|")
                        Else
                            oSWriter.WriteLine(" | Nuevo [{0,-35}]|", memObjTrabajo.DirectorioNuevoDI.FullName)
                        End If

                        ' The error blocks are written in the order they were found: the Nothing
                        ' check, the cast, and then the directory checks.
                        For Each itemString As String In StringList
                            oSWriter.WriteLine(itemString)
                        Next

                        oSWriter.Flush()
                        MsgError = oSWriter.ToString
                    End Using

                    ' The joined text becomes ErrorContent, and the item's ToInforme prints it
                    ' through ToString.
                    OKValidationResult = New ValidationResult(False, MsgError)
                Else
                    'Si es igual que Cero, es porque ya, no tenemos problemas y la validación es True.
                    Using oSWriter As New StringWriter(Globalization.CultureInfo.CurrentCulture)
                        ' The passing message names both full paths, using the same 35-character
                        ' padding as the failure header.
                        oSWriter.WriteLine("Validación [True.] | Viejo [{0,-35}] | Nuevo..: [{1,-35}] |", memObjTrabajo.DirectorioViejoDI.FullName, memObjTrabajo.DirectorioNuevoDI.FullName)
                        oSWriter.Flush()
                        MsgError = oSWriter.ToString
                    End Using
                    ' True is returned only when every stage added nothing to the list.
                    OKValidationResult = New ValidationResult(True, MsgError)
                End If

            Catch ex As Exception
                ' Builds a fixed diagnostic report: the local time, where the error happened, what
                ' the item is for, the working values, and the exception's type and message.
                Using oSWriter As New StringWriter(Globalization.CultureInfo.CurrentCulture)
                    oSWriter.WriteLine()
                    oSWriter.WriteLine("----")
                    ' The "F" format gives the culture's full long date and long time pattern.
                    oSWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                    ' GetCurrentMethod, called here in the Catch of Validate, names Validate
                    ' together with its declaring type and module.
                    oSWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                    oSWriter.WriteLine("----")
                    oSWriter.WriteLine("Esta clase es una clase de validacion de la clase [UnItemColeccionDirectorios]:")
                    oSWriter.WriteLine("La clase [UnItemColeccionDirectorios] es un ítem de una colección Observable, y se usara en el proceso que realiza un [Rename.Fichero]")
                    oSWriter.WriteLine("También se usa para mostrar la lista de ficheros en los controles [ListView]")
                    oSWriter.WriteLine("")
                    oSWriter.WriteLine("Contiene  dos Objetos FileInfo, uno con el nombre viejo del fichero y el otro con el nombre nuevo")
                    oSWriter.WriteLine(" ¡Atención! Solo contiene y guarda los nombres de los ficheros, pero no cambia nada ni modifica nada de nada.")
                    oSWriter.WriteLine("")
                    oSWriter.WriteLine("Hay una propiedad [SemaforoPuedoCambiarElNombre] que Indica si se puede cambiar el nombre viejo por el nuevo o no.")
                    oSWriter.WriteLine("Se modifica en el proceso de validación, o en procesos exteriores cuando se buscan las colisiones de los nombres.")
                    oSWriter.WriteLine("")
                    oSWriter.WriteLine("La propiedad [ResultadoValidacion] contiene el resultado del proceso de validación")
                    oSWriter.WriteLine("Valid = [True.] ErrorContet = Un texto con los nombres que se han validado")
                    oSWriter.WriteLine("Valid = [False] ErrorContet = Un texto que describe cual es el problema por el que los FileInfo no son validos")
                    oSWriter.WriteLine("")
                    oSWriter.WriteLine("Si se produce una excepción en la propiedad [ResultadoValidacion] tien los siguientes valores")
                    oSWriter.WriteLine("Valid = [False] ErrorContet = Un texto que describe cual es el Error que ha ocurrido")
                    oSWriter.WriteLine("")

                    oSWriter.WriteLine("----")
                    oSWriter.WriteLine("PROBLEMAS")

                    oSWriter.WriteLine("Valores de trabajo de la clase")
                    ' Each working value is checked for Nothing before use, so building the report
                    ' does not throw again for a missing path.
                    If memObjTrabajo Is Nothing OrElse memObjTrabajo.DirectorioViejoDI Is Nothing Then
                        oSWriter.WriteLine("| Viejo [NULL] |")
                    Else
                        oSWriter.WriteLine("| Viejo [{0,-35}]|", memObjTrabajo.DirectorioViejoDI.FullName)
                    End If
                    If memObjTrabajo Is Nothing OrElse memObjTrabajo.DirectorioNuevoDI Is Nothing Then
                        oSWriter.WriteLine("| Nuevo [Null] |")
                    Else
                        oSWriter.WriteLine("| Nuevo [{0,-35}]|", memObjTrabajo.DirectorioNuevoDI.FullName)
                    End If

                    ' The flag is written with {0,-6}, which pads True to six characters so it
                    ' lines up with False.
                    oSWriter.WriteLine("| PuedoCambiarElNombre [{0,-6}]|", memObjTrabajo.SemaforoPuedoCambiarElNombre)

                    If memObjTrabajo Is Nothing OrElse memObjTrabajo.ResultadoValidacion Is Nothing Then
                        oSWriter.WriteLine("| objAvalidar..........[Null|")
                    Else
                        If memObjTrabajo.ResultadoValidacion Is Nothing Then
                            oSWriter.WriteLine("| ResultadoValidacion..[Null|")
                        Else
                            oSWriter.WriteLine("| ResultadoValidacion..[Ok|")
                            oSWriter.WriteLine("| IsValid..............[{0,-6}]|", memObjTrabajo.ResultadoValidacion.IsValid)
                            If memObjTrabajo.ResultadoValidacion.ErrorContent Is Nothing Then
                                oSWriter.WriteLine("| ErrorContent.........[Null|")
                            Else
                                oSWriter.WriteLine("| ErrorContent.........[{0}|", memObjTrabajo.ResultadoValidacion.ErrorContent.ToString)
                            End If
                        End If
                    End If

                    oSWriter.WriteLine("----")
                    oSWriter.WriteLine("Datos del error")
                    oSWriter.WriteLine("Mensaje de error del sistema:")
                    If ex Is Nothing Then
                        oSWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If ex.GetType() Is Nothing Then
                            oSWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            ' The full type name of the exception is written, for example
                            ' System.AggregateException when the error came from the task.
                            oSWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                        End If
                        oSWriter.WriteLine("Message: [{0}]", ex.Message)
                    End If

                    oSWriter.WriteLine()
                    oSWriter.WriteLine("/ Eof")
                    oSWriter.Flush()
                    ' The finished report becomes both the log entry and the ErrorContent of the
                    ' failing result.
                    MsgError = oSWriter.ToString
                End Using

                'Registramos el fallo del sistema
                Using objLog As New Dll_Infraestructura2024.Util.Log.LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    ' The report goes to the application error log, keyed by the module name,
                    ' before the result is built. The logged text and the returned ErrorContent
                    ' are therefore identical.
                    objLog.WriteEntryError(MsgError, "D:\NET\Definitivos2024\H_Fotos\H_FotosDirectoriosRulesRenameRegEx2024\01_AccesoDatos_Layer\UnItemColeccionDirectoriosValidationRule.vb")
                End Using

                ' An exception always ends in a failing result, so callers see False instead of an
                ' exception from this method.
                OKValidationResult = New ValidationResult(False, MsgError)
            End Try

            ' The last result is stored here, replacing whatever value the task left in
            ' ResultadoValidacion, so the stored and returned results match.
            Me.ResultadoValidacion = OKValidationResult

            ' The same instance that was stored is returned.
            Return OKValidationResult
        End Function


        ''' <summary>
        ''' Devuelve TRUE si el objeto ha sido liberado de la memoria.
        ''' </summary>
        ''' <returns>boolean</returns>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                ' True once Dispose(True) has run on this instance.
                Return Me.campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Para evitar el temido [warning]
        ''' ======================================================================================================
        ''' 
        '''         CA1063: Implement IDisposable Correctly
        '''
        ''' ======================================================================================================
        ''' </summary>
        ''' <param name="paramQuienMeLLama">boolean Parametro</param>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

            ' The disposed flag makes a second Dispose do nothing. Within this class the method is
            ' reached only from Dispose(), with True.
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    ' Libera cualquier otro objeto gestionado aquí
                    Me.campoDisposedValue = True

                    ' Dropping the stored result makes IsValid return False from then on, through
                    ' its check for Nothing.
                    If ResultadoValidacion IsNot Nothing Then ResultadoValidacion = Nothing
                End If

                '' Libera los recursos no administrados compartidos aquí
            End If

        End Sub

        ''' <summary>
        ''' Creamos un Dispose y colocamos bajo nuestro control y responsabilidad 
        ''' el tema de Liberar la cola de mensajes del sistema.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código, coloque el código de limpieza en el método Dispose(disposing As Boolean).
            Dispose(True)

            ''Indicamos al recolector de basura que no lance el destructor, si es que usamos el Dispose.
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
