Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Lanzar

Namespace NomFic
    ''' <summary>
    ''' Rename command that validates before running and reports every outcome through
    ''' ResultadoValidacion instead of throwing. Validation failures leave the file untouched, and
    ''' rename errors become an invalid result.
    ''' </summary>
    Public Class FileRename2024Galvarel
        Implements ICommandSencilla
        Implements IDisposable

        Private objetoContenidoValorEntradaNombreFicheroViejoFI As NombreFicheroFileInfo
        Private objetoContenidoValorEntradaNombreFicheroNuevoFI As NombreFicheroFileInfo

        ''' <summary>
        ''' Returns the wrapper's own FileInfo, not a copy. The setter stores a new FileInfo built
        ''' from value.FullName, so state cached in the caller's object is not carried over; Nothing
        ''' is stored as Nothing.
        ''' </summary>
        Public Property ValorEntradaNombreFicheroViejoFI As System.IO.FileInfo
            Get
                Return objetoContenidoValorEntradaNombreFicheroViejoFI.ValorEntradaNombreFicheroFI
            End Get
            Set(value As System.IO.FileInfo)
                objetoContenidoValorEntradaNombreFicheroViejoFI.ValorEntradaNombreFicheroFI = value
            End Set
        End Property

        Public Property ValorEntradaNombreFicheroNuevoFI As System.IO.FileInfo
            Get
                Return objetoContenidoValorEntradaNombreFicheroNuevoFI.ValorEntradaNombreFicheroFI
            End Get
            Set(value As System.IO.FileInfo)
                objetoContenidoValorEntradaNombreFicheroNuevoFI.ValorEntradaNombreFicheroFI = value
            End Set
        End Property

        ''' <summary>
        ''' Until Validate runs, IsValid is False with a "not executed" message.
        ''' </summary>
        Protected Sub New()
            ResultadoValidacion = New ValidationResult(False, "[File Rename] Proceso [Validate] no ejecutado")

            objetoContenidoValorEntradaNombreFicheroViejoFI = NombreFicheroFileInfo.CreateNew
            objetoContenidoValorEntradaNombreFicheroNuevoFI = NombreFicheroFileInfo.CreateNew
        End Sub

        Public Shared Function CreateNew() As FileRename2024Galvarel
            Return New FileRename2024Galvarel
        End Function

        ''' <summary>
        ''' Arguments go through the property setters, so each is stored as a fresh FileInfo on the
        ''' same path.
        ''' </summary>
        Public Shared Function Create(paramValorEntradaNombreFicheroViejoFI As System.IO.FileInfo, paramValorEntradaNombreFicheroNuevoFI As System.IO.FileInfo) As FileRename2024Galvarel
            Dim resultado As FileRename2024Galvarel = New FileRename2024Galvarel With {
                    .ValorEntradaNombreFicheroViejoFI = paramValorEntradaNombreFicheroViejoFI,
                    .ValorEntradaNombreFicheroNuevoFI = paramValorEntradaNombreFicheroNuevoFI}

            Return resultado
        End Function

        Public Sub New(paramValorEntradaNombreFicheroViejoFI As System.IO.FileInfo, paramValorEntradaNombreFicheroNuevoFI As System.IO.FileInfo)
            Me.New()

            ArgumentNullException.ThrowIfNull(paramValorEntradaNombreFicheroViejoFI, NameOf(paramValorEntradaNombreFicheroViejoFI))
            ArgumentNullException.ThrowIfNull(paramValorEntradaNombreFicheroNuevoFI, NameOf(paramValorEntradaNombreFicheroNuevoFI))

            ValorEntradaNombreFicheroViejoFI = paramValorEntradaNombreFicheroViejoFI
            ValorEntradaNombreFicheroNuevoFI = paramValorEntradaNombreFicheroNuevoFI
        End Sub

#Region "Interface Validas"
        Public Property ResultadoValidacion As ValidationResult

        ''' <summary>
        ''' Valida TODO el objeto completo
        ''' </summary>
        Public Function Validate() As ValidationResult
            ResultadoValidacion = AuxFuncionValidadora()

            Return ResultadoValidacion
        End Function

        Public ReadOnly Property IsValid As Boolean
            Get
                Return ResultadoValidacion.IsValid
            End Get
        End Property

        ''' <summary>
        ''' Collects every failing rule instead of stopping at the first, so one message lists all
        ''' problems. The old name must pass NombreFicheroFileInfoValidationRule and exist on disk;
        ''' the new name must pass the rule and not exist.
        ''' </summary>
        Private Function AuxFuncionValidadora() As ValidationResult
            Dim auxListaResultados As New List(Of String)

            'No se puede usar Me.Validate ya que ese valida TODAS las propiedades de Objeto y este redefine
            ResultadoValidacion = New ValidationResult(False, "[File Rename] Proceso [auxValidate] no ejecutado")


            'Validación ValorEntradaNombreFicheroViejoFI. ControlNombreFicheroFileInfo y la
            'alli se incluyen las reglas de negocio anteriores

            Using objOVRN = New NombreFicheroFileInfoValidationRule
                objOVRN.Validate(ValorEntradaNombreFicheroViejoFI)

                If Not objOVRN.IsValid Then
                    auxListaResultados.Add((objOVRN.ResultadoValidacion.ErrorContent).ToString)
                End If
            End Using

            ' Reglas de negocio: EL FICHERO A MOVER DEBE EXISTIR físicamente en el directorio.
            ValorEntradaNombreFicheroViejoFI.Refresh()
            If Not ValorEntradaNombreFicheroViejoFI.Exists Then
                ' Exists is read from FileInfo's cached state, filled at its first query and
                ' renewed only by Refresh. Both names are refreshed before their check, so each
                ' validation sees the disk as it is now.
                auxListaResultados.Add(String.Format("{0} -- {1}", "Parámetro Nombre Fichero Viejo ", "ERROR - Regla de negocio: El nombre nuevo del viejo DEBE EXISTIR en el disco"))
            End If

            'Validación ValorEntradaNombreFicheroNuevoFI. ControlNombreFicheroFileInfo y la
            'alli se incluyen las reglas de negocio anteriores

            Using objOVRN = New NombreFicheroFileInfoValidationRule
                objOVRN.Validate(ValorEntradaNombreFicheroNuevoFI)

                If Not objOVRN.IsValid Then
                    auxListaResultados.Add((objOVRN.ResultadoValidacion.ErrorContent).ToString)
                End If
            End Using

            ' Reglas de negocio: EL FICHERO NO PUEDE EXISTIR físicamente en el directorio.
            ValorEntradaNombreFicheroNuevoFI.Refresh()
            If ValorEntradaNombreFicheroNuevoFI.Exists Then
                auxListaResultados.Add(String.Format("{0} -- {1}", "Parámetro Nombre Fichero Nuevo ", "ERROR - Regla de negocio: El nombre nuevo del fichero NO PUEDE existir en el disco"))
            End If

            'Casos particularizados a este objeto. Los parametros Nombres de Ficheros
            'no pueden ser iguales 
            If ValorEntradaNombreFicheroViejoFI IsNot Nothing AndAlso ValorEntradaNombreFicheroNuevoFI IsNot Nothing Then

                If String.Equals(ValorEntradaNombreFicheroViejoFI.FullName.ToUpper, ValorEntradaNombreFicheroNuevoFI.FullName.ToUpper) Then
                    auxListaResultados.Add(String.Format("{0} -- {1}", "Parámetros, Nombre de Fichero", "ERROR - Regla de negocio: Los Nombres de fichero viejo y nuevo SON IGUALES"))
                End If
            End If

            ' Starts valid and turns invalid only when at least one message was collected.
            Dim auxResultadoValidacion = ValidationResult.ValidResult

            If auxListaResultados.Count > 0 Then
                Dim auxMensajeError As String

                Using auxSW = New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)

                    auxSW.WriteLine("----")
                    ' Labels are left-aligned in 11 columns. For example, "Clase" is followed by
                    ' seven spaces and then "[FileRename2024Galvarel]". The count line below appears
                    ' only with two or more problems.
                    auxSW.WriteLine("{0,-11} [{1}]", "Clase", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    auxSW.WriteLine("{0,-11} [{1}]", "Función", System.Reflection.MethodBase.GetCurrentMethod().Name)
                    auxSW.WriteLine("{0,-11} [{1}]", "Fecha local", Date.Now.ToString("F"))
                    auxSW.WriteLine("----")

                    auxSW.WriteLine("PROBLEMAS DE VALIDACION ")

                    If auxListaResultados.Count > 1 Then
                        auxSW.WriteLine("Encontrados  {0}", auxListaResultados.Count)
                    End If

                    For Each itemMensaje In auxListaResultados
                        auxSW.WriteLine(itemMensaje)
                    Next

                    auxSW.Flush()
                    auxMensajeError = auxSW.ToString()
                End Using

                auxResultadoValidacion = New ValidationResult(False, auxMensajeError)
            End If

            ' The property and the return value are the same object, so callers may use either.
            ResultadoValidacion = auxResultadoValidacion

            'Necesrio redefinir ResultadoValidacion se apunta al final hay que redefinirlo
            Return auxResultadoValidacion
        End Function

#End Region

#Region "Interface ICommandSencilla [Execute][CanExecute]"
        Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged

        Private campoCanExecuteAnterior As Boolean = True
        ''' <summary>
        ''' Validates on every call, so each query reads the disk and overwrites
        ''' ResultadoValidacion. The event fires only when the answer changes. The previous value
        ''' starts True, so the first invalid answer raises it and a first valid one does not.
        ''' </summary>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Dim auxCanExecuteResult As Boolean = True

            Validate()

            auxCanExecuteResult = IsValid


            If Not Object.Equals(campoCanExecuteAnterior, auxCanExecuteResult) Then
                campoCanExecuteAnterior = auxCanExecuteResult

                RaiseEvent CanExecuteChanged(Me, New EventArgs)
            End If

            Return auxCanExecuteResult
        End Function

        ''' <summary>
        ''' Por la definición de la propiedad ResultadoValidacion Cuando termina la ejecución 
        ''' contiene (IsValid) true o false dependiendo del resultado.
        ''' Como es obvio esta propiedad solo es útil cuando se llama expresamente a Execute()
        ''' </summary>
        ''' <remarks>
        ''' Es obvio que comprueba primero  CanExecute
        ''' </remarks>
        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo

            ' When CanExecute is False nothing is renamed and ResultadoValidacion keeps the
            ' validation messages. When it is True the rename result replaces them.
            If CanExecute() Then
                ProcesoCambioNombre()
            End If

        End Sub
#End Region

#Region "Auxiliares"
        Private Sub AuxDisparararErrorExecute()
            Dim auxMensaje As String
            auxMensaje = ResultadoValidacion.ErrorContent.ToString

            Using ObjetoLogErrores = New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                '  No usamos el retorno
                ObjetoLogErrores.WriteEntryError(auxMensaje, "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_07_NomFic\FileInfo\FileRename2024Galvarel.vb")
            End Using
            WpfLanzarNotepad.MostarTextoToNotePad(auxMensaje)
            Throw New ArgumentException(auxMensaje)
        End Sub
#End Region

#Region "ComponerMensajeParaErrorContent"
        ''' <summary>
        ''' Same as the base helper, with the action fixed to "Rename Fichero".
        ''' </summary>
        Public Shared Function ComponerMensajeParaErrorContent(paramIsValid As Boolean, Optional paramNombreOriginalFicheroDirectorio As String = Nothing, Optional paramNombreDelError As String = Nothing, Optional paramTextoConLaDescripcionDelProblema As String = Nothing) As String
            Return ImplementacionValidationResult.ComponerMensajeParaErrorContent(paramIsValid, "Rename Fichero", paramNombreOriginalFicheroDirectorio, paramNombreDelError, paramTextoConLaDescripcionDelProblema)
        End Function
#End Region

#Region "FileRename"
        ''' <summary>
        ''' Every exception from the rename, including the disk changing after validation, ends as
        ''' an invalid result carrying the exception type and message. Nothing is rethrown from
        ''' here.
        ''' </summary>
        Private Function ProcesoCambioNombre() As ValidationResult

            Dim auxIsValid As Boolean = False
            Dim memoMensaje As String = ComponerMensajeParaErrorContent(auxIsValid, Nothing, Nothing, "Proceso aun no se ha ejecutado")

            Dim auxValidationResult As New ValidationResult(auxIsValid, memoMensaje)

            Try
                ' Refresh renews the state cached during validation. MoveFile itself works from
                ' FullName only.
                ValorEntradaNombreFicheroViejoFI.Refresh()

                ' The new FileInfo's full path is passed, so the file ends at the same path that
                ' validation checked for the new FileInfo.
                Microsoft.VisualBasic.FileIO.FileSystem.MoveFile(ValorEntradaNombreFicheroViejoFI.FullName, ValorEntradaNombreFicheroNuevoFI.FullName)

                auxIsValid = True

                memoMensaje = ComponerMensajeParaErrorContent(auxIsValid, ValorEntradaNombreFicheroViejoFI.FullName, Nothing, String.Format("Ok. Nombre cambiado por: [{0}] ", ValorEntradaNombreFicheroNuevoFI.Name))
                auxValidationResult = New ValidationResult(auxIsValid, memoMensaje)

            Catch ex As Exception

                auxIsValid = False
                memoMensaje = ComponerMensajeParaErrorContent(auxIsValid, ValorEntradaNombreFicheroViejoFI.FullName, ex.GetType.ToString(), ex.Message)

                auxValidationResult = New ValidationResult(auxIsValid, memoMensaje)

            End Try

            ResultadoValidacion = auxValidationResult

            Return auxValidationResult
        End Function
#End Region

#Region "Interface IDisposable"

        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            'Patrón para implementar el destructor no hay que retocarlo si no es necesario. 
            'Si hay unos pocos recursos no administrados grabados en el objeto esto es MAS que suficiente
            'Si hay muchos recursos no administrados grabados en el objeto querrá decir que deberían de estar encapsulados (lista de pedidos por ejemplo va mejor de clase)
            'El anterior sería un caso que habría que retocar la clase. Para hacerlo miramos en la definición del patrón.

            'Con esto nos curamos en salud cuando nos llamen varias veces
            If Not IsDisposed Then

                ' The disposed flag is set only on this branch. Clearing the properties empties
                ' the wrappers' FileInfo but does not dispose the wrappers. After Dispose
                ' ResultadoValidacion is Nothing, so IsValid would throw NullReferenceException.
                If paramQuienMeLLama Then
                    'Libera recursos administrados cuando nos llaman explicitamente Dispose()

                    campoDisposedValue = True
                    'sobra con poner ObjetoInterno = null ya se encarga Microsoft de liberar los recursos administrados
                    If Not ResultadoValidacion Is Nothing Then ResultadoValidacion = Nothing
                    If Not ValorEntradaNombreFicheroViejoFI Is Nothing Then ValorEntradaNombreFicheroViejoFI = Nothing
                    If Not ValorEntradaNombreFicheroNuevoFI Is Nothing Then ValorEntradaNombreFicheroNuevoFI = Nothing

                Else
                    'Libera recursos administrados cuando llama el GC

                    'Este ejemplo NO TIENE mas recursos administrados a liberar cuando el GC llama al Dispose
                End If

            End If

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            'No tocar de aquí; Pasarle a Dispose(Boolean paramQuienMeLLama):Void el valor de True porque soy yo quien realiza la llamada a Dispose.
            Dispose(True)

            'Si lleva Destructor entonces SuperessFinalice
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
