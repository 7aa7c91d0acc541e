Namespace Net

  ''' <summary>
  ''' Información del tipo Mime segun la extensión del nombre o fichero FileInfo
  ''' </summary>
  ''' <remarks>
  ''' Solo puedo buscar la extensión Mime en base a los valores registrados es este
  ''' ordenador.
  ''' 
  ''' https://www.iana.org/assignments/media-types/image
  ''' </remarks>
#Disable Warning S3881 ' DataError
  ''' <summary>
  ''' Adds a FileInfo entry point and its own dispose latch to InternetMimeType. The constructor is
  ''' Protected Friend, so callers outside the assembly that don't derive from it use CreateNew.
  ''' </summary>
  Public Class MimeTipeFileInfo
    Inherits Dll_Infraestructura2024.Util.Net.Mime.InternetMimeType

#Region "Constructores"
    Protected Friend Sub New()
      MyBase.New()
    End Sub

#End Region
#Region "Métodos Creación"

    ''' <summary>
    ''' Método de creación
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function CreateNew() As MimeTipeFileInfo
      Return New MimeTipeFileInfo
    End Function

#End Region
    ''' <summary>
    ''' A file without an extension, or a name ending in a dot, gives an empty Extension and is
    ''' rejected before any lookup. The extension is passed with its leading dot, e.g. ".png".
    ''' </summary>
    Public Sub BuscarLosTiposMimeDeLaExtensionDelFicheroFI(paramFileInfo As System.IO.FileInfo)

      'Comprobación de parámetros.
      If paramFileInfo Is Nothing Then
        Throw New ArgumentNullException(paramName:=NameOf(paramFileInfo), message:="El objeto FileInfo tiene un valor NULL.")
      End If
      Dim extensionString As String = paramFileInfo.Extension
      If String.IsNullOrWhiteSpace(extensionString) Then
        Throw New ArgumentException(paramName:=NameOf(paramFileInfo), message:="la extensión del fichero tiene un valor NULL, Empty, o WhiteSpace.")
      End If

      '' Rellenar el campo ListaMimeTypesEncontrados.
      BuscarTipoMimeInventado(extensionString)

    End Sub

#Region "Destrucción, liberación de recursos"
#Disable Warning BC42105
#Disable Warning BC42106
    ''' <summary>
    ''' Latch para disparar solo una vez el Dispose
    ''' </summary>
    Private campoDisposedValueClasesDerivadas As Boolean

    Public ReadOnly Property IsDisposed() As Boolean
      Get
        Return campoDisposedValueClasesDerivadas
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
    Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
      If Not campoDisposedValueClasesDerivadas Then
        ' The flag is set before the base call, so a second Dispose returns at once and the base
        ' is disposed only once through this override.
        campoDisposedValueClasesDerivadas = True
        If paramQuienMeLLama Then


        End If

        MyBase.Dispose(True)
      End If
    End Sub
#Enable Warning BC42105
#Enable Warning BC42106

#End Region

  End Class
End Namespace
#Enable Warning S3881 ' DataError
