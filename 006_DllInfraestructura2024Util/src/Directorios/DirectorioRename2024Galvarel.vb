Imports System.Diagnostics.CodeAnalysis
Imports System.Globalization
Imports System.Windows.Controls
Namespace Directorios
''' <summary>
''' Command that renames a folder. The old DirectoryInfo supplies the full path, and the new one
''' supplies only its Name, so the folder keeps its parent. ExecuteTrabajo renames only when
''' CanExecute returns True.
''' </summary>
Public Class DirectorioRename2024Galvarel
    Implements Util.Interfaces.ICommandSencilla
    Implements IDisposable

#Region "Campos "
    ''' <summary>
    ''' ReadOnly, so each wrapper is created once in the parameterless constructor. The two
    ''' properties below read and write through these wrappers.
    ''' </summary>
    Private ReadOnly objetoContenidoValorEntradaNombreDirectorioViejoFI As NombreDirectorioDirectoryInfo
    Private ReadOnly objetoContenidoValorEntradaNombreDirectorioNuevoFI As NombreDirectorioDirectoryInfo

#End Region ' Campos 

#Region "Campos privados (propiedades publicas)"


#End Region ' Campos privados (propiedades publicas)


#Region "Propiedades de Acceso a los Campos"
    ''' <summary>
    ''' The setter stores a fresh DirectoryInfo built from value.FullName, so the getter returns a
    ''' different instance from the one assigned. A path equal to the stored one, ignoring case, is
    ''' not replaced.
    ''' </summary>
    Public Property ValorEntradaNombreDirectorioViejoFI As System.IO.DirectoryInfo
        Get
            Return Me.objetoContenidoValorEntradaNombreDirectorioViejoFI.ValorEntradaNombreDirectorioDI
        End Get
        Set(value As System.IO.DirectoryInfo)

            Me.objetoContenidoValorEntradaNombreDirectorioViejoFI.ValorEntradaNombreDirectorioDI = value

        End Set
    End Property
    Public Property ValorEntradaNombreDirectorioNuevoFI As System.IO.DirectoryInfo
        Get
            Return Me.objetoContenidoValorEntradaNombreDirectorioNuevoFI.ValorEntradaNombreDirectorioDI
        End Get
        Set(value As System.IO.DirectoryInfo)

            Me.objetoContenidoValorEntradaNombreDirectorioNuevoFI.ValorEntradaNombreDirectorioDI = value

        End Set
    End Property


#End Region ' Propiedades de Acceso a los Campos


    ''' <summary>
    ''' Constructor sin parámetros.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
        ' Both wrappers must exist before any property is assigned, because the property setters
        ' dereference them without a null check.
        Me.objetoContenidoValorEntradaNombreDirectorioViejoFI = NombreDirectorioDirectoryInfo.CreateNew
        Me.objetoContenidoValorEntradaNombreDirectorioNuevoFI = NombreDirectorioDirectoryInfo.CreateNew

    End Sub

    Public Shared Function CreateNew() As DirectorioRename2024Galvarel
        Return New DirectorioRename2024Galvarel
    End Function
    Public Shared Function Create(paramValorEntradaNombreDirectorioViejoFI As System.IO.DirectoryInfo,
                                  paramValorEntradaNombreDirectorioNuevoFI As System.IO.DirectoryInfo) As DirectorioRename2024Galvarel
        ' The object initializer runs the setters after the parameterless constructor has created
        ' both wrappers.
        Dim newObj As New DirectorioRename2024Galvarel With {
            .ValorEntradaNombreDirectorioViejoFI = paramValorEntradaNombreDirectorioViejoFI,
            .ValorEntradaNombreDirectorioNuevoFI = paramValorEntradaNombreDirectorioNuevoFI
        }
        Return newObj
    End Function

    ''' <summary>
    ''' Constructor SobreCargado.
    ''' </summary>
    Public Sub New(paramValorEntradaNombreDirectorioViejoFI As System.IO.DirectoryInfo,
                   paramValorEntradaNombreDirectorioNuevoFI As System.IO.DirectoryInfo)
        ' Me.New() must run first so the wrappers exist before the two assignments below.
        Me.New()

        ArgumentNullException.ThrowIfNull(paramValorEntradaNombreDirectorioViejoFI, NameOf(paramValorEntradaNombreDirectorioViejoFI))
        ArgumentNullException.ThrowIfNull(paramValorEntradaNombreDirectorioNuevoFI, NameOf(paramValorEntradaNombreDirectorioNuevoFI))
        Me.ValorEntradaNombreDirectorioViejoFI = paramValorEntradaNombreDirectorioViejoFI
        Me.ValorEntradaNombreDirectorioNuevoFI = paramValorEntradaNombreDirectorioNuevoFI

    End Sub


#Region "Implementación de la Interface - GET"
#Region "Campos de la Interface"

    ''' <summary>
    ''' Uso interno si se produce alguna de
    ''' las excepciones de inicio del objeto
    ''' (en el Constructor)
    ''' </summary>
    ''' <returns></returns>
    ''' 
    Public Property ResultadoValidacion As System.Windows.Controls.ValidationResult = New ValidationResult(False, "Proceso [Validate] no ejecutado")


#End Region ' Campos de la Interface

#Region "Propiedades"

    ''' <summary>
    ''' Función que me valida el Objeto
    ''' y por no tener parámetros de entrada
    ''' me permite dos cosas:
    ''' <list type="number">
    ''' <item> la primera es que cumpliría los requerimientos</item>
    ''' <item> la segunda es que a partir de ahora lo voy a validar al crear el objeto</item>
    ''' <item> El atributo [ResultadoValidacion] tiene que ser de sólo lectura (readonly) o privado</item>
    ''' </list>
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Validate() As ValidationResult
        ' Each call rebuilds the result from scratch, so every CanExecute runs the copy-rule
        ' checks again, including their disk existence checks.
        Me.ResultadoValidacion = Me.AuxFuncionValidadora()
        Return Me.ResultadoValidacion
    End Function
    ''' <summary>
    ''' Validates only when no result is stored. The initial result is a non-null False placeholder,
    ''' so until Validate runs, this returns False without validating.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            If Me.ResultadoValidacion Is Nothing Then
                Me.Validate()
                If Me.ResultadoValidacion Is Nothing Then
                    Return False
                End If
            End If
            Return Me.ResultadoValidacion.IsValid
        End Get
    End Property


#End Region ' Propiedades

#End Region ' Implementación de la Interface - GET

#Region "Implementación de la Interface - DO"
    Private Function AuxFuncionValidadora() As ValidationResult
        Dim listaDeProblemasEncontrados As New List(Of String)

        Me.ResultadoValidacion = New ValidationResult(True, Nothing)

        ' The request and the rule are both disposable and live only for this check.
        Using copiarConValidacion As CopiarDirectorioGALVAREL = CopiarDirectorioGALVAREL.CreateNew

            copiarConValidacion.ValorEntradaDirectorioOriginalDI = Me.ValorEntradaNombreDirectorioViejoFI
            copiarConValidacion.ValorEntradaDirectorioDestinoDI = Me.ValorEntradaNombreDirectorioNuevoFI
            ' The old folder goes in as the copy original and the new one as the copy destination.
            copiarConValidacion.ValorEntradaFormaDeHacerlaCopiaE = CopiarDirectorioGALVAREL.FormaDeHacerlaCopiaE.CopiarSoloUnDirectorio

            Using copiarConValidacionRules As CopiarDirectorioValidationRule = CopiarDirectorioValidationRule.CreateNew

                Me.ResultadoValidacion = copiarConValidacionRules.Validate(copiarConValidacion, CultureInfo.CurrentCulture)
                If Not Me.ResultadoValidacion.IsValid Then
                    listaDeProblemasEncontrados.Add(Convert.ToString(Me.ResultadoValidacion.ErrorContent, CultureInfo.CurrentCulture))
                End If
            End Using

        End Using

        Me.ResultadoValidacion = New ValidationResult(True, "Los datos son correctos")
        If listaDeProblemasEncontrados.Count > 0 Then
            Dim textoValidacion As String
            ' Report layout: a header with class, method and local time in long format ("F"), then
            ' the problems. The count line appears only when there is more than one problem.
            Using sw As New System.IO.StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                ' GetCurrentMethod here names AuxFuncionValidadora and its class, not the caller.
                ' The {0,-11} pads each label to 11 characters.
                sw.WriteLine("{0,-11} [{1}]", "Clase", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                sw.WriteLine("{0,-11} [{1}]", "Función", System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("{0,-11} [{1}]", "Fecha local", Date.Now.ToString("F"))
                sw.WriteLine("----")

                sw.WriteLine("PROBLEMAS DE VALIDACION ")
                If listaDeProblemasEncontrados.Count > 1 Then
                    sw.WriteLine("Encontrados  {0}", listaDeProblemasEncontrados.Count)
                End If
                For Each item In listaDeProblemasEncontrados
                    sw.WriteLine(item)
                Next
                sw.Flush()
                textoValidacion = sw.ToString
            End Using
            Me.ResultadoValidacion = New ValidationResult(False, textoValidacion)

        End If

        Return Me.ResultadoValidacion
    End Function

#End Region ' Implementación de la Interface - DO

#Region "AddHandler AND RemoveHandler AND RaiseEvent"

    ''' <summary>
    ''' Use 
    ''' <list type="bullet">
    ''' <item>AddHandler myVar.CanExecuteChanged, AddressOf myFunción o</item>
    ''' <item>AddHandler myVar.CanExecuteChanged, AddressOf myFunción.myFunctionHandler</item>
    ''' </list>
    ''' para emitir un mensaje al subscritor
    ''' </summary>
    Public Event CanExecuteChanged As EventHandler Implements Interfaces.ICommandSencilla.CanExecuteChanged


#End Region ' AddHandler AND RemoveHandler AND RaiseEvent

#Region "Campos"
    ''' <summary>
    ''' Starts True, so the first CanExecute that finds the request invalid raises
    ''' CanExecuteChanged, and a first valid one raises nothing.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True
    Private Const IDENTIFICACION_DEL_PROCESO As String = "Rename Directorio"

#End Region ' Campos

#Region "Inherits ICommand"

    ''' <summary>
    ''' Vuelve a validar y si la devolución
    ''' <list type="bullet">
    ''' <item>Si es !=, informa al [CanExecuteChanged] de esa variación</item>
    ''' <item>Si es =, pasa siguiente instrucción</item>
    ''' </list>
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>El valor de devolución depende de 
    ''' <list type="bullet">
    ''' <item>sí mismo y ANTES el objeto valida [Validate()]</item>
    ''' </list></remarks>
    Public Function CanExecute() As Boolean Implements Interfaces.ICommandSencilla.CanExecute
        Dim resultadoDeVolucion As Boolean
        Me.Validate()
        resultadoDeVolucion = Me.IsValid
        ' Raises the event only when the result differs from the previous call, so repeated
        ' polling does not flood subscribers.
        If Not Object.Equals(Me.campoCanExecuteAnterior, resultadoDeVolucion) Then
            Me.campoCanExecuteAnterior = resultadoDeVolucion
            RaiseEvent CanExecuteChanged(Me, New EventArgs)
        End If

        Return resultadoDeVolucion

    End Function

    Public Sub ExecuteTrabajo() Implements Interfaces.ICommandSencilla.ExecuteTrabajo
        ' When validation fails nothing is renamed, and ResultadoValidacion keeps the validation
        ' failure.
        If Me.CanExecute Then
            Me.ProcesoCambioNombre()
        End If
    End Sub

    ''' <summary>
    ''' ExecuteTrabajo discards the return value, so callers read the rename outcome from
    ''' ResultadoValidacion.
    ''' </summary>
    Private Function ProcesoCambioNombre() As ValidationResult
        Dim resultadoCorrecto As Boolean
        Dim mensajeRetorno As String
        Dim resultadoValidacion As ValidationResult
        Try

            ' DirectoryInfo caches its disk state, and Refresh rereads it before the rename.
            Me.ValorEntradaNombreDirectorioViejoFI.Refresh()
            ' RenameDirectory takes a new name, not a path. Only Name of the new DirectoryInfo is
            ' used, so any other parent in its FullName is ignored.
            Microsoft.VisualBasic.FileIO.FileSystem.RenameDirectory(Me.ValorEntradaNombreDirectorioViejoFI.FullName,
                                                                   Me.ValorEntradaNombreDirectorioNuevoFI.Name)
            resultadoCorrecto = True
            mensajeRetorno = Dll_Infraestructura2024.Util.Interfaces.ImplementacionValidationResult.ComponerMensajeParaErrorContent(
                                resultadoCorrecto,
                                IDENTIFICACION_DEL_PROCESO,
                                Me.ValorEntradaNombreDirectorioViejoFI.FullName,
                                Nothing,
                                String.Format(" Ok. Nombre cambiado por: [{0}] ", Me.ValorEntradaNombreDirectorioNuevoFI.Name))

            resultadoValidacion = New ValidationResult(resultadoCorrecto, mensajeRetorno)

        Catch ex As Exception
            ' Any exception becomes a failed result carrying the exception type and message.
            ' Nothing is rethrown.
            resultadoCorrecto = False
            mensajeRetorno = Dll_Infraestructura2024.Util.Interfaces.ImplementacionValidationResult.ComponerMensajeParaErrorContent(
                                resultadoCorrecto,
                                IDENTIFICACION_DEL_PROCESO,
                                Me.ValorEntradaNombreDirectorioViejoFI.FullName,
                                ex.GetType.ToString,
                                ex.Message)
            resultadoValidacion = New ValidationResult(resultadoCorrecto, mensajeRetorno)


        End Try
        ' Replaces the validation result, so IsValid afterwards reports the rename outcome rather
        ' than the precheck.
        Me.ResultadoValidacion = resultadoValidacion
        Return resultadoValidacion

    End Function

#End Region ' Inherits ICommand

#Region "Implementation Dispouse Pattern"

    ''' <summary>
    ''' Control del estado del Dispose
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Codigo propio del elemento a borrar (Todos los elementos internos)
    ''' </summary>
    ''' <param name="paramQuienMeLLama">
    ''' <list type="bullet">
    '''     <item>
    '''         None (Llamada)[False]
    '''     </item>
    '''     <item>
    '''         Dispose [System.idisposable.Dipose - Sub New(); End Sub](Llamada)[True]
    '''     </item>
    ''' </list>
    ''' 
    ''' </param>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        ' A second Dispose call does nothing.
        If Me.campoDisposedValue Then ' Si ya han llamado el objeto a Dipose, pasamos de él.
            Return ' Objeto ya borrado 
        End If
        ' (1) Si llega aquí es que NO está Borrado
        If Not paramQuienMeLLama Then ' Si ha sido el GC ... por mucho que se empeñe no sabemos nada
            ' Called with False, nothing is cleared and the object is not marked as disposed.
            Return ' El GC ha detectado el Ojeto en las teorias del GC es Basura, para nosotros... NO
        End If
        ' (2) Si ha llegado aquí es que han llamado desde L. 'End Sub': Instrucción System.IDispose 
        Me.campoDisposedValue = True ' El objeto lo voy a Borrar a partir de esta instrucción 

        If Not Me.ResultadoValidacion Is Nothing Then
            Me.ResultadoValidacion = Nothing
        End If
        ' Clearing through the properties goes through the wrappers, which raise
        ' NombreDirectorioChanged when they held a value.
        If Not Me.ValorEntradaNombreDirectorioViejoFI Is Nothing Then
            Me.ValorEntradaNombreDirectorioViejoFI = Nothing
        End If
        If Not Me.ValorEntradaNombreDirectorioNuevoFI Is Nothing Then
            Me.ValorEntradaNombreDirectorioNuevoFI = Nothing
        End If

    End Sub

    Private campoDisposedValue As Boolean

    ''' <summary>
    '''     LIBERACION DE - Recursos No - Administrados
    ''' LIBERACION DE - Recursos Administrados
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

#End Region ' Implementation Dispouse Pattern

End Class
End Namespace
