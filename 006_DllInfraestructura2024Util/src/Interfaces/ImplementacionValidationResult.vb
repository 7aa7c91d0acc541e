Imports System.Reflection
Imports System.Windows.Controls

Namespace Interfaces
''' <summary>
''' Clase que se usa para los procesos de validación en formularios<BR/>
''' </summary>
Public Class ImplementacionValidationResult
  Implements IDisposable

#Region "Constructores"
  Public Shared Function CreateNew() As ImplementacionValidationResult
    Return New ImplementacionValidationResult()
  End Function
  ''' <summary>
  ''' Constructor por defecto
  ''' </summary>
  ''' <remarks> 
  ''' El constructor por defecto siempre devolverá (Is Valid) <br/>
  ''' crea un ValidationResult True y con el texto vacío<br/>
  ''' </remarks>
  Protected Sub New()
    ' The parameterless constructor is protected and always yields a valid result with empty
    ' content. CreateNew is the public way to get one.
    _ResultadoValidacion = New ValidationResult(True, "")
    ' campoMutex is Shared, so this line and Dispose clear it for every instance at once.
    campoMutex = Nothing
  End Sub

  ''' <summary>
  ''' Establece el resultado de la validación<br/>
  ''' porque ha fallado o ha ido bien
  ''' </summary>
  ''' <param name="paramIsValid">Resultado de la validación</param>
  ''' <param name="paramNombreDelFicheroFI">Fichero que se trata de validar</param>
  ''' <param name="paramIdentificacion">Identificación del proceso</param>
  ''' <param name="paramNombreDelError">nombre del error que se produce</param>
  ''' <param name="paramTextoConLaDescripcion">Texto descriptivo del error</param>
  Public Sub New(paramIsValid As Boolean, paramNombreDelFicheroFI As System.IO.FileInfo,
                  Optional paramIdentificacion As String = "", Optional paramNombreDelError As String = "",
                  Optional paramTextoConLaDescripcion As String = "")
    Dim resultado As String = Nothing
    ' paramNombreDelFicheroFI must not be Nothing, because its FullName is read here. The full
    ' path, not just the file name, goes into the message.
    resultado = ComponerMensajeParaErrorContent(paramIsValid, paramIdentificacion, paramNombreDelFicheroFI.FullName, paramNombreDelError, paramTextoConLaDescripcion)
    _ResultadoValidacion = New ValidationResult(paramIsValid, resultado)
  End Sub

  ''' <summary>
  ''' Genera un modelo de texto para una validación que se debe poder generar tanto para una generación
  ''' como para un recuperación<br/>
  ''' Se usa en los procesos de exportación e importación de ficheros, donde se necesita
  ''' guardar el contenido de una validación para un proceso de exportación
  ''' </summary>
  ''' <param name="paramIsValid">Resultado de la validación</param>
  ''' <param name="paramIdentificacionDelProceso">Identificación del proceso</param>
  ''' <param name="paramNombreOriginalFicheroDirectorio">Fichero o directorio que se trata de validar </param>
  ''' <param name="paramNombreDelError">nombre del error que se produce </param>
  ''' <param name="paramTextoConLaDescripcionDelProblema">Texto descriptivo del error </param>
  ''' <returns>El texto compuesto para ErrorContent</returns>
  Public Shared Function ComponerMensajeParaErrorContent(paramIsValid As Boolean,
          Optional paramIdentificacionDelProceso As String = Nothing, Optional paramNombreOriginalFicheroDirectorio As String = Nothing,
          Optional paramNombreDelError As String = Nothing, Optional paramTextoConLaDescripcionDelProblema As String = Nothing) As String
    Dim resultado As String = Nothing
    resultado = Log.TextoInformativoLog.ComponerMensajeParaErrorContent(paramIsValid, paramIdentificacionDelProceso, paramNombreOriginalFicheroDirectorio,
                                                          paramNombreDelError, paramTextoConLaDescripcionDelProblema)
    Return resultado
  End Function


#End Region

#Region "Campos Privados Manualmente"
  ''' <summary>
  ''' Valor del campo privado <c>_ResultadoValidacion</c>
  ''' </summary>
  <CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>
  Private _ResultadoValidacion As ValidationResult

  ''' <summary>
  ''' Valor del campo <c>campoMutex</c> usado para generar un Mutex en solo en [Not use]
  ''' </summary>
  Protected Shared campoMutex As System.Threading.Mutex = Nothing
#End Region

  ''' <summary>
  ''' Almacena el resultado de la validación<br/>
  ''' use [IsValid] para saber su estado
  ''' </summary>
  Public ReadOnly Property ResultadoValidacion As ValidationResult
    Get
      Return _ResultadoValidacion
    End Get
  End Property
  ''' <summary>
  ''' Objeto que almacena el resultado de la validación<br/>
  ''' </summary>
  Public WriteOnly Property SetResultadoValidacion As ValidationResult
    Set(Value As ValidationResult)
      If Value Is Nothing Then
        ' GetCurrentMethod runs inside this setter, so the message always names
        ' ImplementacionValidationResult, even when the instance is a derived class.
        _ResultadoValidacion = New ValidationResult(False, $"Proceso [Validate] de la clase [{System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name}] no ha sido ejecutado")
      Else
        ' Copies IsValid and ErrorContent into a new ValidationResult instead of keeping the
        ' caller's object.
        _ResultadoValidacion = New ValidationResult(Value.IsValid, Value.ErrorContent)
      End If
    End Set
  End Property
  ''' <summary>
  ''' Resultado del proceso de validación
  ''' </summary>
  Public ReadOnly Property IsValid As Boolean
    Get
      ' Reads False if the result is ever Nothing, though both constructors and the setter always
      ' assign one.
      If (Me.ResultadoValidacion Is Nothing) Then
        Return False
      Else
        Return Me.ResultadoValidacion.IsValid
      End If
    End Get
  End Property

#Region "IDisposable Support"
  Public ReadOnly Property IsDisposed As Boolean
    Get
      Return campoDisposedValue
    End Get
  End Property
  Private campoDisposedValue As Boolean
  Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
    If Not Me.campoDisposedValue Then
      Me.campoDisposedValue = True
      If paramQuienMeLLama Then
        If (campoMutex Is Nothing = False) Then
          campoMutex = Nothing
        End If
      End If
    End If
  End Sub
  ' Visual Basic agrega este código para implementar correctamente el modelo descartable.
  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region

End Class
End Namespace
