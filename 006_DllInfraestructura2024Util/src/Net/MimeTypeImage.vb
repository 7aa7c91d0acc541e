Imports System.ComponentModel

Namespace Net
  ''' <summary>
  ''' Judges an image by its extension only and keeps the outcome in its properties. ErrorClave,
  ''' ErrorDescripcion and EventLogEntryType describe the latest call; each call overwrites them.
  ''' </summary>
  <Obsolete("Usar [MimeTypeEsImagenValidationRule]")>
  Friend Class MimeTypeImage
    Implements IDisposable
    Implements INotifyDataErrorInfo
#Region "Propiedades"

    Public ReadOnly Property NombreFicheroFileInfo() As System.IO.FileInfo

    Public ReadOnly Property IsImagen() As Boolean

    Public ReadOnly Property EventLogEntryType() As EventLogEntryType

    Private ReadOnly separadorLargoCampo As String

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
      ' Starts with no error and an empty description, so HasErrors is False before the first
      ' check.
      separadorLargoCampo = New String("-"c, 35)
      _ErrorClave = KeyMensajesErrorE.None
      _ErrorDescripcion = String.Empty
    End Sub

#End Region
#Region "Métodos"
    ''' <summary>
    ''' Indica si la extensión del fichero corresponde a un MymeTypeImagen.
    ''' </summary>
    ''' <param name="paramFileString">Nombre del fichero a validar.</param>
    ''' <returns>Devuelve TRUE si el nombre del fichero es una imagen. En otros casos FALSE.</returns>
    ''' <remarks>
    ''' No comprueba si el nombre del fichero corresponde realmente a una imagen,
    ''' considera como tal si la extensión del nombre referencia a un MymeTypeImagen
    ''' (Image) aunque no lo sea y lo único que tenga sea la extensión copiada. 
    ''' </remarks>
    Public Function CompruebaSiEsUnaImagen(ByVal paramFileString As String) As Boolean

      ' Comprobación de parámetros
      '  -- paramFileString
      If String.IsNullOrWhiteSpace(paramFileString) Then
        ' Blank names never reach the FileInfo overload, so this path builds its own
        ' ArgumentNullException message.
        Using _writerMain As New System.IO.StringWriter
          _writerMain.WriteLine(separadorLargoCampo)
          _writerMain.WriteLine("Error [{0}]", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
          _writerMain.WriteLine("Proceso que averigua si el fichero recibido es una imagen o no")
          _writerMain.WriteLine("La función recibe una CADENA como nombre de fichero")
          _writerMain.WriteLine("El objeto fileinfoEntrada tiene un valor [Nothing] ")
          _writerMain.WriteLine("[Empty] o [WhiteSpace] ")
          _writerMain.WriteLine("/Eof Error")
          _writerMain.Flush()

          ' Datatargetas, rellenar campos.
          Try
            ' If FileInfo rejects the name, the reference becomes Nothing instead of propagating
            ' the exception.
            _NombreFicheroFileInfo = New System.IO.FileInfo(paramFileString) ' Hace una comprobación de paramFileString
          Catch ex As Exception
            _NombreFicheroFileInfo = Nothing
          End Try
          _IsImagen = False
          _EventLogEntryType = EventLogEntryType.Error
          ErrorAdd(KeyMensajesErrorE.ArgumentNullException, _writerMain.ToString)

          Return False
        End Using

      Else
        ' The FileInfo overload resets all result fields, so a non-blank name reports only this
        ' call's outcome.
        Dim fi As New System.IO.FileInfo(paramFileString)

        Return CompruebaSiEsUnaImagen(fi)

      End If

    End Function

    ''' <summary>
    ''' Comprueba si el fichero es una imagen
    ''' </summary>
    ''' <param name="paramFileInfo">Objeto del tipo FileInfo que identifica 
    ''' el fichero implicado</param>
    ''' <returns>True si la extensión corresponde a una imagen</returns>
    ''' <remarks></remarks>
    Public Function CompruebaSiEsUnaImagen(ByVal paramFileInfo As System.IO.FileInfo) As Boolean
      ' Fields are reset directly, without ErrorsChanged. Every path below ends in ErrorAdd with
      ' non-empty text, so each call raises ErrorsChanged.
      _ErrorClave = KeyMensajesErrorE.None
      _ErrorDescripcion = String.Empty

      _NombreFicheroFileInfo = paramFileInfo
      ' False is the default result, and every early return below leaves it so.
      _IsImagen = False
      _EventLogEntryType = EventLogEntryType.Information

      If (paramFileInfo Is Nothing) Then
        Using _writerMain As New System.IO.StringWriter
          _EventLogEntryType = EventLogEntryType.Error
          _writerMain.WriteLine(separadorLargoCampo)
          _writerMain.WriteLine(KeyMensajesErrorE.ArgumentNullException.ToString())
          _writerMain.WriteLine("Proceso que averigua si el fichero recibido es una imagen o no")
          _writerMain.WriteLine("El objeto fileinfoEntrada tiene un valor [Nothing] ")
          _writerMain.WriteLine("/Eof Error")
          _writerMain.Flush()
          ErrorAdd(KeyMensajesErrorE.ArgumentNullException, _writerMain.ToString)
          Return False
        End Using

      End If

      ' ¿Existe el fichero?
      If paramFileInfo.Exists = False Then
        Using _writerMain As New System.IO.StringWriter
          _EventLogEntryType = EventLogEntryType.Warning
          _writerMain.WriteLine(separadorLargoCampo)
          _writerMain.WriteLine(KeyMensajesErrorE.FileNotFoundException.ToString())
          _writerMain.WriteLine("Nombre del fichero [" + paramFileInfo.Name + "]")
          _writerMain.WriteLine("El fichero  NO EXISTE en el disco")
          _writerMain.WriteLine("Supongo que NO es una imagen.")
          _writerMain.WriteLine("Se devuelve un valor [False] indicando que NO es una imagen.")
          _writerMain.WriteLine("/Eof Information")
          _writerMain.Flush()
          ErrorAdd(KeyMensajesErrorE.FileNotFoundException, _writerMain.ToString)
          Return False
        End Using
      End If

      ' Es un fichero de sistema y no es una imagen
      If ((paramFileInfo.Attributes And System.IO.FileAttributes.System) = System.IO.FileAttributes.System) Then
        Using _writerMain As New System.IO.StringWriter
          _EventLogEntryType = EventLogEntryType.Warning
          _writerMain.WriteLine(separadorLargoCampo)
          _writerMain.WriteLine(KeyMensajesErrorE.FormatException.ToString())
          _writerMain.WriteLine("Nombre del fichero [" + paramFileInfo.Name + "]")
          _writerMain.WriteLine("Es un fichero de SISTEMA")
          _writerMain.WriteLine("Supongo que NO es una imagen.")
          _writerMain.WriteLine("Se devuelve un valor [False] indicando que NO es una imagen.")
          _writerMain.WriteLine("/Eof Information")
          _writerMain.Flush()
          ErrorAdd(KeyMensajesErrorE.FormatException, _writerMain.ToString)
          Return False
        End Using
      End If

      ' Es un fichero oculto y no se trata
      If ((paramFileInfo.Attributes And System.IO.FileAttributes.Hidden) = System.IO.FileAttributes.Hidden) Then
        Using _writerMain As New System.IO.StringWriter
          _EventLogEntryType = EventLogEntryType.Warning
          _writerMain.WriteLine(separadorLargoCampo)
          _writerMain.WriteLine(KeyMensajesErrorE.FormatException.ToString())
          _writerMain.WriteLine("Nombre del fichero [" + paramFileInfo.Name + "]")
          _writerMain.WriteLine("Es un fichero de OCULTO (Hidden)")
          _writerMain.WriteLine("Supongo que aunque sea una imagen no hay que tratarla.")
          _writerMain.WriteLine("Se devuelve un valor [False].")
          _writerMain.WriteLine("/Eof Information")
          _writerMain.Flush()
          ErrorAdd(KeyMensajesErrorE.FormatException, _writerMain.ToString)
          Return False
        End Using
      End If

      Dim _esImagen As Boolean = False
      ' ArgumentNullException is caught before ArgumentException because it derives from it; in
      ' the reverse order the general handler would take both. Every exception here ends with a
      ' False result.
      Try
        Dim IANA_MimeTypeTest As New Net.Mime.InternetMimeType()

        ' Realizar la búsqueda de todos los tipos MymeTipe que son iguales a la extensión
        IANA_MimeTypeTest.BuscarTiposMime(paramFileInfo.Extension)

        ' One entry whose main type is "IMAGE", in any case, is enough, and the first match ends
        ' the loop. No match, or an empty list, leaves False.
        For Each mime As Net.Mime.MimeTypeVO In IANA_MimeTypeTest.ListaMimeTypesEncontrados
          If mime.TipoMimePrincipal.ToUpper = "IMAGE" Then
            _esImagen = True
            Exit For
          End If

        Next

        ' Tres (tipos) de respuestas:
        '  1/ No encontrado, no es una imagen.
        '  2/ Es un mymetype inventado o de otro tipo.
        '  3/ Es una imagen.

        Dim separaNivel2 = EventLogEntryType.Information.ToString()
        Dim separaNivel3 As String = String.Empty

        If (NombreFicheroFileInfo Is Nothing) Then
          separaNivel3 = String.Format("Es una imagen [{0,-5}], [{1}] ", _esImagen, "Nothing")
        Else
          separaNivel3 = String.Format("Es una imagen [{0,-5}], [{1}] ", _esImagen, NombreFicheroFileInfo.Name)
        End If

        Dim separaNivel4 As String = separaNivel3

        ' A read-only file is still checked normally. It only raises the level to Warning and
        ' writes a longer message. The key stays None, so HasErrors remains False.
        If ((paramFileInfo.Attributes And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly) Then
          Using _writerMain As New System.IO.StringWriter
            _EventLogEntryType = EventLogEntryType.Warning
            _writerMain.WriteLine(separadorLargoCampo)
            _writerMain.WriteLine(KeyMensajesErrorE.None.ToString())
            _writerMain.WriteLine("Encontrado un fichero de imagen de SOLO LECTURA (ReadOnly)")
            _writerMain.WriteLine("Si se puede leer, se puede cambiar el tamaño")
            _writerMain.WriteLine(separaNivel3)
            _writerMain.WriteLine("/Eof Information")
            _writerMain.Flush()
            ErrorAdd(KeyMensajesErrorE.None, _writerMain.ToString)
          End Using

        Else
          ' Normal outcome: the description is the single summary line plus a newline, e.g. "Es
          ' una imagen [True ], [foto.png] ". The {0,-5} format pads True to five characters so it
          ' lines up with False.
          separaNivel4 += Environment.NewLine
          ErrorAdd(KeyMensajesErrorE.None, separaNivel4)
        End If

      Catch argNullEx As ArgumentNullException
        Using _writerMain As New System.IO.StringWriter
          _EventLogEntryType = EventLogEntryType.Error
          _writerMain.WriteLine(separadorLargoCampo)
          _writerMain.WriteLine(KeyMensajesErrorE.ArgumentNullException.ToString())
          _writerMain.WriteLine("Este Error no debe ocurrir nunca")
          _writerMain.WriteLine("porque esta interceptado en el control de parámetros")
          _writerMain.WriteLine("El objeto fileinfoEntrada tiene un valor [Nothing] ")
          _writerMain.WriteLine("Se devuelve un valor [False] indicando que NO es una imagen.")
          _writerMain.WriteLine("Disparar este Error para darlo a conocer")
          _writerMain.WriteLine("/Eof Error")
          _writerMain.Flush()
          _esImagen = False
          ErrorAdd(KeyMensajesErrorE.ArgumentNullException, _writerMain.ToString)
        End Using

      Catch argEx As ArgumentException
        Using _writerMain As New System.IO.StringWriter
          _EventLogEntryType = EventLogEntryType.Warning
          _writerMain.WriteLine(separadorLargoCampo)
          _writerMain.WriteLine(KeyMensajesErrorE.ArgumentException.ToString())
          _writerMain.WriteLine("Nombre del fichero [" + paramFileInfo.Name + "]")
          _writerMain.WriteLine("El fichero  NO tiene extensión")
          _writerMain.WriteLine("Supongo que NO es una imagen.")
          _writerMain.WriteLine("Se devuelve un valor [False] indicando que NO es una imagen.")
          _writerMain.WriteLine("/Eof Information")
          _writerMain.Flush()
          _esImagen = False
          ErrorAdd(KeyMensajesErrorE.ArgumentException, _writerMain.ToString)
        End Using

      Catch formatEx As FormatException
        Using _writerMain As New System.IO.StringWriter
          _EventLogEntryType = EventLogEntryType.Warning
          _writerMain.WriteLine(separadorLargoCampo)
          _writerMain.WriteLine(KeyMensajesErrorE.FormatException.ToString())
          _writerMain.WriteLine("Nombre del fichero [" + paramFileInfo.Name + "]")
          _writerMain.WriteLine("La extensión NO esta registrada como un tipo (valido) MymeTipe")
          _writerMain.WriteLine("Supongo que  NO es una imagen.")
          _writerMain.WriteLine("Se devuelve un valor [False] indicando que NO es una imagen.")
          _writerMain.WriteLine("/Eof Information")
          _writerMain.Flush()
          _esImagen = False
          ErrorAdd(KeyMensajesErrorE.FormatException, _writerMain.ToString)
        End Using

      Catch ex As Exception
        ' Any other failure is logged at Error level, with the system message appended.
        Using _writerMain As New System.IO.StringWriter
          _EventLogEntryType = EventLogEntryType.Error
          _writerMain.WriteLine(separadorLargoCampo)
          _writerMain.WriteLine(KeyMensajesErrorE.Exception.ToString())
          _writerMain.WriteLine("Nombre del fichero [" + paramFileInfo.Name + "]")
          _writerMain.WriteLine("Ha ocurrido un error indeterminado analizando el fichero")
          _writerMain.WriteLine("Se devuelve un valor [False] indicando que NO es una imagen.")
          _writerMain.WriteLine("Mensaje del sistema:")
          _writerMain.WriteLine(ex.Message)
          _writerMain.WriteLine("/Eof Error")
          _writerMain.Flush()
          _esImagen = False
          ErrorAdd(KeyMensajesErrorE.Exception, _writerMain.ToString)
        End Using
      End Try

      ' Reached after the try or after any handler, and every handler has already set _esImagen to
      ' False.
      _IsImagen = _esImagen
      Return _esImagen

    End Function


#End Region
#Region "Informe"

    ''' <summary>
    ''' Devuelve el mensaje de resultado
    ''' </summary>
    Public Function ToInforme() As String
      ' Only the latest description is returned; earlier messages are not kept.
      Return Me.ErrorDescripcion
    End Function

#End Region
#Region "INotifyDataErrorInfo"

    ''' <summary>
    ''' None is the only value that HasErrors treats as no error.
    ''' </summary>
    Public Enum KeyMensajesErrorE
      None = 0
      ArgumentNullException = 1
      FileNotFoundException = 2
      ArgumentException = 3
      FormatException = 4
      Exception = 5

    End Enum
    ''' <summary>
    ''' Campo contiene la clave del último error disparado
    ''' </summary>
    Private _ErrorClave As KeyMensajesErrorE

    ''' <summary>
    ''' Clave de errores. Propiedad con la clave del último 
    ''' error disparado
    ''' </summary>
    Public ReadOnly Property ErrorClave() As KeyMensajesErrorE
      Get
        Return _ErrorClave
      End Get
    End Property
    ''' <summary>
    ''' Campo que contiene la descripción del ultimo error
    ''' </summary>
    Private _ErrorDescripcion As String

    ''' <summary>
    ''' Propiedad que devuelve la descripción del ultimo error disparado
    ''' </summary>
    Public ReadOnly Property ErrorDescripcion() As String
      Get
        Return _ErrorDescripcion
      End Get
    End Property

    ''' <summary>
    ''' Stores the latest key and text, and raises ErrorsChanged only when one of them changes. The
    ''' event carries the key name, not a property name.
    ''' </summary>
    Private Sub ErrorAdd(ByVal paramClaveError As KeyMensajesErrorE, ByVal paramDescripcionError As String)
      Dim disparaError As Boolean = False
      If Not Me.ErrorClave = paramClaveError Then
        _ErrorClave = paramClaveError
        disparaError = True
      End If
      If Not Me.ErrorDescripcion = paramDescripcionError Then
        _ErrorDescripcion = paramDescripcionError
        disparaError = True
      End If

      If disparaError Then
        RaiseEvent ErrorsChanged(Me, New DataErrorsChangedEventArgs(paramClaveError.ToString))
      End If

    End Sub

    ''' <summary>
    ''' Evento del interfaz INotifyDataErrorInfo
    ''' </summary>
    Public Event ErrorsChanged As EventHandler(Of DataErrorsChangedEventArgs) Implements INotifyDataErrorInfo.ErrorsChanged

    ''' <summary>
    ''' Propiedad de solo lectura que informará si existen o no errores en la validación de datos.
    ''' </summary>
    Public ReadOnly Property HasErrors() As Boolean Implements INotifyDataErrorInfo.HasErrors
      Get
        If Me.ErrorClave = KeyMensajesErrorE.None Then
          Return False
        End If
        Return True
      End Get
    End Property

    ''' <summary>
    ''' Obtiene la descripción de los errores del nombre de la propiedad especificado.
    ''' </summary>
    Public Function GetErrors(paramPropertyName As String) As System.Collections.IEnumerable Implements System.ComponentModel.INotifyDataErrorInfo.GetErrors
      ' The property name is ignored, so any name gets the same latest description while an error is set.
      Return If(Me.HasErrors, New String() {Me.ErrorDescripcion}, New String() {})
    End Function


#End Region
#Region "Destrucción, liberación de recursos"

    ''' <summary>
    ''' Latch para disparar solo una vez el Dispose
    ''' </summary>
    Private _disposedValue As Boolean ' Para detectar llamadas al método disponer redundantes

#Disable Warning BC42105
#Disable Warning BC42106
    Public ReadOnly Property IsDisposed() As Boolean
      Get
        Return _disposedValue
      End Get
    End Property

    ''' <summary>
    ''' Libera los recursos utilizado por este objeto.
    ''' </summary>
    ''' <param name="paramQuienMeLLama">
    ''' Si es <c>true</c> el método, llamar directamente, libera los recursos
    ''' administrados y no administrador.
    ''' 
    ''' Si es <c>false</c> el método, llamado por el runtime dentro del proceso 
    ''' Finalize, libera solo los recursos no administrador.
    ''' </param>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
      ' The latch makes repeated Dispose calls harmless. Disposing only drops the file reference,
      ' as the class holds nothing else to release.
      If Not _disposedValue Then
        Me._disposedValue = True

        If paramQuienMeLLama Then
          ' Desechar estado administrado (objetos administrados).
          If Not Me.NombreFicheroFileInfo Is Nothing Then

            ' Libera el fichero, este desasociado y no se puede utilizar
            _NombreFicheroFileInfo = Nothing
          End If

        End If

      End If

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      ' Evita que el recolector llame a Finalize para esta instancia.
      GC.SuppressFinalize(Me)

    End Sub
#Enable Warning BC42105
#Enable Warning BC42106
#End Region

  End Class

End Namespace
