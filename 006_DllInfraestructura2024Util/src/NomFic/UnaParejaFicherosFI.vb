Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Log

Namespace NomFic

  ''' <summary>
  ''' Clase que guarda Una pareja de ficheros
  '''     - Fichero Viejo
  '''     - Fichero Nuevo
  ''' Se emplea para cambiar una pareja de nombres de ficheros en el disco, o en procesos como escribir un Log con la información del proceso
  ''' Esta clase se usa con el proceso <see cref="UtilFichero.CambioMasivoDePalabras"/> 
  ''' </summary>
  <Serializable()>
  Public Class UnaParejaFicherosFI
    Implements INotifyPropertyChanged, ICloneable, IDisposable
    '' ---------------------------------------------------------------------------
    ''' <summary>
    ''' Evento publico que se añade a la lista de invocación de la colección
    ''' para vincularlo a nuestro evento OnPropertyChanged que se produce cuado
    ''' Elementos añadidos o eliminados
    ''' </summary>
    <NonSerialized()>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Lanza el evento que indica que se ha modificado una propiedad
    ''' </summary>
    ''' <param name="e">argumentos sobre la propiedad que ha sido modificada</param>
    Protected Sub OnPropertyChanged(e As PropertyChangedEventArgs)
      ' Nothing is refused with ArgumentException rather than raising an event with no property
      ' name.
      If e Is Nothing Then Throw New ArgumentException("No se admiten valores Nothing")
      Call Me.OnPropertyChanged(e.PropertyName)
    End Sub
    ''' <summary>
    ''' Lanza el evento que indica que se ha modificado una propiedad
    ''' </summary>
    ''' <param name="nombreDeLaPropiedadChanged">Nombre de la propiedad que se ha modificado</param>
    Protected Sub OnPropertyChanged(<CallerMemberName> Optional nombreDeLaPropiedadChanged As String = Nothing)
      ' CallerMemberName fills in the calling property's name, which is why the setters call this
      ' with no argument. An empty or whitespace name raises no event.
      If Not String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) Then
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
      End If
    End Sub
    '' ---------------------------------------------------------------------------

    ''' <summary>
    ''' Campo de respaldo de la propiedad [ResultadoValidacion]
    ''' </summary>
    Private _ResultadoValidacion As ValidationResult
    ''' <summary>
    ''' Propiedad que indica si la pareja de ficheros se ha podido o no validar
    ''' </summary>
    ''' <returns>Un objeto <see cref="ValidationResult"/></returns>
    ''' <remarks>
    ''' Puede tener estos valores
    ''' <list type="table">
    ''' <item><term>IsValid [True]</term>
    '''         <description>Has sido validado correctamente con el proceso <see cref="Validate"/> </description></item>
    ''' <item><term>IsValid [False]</term>
    '''         <description>Valor que describe el fallo en la validación.</description>
    ''' </item>
    ''' </list>
    ''' </remarks>
    Public Overloads ReadOnly Property ResultadoValidacion As ValidationResult
      Get
        Return Me._ResultadoValidacion
      End Get
    End Property

    ''' <summary>
    ''' Propiedad que indica si la pareja de ficheros se ha podido o no validar
    ''' </summary>
    ''' <returns>Valor para validar la pareja de ficheros</returns>
    ''' <remarks>
    ''' Esta propiedad Always contiene un valor, Nothing valida que el proceso de validación
    ''' no ha sido ejecutado, por tanto, siempre sera un valor con una instancia
    ''' </remarks>
    Friend WriteOnly Property SetResultadoValidacion As ValidationResult
      Set(value As ValidationResult)
        ' Nothing is stored as an invalid "not executed" result. Because Reset passes Nothing,
        ' ResultadoValidacion holds an instance from construction until Dispose clears it.
        If value Is Nothing Then
          Me._ResultadoValidacion = New ValidationResult(False, "Proceso [Validate] de la clase [UnaParejaFicherosFI] no ha sido ejecutado")
        Else
          ' A new ValidationResult is built with the same IsValid and ErrorContent, so the pair
          ' never holds the caller's instance.
          Me._ResultadoValidacion = New ValidationResult(value.IsValid, value.ErrorContent)
        End If
        ' The name is passed explicitly because the caller here is SetResultadoValidacion, while
        ' bound screens read ResultadoValidacion. CallerMemberName would report the wrong name.
        Me.OnPropertyChanged(NameOf(ResultadoValidacion))
      End Set
    End Property

    ''' <summary>
    ''' Objeto que guarda el Fichero Viejo
    ''' </summary>
    ''' <remarks>Es la semilla a partir de la cual se calculan los Renames, Por otro lado, contiene el nombre del fichero original, 
    ''' por tanto es el que existe en el disco, y el nombre que se debe teclear para validar una pareja de ficheros</remarks>
    Public Property FicheroViejoFI As FileInfo
      Get
        Return Me.ObjetoContenidoFicheroViejoFI.NombreFicheroFI
      End Get
      Set(value As FileInfo)
        ' Notification only happens when UtilFichero.Equals reports a different file, so assigning
        ' an equal file again leaves bound screens untouched.
        If Not UtilFichero.Equals(value, Me.ObjetoContenidoFicheroViejoFI.NombreFicheroFI) Then
          Me.ObjetoContenidoFicheroViejoFI.NombreFicheroFI = value
          ' With no argument, CallerMemberName supplies FicheroViejoFI as the property name.
          Me.OnPropertyChanged()
        End If
      End Set
    End Property

    ''' <summary>
    ''' Objeto que guarda el fichero nuevo
    ''' </summary>
    ''' <remarks>Es el fichero que se creara con una modificación en el [FicheroViejo]. 
    ''' No debe existir y no debe ser una pareja de ficheros que tenga el mismo nombre que [FicheroViejo]
    ''' Debe pasar la prueba de Validación ver <see cref="Validate"/>
    ''' </remarks>
    Public Property FicheroNuevoFI As FileInfo
      Get
        Return Me.ObjetoContenidoFicheroNuevoFI.NombreFicheroFI
      End Get
      Set(value As FileInfo)
        If Not UtilFichero.Equals(value, Me.ObjetoContenidoFicheroNuevoFI.NombreFicheroFI) Then
          Me.ObjetoContenidoFicheroNuevoFI.NombreFicheroFI = value
          ' With no argument, CallerMemberName supplies FicheroNuevoFI as the property name.
          Me.OnPropertyChanged()
        End If
      End Set
    End Property

    ''' <summary>
    ''' Objeto que guarda el Fichero Viejo
    ''' </summary>
    ''' <remarks>Es la semilla a partir de la cual se calculan los Renames, Por otro lado, contiene el nombre del fichero original, 
    ''' por tanto es el que existe en el disco, y el nombre que se debe teclear para validar una pareja de ficheros</remarks>
    Private ObjetoContenidoFicheroViejoFI As UnFicheroFI

    ''' <summary>
    ''' Objeto que guarda el fichero nuevo
    ''' </summary>
    ''' <remarks>Es el fichero que se creara con una modificación en el [FicheroViejo]. 
    ''' No debe existir y no debe ser una pareja de ficheros que tenga el mismo nombre que [FicheroViejo]
    ''' Debe pasar la prueba de Validación ver <see cref="Validate"/>
    ''' </remarks>
    Private ObjetoContenidoFicheroNuevoFI As UnFicheroFI

    ''' <summary>
    ''' Indica si la pareja de ficheros se puede o no cambiar, es un semáforo
    ''' </summary>
    ''' <remarks>Se usa con el resultado de la Colección para saber si es posible cambiar
    ''' o no el nombre, ya que el renombrado es una secuencia y no funciona el orden del proceso
    ''' </remarks>
    Public Property SemaforoPuedoCambiarElNombre As Boolean
      Get
        Return Me.campoSemaforoPuedoCambiarElNombre
      End Get
      Set(value As Boolean)
        ' As with the file setters, no event is raised when the value is unchanged.
        If Not Equals(Me.campoSemaforoPuedoCambiarElNombre, value) Then
          Me.campoSemaforoPuedoCambiarElNombre = value
          Me.OnPropertyChanged()
        End If
      End Set
    End Property
    ''' <summary>
    ''' Campo de respaldo del campo [SemaforoPuedoCambiarElNombre]
    ''' </summary>
    Dim campoSemaforoPuedoCambiarElNombre As Boolean

    ''' <summary>
    ''' Constructor que llama a todos los valores por defecto <see cref="Reset"/>
    ''' </summary>
    Public Sub New()
      ' Every other constructor chains to this one, so Reset always runs before any value is
      ' assigned.
      Reset()
    End Sub

    ''' <summary>
    ''' Crea un nuevo objeto ya inicializado por defecto
    ''' </summary>
    ''' <returns>Un objeto <see cref="UnaParejaFicherosFI"/></returns>
    Public Shared Function CreateNew() As UnaParejaFicherosFI
      Return New UnaParejaFicherosFI
    End Function

    ''' <summary>
    ''' Crea un nuevo objeto ya inicializado con los valores de entrada
    ''' </summary>
    ''' <param name="paramFicheroOriginalViejoFI">El fichero a cambiar el nombre</param>
    ''' <param name="paramFicheroGeneradoNuevoFI">El fichero con el nuevo nombre</param>
    ''' <returns>Un objeto <see cref="UnaParejaFicherosFI"/></returns>
    Public Shared Function Create(paramFicheroOriginalViejoFI As FileInfo,
                                  paramFicheroGeneradoNuevoFI As FileInfo) As UnaParejaFicherosFI
      Return New UnaParejaFicherosFI() With {
        .FicheroViejoFI = paramFicheroOriginalViejoFI,
        .FicheroNuevoFI = paramFicheroGeneradoNuevoFI
      }
    End Function

    ''' <summary>
    ''' Constructor que inicializa los valores
    ''' </summary>
    ''' <param name="paramFicheroOriginalViejoFI">El fichero a cambiar el nombre</param>
    ''' <param name="paramFicheroGeneradoNuevoFI">El fichero con el nuevo nombre</param>
    Public Sub New(paramFicheroOriginalViejoFI As FileInfo,
                   paramFicheroGeneradoNuevoFI As FileInfo)
      ' This runs Reset first, so both UnFicheroFI holders exist before the property setters write
      ' into them. Without it the setters would dereference Nothing.
      Me.New()
      ArgumentNullException.ThrowIfNull(paramFicheroOriginalViejoFI, NameOf(paramFicheroOriginalViejoFI))
      ArgumentNullException.ThrowIfNull(paramFicheroGeneradoNuevoFI, NameOf(paramFicheroGeneradoNuevoFI))
      Me.FicheroViejoFI = paramFicheroOriginalViejoFI
      Me.FicheroNuevoFI = paramFicheroGeneradoNuevoFI
    End Sub

    ''' <summary>
    ''' Instancia los valores del objeto a los valores por defecto
    ''' </summary>
    Public Sub Reset()
      ' Fresh holders replace any previous ones, so the file names held before are dropped.
      Me.ObjetoContenidoFicheroViejoFI = UnFicheroFI.CreateNew()
      Me.ObjetoContenidoFicheroNuevoFI = UnFicheroFI.CreateNew()
      ' In a brand-new object the field is already False, so this raises no event. On a reused
      ' object that was True, it notifies.
      Me.SemaforoPuedoCambiarElNombre = False
      ' Nothing becomes the "not executed" invalid result, so IsValid reads False until Validate
      ' runs.
      Me.SetResultadoValidacion = Nothing
    End Sub

    ''' <summary>
    ''' Devuelve el valor por defecto del Objeto 
    ''' </summary>
    ''' <returns>Un objeto <see cref="UnaParejaFicherosFI"/></returns>
    ''' <remarks>Es Sinónimo de <see cref="CreateNew"/></remarks>
    Public Shared Function Empty() As UnaParejaFicherosFI
      Return CreateNew()
    End Function

    ''' <summary>
    ''' Indica si el Objeto tiene o no los valores por defecto
    ''' </summary>
    ''' <returns>True, si es Empty  | False, si tiene valores</returns>
    ''' <remarks>Sinónimo de tener los valores [FicheroViejoFI] y [FicheroNuevoFI] vacíos</remarks>
    Public Function IsEmpty() As Boolean
      ' This is True only when both files are Nothing. A pair with just one file set is not empty.
      If Me.FicheroViejoFI Is Nothing AndAlso Me.FicheroNuevoFI Is Nothing Then
        Return True
      Else
        Return False
      End If
    End Function

    ''' <summary>
    ''' Devuelve un string con el contenido de los objetos a modo informe
    ''' </summary>
    ''' <returns>Los valores de los objetos</returns>
    ''' <remarks>No incluye la validación del objeto, para obtenerla, debe EJECUTARSE en el proceso 
    ''' de validación <see cref="Validate"/></remarks>
    Public Function ToInforme() As String
      Dim ContenidoInformeString As String
      ' Each label is padded on the right to 25 characters by {0,-25}. For example, " - Fichero
      ' [Viejo]   " has 21 characters, so four spaces follow before the colon.
      Using miSW As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
        miSW.WriteLine("----")
        If Me.FicheroViejoFI Is Nothing Then
          miSW.WriteLine("{0,-25}: [{1}]", " - Fichero [Viejo]   ", "PROBLEMA: tiene un valor NULL")
        Else
          miSW.WriteLine("{0,-25}: [{1}]", " - Fichero [Viejo]   ", Me.FicheroViejoFI.FullName)
        End If
        If Me.FicheroNuevoFI Is Nothing Then
          miSW.WriteLine("{0,-25}: [{1}]", " - Fichero [Nuevo]   ", "PROBLEMA: tiene un valor NULL")
        Else
          miSW.WriteLine("{0,-25}: [{1}]", " - Fichero [Nuevo]   ", Me.FicheroNuevoFI.FullName)
        End If
        miSW.WriteLine("{0,-25}: [{1}]", " - PuedoCambiarElNombre ", Me.SemaforoPuedoCambiarElNombre)
        ' ResultadoValidacion is Nothing only after Dispose. Until then it always holds a result.
        If Me.ResultadoValidacion Is Nothing Then
          miSW.WriteLine("{0,-25}: [{1}]", " - ResultadoValidacion", "PROBLEMA: tiene un valor NULL")
        Else
          miSW.WriteLine("{0,-25}", " - ResultadoValidacion")
          miSW.WriteLine("{0,-25}: [{1}]", " -- IsValid ", Me.IsValid)
          If Me.ResultadoValidacion.ErrorContent Is Nothing Then
            miSW.WriteLine("{0,-25}: [{1}]", " -- ErrorContent", "PROBLEMA: tiene un valor NULL")
          Else
            miSW.WriteLine("{0,-25}: [{1}]", " -- ErrorContent   ", Me.ResultadoValidacion.ErrorContent.ToString)
          End If
        End If
        miSW.Flush()
        ContenidoInformeString = miSW.ToString
      End Using
      Return ContenidoInformeString
    End Function

    ''' <summary>
    ''' Ejecuta el test de validación
    ''' </summary>
    ''' <returns>Un objeto <see cref="ValidationResult"/></returns>
    ''' <remarks>Se emplea el objeto <see cref="UnaParejaFicherosFIValidationRule"/> para ejecutar
    ''' la validación, devolviendo con el resultado de la misma el problema o no de la validación
    ''' <list type="bullet">
    ''' <item>Los Ficheros deben existir</item>
    ''' <item>Los nombres de fichero NO pueden ser iguales</item>
    ''' </list>
    ''' </remarks>
    Public Overloads Function Validate() As ValidationResult
      Try
        Using miValidacion As UnaParejaFicherosFIValidationRule = New UnaParejaFicherosFIValidationRule()
          ' The rule's result is stored through SetResultadoValidacion, which builds a new
          ' ValidationResult. The pair keeps its own instance after the rule is disposed at End
          ' Using.
          Me.SetResultadoValidacion = miValidacion.Validate(Me, CultureInfo.CurrentCulture)
        End Using
      Catch ex As Exception
        ' Any exception from the rule becomes an invalid result carrying the exception's message,
        ' so Validate does not throw for a failure inside the rule.
        Me.SetResultadoValidacion = New ValidationResult(False, ex.Message)
      End Try
      ' The semaphore is set after the result, so after Validate it mirrors the last validation.
      ' It is a public property and can still be changed on its own afterwards.
      Me.SemaforoPuedoCambiarElNombre = Me.ResultadoValidacion.IsValid
      Return Me.ResultadoValidacion
    End Function

    ''' <summary>
    ''' Indica si las rutas y ficheros son validos o no
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
      Get
        ' This relies on ResultadoValidacion holding an instance, which is true from construction
        ' until Dispose.
        Return Me.ResultadoValidacion.IsValid
      End Get
    End Property

    ''' <summary>
    ''' Constructor de copia
    ''' </summary>
    ''' <param name="paramObjetoParejaFicherosFI">objeto<see cref="UnaParejaFicherosFI"/> a copiar</param>
    Public Sub New(ByVal paramObjetoParejaFicherosFI As UnaParejaFicherosFI)
      ' Reset must create the holders before the setters below run. A Nothing argument throws
      ' NullReferenceException at the first read of it.
      Me.New()
      Me.FicheroViejoFI = paramObjetoParejaFicherosFI.FicheroViejoFI
      Me.FicheroNuevoFI = paramObjetoParejaFicherosFI.FicheroNuevoFI
      Me.SemaforoPuedoCambiarElNombre = paramObjetoParejaFicherosFI.SemaforoPuedoCambiarElNombre
      ' The result is rebuilt as a new ValidationResult with the same values, so replacing the
      ' copy's result does not affect the source.
      Me.SetResultadoValidacion = paramObjetoParejaFicherosFI.ResultadoValidacion
    End Sub

    ''' <summary>
    ''' Crea una copia fresquita del objeto
    ''' </summary>
    ''' <returns>Un objeto <see cref="UnaParejaFicherosFI"/></returns>
    ''' <remarks>Copia los ficheros, el <see cref="UnaParejaFicherosFI.SemaforoPuedoCambiarElNombre"/> y el resultado de la validación</remarks>
    Public Function Clone() As UnaParejaFicherosFI
      ' The initializer runs after New, so Reset has already created fresh holders and the setters
      ' fill those. The validation result is assigned last, through SetResultadoValidacion, which
      ' makes a new instance.
      Dim clonacionUnaParejaFicherosFI As UnaParejaFicherosFI = New UnaParejaFicherosFI With {
          .FicheroViejoFI = Me.FicheroViejoFI,
          .FicheroNuevoFI = Me.FicheroNuevoFI,
          .SemaforoPuedoCambiarElNombre = Me.SemaforoPuedoCambiarElNombre,
          .SetResultadoValidacion = Me.ResultadoValidacion
        }
      Return clonacionUnaParejaFicherosFI
    End Function

    ''' <summary>
    ''' Devuelve la referencia del propio objeto
    ''' </summary>
    ''' <returns>El mismo objeto <see cref="UnaParejaFicherosFI"/></returns>
    Public Function ObtenerMIReferencia() As Object
      Return Me
    End Function

    ''' <summary>
    ''' Devuelve una copia superficial del objeto
    ''' </summary>
    ''' <returns>Un objeto <see cref="UnaParejaFicherosFI"/></returns>
    Public Overloads Function MemberwiseClone() As Object
      ' This copy shares the two UnFicheroFI holders with the source, so assigning FicheroViejoFI
      ' or FicheroNuevoFI on either object changes both. It also copies the PropertyChanged
      ' handler list as it stands, so handlers already subscribed to the source also receive the
      ' copy's notifications. Use Clone to get a pair with its own holders.
      Return MyBase.MemberwiseClone()
    End Function

    ''' <summary>
    ''' Llama al método  <see cref="Clone"/>
    ''' </summary>
    ''' <returns>Un objeto <see cref="UnaParejaFicherosFI"/></returns>
    ''' <remarks>La necesidad de este método es hacer que el interface IClonable pueda implementarse</remarks>
    Protected Function ClonaMe() As Object
      Return Me.Clone()
    End Function

    ''' <summary>
    ''' Llama al método protegido  <see cref="ClonaMe"/>
    ''' </summary>
    ''' <returns>Un objeto <see cref="UnaParejaFicherosFI"/></returns>
    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
      ' ICloneable.Clone goes through ClonaMe to Clone, so callers using the interface get a copy
      ' with its own holders, not the shared ones that MemberwiseClone gives.
      Return Me.ClonaMe()
    End Function

    '' ---------------------------------------------------------------------------
    ''' <summary>
    ''' Indica si el objeto ya se ha borrado
    ''' </summary>
    ''' <returns>true, si se ha ejecutado el proceso de liberación y destrucción de objetos</returns>
    ''' <remarks>Se emplea <see cref="Dispose(Boolean)"/></remarks>
    Public ReadOnly Property IsDisposed As Boolean
      Get
        Return Me.campoDisposedValue
      End Get
    End Property
    ''' <summary>
    ''' Semáforo para saber cuando se ha ejecutado el borrado y destrucción del objeto
    ''' </summary>
    ''' <remarks>Se emplea <see cref="Dispose(Boolean)"/></remarks>
    Dim campoDisposedValue As Boolean
    ''' <summary>
    ''' Libera y destruye todos los objetos dependientes que se hayan creado
    ''' </summary>
    ''' <param name="paramQuienMeLLama">Quién me llama,
    '''   True : Me invoca el programador. [Dispose({True | False})]
    '''         Es el único modo de ejecutar el código síncrono  
    '''   False: Me invoca el Recolector de basura
    '''           El del sistema, el asíncrono, el automático, el indispensable</param>
    ''' <remarks>Este proceso debe ser Thread safe, lo invocan tanto el destructor síncrono como el asíncrono</remarks>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
      ' Only the first call with True does any work. The flag is set before the cleanup, so a
      ' repeat call returns at once. A call with False does nothing.
      If Not Me.campoDisposedValue Then
        If paramQuienMeLLama Then
          Me.campoDisposedValue = True

          If Me.ResultadoValidacion IsNot Nothing Then
            ' The field is cleared directly instead of through SetResultadoValidacion, which would
            ' turn Nothing into the "not executed" result. After Dispose, ResultadoValidacion is
            ' Nothing and IsValid has no result to read.
            Me._ResultadoValidacion = Nothing
          End If
          If Me.ObjetoContenidoFicheroViejoFI IsNot Nothing Then
            If Not Me.ObjetoContenidoFicheroViejoFI.IsDisposed Then
              Me.ObjetoContenidoFicheroViejoFI.Dispose()
            End If
            ' Once the holders are Nothing, the FicheroViejoFI and FicheroNuevoFI properties have
            ' nothing to read or write through. Dispose must therefore come after the last use of
            ' the pair.
            Me.ObjetoContenidoFicheroViejoFI = Nothing
          End If
          If Me.ObjetoContenidoFicheroNuevoFI IsNot Nothing Then
            If Not Me.ObjetoContenidoFicheroNuevoFI.IsDisposed Then
              Me.ObjetoContenidoFicheroNuevoFI.Dispose()
            End If
            Me.ObjetoContenidoFicheroNuevoFI = Nothing
          End If
          ' This raises PropertyChanged only if the semaphore was True.
          Me.SemaforoPuedoCambiarElNombre = False
        End If
      End If
    End Sub
    ''' <summary>
    ''' Modulo que invoca de forma SINCRONA el proceso de liberación y Destrucción
    ''' </summary>
    ''' <remarks>GC.SuppressFinalize(Me) - Elimina la llamada al garbage collector de este objeto
    ''' </remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

    '' ---------------------------------------------------------------------------
  End Class

  ''' <summary>
  ''' Clase con las reglas de validación para el objeto <see cref="UnaParejaFicherosFI"/>
  ''' </summary>
  <Serializable()>
  Friend Class UnaParejaFicherosFIValidationRule
    Inherits System.Windows.Controls.ValidationRule
    Implements IDisposable
    ''' <summary>
    ''' Campo de respaldo 
    ''' </summary>
    Private _ResultadoValidacion As ValidationResult

    ''' <summary>
    ''' Constructor que deja el resultado de la validación como no ejecutado
    ''' </summary>
    Public Sub New()
      ' The rule starts with the "not executed" invalid result, so IsValid is False before
      ' Validate runs.
      Me.SetResultadoValidacion = Nothing
    End Sub

    ''' <summary>
    ''' Resultado de la validación
    ''' </summary>
    Public Overloads ReadOnly Property ResultadoValidacion As ValidationResult
      Get
        Return Me._ResultadoValidacion
      End Get
    End Property

    ''' <summary>
    ''' Resultado de la validación
    ''' </summary>
    Friend WriteOnly Property SetResultadoValidacion As ValidationResult
      Set(value As ValidationResult)
        If value Is Nothing Then
          Me._ResultadoValidacion = New ValidationResult(False, "Proceso [Validate] de la clase [UnaParejaFicherosFIValidationRule] no ha sido ejecutado")
        Else
          Me._ResultadoValidacion = New ValidationResult(value.IsValid, value.ErrorContent)
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indica si la pareja de ficheros es válida o no
    ''' </summary>
    ''' <remarks>True - is Valid / False - isNot Valid</remarks>
    Public ReadOnly Property IsValid As Boolean
      Get
        ' ResultadoValidacion is Nothing only after Dispose, and that case counts as not valid.
        If Me.ResultadoValidacion Is Nothing Then Return False
        Return Me.ResultadoValidacion.IsValid
      End Get
    End Property

    ''' <summary>
    ''' Ejecuta el test de validación
    ''' </summary>
    ''' <param name="paramValue">El objeto <see cref="UnaParejaFicherosFI"/> que contiene los valores a validar</param>
    ''' <param name="paramCultureInfo">Cultreinfo</param>
    ''' <returns>True - Validación OK | False - Validación KO</returns>
    Public Overrides Function Validate(paramValue As Object, paramCultureInfo As CultureInfo) As ValidationResult
      Dim ResultadoProcesoValidacion As ValidationResult = New ValidationResult(False, "Proceso [Validate] no ejecutado")
      Dim listaDeErroresEncontrados As List(Of String) = New List(Of String)
      ' This starts as a fresh default pair, not Nothing, so the report code below can read its
      ' members even when paramValue was Nothing or the cast failed.
      Dim uneparejafichero As UnaParejaFicherosFI = New UnaParejaFicherosFI
      Try
        ' A missing culture falls back to the current one, so the StringWriter calls below always
        ' have a culture.
        If paramCultureInfo Is Nothing Then paramCultureInfo = CultureInfo.CurrentCulture

        '' ---------------------------------------------------------------------------
        ' Entrada de parámetros: El objeto Debe Existir
        If paramValue Is Nothing Then
          Dim mensaje_error As String
          Using miSW As StringWriter = New StringWriter(paramCultureInfo)
            miSW.WriteLine("ERROR - Regla de negocio, El objeto a validar No puede tener un valor [NULL]")
            miSW.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [CopyRenameUnItemParejaFicherosFI]")
            miSW.WriteLine("y en realidad contiene un valor [Nothing] ")
            miSW.Flush()
            mensaje_error = miSW.ToString
          End Using
          listaDeErroresEncontrados.Add(mensaje_error)
        End If
        '' ---------------------------------------------------------------------------

        '' ---------------------------------------------------------------------------
        ' Conversión en UnaParejaFicherosFI
        If listaDeErroresEncontrados.Count = 0 Then
          Try
            ' CType throws InvalidCastException for any other type. Nothing was already turned
            ' away above, so it never reaches this line.
            uneparejafichero = CType(paramValue, UnaParejaFicherosFI)
          Catch ex As Exception
            Dim mensaje_error As String
            Using miSW As StringWriter = New StringWriter(paramCultureInfo)
              miSW.WriteLine("Problemas de conversión")
              miSW.WriteLine("ERROR - Regla de negocio, El objeto a validar Debe ser sel tipo [UnaParejaFicherosFI]")
              miSW.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [UnaParejaFicherosFI]")
              miSW.WriteLine("Pero contiene un objeto del tipo : {0}", paramValue.GetType)
              miSW.WriteLine("Problema: {0}", ex.Message)
              miSW.Flush()
              mensaje_error = miSW.ToString
            End Using
            listaDeErroresEncontrados.Add(mensaje_error)
          End Try
        End If
        '' ---------------------------------------------------------------------------

        '' ---------------------------------------------------------------------------
        ' Validaciones directas con el objeto
        If listaDeErroresEncontrados.Count = 0 Then
          ' The task is started and waited on at once, so the checks finish before the error count
          ' below is read, and nothing else uses the list meanwhile. An exception inside the task
          ' reaches the outer Catch wrapped in an AggregateException, and that Message is what the
          ' report shows.
          Dim tarea_validar = New Threading.Tasks.Task(Sub()

                                         '' ---------------------------------------------------------------------------
                                         Using miValidacionNomFicString As New UnFicheroFileInfoValidationRule
                                           ' One rule instance checks both files. IsValid is read
                                           ' right after each Validate call, so each test sees
                                           ' only the result for its own file.
                                           miValidacionNomFicString.Validate(uneparejafichero.FicheroViejoFI)
                                           If miValidacionNomFicString.IsValid = False Then
                                             listaDeErroresEncontrados.Add(miValidacionNomFicString.ResultadoValidacion.ErrorContent.ToString)
                                           End If
                                           miValidacionNomFicString.Validate(uneparejafichero.FicheroNuevoFI)
                                           If miValidacionNomFicString.IsValid = False Then
                                             listaDeErroresEncontrados.Add(miValidacionNomFicString.ResultadoValidacion.ErrorContent.ToString)
                                           End If
                                         End Using
                                         '' ---------------------------------------------------------------------------

                                         '' ---------------------------------------------------------------------------
                                         If uneparejafichero.FicheroViejoFI.Exists = False Then
                                           listaDeErroresEncontrados.Add(String.Format("{0} -- {1}",
                                                                                      "Parámetro Nombre [Fichero Viejo] ",
                                                                                      "ERROR - Regla de negocio: El nombre DEBE EXISTIR en el disco"))
                                         End If
                                         ' The new name must be free, so the rename does not
                                         ' collide with a file already on disk.
                                         If uneparejafichero.FicheroNuevoFI.Exists = True Then
                                           listaDeErroresEncontrados.Add(String.Format("{0} -- {1}",
                                                                                       "Parámetro Nombre [Fichero Nuevo] ",
                                                                                       "ERROR - Regla de negocio: El nombre NO PUEDE existir en el disco"))
                                         End If
                                         '' ---------------------------------------------------------------------------

                                         '' ---------------------------------------------------------------------------
                                         If listaDeErroresEncontrados.Count = 0 Then
                                           If Util.Directorios.UtilDirectorios.Equals(uneparejafichero.FicheroViejoFI, uneparejafichero.FicheroNuevoFI) Then
                                             listaDeErroresEncontrados.Add(String.Format("{0} -- {1}",
                                                                                         "Parámetros, [Nombres de Ficheros]",
                                                                                         "ERROR - Regla de negocio: Los Nombres de fichero [Viejo] y [Nuevo] SON IGUALES"))
                                           End If

                                         End If

                                       End Sub)
          tarea_validar.Start()
          tarea_validar.Wait()
        End If
        '' ---------------------------------------------------------------------------

        If listaDeErroresEncontrados.Count > 0 Then
          Dim textoConLaDescripcionDelProblema As String
          Using miSW As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
            miSW.Write("Validacion de Una Pareja de nombres de fichero")
            miSW.Write("Is Valid [False]")
            If uneparejafichero Is Nothing OrElse uneparejafichero.FicheroViejoFI Is Nothing Then
              miSW.Write(" | Viejo [NULL]")
            Else
              ' {0,-45} pads the path on the right to 45 characters. Longer paths are written
              ' whole, not cut. For example, a 30-character path is followed by 15 spaces.
              miSW.Write(" | Viejo [{0,-45}]", uneparejafichero.FicheroViejoFI.FullName)
            End If
            If uneparejafichero Is Nothing OrElse uneparejafichero.FicheroNuevoFI Is Nothing Then
              miSW.Write(" | Nuevo [Null]|")
            Else
              miSW.WriteLine(" | Nuevo [{0,-45}]|", uneparejafichero.FicheroNuevoFI.FullName)
            End If
            For Each item_error_encontrado In listaDeErroresEncontrados
              miSW.WriteLine(item_error_encontrado)
            Next
            miSW.Write("'/Eof")
            miSW.Flush()
            textoConLaDescripcionDelProblema = miSW.ToString
          End Using
          ' ErrorContent carries the whole report: the header plus one line per collected error.
          ResultadoProcesoValidacion = New ValidationResult(False, textoConLaDescripcionDelProblema)
        Else
          Dim textoConLaDescripcionDelProblema As String
          Using miSW As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
            miSW.WriteLine("Is Valid [True.] | Viejo [{0,-45}] | Nuevo..: [{1,-45}] |", uneparejafichero.FicheroViejoFI.FullName, uneparejafichero.FicheroNuevoFI.FullName)
            miSW.Flush()
            textoConLaDescripcionDelProblema = miSW.ToString
          End Using
          ' Only the valid message is wrapped by ComponerMensajeParaErrorContent. The invalid
          ' message above is stored as the raw report text.
          Dim mensajeResultado = ComponerMensajeParaErrorContent(True, Nothing, Nothing, textoConLaDescripcionDelProblema)
          ResultadoProcesoValidacion = New ValidationResult(True, mensajeResultado)
        End If

      Catch ex As Exception
        Dim textoConLaDescripcionDelProblema As String
        Using miSWMSG As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
          miSWMSG.WriteLine()
          miSWMSG.WriteLine("----")
          ' "F" is the full date and time pattern of the current culture.
          miSWMSG.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
          miSWMSG.WriteLine("ERROR {0} > {1} > {2}",
                            System.Reflection.MethodInfo.GetCurrentMethod.Module.Name,
                            System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name,
                            System.Reflection.MethodInfo.GetCurrentMethod.Name)
          miSWMSG.WriteLine("----")
          miSWMSG.WriteLine("Esta clase es una clase de validacion de la clase [CopyRenameUnItemParejaFicherosFI]:")
          miSWMSG.WriteLine("La clase [CopyRenameUnItemParejaFicherosFI] es un ítem de una colección Observable, y se usara en el proceso que realiza un [Rename.Fichero]")
          miSWMSG.WriteLine("También se usa para mostrar la lista de ficheros en los controles [ListView]")
          miSWMSG.WriteLine("")
          miSWMSG.WriteLine("Contiene  dos Objetos FileInfo, uno con el nombre viejo del fichero y el otro con el nombre nuevo")
          miSWMSG.WriteLine(" ¡Atención! Solo contiene y guarda los nombres de los ficheros, pero no cambia nada ni modifica nada de nada.")
          miSWMSG.WriteLine("")
          miSWMSG.WriteLine("Hay una propiedad [SemaforoPuedoCambiarElNombre] que Indica si se puede cambiar el nombre viejo por el nuevo o no.")
          miSWMSG.WriteLine("Se modifica en el proceso de validación, o en procesos exteriores cuando se buscan las colisiones de los nombres.")
          miSWMSG.WriteLine("")
          miSWMSG.WriteLine("La propiedad [ResultadoValidacion] contiene el resultado del proceso de validación")
          miSWMSG.WriteLine("Valid = [True.] ErrorContet = Un texto con los nombres que se han validado")
          miSWMSG.WriteLine("Valid = [False] ErrorContet = Un texto que describe cual es el problema por el que los FileInfo no son validos")
          miSWMSG.WriteLine("")
          miSWMSG.WriteLine("Si se produce una excepción en la propiedad [ResultadoValidacion] tien los siguientes valores")
          miSWMSG.WriteLine("Valid = [False] ErrorContet = Un texto que describe cual es el Error que ha ocurrido")
          miSWMSG.WriteLine("")
          miSWMSG.WriteLine("----")
          miSWMSG.WriteLine("PROBLEMAS")
          miSWMSG.WriteLine("Valores de trabajo de la clase")
          If uneparejafichero Is Nothing OrElse uneparejafichero.FicheroViejoFI Is Nothing Then
            miSWMSG.WriteLine("| Viejo [NULL] |")
          Else
            miSWMSG.WriteLine("| Viejo [{0,-35}]|", uneparejafichero.FicheroViejoFI.FullName)
          End If
          If uneparejafichero Is Nothing OrElse uneparejafichero.FicheroNuevoFI Is Nothing Then
            miSWMSG.WriteLine("| Nuevo [Null] |")
          Else
            miSWMSG.WriteLine("| Nuevo [{0,-35}]|", uneparejafichero.FicheroNuevoFI.FullName)
          End If
          miSWMSG.WriteLine("| PuedoCambiarElNombre [{0,-6}]|", uneparejafichero.SemaforoPuedoCambiarElNombre)
          If uneparejafichero Is Nothing OrElse uneparejafichero.ResultadoValidacion Is Nothing Then
            miSWMSG.WriteLine("| objAvalidar..........[Null|")
          Else
            If uneparejafichero.ResultadoValidacion Is Nothing Then
              miSWMSG.WriteLine("| ResultadoValidacion..[Null|")
            Else
              miSWMSG.WriteLine("| ResultadoValidacion..[Ok|")
              miSWMSG.WriteLine("| IsValid..............[{0,-6}]|", uneparejafichero.ResultadoValidacion.IsValid)
              If uneparejafichero.ResultadoValidacion.ErrorContent Is Nothing Then
                miSWMSG.WriteLine("| ErrorContent.........[Null|")
              Else
                miSWMSG.WriteLine("| ErrorContent.........[{0}|", uneparejafichero.ResultadoValidacion.ErrorContent.ToString)
              End If
            End If
          End If
          miSWMSG.WriteLine("----")
          miSWMSG.WriteLine("Datos del error")
          miSWMSG.WriteLine("Mensaje de error del sistema:")
          If ex Is Nothing Then
            miSWMSG.WriteLine("Problema, el valor de la excepción recibida es Null")
          Else
            If ex.GetType Is Nothing Then
              miSWMSG.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
            Else
              miSWMSG.WriteLine("GetType: [{0}]", ex.GetType.ToString)
            End If
            miSWMSG.WriteLine("Message: [{0}]", ex.Message)
          End If
          miSWMSG.WriteLine()
          miSWMSG.WriteLine("/ Eof")
          miSWMSG.Flush()
          textoConLaDescripcionDelProblema = miSWMSG.ToString
        End Using
        Dim mensajeResultado = ComponerMensajeParaErrorContent(False, Nothing, ex.GetType.ToString, textoConLaDescripcionDelProblema)
        ' Only this exception path writes to the application log. Ordinary rule failures are
        ' returned without logging.
        Using el_log As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
          el_log.WriteEntryError(mensajeResultado)
        End Using
        ResultadoProcesoValidacion = New ValidationResult(False, mensajeResultado)
      End Try
      ' Salida de datos
      Me.SetResultadoValidacion = ResultadoProcesoValidacion
      Return ResultadoProcesoValidacion
    End Function

    ''' <summary>
    ''' Compone el mensaje de salida del proceso de validación
    ''' </summary>
    ''' <param name="paramIsValid">El proceso de validación es OK - True, Hay problemas - False</param>
    ''' <param name="paramNombreOriginalFicheroDirectorio">El nombre de validación del directorio, del fichero</param>
    ''' <param name="paramNombreDelError">El nombre del error que se ha producido</param>
    ''' <param name="paramTextoConLaDescripcionDelProblema">El texto explicativo con el problema</param>
    ''' <returns>Un string con todos los datos de entrada</returns>
    Private Shared Function ComponerMensajeParaErrorContent(paramIsValid As Boolean,
                                                            Optional paramNombreOriginalFicheroDirectorio As String = Nothing,
                                                            Optional paramNombreDelError As String = Nothing,
                                                            Optional paramTextoConLaDescripcionDelProblema As String = Nothing) As String
      ' This delegates to the shared formatter, passing the rule's class name as the source label.
      Dim resu As String = Util.Interfaces.ImplementacionValidationResult.ComponerMensajeParaErrorContent(paramIsValid,
                                                                                                          "UnaParejaFicherosFIValidationRule",
                                                                                                          paramNombreOriginalFicheroDirectorio,
                                                                                                          paramNombreDelError,
                                                                                                          paramTextoConLaDescripcionDelProblema)
      Return resu
    End Function

#Region "IDisposable Support"

    '' ---------------------------------------------------------------------------
    ''' <summary>
    ''' Indica si el objeto ya se ha borrado
    ''' </summary>
    ''' <returns>true, si se ha ejecutado el proceso de liberación y destrucción de objetos</returns>
    ''' <remarks>Se emplea <see cref="Dispose(Boolean)"/></remarks>
    Public ReadOnly Property IsDisposed As Boolean
      Get
        Return Me.campoDisposedValue
      End Get
    End Property
    ''' <summary>
    ''' Semáforo para saber cuando se ha ejecutado el borrado y destrucción del objeto
    ''' </summary>
    ''' <remarks>Se emplea <see cref="Dispose(Boolean)"/></remarks>
    Dim campoDisposedValue As Boolean
    ''' <summary>
    ''' Libera y destruye todos los objetos dependientes que se hayan creado
    ''' </summary>
    ''' <param name="paramQuienMeLLama">Quién me llama,
    '''   True : Me invoca el programador. [Dispose({True | False})]
    '''         Es el único modo de ejecutar el código síncrono  
    '''   False: Me invoca el Recolector de basura
    '''           El del sistema, el asíncrono, el automático, el indispensable</param>
    ''' <remarks>Este proceso debe ser Thread safe, lo invocan tanto el destructor síncrono como el asíncrono</remarks>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
      If Not Me.campoDisposedValue Then
        If paramQuienMeLLama Then
          Me.campoDisposedValue = True

          If Me.ResultadoValidacion IsNot Nothing Then
            Me._ResultadoValidacion = Nothing
          End If
        End If
      End If
    End Sub
    ''' <summary>
    ''' Código añadido por Visual Basic para implementar correctamente el patrón desechable.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

#End Region
    '' ---------------------------------------------------------------------------

  End Class

  ''' <summary>
  ''' Clase Test para el objeto <see cref="UnFicheroFI"/>
  ''' </summary>
  Public Class UnFicheroFI_Test


    ''' <summary>
    ''' Clona el objeto y luego comprueba los resultados de los test de validación de datos
    ''' </summary>
    ''' <returns>Un string con el resultado de las validaciones lógicas</returns>
    Public Function Test() As String
      Dim textoResultado As String
      Using miTexto As New StringWriter()
        Dim Original As UnFicheroFI = UnFicheroFI.CreateNew
        ' The clone and copy checks below all compare against this name.
        Original.SetNombreCompletoFicheroString = "d:/Uno/Dos/Tres.txt"
        miTexto.WriteLine("Original [{0}]", Original.FullName)
        Dim Copiado01 As UnFicheroFI = UnFicheroFI.CreateNew

        miTexto.WriteLine("Iniciando el proceso Copy 01")
        ' Clone is expected to give an object that compares equal to the original but is a
        ' different reference. The reference checks further down expect both.
        Copiado01 = Original.Clone
        miTexto.WriteLine("Copiado01 [{0}]", Original.FullName)
        If UnFicheroFI.Equals(Copiado01, Original) Then
          miTexto.WriteLine("[UnFicheroFI] - Copiado01 -  Iguales [True]   - OK ")
        Else
          miTexto.WriteLine("[UnFicheroFI] - Copiado01 -  Iguales [False]  - ERROR")
        End If
        If UtilFichero.Equals(Copiado01.NombreFicheroFI, Original.NombreFicheroFI) Then
          miTexto.WriteLine("[UtilFichero] - Copiado01 -  Iguales [True]   - OK ")
        Else
          miTexto.WriteLine("[UtilFichero] - Copiado01 -  Iguales [False]  - ERROR")
        End If
        miTexto.WriteLine()
        miTexto.WriteLine("-----------------------------------")
        Dim Copiado02 As UnFicheroFI = UnFicheroFI.CreateNew
        miTexto.WriteLine("Iniciando el proceso Copy 02")
        ' The MemberwiseClone copy is expected to compare equal and to be a distinct reference
        ' from both Original and Copiado01.
        Copiado02 = Original.MemberwiseClone
        If UnFicheroFI.Equals(Copiado02, Original) Then
          miTexto.WriteLine("[UnFicheroFI] - Copiado02 -  Iguales [True]   - OK ")
        Else
          miTexto.WriteLine("[UnFicheroFI] - Copiado02 -  Iguales [False]  - ERROR")
        End If
        If UtilFichero.Equals(Copiado02.NombreFicheroFI, Original.NombreFicheroFI) Then
          miTexto.WriteLine("[UtilFichero] - Copiado02 -  Iguales [True]   - OK ")
        Else
          miTexto.WriteLine("[UtilFichero] - Copiado02 -  Iguales [False]  - ERROR")
        End If
        miTexto.WriteLine()
        If Original.Equals(Copiado02) Then
          miTexto.WriteLine("original.Equals(copiado02) -  Iguales  [True]   - OK ")
        Else
          miTexto.WriteLine("original.Equals(copiado02) -  Iguales  [False]   - ERROR ")
        End If
        ' VB allows = on these objects only if UnFicheroFI defines that operator. This check
        ' expects it to agree with Equals.
        If Original = Copiado02 Then
          miTexto.WriteLine("Equals - original = copiado02 - Iguales  [True]   - OK ")
        Else
          miTexto.WriteLine("Equals - original = copiado02 - Iguales  [False]   - ERROR ")
        End If
        miTexto.WriteLine()
        miTexto.WriteLine("-----------------------------------")
        If Copiado01 Is Original Then
          miTexto.WriteLine("copiado01 Is original - Tienen la misma referencia - [True]   - ERROR ")
        Else
          miTexto.WriteLine("copiado01 Is original - Tienen la misma referencia - [False]  - OK ")
        End If
        If ReferenceEquals(Copiado01, Original) Then
          miTexto.WriteLine("ReferenceEquals - copiado01, original - Tienen la misma referencia - [True]   - ERROR ")
        Else
          miTexto.WriteLine("ReferenceEquals - copiado01, original - Tienen la misma referencia -  [False]    - OK ")
        End If
        miTexto.WriteLine()
        If Copiado02 Is Original Then
          miTexto.WriteLine("copiado02 Is original - Tienen la misma referencia -  [True]   - ERROR ")
        Else
          miTexto.WriteLine("copiado02 Is original - Tienen la misma referencia -  [False]    - OK ")
        End If
        If Copiado02 Is Copiado01 Then
          miTexto.WriteLine("copiado02 Is copiado01 - Tienen la misma referencia -  [True]   - ERROR ")
        Else
          miTexto.WriteLine("copiado02 Is copiado01 - Tienen la misma referencia -  [False]    - OK ")
        End If

        miTexto.WriteLine()
        miTexto.WriteLine("-----------------------------------")
        ' The report ends with the original's own validation result, read straight after Validate.
        Original.Validate()
        miTexto.WriteLine("Valid [{0}] ", Original.ResultadoValidacion.IsValid)
        miTexto.WriteLine("{0}", Original.ResultadoValidacion.ErrorContent.ToString)

        miTexto.Flush()
        textoResultado = miTexto.ToString
      End Using
      Return textoResultado
    End Function

  End Class

End Namespace
