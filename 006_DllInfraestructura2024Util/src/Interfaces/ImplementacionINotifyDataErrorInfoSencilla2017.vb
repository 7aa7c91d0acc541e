' Keeps one error record (key, multi-line report, one-line summary, severity and validity flag)
' and exposes it to WPF bindings through INotifyDataErrorInfo. ErrorAdd is the only path that
' raises ErrorsChanged, and it does so only when at least one stored value really differs, while
' Reset and the copy constructor assign silently. The shared FabricaTextoErrores maps a
' KeyMensajesErrorE value to Spanish text, a severity and a validity flag. It writes a block
' report, asks ComponerTextoLineaCortaError for the one-line summary, and loads both into a fresh
' instance through ErrorAdd. HasErrors reads only the key string, HasWarning only the severity,
' and GetErrors only the multi-line text.
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Windows.Automation.Peers

Namespace Interfaces
''' <summary>
''' Clase la implementación de la Interface GERNERICA INotifyDataErrorInfo
''' </summary>
''' <remarks>
''' No tiene implementadas todas las propiedades y métodos de la interface  [INotifyDataErrorInfo],
''' sino que tiene un conjunto de propiedades y métodos a mi manera, sencilla y personalizados, pero con <br/>
''' la finalidad de implementar el estándar [INotifyDataErrorInfo]  que se usa en los procesos de validación y de errores<br/> 
''' dentro de los formularios de WPF (Windows Presentation Foundation). En una Dll para que se use en otra aplicación.<br/> 
''' </remarks>
Public Class ImplementacionINotifyDataErrorInfoSencilla2017
  Implements IDisposable
  Implements INotifyDataErrorInfo

  ''' <summary>
  ''' Enumerado con los tipos de mensajes de error mas usuales en ficheros
  ''' </summary>
  Public Enum KeyMensajesErrorE
    ''' <summary>
    ''' FabricaTextoErrores treats None as a valid result and stores its name, and HasErrors treats
    ''' the literal text "None" as no error, so renaming this member changes both behaviours.
    ''' </summary>
    None
    CadenaFileStringNullEmptyWhiteSpace
    ''' <summary>
    ''' Member names reach ErrorClave and the report text through ToString, so renaming any member
    ''' changes the stored keys and the written messages.
    ''' </summary>
    ArgumentNullException
    ArgumentException
    FormatException
    PathTooLongException
    NotSupportedException
    FileNotFoundException
    DirectoryNotFoundException
    IOException
    FileAttributesSystem
    FileAttributesHidden
    FileVacioWarning
    FileAttributesReadOnly
    SecurityException
    UnauthorizedAccessException
    ''' <summary>
    ''' Referenced as KeyMensajesErrorE.Exception in the factory, where it is the generic
    ''' Error-level case.
    ''' </summary>
    [Exception]
  End Enum

#Region "Campos Privados Manualmente"
  ''' <summary>
  ''' These initial values are the same ones Reset restores, so a new instance and a reset instance
  ''' look identical.
  ''' </summary>
  Private campoErrorClave As String = String.Empty
  Private campoErrorDescripcionMultilinea As String = String.Empty
  Private campoErrorDescripcionCorta As String = String.Empty
  Private campoEventLogEntryType As EventLogEntryType = EventLogEntryType.Information
  ''' <summary>
  ''' A new instance therefore reports IsValid = False while HasErrors is also False, because the
  ''' key is empty.
  ''' </summary>
  Private campoIsValid As Boolean = False
#End Region

#Region "Propiedades Encapsuladas"
  ''' <summary>
  ''' <code>
  ''' EventLogEntryType.Information
  ''' EventLogEntryType.Warning
  ''' EventLogEntryType.Error 
  ''' </code>
  ''' </summary>
  Public Property EventLogEntryType As EventLogEntryType
    Get
      ' The setter is private, so outside code can change the severity only through ErrorAdd,
      ' which is the route that notifies listeners.
      Return campoEventLogEntryType
    End Get
    Private Set(value As EventLogEntryType)
      campoEventLogEntryType = value
    End Set
  End Property

  ''' <summary>
  ''' Read by HasErrors to decide whether an error exists, and passed by ErrorAdd as the name in
  ''' DataErrorsChangedEventArgs.
  ''' </summary>
  Public Property ErrorClave As String
    Get
      Return campoErrorClave
    End Get
    Private Set(value As String)
      campoErrorClave = value
    End Set
  End Property

  ''' <summary>
  ''' The only text GetErrors hands to bindings; when filled by the factory it holds the whole
  ''' StringWriter block.
  ''' </summary>
  Public Property ErrorDescripcionMultilinea As String
    Get
      Return campoErrorDescripcionMultilinea
    End Get
    Private Set(value As String)
      campoErrorDescripcionMultilinea = value
    End Set
  End Property

  ''' <summary>
  ''' The one-line form built by ComponerTextoLineaCortaError, suited to log lists.
  ''' </summary>
  Public Property ErrorDescripcionCorta As String
    Get
      Return campoErrorDescripcionCorta
    End Get
    Private Set(value As String)
      campoErrorDescripcionCorta = value
    End Set
  End Property

  ''' <summary>
  ''' Unlike the other four properties, the setter here is Protected, so a derived class can change
  ''' validity directly without raising ErrorsChanged.
  ''' </summary>
  Public Property IsValid As Boolean
    Get
      Return campoIsValid
    End Get
    Protected Set(value As Boolean)
      campoIsValid = value
    End Set
  End Property
#End Region

#Region "Constructores"
  ''' <summary>
  ''' Constructor Sencillo
  ''' </summary>
  Public Sub New()
    MyBase.new()
  End Sub

  ''' <summary>
  ''' Construcotr Copia
  ''' </summary>
  ''' <param name="paramDatosBaseParaINotifyDataErrorInfo">Instancia de la que se copian los datos</param>
  Public Sub New(paramDatosBaseParaINotifyDataErrorInfo As ImplementacionINotifyDataErrorInfoSencilla2017)
    MyBase.new()
    ' Plain assignments raise no ErrorsChanged, and a Nothing argument fails on the first property
    ' read; the ErrorAdd overload that takes an instance is the notifying alternative.
    ErrorClave = paramDatosBaseParaINotifyDataErrorInfo.ErrorClave
    ErrorDescripcionMultilinea = paramDatosBaseParaINotifyDataErrorInfo.ErrorDescripcionMultilinea
    ErrorDescripcionCorta = paramDatosBaseParaINotifyDataErrorInfo.ErrorDescripcionCorta
    EventLogEntryType = paramDatosBaseParaINotifyDataErrorInfo.EventLogEntryType
    IsValid = paramDatosBaseParaINotifyDataErrorInfo.IsValid
  End Sub

#End Region

#Region "Métodos"
  ''' <summary>
  ''' Replaces all five values rather than accumulating errors: each one is compared with the stored
  ''' value, and ErrorsChanged is raised at most once per call. For example, two identical calls in
  ''' a row raise the event only on the first.
  ''' </summary>
  Public Sub ErrorAdd(paramEventLogEntryType As EventLogEntryType, paramClaveError As String, paramDescripcionMultilineaDelError As String, paramDescripcionCortaDelError As String, paramIsValid As Boolean)
    '///////////////////////////////////////////////////////////////
    '/ De momento una bandera muy sencilla que sirve para que 
    '/ saber si una propiedad ha cambiado
    '/ sobre todo para detectar si han cambiado, tras la ejecución 
    '/ del método [Reset], parece que esta correcto para el sistema
    '/ Se via, necesitaria algún valor para ultima modificación,
    '/ para llevar un base de datos de modificaciones sobre los cambios detectados
    '///////////////////////////////////////////////////////////////
    Dim unaPropiedadHaCambiado As Boolean = False
    ' The VB = operator on strings treats Nothing and String.Empty as equal, so passing Nothing
    ' where the stored key is empty counts as no change and the empty value is kept.
    If Not (Me.EventLogEntryType = paramEventLogEntryType) Then
      Me.EventLogEntryType = paramEventLogEntryType
      unaPropiedadHaCambiado = True
    End If
    If Not (Me.ErrorClave = paramClaveError) Then
      Me.ErrorClave = paramClaveError
      unaPropiedadHaCambiado = True
    End If

    If Not (Me.ErrorDescripcionMultilinea = paramDescripcionMultilineaDelError) Then
      Me.ErrorDescripcionMultilinea = paramDescripcionMultilineaDelError
      unaPropiedadHaCambiado = True
    End If

    If Not (Me.ErrorDescripcionCorta = paramDescripcionCortaDelError) Then
      Me.ErrorDescripcionCorta = paramDescripcionCortaDelError
      unaPropiedadHaCambiado = True
    End If

    If Not (Me.IsValid = paramIsValid) Then
      Me.IsValid = paramIsValid
      unaPropiedadHaCambiado = True
    End If

    If unaPropiedadHaCambiado = True Then
      ' The event names the error key instead of a property name, so listeners receive, for
      ' example, "FileNotFoundException". ToString is called on the key, so it must not be Nothing
      ' whenever something has changed.
      RaiseEvent ErrorsChanged(Me, New System.ComponentModel.DataErrorsChangedEventArgs(paramClaveError.ToString))
    End If

  End Sub

  ''' <summary>
  ''' Copies another instance through the comparing overload, so listeners are notified, unlike with
  ''' the copy constructor.
  ''' </summary>
  Public Sub ErrorAdd(paramDatosBaseParaINotifyDataErrorInfo As ImplementacionINotifyDataErrorInfoSencilla2017)
    ErrorAdd(paramDatosBaseParaINotifyDataErrorInfo.EventLogEntryType, paramDatosBaseParaINotifyDataErrorInfo.ErrorClave,
      paramDatosBaseParaINotifyDataErrorInfo.ErrorDescripcionMultilinea, paramDatosBaseParaINotifyDataErrorInfo.ErrorDescripcionCorta, paramDatosBaseParaINotifyDataErrorInfo.IsValid)
  End Sub

  ''' <summary>
  ''' Restores the defaults without raising ErrorsChanged, so bound views are not told. A later
  ''' ErrorAdd with the pre-reset values therefore counts as a change and does raise the event.
  ''' </summary>
  Public Sub Reset()
    ErrorClave = String.Empty
    ErrorDescripcionMultilinea = String.Empty
    ErrorDescripcionCorta = String.Empty
    EventLogEntryType = EventLogEntryType.Information
    IsValid = False
  End Sub
#End Region

#Region "Interface INotifyDataErrorInfo"
  ''' <summary>
  ''' Produce cuando se añade o elimina un error determinado o sus datos de la Clase
  ''' </summary>
  ''' <param name="sender">Objeto que generó el evento</param>
  ''' <param name="paramDataErrorsChangedEventArgs">Clave del error que ha cambiado</param>
  Public Event ErrorsChanged(sender As Object, paramDataErrorsChangedEventArgs As System.ComponentModel.DataErrorsChangedEventArgs) Implements INotifyDataErrorInfo.ErrorsChanged
  ''' <summary>
  ''' True, si la clase tiene algun tipo de error, ctivo (no Nothing, no empty, no WhiteSpace), será (ErrorClave <> "None")
  ''' </summary>
  Public ReadOnly Property HasErrors As Boolean Implements INotifyDataErrorInfo.HasErrors
    Get
      ' Depends only on the key: empty, whitespace or "None" means no error. A
      ' FileAttributesReadOnly result has IsValid = True but still gives HasErrors = True, because
      ' its key is neither blank nor "None".
      If (String.IsNullOrWhiteSpace(Me.ErrorClave) OrElse Me.ErrorClave = "None") Then
        Return False
      Else
        Return True
      End If
    End Get
  End Property
  ''' <summary>
  ''' True, si la clase tiene algun tipo de Warning activo, será (EventLogEntryType = Warning)
  ''' </summary>
  Public ReadOnly Property HasWarning As Boolean
    Get
      ' Only the Warning severity counts; an Error-level record returns False here, so callers
      ' needing both must also check HasErrors.
      If (Me.EventLogEntryType = EventLogEntryType.Warning) Then
        Return True
      Else
        Return False
      End If
    End Get
  End Property

  ''' <summary>
  ''' Devuelve la descripción multilínea del error
  ''' </summary>
  ''' <param name="paramPropertyName">Nombre de la propiedad</param>
  ''' <returns>Devuelve o genera IEnumerable de cadenas</returns>
  Public Function GetErrors(paramPropertyName As String) As IEnumerable Implements INotifyDataErrorInfo.GetErrors
    ' The property name is ignored, so every bound property shows the same single message; an
    ' empty description yields an empty array rather than Nothing.
    Return If(String.IsNullOrEmpty(Me.ErrorDescripcionMultilinea), New String() {}, New String() {Me.ErrorDescripcionMultilinea})
  End Function 'GetErrors

#End Region

  ''' <summary>
  ''' Función que da formato al texto con el que se escribirán los errores detectados 
  ''' en los diferentes métodos
  ''' </summary>
  ''' <returns>Una estructura simple con los mensajes de error correctamente formateados</returns>
  ''' <remarks>
  ''' El parámetro paramFileInfo puede ser [Nothing]
  ''' </remarks>
  Public Shared Function FabricaTextoErrores(paramProductName As String, paramProductVersion As String, paramDescripcion As String,
                                             paramClaveDelError As ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE,
                                             paramFileInfo As System.IO.FileInfo, paramExcepcion As Exception) As ImplementacionINotifyDataErrorInfoSencilla2017
    ' The three text arguments are checked before anything is built and throw ArgumentException;
    ' paramFileInfo and paramExcepcion may be Nothing.
    If (String.IsNullOrWhiteSpace(paramProductName)) Then
      Throw New ArgumentException("Problemas con el valor del parámetro [paramProductName]")
    End If
    If (String.IsNullOrWhiteSpace(paramProductVersion)) Then
      Throw New ArgumentException("Problemas con el valor del parámetro [paramProductVersion]")
    End If
    If (String.IsNullOrWhiteSpace(paramDescripcion)) Then
      Throw New ArgumentException("Problemas con el valor del parámetro [paramDescripcion]")
    End If
    '//////////////////////////////////////////////////////////////////////////////////////////
    '//  Variables locales              
    Dim cLARGO As String = New String("-"c, 35)
    ' These defaults survive only if no Case matches, for example an integer cast to the enum
    ' outside its members, leaving empty text, Information and not valid.
    Dim textErrorMultiLinea As String = String.Empty
    Dim unEventLogEntryType As EventLogEntryType = EventLogEntryType.Information
    Dim esValido As Boolean = False
    Dim resultadoINotifyDataErrorInfo As ImplementacionINotifyDataErrorInfoSencilla2017 = Nothing
    '//////////////////////////////////////////////////////////////////////////////////////////
    Using writer As New System.IO.StringWriter()

      ' The report layout is 35 dashes, class and version, description, key name, the optional
      ' file name, the case lines, the optional exception message, and a closing "/Eof" line with
      ' the severity.
      writer.WriteLine(cLARGO)
      writer.WriteLine("Clase [{0}] - [{1}]", paramProductName, paramProductVersion)
      writer.WriteLine(paramDescripcion)
      writer.WriteLine("Error [{0}] ", paramClaveDelError.ToString)
      If (Not paramFileInfo Is Nothing) Then
        writer.WriteLine("Nombre del fichero [{0}]", paramFileInfo.Name)
      End If

      ' Each Case sets three things together: the extra report lines, the one-sentence text reused
      ' for the short line, and the severity and validity pair.
      Select Case paramClaveDelError
        ' None and FileAttributesReadOnly are the only cases that set esValido = True; all others
        ' produce an invalid record.
        Case ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.None
          writer.WriteLine("No hay problemas")
          textErrorMultiLinea = "No hay problemas"
          unEventLogEntryType = EventLogEntryType.Information
          esValido = True
        Case ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.CadenaFileStringNullEmptyWhiteSpace
          writer.WriteLine("La función recibe una CADENA como nombre de fichero")
          writer.WriteLine("Problema, La cadena tiene un valor [Nothing], [Empty] o [WhiteSpace]")
          textErrorMultiLinea = "La cadena recibida como nombre de fichero tiene un valor [Nothing], [Empty] o [WhiteSpace]"
          unEventLogEntryType = EventLogEntryType.Error
          esValido = False
        Case ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.ArgumentNullException
          writer.WriteLine("El objeto fileinfoEntrada tiene un valor [Nothing] ")
          textErrorMultiLinea = " El objeto fileinfoEntrada tiene un valor [Nothing] "
          unEventLogEntryType = EventLogEntryType.Error
          esValido = False
        Case ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.ArgumentException
          writer.WriteLine("La cadena de entrada tiene un valor [empty] o [WhiteSpace] ")
          writer.WriteLine("El nombre de archivo está vacío, solo contiene espacios en blanco o incluye caracteres no válidos ")
          textErrorMultiLinea = "La cadena de entrada tiene un valor [empty] o [WhiteSpace] "
          ' Of the argument-related keys, this is the only one graded Warning;
          ' CadenaFileStringNullEmptyWhiteSpace and ArgumentNullException are Error.
          unEventLogEntryType = EventLogEntryType.Warning
          esValido = False
        Case ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.FileNotFoundException
          writer.WriteLine("El fichero  NO EXISTE en el disco")
          textErrorMultiLinea = "El fichero  NO EXISTE en el disco."
          unEventLogEntryType = EventLogEntryType.Warning
          esValido = False
        Case ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.DirectoryNotFoundException
          writer.WriteLine("El directorio  NO EXISTE en el disco")
          textErrorMultiLinea = "El directorio  NO EXISTE en el disco."
          unEventLogEntryType = EventLogEntryType.Warning
          esValido = False
        Case ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.FileVacioWarning
          writer.WriteLine("El fichero SI que existe en el disco, pero esta vacío")
          textErrorMultiLinea = "El fichero SI que existe en el disco, pero esta vacío"
          unEventLogEntryType = EventLogEntryType.Warning
          esValido = False
        Case ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.FileAttributesSystem
          writer.WriteLine("Es un fichero de SISTEMA")
          textErrorMultiLinea = "Es un fichero de SISTEMA."
          unEventLogEntryType = EventLogEntryType.Warning
          esValido = False
        Case ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.FileAttributesHidden
          writer.WriteLine("Es un fichero de OCULTO (Hidden)")
          textErrorMultiLinea = "Es un fichero  OCULTO (Hidden)."
          unEventLogEntryType = EventLogEntryType.Warning
          esValido = False
        Case ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.FileAttributesReadOnly
          writer.WriteLine("Es un fichero de imagen de SOLO LECTURA (ReadOnly)")
          writer.WriteLine("Si se puede leer, se puede cambiar el Tratar")
          textErrorMultiLinea = "Es un fichero de imagen de SOLO LECTURA (ReadOnly)"
          ' Read-only is reported at Information level and as valid, so HasWarning is False but
          ' HasErrors is True because the key is set.
          unEventLogEntryType = EventLogEntryType.Information
          esValido = True
        Case ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.UnauthorizedAccessException
          writer.WriteLine("Acceso a fileName denegado")
          textErrorMultiLinea = "Acceso a fileName denegado"
          unEventLogEntryType = EventLogEntryType.Error
          esValido = False
        Case ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.SecurityException
          writer.WriteLine("El llamador no dispone del permiso requerido")
          textErrorMultiLinea = "El llamador no dispone del permiso requerido"
          unEventLogEntryType = EventLogEntryType.Error
          esValido = False
        Case ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.PathTooLongException
          writer.WriteLine("La ruta de acceso especificada, el nombre de archivo o ambos superan la longitud máxima definida por el sistema.")
          writer.WriteLine("Por ejemplo, en plataformas basadas en Windows, las rutas de acceso deben tener menos de 248 caracteres y los nombres de archivo deben tener menos de 260 caracteres.")
          textErrorMultiLinea = "La ruta de acceso especificada, el nombre de archivo o ambos superan la longitud máxima definida por el sistema."
          unEventLogEntryType = EventLogEntryType.Error
          esValido = False
        Case ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.IOException
          writer.WriteLine("Ha ocurrido un error indeterminado de entrada / salida.")
          textErrorMultiLinea = "Error indeterminado de entrada / salida."
          unEventLogEntryType = EventLogEntryType.Error
          esValido = False
        Case ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.NotSupportedException
          writer.WriteLine("fileName contiene un carácter de dos puntos (:) dentro de la cadena.")
          textErrorMultiLinea = "fileName contiene un carácter de dos puntos (:) dentro de la cadena."
          unEventLogEntryType = EventLogEntryType.Error
          esValido = False
        Case ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.FormatException
          writer.WriteLine("La extensión NO esta registrada como un tipo (valido) MymeTipe")
          textErrorMultiLinea = "El fichero tiene una extensión que NO esta registrada como un tipo (valido) MymeTipe. NO es una imagen"
          unEventLogEntryType = EventLogEntryType.Warning
          esValido = False
        Case ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.Exception
          writer.WriteLine("Ha ocurrido un error indeterminado analizando el fichero")
          textErrorMultiLinea = "Error indeterminado"
          unEventLogEntryType = EventLogEntryType.Error
          esValido = False
      End Select

      ' The exception message goes only into the multi-line report; the short line is built with
      ' Nothing for the exception.
      If paramExcepcion Is Nothing = False Then
        writer.WriteLine("Mensaje del sistema:")
        writer.WriteLine(paramExcepcion.Message)
      End If

      ' Written after all other lines, so the severity is always the last line of the report.
      writer.WriteLine("/Eof {0}", unEventLogEntryType.ToString)

      writer.Flush()
      ' The short line receives the one-sentence case text, not the StringWriter content, so its
      ' description segment matches the selected Case.
      Dim textErrorLineaCorta As String = ComponerTextoLineaCortaError(paramClaveDelError, paramProductName, esValido, textErrorMultiLinea, paramFileInfo, Nothing)
      ' A fresh instance holds an empty key, so the following ErrorAdd always sees a change and
      ' raises ErrorsChanged, but nothing can be subscribed yet.
      resultadoINotifyDataErrorInfo = New ImplementacionINotifyDataErrorInfoSencilla2017
      Call resultadoINotifyDataErrorInfo.ErrorAdd(unEventLogEntryType, paramClaveDelError.ToString(),
                                                           writer.ToString, textErrorLineaCorta, esValido)

    End Using
    ' writer.ToString has already been copied into the instance, so returning after the Using
    ' block has disposed the writer is fine.
    Return resultadoINotifyDataErrorInfo
  End Function 'Fin FabricaTextoErrores


  ''' <summary>
  ''' Formatear el texto con los diferentes parámetros de entrada con el máximo de información sobre un error
  ''' </summary>
  ''' <remarks>
  ''' Devuelve un texto con el siguiente formato:
  ''' <code>
  ''' Formato de salida con IsValido personalizado
  ''' |-----------------------------------|-----------------------------------|--------------------------------------|-------------------------------------------------------------|-...
  ''' |                                   | Cuando IsValid = True             |                                      |                                                             | ...
  ''' | {paramProductName, -30}           | IsValid = {paramEsValido,-5}      | [{paramFileInfo.name,-36}]           |  {paramDescripcionCorta}                                    | ...
  ''' |-----------------------------------|-----------------------------------|--------------------------------------|-------------------------------------------------------------|-...
  ''' |                                   | Cuando IsValid = False            |                                      |                                                             | ...
  ''' | {paramProductName, -30}           | IsValid = {paramEsValido,-5} ;    | Error = {ClaveError, -27} | [{paramFileInfo.name, -36}] | {paramDescripcionCorta} | {paramExcepcion.Message} | ...
  ''' |-----------------------------------|-----------------------------------|--------------------------------------|-------------------------------------------------------------|-...
  '''    El parámetro paramFileInfo puede ser [Nothing]
  ''' </code>
  ''' </remarks>
  Public Shared Function ComponerTextoLineaCortaError(paramClaveDelError As KeyMensajesErrorE, paramProductName As String, paramEsValido As Boolean,
                                                      paramDescripcionCorta As String, paramFileInfo As System.IO.FileInfo, paramExcepcion As Exception) As String
    ' Only the product name is required; every other argument may be blank or Nothing, and its
    ' segment is then left out.
    If String.IsNullOrWhiteSpace(paramProductName) Then
      Throw New ArgumentNullException("Falta el nombre de la clase")
    End If

    Using writer As New System.IO.StringWriter()
      ' A negative width left-aligns and pads without truncating, so names longer than 30
      ' characters push the later columns right.
      writer.Write(" {0, -30}", paramProductName)
      '///////////////////////////
      '/  Es valido
      '///////////////////////////
      If (paramEsValido) Then
        ' The valid branch writes "True " (padded to 5) and then 36 spaces, because a positive
        ' width right-aligns the empty string; this keeps the next column roughly aligned with
        ' invalid rows.
        writer.Write(" | IsValid = {0,-5} ; {1, 36}", paramEsValido, String.Empty)
      Else
        '///////////////////////////
        '/  NO es valido
        '///////////////////////////
        writer.Write(" | IsValid = {0,-5} ; Error = {1, -27} ", paramEsValido, paramClaveDelError.ToString)
      End If
      '///////////////////////////
      '/  Si tenemos nombre de fichero
      '///////////////////////////
      If paramFileInfo Is Nothing = False Then
        ' Only the file name, not the full path, is shown, padded to 36 characters.
        writer.Write(" | [{0, -36}]", paramFileInfo.Name)
      End If
      '///////////////////////////
      '/  Si tenemos Descripcion Corta
      '///////////////////////////
      If (String.IsNullOrWhiteSpace(paramDescripcionCorta) = False) Then
        ' The description segment is skipped when blank, so the column count varies between rows.
        writer.Write(" | {0}", paramDescripcionCorta)
      End If
      '///////////////////////////
      '/  Si tenemos paramExcepcion
      '///////////////////////////
      If paramExcepcion Is Nothing = False Then
        ' The trailing " | " is written only when an exception is present.
        writer.Write(" | {0} | ", paramExcepcion.Message)
      End If

      writer.Flush()
      ' The string is produced before the Using block disposes the writer.
      Return writer.ToString

    End Using

  End Function

  '/////////////////////////////////////////////////////////////////////////////////////

#Region "IDisposable Support"
  ''' <summary>
  ''' Becomes True on the first Dispose; the other getters keep working afterwards.
  ''' </summary>
  Public ReadOnly Property IsDisposed As Boolean
    Get
      Return campoDisposedValue
    End Get
  End Property
  Private campoDisposedValue As Boolean
  ''' <summary>
  ''' The flag is set first, so repeated calls do nothing. The branch on paramQuienMeLLama is empty,
  ''' so both call paths clear the same fields.
  ''' </summary>
  Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
    If Not Me.campoDisposedValue Then
      Me.campoDisposedValue = True
      If paramQuienMeLLama Then
      End If
      ' Clearing the key to Nothing makes HasErrors return False after disposal, and GetErrors
      ' returns an empty array.
      Me.campoErrorClave = Nothing
      Me.campoErrorDescripcionMultilinea = Nothing
      Me.campoErrorDescripcionCorta = Nothing
      ' Assigning Nothing to an enum stores its zero value, which differs from the Information
      ' value Reset uses.
      Me.campoEventLogEntryType = Nothing
      Me.campoIsValid = Nothing
    End If
  End Sub
  ' Visual Basic agrega este código para implementar correctamente el modelo descartable.
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Runs the shared cleanup with True and then suppresses finalization for this instance.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region


End Class
End Namespace
