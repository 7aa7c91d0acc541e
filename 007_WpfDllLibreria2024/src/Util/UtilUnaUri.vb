Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Windows.Controls

Namespace Util

  ''' <summary>
  ''' Componente que proporciona las facilidades que se requieren para manipular una clase
  ''' [Uri] en los siguientes casos:
  ''' - Convertir una Uri absoluta a relativa
  ''' - Convertir una Uri Relativa a absoluta
  ''' </summary>
  <Serializable>
  Friend Class UtilUnaUri
    Implements IDisposable
    Implements ICloneable
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Interface [System.ComponentModel.INotifyPropertyChanged] para soporte de WPF
    ''' </summary>
    <NonSerialized>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
      ' A null argument throws. A blank property name does not raise the event at all.
      If e Is Nothing Then
        Throw New ArgumentException("No se admiten valores Nothing")
      End If

      OnPropertyChanged(e.PropertyName)
    End Sub

    Protected Sub OnPropertyChanged(<CallerMemberName> Optional ByVal nombreDeLaPropiedadChanged As String = Nothing)
      If Not String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) Then
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
      End If
    End Sub

    ''' <summary>
    ''' La representación como cadena de la Uri - Si necesita transmitir la representación de cadena
    ''' </summary>
    Public Property Text As String
      Get
        ' With no address set, the getter returns an empty string rather than throwing, as
        ' ToString would.
        If _localUri Is Nothing Then Return String.Empty
        Return ToString()
      End Get
      Set(value As String)
        Try
          Dim resultado As ValidationResult = ValidationResult.ValidResult
          resultado = UtilUnaUri.CorregirComprobarURI(value)
          If resultado.IsValid Then
            Dim respuesta As String = CType(resultado.ErrorContent, String)
            _localUri = New Uri(respuesta)
            ' Only "Text" is raised here. _localUri is set directly, so bindings on Uri are not
            ' told of the change.
            OnPropertyChanged("Text")
          Else
            Using flujo As StringWriter = New StringWriter
              flujo.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod.Module.Name, MethodBase.GetCurrentMethod.DeclaringType.Name, MethodBase.GetCurrentMethod.Name)
              flujo.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
              flujo.WriteLine("DESCRIPCION  : ")
              flujo.WriteLine("La Uri interna sobre la que se trabaja no es valida.")
              flujo.WriteLine("/Eof")
              flujo.Flush()
              ' An invalid address is reported as ArgumentNullException carrying a multi-line
              ' text, even when value was not null. Null and empty values throw UriFormatException
              ' from CorregirComprobarURI instead.
              Throw New ArgumentNullException("value", flujo.ToString)
            End Using
          End If
        Catch ex As Exception
          Throw
        End Try
      End Set
    End Property


    ''' <summary>
    ''' Objeto System.Uri que estamos usando
    ''' </summary>
    Public Property Uri As Uri
      Get
        ' Unlike Text, this property throws InvalidOperationException while no address is set.
        If Not _localUri Is Nothing Then
          Return _localUri
        Else
          Throw New InvalidOperationException("El objeto URI es nothing")
        End If
      End Get
      Private Set(value As Uri)
        _localUri = value
        OnPropertyChanged("Uri")
      End Set
    End Property

    ''' <summary>
    ''' These Get properties and ToString read _localUri directly. They throw NullReferenceException
    ''' while no address is set, or after Dispose.
    ''' </summary>
    Public ReadOnly Property GetProtocolo As String
      Get
        Return _localUri.Scheme
      End Get
    End Property

    Public ReadOnly Property GetUsuario As String
      Get
        Return _localUri.UserInfo
      End Get
    End Property

    Public ReadOnly Property GetHost As String
      Get
        Return _localUri.Host
      End Get
    End Property

    ''' <summary>
    ''' Same value as GetFragment: the fragment with its leading '#', or empty when there is none.
    ''' </summary>
    Public ReadOnly Property GetAnclaInterna As String
      Get
        Return _localUri.Fragment
      End Get
    End Property


    Public ReadOnly Property GetFragment As String
      Get
        Return _localUri.Fragment
      End Get
    End Property


    Private _localUri As Uri

#Region "Constructor"
    ''' <summary>
    ''' Leaves the instance without an address. Uri, ToString and the Get properties fail until Text
    ''' is set.
    ''' </summary>
    Protected Sub New()
      _localUri = Nothing
    End Sub


    ''' <summary>
    ''' Crea una nueva instancia de la clase  []""
    ''' </summary>
    ''' <param name="paramUnaDireccionURIAbsoluta">Direccion URI en formato absoluto</param>
    Public Sub New(paramUnaDireccionURIAbsoluta As String)
      Me.New()
      Try
        Me.Text = paramUnaDireccionURIAbsoluta
      Catch ex As Exception
        Throw
      End Try
    End Sub

    ''' <summary>
    ''' Crea una nueva instancia de la clase {0}
    ''' </summary>
    Public Shared Function CreateNew() As UtilUnaUri
      ' The returned instance has no address yet. Set Text before reading Uri.
      Return New UtilUnaUri()
    End Function

    ''' <summary>
    ''' Crea una nueva instancia de la clase {0}
    ''' </summary>
    ''' <param name="paramUnaDireccionURIAbsoluta">Direccion URI en formato absoluto</param>
    Public Shared Function Create(paramUnaDireccionURIAbsoluta As String) As UtilUnaUri
      Dim objNuevo As UtilUnaUri
      objNuevo = New UtilUnaUri
      ' Same rules as the Text setter: null and empty values throw UriFormatException, and invalid
      ' ones throw ArgumentNullException.
      objNuevo.Text = paramUnaDireccionURIAbsoluta
      Return objNuevo
    End Function


    ''' <summary>
    ''' Crear Un nuevo objeto UtilUnaUri a partir de una copia campo a campo de la instancia de objetos
    ''' pasado en el argumento método.
    ''' </summary>
    ''' <param name="paramObjetoUtilUnaUri">Argumento del método de la clase UtilUnaUri</param>
    Public Sub New(paramObjetoUtilUnaUri As UtilUnaUri)
      ' Does not chain to the protected constructor; it starts without an address and takes the
      ' source's.
      _localUri = Nothing
      Me.FromClone(paramObjetoUtilUnaUri)
    End Sub

    ''' <summary>
    ''' Copia los valores campos del (argumento) objeto UtilUnaUri que llega, en este objeto UtilUnaUriObjetoUtilUnaUriParam.
    ''' </summary>
    ''' <param name="paramObjetoUtilUnaUri">Objeto UtilUnaUriObjetoUtilUnaUriParam que se va a copiar campo a campo.</param>
    Public Sub FromClone(paramObjetoUtilUnaUri As UtilUnaUri)
      If paramObjetoUtilUnaUri Is Nothing Then
        Throw New ArgumentNullException("FromClone - El objeto [UtilUnaUri] tiene un valor [Nothing]")
      End If
      ' The Uri reference is shared, not copied. System.Uri has no setters, so neither instance
      ' can change it through the other. No PropertyChanged event is raised.
      Me._localUri = paramObjetoUtilUnaUri._localUri
    End Sub


    ''' <summary>
    ''' Crear un nuevo objeto UtilUnaUri que es copia exacta (Valor a valor) de la instancia actual.
    ''' </summary>
    ''' <returns>Nuevo objeto UtilUnaUri copiado de la instancia actual.</returns>
    Public Function ToClone() As UtilUnaUri
      Dim objeto As New UtilUnaUri
      With objeto
        ' A copy made from an instance without an address also has none.
        ._localUri = Me._localUri
      End With
      Return objeto
    End Function

#End Region

#Region "Implementación de la interface de ICloneable."

    ''' <summary>
    ''' Crea un nuevo objeto que es una copia de la instancia actual.
    ''' </summary>
    ''' <returns>Objeto [UtilUnaUri] que es una copia de esta instancia.</returns>
    Public Function Clone() As Object Implements ICloneable.Clone
      Return Me.ToClone
    End Function

#End Region

#Region "Métodos y funciones auxiliares generales"

    ''' <summary>
    ''' Devuelve una cadena que representa la Uri de esta instancia
    ''' </summary>
    ''' <returns>Un String que identifica esta instancia</returns>
    Public Overrides Function ToString() As String
      Return _localUri.ToString
    End Function

    ''' <summary>
    ''' Dice si la Uri que se almacena en el objeto es mailto
    ''' </summary>
    ''' <returns>Es cierto si la Uri se ajusta al esquema</returns>
    Public Function IsMailto() As Boolean
      ' Returns False while no address is set, so an unset instance is never reported as any
      ' scheme.
      Dim resultado As Boolean = False

      If Not _localUri Is Nothing Then
        Try
          ' The scheme comparison ignores case.
          If String.Compare(Uri.UriSchemeMailto, _localUri.Scheme, True) = 0 Then resultado = True
        Catch ex As Exception
          Throw
        End Try
      End If

      Return resultado
    End Function

    ''' <summary>
    ''' Dice si la Uri que se le pasa se ajusta al esquema mailto
    ''' </summary>
    ''' <param name="paramUnaDireccionURIAbsoluta">La Uri que desamos validar</param>
    ''' <returns>Es cierto si el esquema es MailTo</returns>
    Public Shared Function IsMailto(paramUnaDireccionURIAbsoluta As String) As Boolean
      Dim resultado As Boolean
      Try
        Dim objUri As UtilUnaUri
        ' Any failure, including null, empty or invalid input, is swallowed and reported as False.
        objUri = New UtilUnaUri(paramUnaDireccionURIAbsoluta)
        resultado = objUri.IsMailto
      Catch ex As Exception

      End Try
      Return resultado
    End Function

    ''' <summary>
    ''' Dice si la Uri que se almacena en el objeto es http
    ''' </summary>
    ''' <returns>Verdad si el esquema es http</returns>
    Public Function IsHttp() As Boolean
      Dim resultado As Boolean = False
      If Not _localUri Is Nothing Then
        Try
          If String.Compare(Uri.UriSchemeHttp, _localUri.Scheme, True) = 0 Then resultado = True
        Catch ex As Exception
          Throw
        End Try
      End If
      Return resultado
    End Function

    ''' <summary>
    ''' Indica el esquema de una dirección URI. Si el esquema es Http, el valor de este campo es "http"
    ''' </summary>
    ''' <param name="paramUnaDireccionURIAbsoluta">La Uri que desamos validar</param>
    ''' <returns>Verdad si la Uri es de tipo HTTP</returns>
    Public Shared Function IsHttp(paramUnaDireccionURIAbsoluta As String) As Boolean
      Dim resultado As Boolean
      Try
        Dim objUri As UtilUnaUri
        ' Any failure, including null, empty or invalid input, is swallowed and reported as False.
        objUri = New UtilUnaUri(paramUnaDireccionURIAbsoluta)
        resultado = objUri.IsHttp
      Catch ex As Exception

      End Try
      Return resultado

    End Function


    ''' <summary>
    ''' Indica si el esquema de la Uri es File
    ''' </summary>
    ''' <returns>Alguno de los casos anteriores</returns>
    Public Function IsFile() As Boolean
      Dim resultado As Boolean = False
      If Not _localUri Is Nothing Then
        Try
          If String.Compare(Uri.UriSchemeFile, _localUri.Scheme, True) = 0 Then resultado = True
        Catch ex As Exception
          Throw
        End Try
      End If
      Return resultado
    End Function

    ''' <summary>
    ''' Indica el esquema de una dirección URI. Si el esquema es Ftp, el valor de este campo es "ftp".
    ''' </summary>
    ''' <returns>Un valor que indica el esquema FTP</returns>
    Public Function IsFtp() As Boolean
      Dim resultado As Boolean = False
      If Not _localUri Is Nothing Then
        Try
          If String.Compare(Uri.UriSchemeFtp, _localUri.Scheme, True) = 0 Then resultado = True
        Catch ex As Exception
          Throw
        End Try
      End If

      Return resultado
    End Function

    ''' <summary>
    ''' Indica el esquema de una dirección URI. Si el esquema es Gopher, el valor de este campo es "gopher".
    ''' </summary>
    ''' <returns>Un valor de cadena que indica el Gopher Uri Scheme que está asociado a este objeto</returns>
    Public Function IsGopher() As Boolean
      Dim resultado As Boolean = False
      If Not _localUri Is Nothing Then
        Try
          If String.Compare(Uri.UriSchemeGopher, _localUri.Scheme, True) = 0 Then resultado = True
        Catch ex As Exception
          Throw
        End Try
      End If

      Return resultado
    End Function

    ''' <summary>
    ''' Indica el esquema de una dirección URI. Si el esquema es HTTP seguro, el valor de este campo es "https".
    ''' </summary>
    ''' <returns>Un valor de cadena que indica el Https Uri Scheme que está asociado a este objeto</returns>
    Public Function IsHttps() As Boolean
      Dim resultado As Boolean = False
      If Not _localUri Is Nothing Then
        Try
          If String.Compare(Uri.UriSchemeHttps, _localUri.Scheme, True) = 0 Then resultado = True
        Catch ex As Exception
          Throw
        End Try
      End If

      Return resultado
    End Function


    ''' <summary>
    ''' Indica el esquema de una dirección URI. Si el esquema es news, el valor de este campo es "news".
    ''' </summary>
    ''' <returns>Un valor que indica el noticias-esquema Uri usado por el objeto URI actual.</returns>
    Public Function IsNews() As Boolean
      Dim resultado As Boolean = False
      If Not _localUri Is Nothing Then
        Try
          If String.Compare(Uri.UriSchemeNews, _localUri.Scheme, True) = 0 Then resultado = True
        Catch ex As Exception
          Throw
        End Try
      End If

      Return resultado
    End Function

    ''' <summary>
    ''' Indica el esquema de una dirección URI. Si el esquema es Nntp, el valor de este campo es "nntp".
    ''' </summary>
    ''' <returns>Un valor de cadena que indica el Nntp Uri Scheme que está asociado a este objeto</returns>
    Public Function IsNntp() As Boolean
      Dim resultado As Boolean = False
      If Not _localUri Is Nothing Then
        Try
          If String.Compare(Uri.UriSchemeNntp, _localUri.Scheme, True) = 0 Then resultado = True
        Catch ex As Exception
          Throw
        End Try
      End If
      Return resultado
    End Function

    ''' <summary>
    ''' Función que corrige y comprueba la representación canónica correcta de una Uri dentro de este objecto
    ''' </summary>
    ''' <param name="pUnaDireccionURI"></param>
    ''' <returns>Una dirección Uri Canónica válida</returns>
    Friend Shared Function CorregirComprobarURI(ByVal pUnaDireccionURI As String) As ValidationResult
      Dim resultado As ValidationResult
      ' Null and empty input throw UriFormatException rather than returning an invalid result.
      ' Whitespace-only input is not caught here.
      If pUnaDireccionURI Is Nothing Then
        Throw New UriFormatException("Dirección URI - No se permiten cadenas nulas")
      End If

      If pUnaDireccionURI = String.Empty Then
        Throw New UriFormatException("Dirección URI - No se permiten cadenas vacías")
      End If

      Dim respondeStr As String = String.Empty
      Dim encontrado As Boolean = False
      Dim eraUnDireccionMailto As Boolean = False

      ' ¿ES UNA URI ABSOLUTA
      If encontrado = False Then
        Try
          ' Only file addresses end the search here. A relative string makes the constructor
          ' throw, and an absolute non-file address falls through to the prefix checks below.
          ' GetLeftPart(Path) keeps scheme, authority and path, so it drops query and fragment.
          Dim objURI As Uri = New Uri(pUnaDireccionURI)
          If objURI.IsFile Then
            encontrado = True
            respondeStr = objURI.GetLeftPart(UriPartial.Path).ToString
          End If

        Catch ex As Exception
          encontrado = False
        End Try

      End If

      ' Ftp
      If encontrado = False Then

        Dim primeraParte As String
        primeraParte = ObtenerPrefijo(pUnaDireccionURI, Uri.UriSchemeFtp.Length + 1)
        If primeraParte = Uri.UriSchemeFtp + "." Then
          respondeStr = Uri.UriSchemeFtp + Uri.SchemeDelimiter + pUnaDireccionURI
          encontrado = True
        End If

        If primeraParte = Uri.UriSchemeFtp + ":" Then
          respondeStr = pUnaDireccionURI
          encontrado = True
        End If

      End If

      ' ¿Gopher?
      If encontrado = False Then

        Dim primeraParte As String
        primeraParte = ObtenerPrefijo(pUnaDireccionURI, Uri.UriSchemeGopher.Length + 1)
        If primeraParte = Uri.UriSchemeGopher + "." Then
          respondeStr = Uri.UriSchemeGopher + Uri.SchemeDelimiter + pUnaDireccionURI
          encontrado = True
        End If

        If primeraParte = Uri.UriSchemeGopher + ":" Then
          respondeStr = pUnaDireccionURI
          encontrado = True
        End If

      End If

      ' Https
      If encontrado = False Then
        Dim segura2aParte As String
        segura2aParte = ObtenerPrefijo(pUnaDireccionURI, Uri.UriSchemeHttps.Length + 1)
        If segura2aParte = Uri.UriSchemeHttps + ":" Then
          respondeStr = pUnaDireccionURI
          encontrado = True
        End If
      End If

      ' ¿News?
      If encontrado = False Then
        Dim segura2aParte As String
        segura2aParte = ObtenerPrefijo(pUnaDireccionURI, Uri.UriSchemeNews.Length + 1)
        If segura2aParte = Uri.UriSchemeNews + "." Then
          respondeStr = Uri.UriSchemeNews + Uri.SchemeDelimiter + pUnaDireccionURI
          encontrado = True
        End If

        If segura2aParte = Uri.UriSchemeNews + ":" Then
          respondeStr = pUnaDireccionURI
          encontrado = True
        End If
      End If

      'compruebe si la uri es de tipo NNTP
      If encontrado = False Then
        Dim nntp As String
        nntp = ObtenerPrefijo(pUnaDireccionURI, Uri.UriSchemeNntp.Length + 1)
        If nntp = Uri.UriSchemeNntp + ":" Then
          respondeStr = pUnaDireccionURI
          encontrado = True
        End If
      End If

      'compruebe si la uri es de tipo MAILTO
      If encontrado = False Then
        Dim Mailto As String
        Mailto = ObtenerPrefijo(pUnaDireccionURI, Uri.UriSchemeMailto.Length + 1)
        If Mailto = Uri.UriSchemeMailto + ":" Then
          respondeStr = pUnaDireccionURI
          encontrado = True
          eraUnDireccionMailto = True
        End If
      End If

      ' ES UNA DIRECCION MAILTO PERO CON FORMA INCORRECTA
      If encontrado = False Then
        Dim indexArroba As Integer = pUnaDireccionURI.IndexOf("@", 0)
        Dim indexRuta As Integer = pUnaDireccionURI.IndexOfAny(New Char() {"/"c, "?"c})
        If indexArroba <> -1 AndAlso (indexRuta = -1 OrElse indexArroba < indexRuta) Then
          encontrado = True
          respondeStr = Uri.UriSchemeMailto + ":" + pUnaDireccionURI
          eraUnDireccionMailto = True
        End If
      End If

      ' ¿Comprobamos si hay una ancla DESECHABLE DENTRO DE ?
      '  la dirección de Correo ELECTRONICO ? ? ?
      If eraUnDireccionMailto = True Then
        Dim indexDeHash As Integer = respondeStr.IndexOf("#"c, 0)
        If indexDeHash <> -1 Then respondeStr = respondeStr.Substring(0, indexDeHash)
      End If

      ' Si me ha llega una dirección web, pero podría estar
      ' incompleta para Uri.
      '  Tiene que comenzar por el etiqueta 'http'
      If encontrado = False Then
        Dim prima2aParte As String
        prima2aParte = ObtenerPrefijo(pUnaDireccionURI, Uri.UriSchemeHttp.Length + 1)
        If prima2aParte = Uri.UriSchemeHttp + ":" Then
          respondeStr = pUnaDireccionURI
        Else
          respondeStr = Uri.UriSchemeHttp + Uri.SchemeDelimiter + pUnaDireccionURI
        End If
        encontrado = True
      End If

      Try
        ' On success, ErrorContent holds the corrected string and not an error. On failure, it
        ' holds the parser message. Callers must check IsValid before using it as an address.
        Dim uriTemp As Uri = New Uri(respondeStr)
        respondeStr = uriTemp.ToString
        resultado = New ValidationResult(True, respondeStr)

      Catch ex As Exception
        resultado = New ValidationResult(False, ex.Message)
      End Try

      Return resultado
    End Function

    Private Shared Function ObtenerPrefijo(texto As String, longitud As Integer) As String
      Return texto.Substring(0, Math.Min(longitud, texto.Length)).ToLower
    End Function

    ''' <summary>
    ''' Crea una Uri de carácter Absoluto (Incluyen el principio de la forma "http://")
    ''' </summary>
    ''' <param name="paramUriLlegada">Uri parametro de entrada  de trabajo</param>
    ''' <returns>Devuelve la Uri absoluta</returns>
    Public Shared Function MakeAbsoluta(paramUriLlegada As String) As String
      Return MakeAbsoluta(paramUriLlegada, Nothing)
    End Function

    ''' <summary>
    ''' ¡Cuidado, solo valido para "hypertext transfer protocol" http y https
    ''' Si deseamos manipular Uris Mailto, uris FTP, hay que cambiar esta rutina.
    ''' </summary>
    ''' <param name="paramUriLlegada">Uri parametro de entrada  de trabajo</param>
    ''' <param name="paramAncla">Parámetro opcional del ancla al final de la uri ejemplo: 'dfrtss'</param>
    ''' <returns></returns>
    Public Shared Function MakeAbsoluta(paramUriLlegada As String, paramAncla As String) As String
      Dim respondeStr As String
      Try

        respondeStr = String.Empty
        Dim resultado As ValidationResult = ValidationResult.ValidResult
        Dim objUri As UtilUnaUri = Nothing
        ' Null or empty input returns an error text instead of throwing. Any other unparseable
        ' input throws from the constructor.
        If Not paramUriLlegada Is Nothing AndAlso paramUriLlegada.Length > 0 Then
          objUri = New UtilUnaUri(paramUriLlegada)
        End If
        If objUri Is Nothing Then
          Return "ERROR - La dirección Uri tiene un valor [NULL] o [Empty] "
        End If

        ' ** este método corrige y comprueba que la url es correcta
        ' sin saber si es relativa o absoluta
        resultado = UtilUnaUri.CorregirComprobarURI(paramUriLlegada)
        ' Se pasa a String la respuesta de 'ErrorContent' antes de
        ' la comparativa puesto que devuelve un 'Object' y no el String 'VirtualPath'
        respondeStr = resultado.ErrorContent.ToString()

        If objUri.IsHttp OrElse objUri.IsHttps Then
          Dim ancla As String = String.Empty
          Dim prefijoSimbolo As String = "#"
          If Not paramAncla Is Nothing AndAlso paramAncla.Length > 0 Then
            ancla = paramAncla
            If ancla.StartsWith(prefijoSimbolo) Then ancla = ancla.Substring(1)
            respondeStr = String.Format("{0}{1}{2}", CType(resultado.ErrorContent, String), prefijoSimbolo, ancla)
          End If
        End If
        Return respondeStr
      Catch ex As Exception
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Crea una Uri de carácter Relativa
    ''' </summary>
    ''' <param name="paramUriSalida">Uri base (salida)</param>
    ''' <param name="paramUriLlegada">Uri servidor + segmento de trabajo  (llegada)</param>
    ''' <param name="paramAncla">Parámetro opcional del ancla al final de la uri ejemplo: 'dfrtss'</param>
    ''' <returns></returns>
    Public Shared Function MakeRelativa(paramUriSalida As String, paramUriLlegada As String, paramAncla As String) As String
      ' The rules, in order: all three blank gives an error text; both addresses blank gives only
      ' the anchor; a blank arrival gives an error text; a blank base gives the absolute form.
      If String.IsNullOrWhiteSpace(paramUriSalida) AndAlso
        String.IsNullOrWhiteSpace(paramUriLlegada) AndAlso
        String.IsNullOrWhiteSpace(paramAncla) Then
        Return "ERROR - TODOS los valores (salida), (llegada), (ancla) tienen un valor [NULL] O  [Empty] ."
      End If
      If String.IsNullOrWhiteSpace(paramUriSalida) AndAlso
        String.IsNullOrWhiteSpace(paramUriLlegada) Then
        ' The anchor is trimmed and given one leading '#'. Example: " top" becomes "#top". When it
        ' is blank, it is returned as it came.
        If Not String.IsNullOrWhiteSpace(paramAncla) Then
          paramAncla = paramAncla.Trim()
          If Not paramAncla.StartsWith("#") Then
            paramAncla = "#" + paramAncla
          End If
        End If
        Return paramAncla
      End If
      If String.IsNullOrWhiteSpace(paramUriLlegada) Then
        Return "ERROR - Uri DE llegada tiene un valor [NULL] O  [Empty] ."
      End If

      Try

        Dim respondeStr As String = String.Empty
        Dim objUriSalida As UtilUnaUri = Nothing
        If Not paramUriSalida Is Nothing AndAlso paramUriSalida.Length > 0 Then
          objUriSalida = New UtilUnaUri(paramUriSalida)
        End If
        Dim objUriLlegada As UtilUnaUri = New UtilUnaUri(paramUriLlegada)

        ' Without a base there is nothing to be relative to, so the absolute form with its anchor
        ' is returned.
        If objUriSalida Is Nothing Then
          respondeStr = MakeAbsoluta(paramUriLlegada, paramAncla)
          Return respondeStr
        End If

        respondeStr = MakeRelativa(objUriSalida.Uri, objUriLlegada.Uri)
        ' El anclaje solo funciona para 'http' o 'https'
        If objUriLlegada.IsHttp OrElse objUriLlegada.IsHttps Then
          If Not String.IsNullOrWhiteSpace(paramAncla) Then
            paramAncla = paramAncla.Trim()
            If Not paramAncla.StartsWith("#") Then
              paramAncla = "#" + paramAncla
            End If
            respondeStr = String.Format("{0}{1}", respondeStr, paramAncla)
          End If
        End If
        Return respondeStr
      Catch ex As Exception
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Devuelve una uri de carácter relativo
    ''' <example>
    ''' La llamada, solo aplica a Uri de llegada de carácter absoluto
    ''' uriALaQueSeLlegaAPartirDeMiUri.MakeAbsoluta(uriParametroSalida As Uri)
    ''' Una Uri relativa se obtiene cuando tenemos una Uri de llegada, que ha sido
    ''' creada por el constructor de UtilUnaUri (var unaUtilUri=New  )
    ''' </example>
    ''' </summary>
    ''' <param name="paramUriSalida">Uri parametro de entrada  de trabajo</param>
    ''' <param name="paramUriLlegada">Uri parametro de salida de trabajo</param>
    ''' <returns>Una Uri relativa</returns>
    Public Shared Function MakeRelativa(paramUriSalida As String, paramUriLlegada As String) As String
      Return MakeRelativa(paramUriSalida, paramUriLlegada, Nothing)
    End Function

    ''' <summary>
    ''' La Uri que recibimos como argumento La convertimos en relativa
    ''' </summary>
    ''' <param name="uriLlegada">Objecto System.Uri a transformar</param>
    ''' <returns>Una cadena con la Uri modificada</returns>
    Public Function MakeRelativa(uriLlegada As Uri) As String
      Try
        ' Uri here is this instance's property, so a call on an instance without an address throws
        ' InvalidOperationException.
        Return MakeRelativa(Uri, uriLlegada)
      Catch ex As Exception
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Metodo que se encarga de convertir una Uri Absoluta a Relativa.
    ''' </summary>
    ''' <param name="paramUriSalida">Uri parametro de entrada  de trabajo</param>
    ''' <param name="paramUriLlegada">Uri parametro de salida de trabajo</param>
    ''' <returns>La Uri relativa</returns>
    Private Shared Function MakeRelativa(paramUriSalida As Uri, paramUriLlegada As Uri) As String
      Try
        Return paramUriSalida.MakeRelativeUri(paramUriLlegada).ToString()
      Catch ex As Exception
        Throw
      End Try
    End Function

#End Region

#Region "Implementación de la interface IDisposable"

    Private campoDisposedValue As Boolean
    ' Para detectar llamadas redundantes

    Public ReadOnly Property IsDisposed As Boolean
      Get
        Return campoDisposedValue
      End Get
    End Property

    ''' <summary>
    ''' Quita los recursos de la interfaz actual
    ''' </summary>
    ''' <param name="paramQuienMeLLama"></param>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
      ' Only the first call has effect. Afterwards Text returns empty and Uri throws.
      If Not Me.campoDisposedValue Then
        Me.campoDisposedValue = True
        ' Clears only the reference. The class holds nothing else to release.
        If paramQuienMeLLama AndAlso Not _localUri Is Nothing Then _localUri = Nothing
      End If
    End Sub

    ''' <summary>
    ''' Implementación de IDisposable. Coloque el código de limpieza
    ''' en el método "Dispose (Boolean paramQuienMeLLama)"
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      ' The class has no finalizer here. This call keeps a derived class that adds one from
      ' running it after an explicit Dispose.
      GC.SuppressFinalize(Me)
    End Sub

#End Region

  End Class

End Namespace
