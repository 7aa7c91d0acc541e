Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.NomFic

Namespace IO.Varios

    ''' <summary>
    ''' Clase raiz con la funcionalidad más común de las clases de copiado y renombrado de un fichero 
    ''' </summary>
    ''' <remarks></remarks>
    Public MustInherit Class FileCopyRenameBase2024
        Implements ICommandSencilla
        Implements IDisposable

        ''' <summary>
        ''' Each derived class decides whether it validates before working. FileCopy2024Galvarel goes
        ''' through CanExecute first.
        ''' </summary>
        Public MustOverride Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo

        ''' <summary>
        ''' Resultados devueltos por el proceso de validación
        ''' Si el proceso de validación no ha sido ejecutado muestra el error más grave posible
        ''' </summary>
        ''' <returns>Info con los errores devueltos por el proceso de validación</returns>
        Public ReadOnly Property ResultadoValidacion() As ValidationResult
            Get
                Return _ResultadoValidacion
            End Get
        End Property

        ''' <summary>
        ''' Resultados devueltos por el proceso de validación
        ''' </summary>
        ''' <value>ValidationResult</value>
        Friend WriteOnly Property SetResultadoValidacion As ValidationResult
            Set(value As ValidationResult)
                ' Nothing becomes an invalid "not executed" result, so ResultadoValidacion is
                ' never Nothing before Dispose.
                If value Is Nothing Then
                    _ResultadoValidacion = New ValidationResult(False, "Proceso [Validate] de la clase [FileCopyRenameBase2024] no ha sido ejecutado")
                Else
                    ' Stores a new instance with the same IsValid and ErrorContent, not the
                    ' caller's object.
                    _ResultadoValidacion = New ValidationResult(value.IsValid, value.ErrorContent)
                End If
            End Set
        End Property
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _ResultadoValidacion As ValidationResult

        ''' <summary>
        ''' Created in Reset and set to Nothing by Dispose. After disposal, every property and
        ''' Validate that reads it fail with NullReferenceException.
        ''' </summary>
        Private ObjetoContenidoUnaParejaFicherosFI As UnaParejaFicherosFI

        ''' <summary>
        ''' Nombre del Fichero fuente para la COPIA
        ''' </summary>
        ''' <value>NombreDeFichero</value>
        ''' <returns>Nombre del fichero fuente</returns>
        Public Property ValorEntradaFicheroViejoFI As FileInfo
            Get
                Return ObjetoContenidoUnaParejaFicherosFI.FicheroViejoFI
            End Get
            Set(value As FileInfo)
                ' The holder is written only when UtilFichero.Equals reports a change.
                If Not UtilFichero.Equals(value, ObjetoContenidoUnaParejaFicherosFI.FicheroViejoFI) Then
                    ObjetoContenidoUnaParejaFicherosFI.FicheroViejoFI = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nombre del nuevo Fichero destino de la COPIA
        ''' </summary>
        ''' <value>Fichero Nuevo</value>
        ''' <returns>Fichero Nuevo</returns>
        Public Property ValorEntradaFicheroNuevoFI As FileInfo
            Get
                Return ObjetoContenidoUnaParejaFicherosFI.FicheroNuevoFI
            End Get
            Set(value As FileInfo)
                If Not UtilFichero.Equals(value, ObjetoContenidoUnaParejaFicherosFI.FicheroNuevoFI) Then
                    ObjetoContenidoUnaParejaFicherosFI.FicheroNuevoFI = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Semaforo que indica si podés o no podemos cambiar el nombre 
        ''' </summary>
        Public ReadOnly Property SemaforoPuedoCambiarElNombre As Boolean
            Get
                Return ObjetoContenidoUnaParejaFicherosFI.SemaforoPuedoCambiarElNombre
            End Get
        End Property

        ''' <summary>
        ''' Constructor. Inicializa el objeto.
        ''' No lanza Excepciones
        ''' </summary>
        Protected Sub New()
            ' Every constructor passes through Reset, so the pair holder and an initial invalid
            ' result exist before any file is assigned.
            Reset()
        End Sub

        ''' <summary>
        ''' Constructor de un objeto de entrada con la ruta viejo y nueva.
        ''' No lanza Excepciones
        ''' </summary>
        ''' <param name="paramValorEntradaNombreFicheroViejoFI">El nombre del fichero fuente</param>
        ''' <param name="paramValorEntradaNombreFicheroNuevoFI">El nombre del fichero destino</param>
        Public Sub New(paramValorEntradaNombreFicheroViejoFI As FileInfo, paramValorEntradaNombreFicheroNuevoFI As FileInfo)
            Me.New()

            ArgumentNullException.ThrowIfNull("paramValorEntradaNombreFicheroViejoFI", "NameOf(paramValorEntradaNombreFicheroViejoFI)")
            ArgumentNullException.ThrowIfNull("paramValorEntradaNombreFicheroNuevoFI", "NameOf(paramValorEntradaNombreFicheroNuevoFI)")

            ' Assigned after Me.New, because the setters need the holder that Reset creates.
            ValorEntradaFicheroViejoFI = paramValorEntradaNombreFicheroViejoFI
            ValorEntradaFicheroNuevoFI = paramValorEntradaNombreFicheroNuevoFI
        End Sub

        ''' <summary>
        ''' Inicializa los datos
        ''' </summary>
        Public Sub Reset()
            ' Reset discards any previous outcome, so Validate or the work must run again to get a
            ' valid result.
            SetResultadoValidacion = Nothing

            'Creo el objeto. No debería ser necesario, pero -> BUENA PRACTICA
            If ObjetoContenidoUnaParejaFicherosFI Is Nothing Then
                ' Created only once. Later calls to Reset reuse the same holder and only clear its
                ' contents.
                ObjetoContenidoUnaParejaFicherosFI = UnaParejaFicherosFI.CreateNew
            End If

            'Reinicio
            ObjetoContenidoUnaParejaFicherosFI.Reset()
        End Sub

        ''' <summary>
        ''' Devuelve si la operación de Cambio de nombre es posible.
        ''' </summary>
        ''' <returns>Estado de la validación. TRUE si es posible realizar el cambio, opuesto FALSE</returns>
        Public Function Validate() As ValidationResult
            Dim result As ValidationResult

            ' The holder does the checks. Its result goes through the setter, which turns Nothing
            ' into the "not executed" result.
            ObjetoContenidoUnaParejaFicherosFI.Validate() 'Valida los ficheros
            SetResultadoValidacion = ObjetoContenidoUnaParejaFicherosFI.ResultadoValidacion
            result = ResultadoValidacion

            Return result
        End Function

        ''' <summary>
        ''' Indica si el objeto es válido o no.
        ''' </summary>
        ''' <returns>TRUE: objeto válido. FALSE: Objeto inválido</returns>
        Public ReadOnly Property IsValid As Boolean
            Get
                ' This also covers the state after Dispose, when the field is Nothing and IsValid
                ' reports False.
                If ResultadoValidacion Is Nothing Then
                    Return False
                Else
                    Return ResultadoValidacion.IsValid
                End If
            End Get
        End Property

        ''' <summary>
        ''' Evento que indica que el cambio en CanExecute
        ''' </summary>
        Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged
        ''' <summary>
        ''' Starts True. The first False result raises CanExecuteChanged, and a first True raises
        ''' nothing.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' Devuelve TRUE si el objeto puede ejecutar la operación
        ''' </summary>
        ''' <returns>
        ''' TRUE: el objeto está preparad para una acción
        ''' FALSE: Datos aún por preparar en el objeto
        ''' </returns>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            ' Validate rewrites ResultadoValidacion on every call. Calling CanExecute after a copy
            ' therefore replaces the outcome of that copy.
            Validate()
            Dim resultadoCanExecute = ResultadoValidacion.IsValid

            ' The event fires only when the result changes, not on every call.
            If Not Object.Equals(campoCanExecuteAnterior, resultadoCanExecute) Then
                campoCanExecuteAnterior = resultadoCanExecute
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If
            Return resultadoCanExecute
        End Function

        ''' <summary>
        ''' Compone un mensaje de error, para los campos ErrorContent de un objeto ValidationResult
        ''' EN INGLES para que la puedan leer las maquinas correctamente
        ''' </summary>
        ''' <param name="paramIsValid">Resultado de la operación</param>
        ''' <param name="paramNombreOriginalFicheroDirectorio">Identificador, nombre de un fichero o directorio, con el que lanzó el proceso que se realizó. OPCIONAL</param>
        ''' <param name="paramNombreDelError">Identifica el nombre del error que se produjo. Siempre en inglés. OPCIONAL</param>
        ''' <param name="paramTextoConLaDescripcionDelProblema">Contiene la descripción del problema. Siempre en inglés.</param>
        ''' <returns>Texto en inglés completo con los valores recibidos</returns>
        Protected Friend Shared Function ComponerMensajeParaErrorContent(paramIsValid As Boolean,
                                                                         Optional paramNombreOriginalFicheroDirectorio As String = Nothing,
                                                                         Optional paramNombreDelError As String = Nothing,
                                                                         Optional paramTextoConLaDescripcionDelProblema As String = Nothing) As String

            ' DeclaringType here is always FileCopyRenameBase2024, even when a derived class calls
            ' it. This overload therefore tags every message with the base class name.
            Dim ComponerMensaje As String = ImplementacionValidationResult.ComponerMensajeParaErrorContent(paramIsValid,
                    System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name,
                    paramNombreOriginalFicheroDirectorio, paramNombreDelError, paramTextoConLaDescripcionDelProblema)
            Return ComponerMensaje
        End Function

        ''' <summary>
        ''' Compone un mensaje de error, para los campos ErrorContent de un objeto ValidationResult
        ''' EN INGLES para que la puedan leer las maquinas correctamente
        ''' </summary>
        ''' <param name="paramIsValid">Resultado de la operación</param>
        ''' <param name="paramIdentificacionDelProceso">Nombre de la clase o método que realiza la llamada</param>
        ''' <param name="paramNombreOriginalFicheroDirectorio">Identificador, nombre de un fichero o directorio, con el que lanzó el proceso que se realizó. OPCIONAL</param>
        ''' <param name="paramNombreDelError">Identifica el nombre del error que se produjo. Siempre en inglés. OPCIONAL</param>
        ''' <param name="paramTextoConLaDescripcionDelProblema">Contiene la descripción del problema. Siempre en inglés.</param>
        ''' <returns>Texto en inglés completo con los valores recibidos</returns>
        Protected Friend Shared Function ComponerMensajeParaErrorContent(paramIsValid As Boolean,
                                                                         Optional paramIdentificacionDelProceso As String = Nothing,
                                                                         Optional paramNombreOriginalFicheroDirectorio As String = Nothing,
                                                                         Optional paramNombreDelError As String = Nothing,
                                                                         Optional paramTextoConLaDescripcionDelProblema As String = Nothing) As String

            Dim ComponerMensaje As String = ImplementacionValidationResult.ComponerMensajeParaErrorContent(paramIsValid,
                    paramIdentificacionDelProceso,
                    paramNombreOriginalFicheroDirectorio, paramNombreDelError, paramTextoConLaDescripcionDelProblema)
            Return ComponerMensaje
        End Function

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property
        Private campoDisposedValue As Boolean

        ''' <summary>
        ''' Disposable wrapper.
        ''' </summary>
        ''' <param name="paramQuienMeLLama">Indica quién me llama. TRUE - Llamada a mano o por parte del programador. FALSE: Not defined.</param>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            ' Control de reentrada.
            If Not Me.campoDisposedValue Then
                ' Only an explicit call releases anything. A call with False leaves the object
                ' untouched and not marked as disposed.
                If paramQuienMeLLama Then
                    ' Libera los recursos disponibles para la recolección de elementos no utilizados (administrados) 
                    campoDisposedValue = True

                    ' Elimino el resultado de la validación
                    If ResultadoValidacion IsNot Nothing Then
                        ' After this line ResultadoValidacion returns Nothing and IsValid returns
                        ' False.
                        _ResultadoValidacion = Nothing
                    End If

                    ' Elmino el objeto
                    If ObjetoContenidoUnaParejaFicherosFI IsNot Nothing Then
                        ' The check keeps the holder from being disposed a second time.
                        If ObjetoContenidoUnaParejaFicherosFI.IsDisposed = False Then
                            ObjetoContenidoUnaParejaFicherosFI.Dispose()
                        End If
                        'Dejo el objeto para que el GC lo libere cuando considere
                        ObjetoContenidoUnaParejaFicherosFI = Nothing
                    End If

                End If

            End If
        End Sub

        ''' <summary>
        ''' Disposable wrapper. Invoca al método padre pasando indicando que es una llamda user.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambiar este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean).
            Dispose(True)
            ' This class declares no finalizer. The call keeps the usual pattern for derived
            ' classes that add one.
            GC.SuppressFinalize(Me)
        End Sub
    End Class
End Namespace
