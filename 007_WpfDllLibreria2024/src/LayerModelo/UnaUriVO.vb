' Holds a departure address, an arrival address, the address text generated from them and a type
' flag as a bindable value object. The string setters turn Nothing into empty text. The string
' setters and the type setter skip unchanged values and raise PropertyChanged, so constructors,
' Create, Reset, Dispose and the XML reader all pass through the same notifications. Equality
' compares the three strings ignoring case and also requires the same type. The XML methods write
' the four values as child elements of a root named after the class, through a MemoryStream and
' the chosen encoding, and XMLFromCadena reads them back after a Reset. The file and dialog
' methods wrap those two and rethrow any failure with module, class and method names in the
' message.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Xml
Imports Microsoft.Win32
Imports Wpf_Dll_Libreria_2024.Util

Namespace LayerModelo
''' <summary>
''' Binary serialization copies the value fields, but the event and the disposed flag are marked
''' NonSerialized, so handlers are not carried over and a deserialized copy reports IsDisposed as
''' False.
''' </summary>
<System.Serializable()>
Public Class UnaUriVO
    Implements INotifyPropertyChanged, IEquatable(Of UnaUriVO), IDisposable
    '
    '-----------------------INotifyPropertyChanged-------------------------------
    <NonSerialized()>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    '
    Protected Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
        ' A Nothing argument throws ArgumentException; otherwise only the name is forwarded, so a
        ' blank PropertyName inside e raises no event.
        If e Is Nothing Then
            Throw New ArgumentException("No se admiten valores Nothing")
        End If
        Me.OnPropertyChanged(e.PropertyName)

    End Sub
    '
    Protected Sub OnPropertyChanged(<CallerMemberName()> Optional ByVal nombreDeLaPropiedadChanged As String = Nothing)
        ' With CallerMemberName the compiler fills in the calling member's name; a Nothing, empty
        ' or whitespace name is dropped, so listeners never receive a blank name, which WPF would
        ' read as a change to every property.
        If String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) Then
            Exit Sub
        End If
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
    End Sub
    '------------------/INotifyPropertyChanged-------------------------------
    '
    ' --- Implementación de las Propiedades Publicas a traves de Procedimientos ---
    '
#Region "Propiedades Públicas"
    ''' <summary>
    ''' ZText reads and writes the same field as ZUriGenerada, so the two always hold the same text;
    ''' a change made through ZText is announced only under the name ZText, and one made through
    ''' ZUriGenerada only under ZUriGenerada.
    ''' </summary>
    Public Property ZText As String
        Get
            Return Me.campoZUriGenerada
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                value = String.Empty
            End If
            ' Ordinal, case-sensitive comparison: assigning the same text again raises no event,
            ' but a change of case alone does.
            If String.Equals(value, Me.campoZUriGenerada) Then
                Exit Property
            End If
            Me.campoZUriGenerada = value
            Me.OnPropertyChanged("ZText")
        End Set
    End Property
    Public Property ZUriGenerada As String
        Get
            Return Me.campoZUriGenerada
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                value = String.Empty
            End If
            If String.Equals(value, Me.campoZUriGenerada) Then
                Exit Property
            End If
            Me.campoZUriGenerada = value
            Me.OnPropertyChanged("ZUriGenerada")
        End Set
    End Property
    '
    Public Property ZDireccionSalida As String
        Get
            Return Me.campoUltimaDireccionSalida
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                value = String.Empty
            End If
            If String.Equals(value, Me.campoUltimaDireccionSalida) Then
                Exit Property
            End If
            Me.campoUltimaDireccionSalida = value
            Me.OnPropertyChanged("ZDireccionSalida")
        End Set
    End Property
    '
    Public Property ZDireccionLlegada As String
        Get
            Return Me.campoUltimaDireccionLlegada
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                value = String.Empty
            End If
            If String.Equals(value, Me.campoUltimaDireccionLlegada) Then
                Exit Property
            End If
            Me.campoUltimaDireccionLlegada = value
            Me.OnPropertyChanged("ZDireccionLlegada")
        End Set
    End Property
    '
    Public Property ZTipoDireccionQueSeGenera As ETipoDireccion
        Get
            Return Me.campoTipoDireccionQueSeGenera
        End Get
        Set(ByVal value As ETipoDireccion)
            ' In this comparison Nothing stands for the enum's zero value, so a zero input is
            ' replaced by Absoluta before the change check.
            If value = Nothing Then
                value = ETipoDireccion.Absoluta
            End If
            If value = Me.campoTipoDireccionQueSeGenera Then
                Exit Property
            End If
            Me.campoTipoDireccionQueSeGenera = value
            Me.OnPropertyChanged("ZTipoDireccionQueSeGenera")
        End Set
    End Property
    '
    '
#End Region
    '
    '
    Public Sub MakeUriGenerada()
        '
        Me.ZUriGenerada = UtilUnaUri.MakeRelativa(Me.ZDireccionSalida, Me.ZDireccionLlegada)
        '
    End Sub
    '
    '
    ' --- Constructores ---
    '
#Region "Constructores ==============================="
    '
    Protected Sub New()
        ' Fields are set directly rather than through the setters, so construction raises no
        ' PropertyChanged, and the type field keeps the enum's zero value because only the setter
        ' would map it to Absoluta.
        Me.campoZUriGenerada = String.Empty 'Inicializamos los parámetros a Empty
        Me.campoUltimaDireccionSalida = String.Empty 'Inicializamos los parámetros a Empty
        Me.campoUltimaDireccionLlegada = String.Empty 'Inicializamos los parámetros a Empty
        ' Encoding.Unicode is UTF-16 little-endian; every XML read and write below uses it unless
        ' XMLCodificacion is changed.
        Me.m_CodificacionXML = System.Text.Encoding.Unicode 'Codificación XML por defecto
    End Sub

    ''' <summary>
    ''' Public factory for the protected parameterless constructor; each call returns a new,
    ''' independent blank object.
    ''' </summary>
    Public Shared Function CreateNew() As UnaUriVO
        Return New UnaUriVO()
    End Function


    ''' <summary>
    ''' Values go through the setters, so Nothing strings become empty and a zero type becomes
    ''' Absoluta; no listener can be attached yet, so the events raised here reach nobody.
    ''' </summary>
    Public Shared Function Create(paramUriGenerada As String, paramDireccionSalida As String, paramDireccionLlegada As String, paramTipoDireccionQueSeGenera As ETipoDireccion) As UnaUriVO
        Dim x As New UnaUriVO
        x.ZUriGenerada = paramUriGenerada
        x.ZDireccionSalida = paramDireccionSalida
        x.ZDireccionLlegada = paramDireccionLlegada
        x.ZTipoDireccionQueSeGenera = paramTipoDireccionQueSeGenera
        Return x
    End Function
    '
    Public Sub New(paramUriGenerada As String, paramDireccionSalida As String, paramDireccionLlegada As String, paramTipoDireccionQueSeGenera As ETipoDireccion)
        ' The fields are cleared first, so the setters below compare against empty text; a Nothing
        ' argument therefore ends as an empty string.
        Me.campoZUriGenerada = String.Empty 'Inicializamos los parámetros a Empty
        Me.campoUltimaDireccionSalida = String.Empty 'Inicializamos los parámetros a Empty
        Me.campoUltimaDireccionLlegada = String.Empty 'Inicializamos los parámetros a Empty
        Me.m_CodificacionXML = System.Text.Encoding.Unicode 'Codificación XML por defecto
        Me.ZUriGenerada = paramUriGenerada
        Me.ZDireccionSalida = paramDireccionSalida
        Me.ZDireccionLlegada = paramDireccionLlegada
        Me.ZTipoDireccionQueSeGenera = paramTipoDireccionQueSeGenera
    End Sub
    '
    '
    Public Sub New(paramObjUnaUriVO As UnaUriVO)
        Me.campoZUriGenerada = String.Empty 'Inicializamos los parámetros a Empty
        Me.campoUltimaDireccionSalida = String.Empty 'Inicializamos los parámetros a Empty
        Me.campoUltimaDireccionLlegada = String.Empty 'Inicializamos los parámetros a Empty
        Me.m_CodificacionXML = System.Text.Encoding.Unicode 'Codificación XML por defecto
        ' A Nothing source throws NullReferenceException here. The encoding is not copied: the new
        ' object starts with Unicode whatever the source used.
        Me.ZUriGenerada = paramObjUnaUriVO.ZUriGenerada
        Me.ZDireccionSalida = paramObjUnaUriVO.ZDireccionSalida
        Me.ZDireccionLlegada = paramObjUnaUriVO.ZDireccionLlegada
        Me.ZTipoDireccionQueSeGenera = paramObjUnaUriVO.ZTipoDireccionQueSeGenera
    End Sub
    ''' <summary>
    ''' Same copy as the constructor above but built on the protected constructor; ZToUnaUriVO
    ''' clones through this.
    ''' </summary>
    Public Shared Function Create(paramObjUnaUriVO As UnaUriVO) As UnaUriVO
        Dim x As New UnaUriVO
        x.ZUriGenerada = paramObjUnaUriVO.ZUriGenerada
        x.ZDireccionSalida = paramObjUnaUriVO.ZDireccionSalida
        x.ZDireccionLlegada = paramObjUnaUriVO.ZDireccionLlegada
        x.ZTipoDireccionQueSeGenera = paramObjUnaUriVO.ZTipoDireccionQueSeGenera
        Return x
    End Function
    '
    Public Shared Function Create(paramUriGenerada As String) As UnaUriVO
        ' Treats the single text as an absolute address: it becomes both the generated text and
        ' the arrival, and the departure stays empty. For example Create(C:\a\b.txt) gives
        ' ZUriGenerada and ZDireccionLlegada both C:\a\b.txt, an empty ZDireccionSalida and type
        ' Absoluta.
        Dim x As New UnaUriVO
        x.ZUriGenerada = paramUriGenerada
        x.ZDireccionSalida = String.Empty
        x.ZDireccionLlegada = paramUriGenerada
        x.ZTipoDireccionQueSeGenera = ETipoDireccion.Absoluta
        Return x
    End Function
    '
#End Region

    ''' <summary>
    ''' Clears the three strings and sets the type to Relativa, unlike the constructors (enum zero)
    ''' and Dispose (Absoluta); each actual change raises PropertyChanged. XMLFromCadena relies on
    ''' this to give elements missing from the XML these values.
    ''' </summary>
    Public Sub Reset()
        Me.ZUriGenerada = String.Empty
        Me.ZDireccionSalida = String.Empty
        Me.ZDireccionLlegada = String.Empty
        Me.ZTipoDireccionQueSeGenera = ETipoDireccion.Relativa
    End Sub
    '
    ' -- Métodos --  
    Public Shared Function Empty() As UnaUriVO
        ' Returns a fresh object on every call, not a shared instance.
        Return UnaUriVO.CreateNew()
    End Function
    '
    Public Function IsEmpty() As Boolean
        ' Whitespace-only text counts as empty and the type is ignored, so an object that differs
        ' from a new one only in its type still reports empty.
        If String.IsNullOrWhiteSpace(Me.ZUriGenerada) AndAlso String.IsNullOrWhiteSpace(Me.ZDireccionSalida) AndAlso String.IsNullOrWhiteSpace(Me.ZDireccionLlegada) Then
            Return True
        Else
            Return False
        End If
    End Function
    '
    Public Overrides Function ToString() As String
        ' Only the generated text is returned, which is what WPF shows for an item bound without a
        ' template.
        Return (Me.ZUriGenerada)
    End Function
    ''' <summary>
    ''' Devuelve un string que contiene todas las propiedades
    ''' publicas del objeto. Util para sacar informes
    ''' </summary>
    ''' <returns>String con todas las propiedades publicas del objeto</returns>  
    Public Function ToInforme() As String
        '
        '
        Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
            sw.WriteLine("----")
            ' GetCurrentMethod().DeclaringType is always UnaUriVO here, even when the call is made
            ' on a derived instance.
            sw.WriteLine("Clase [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
            '
            If String.IsNullOrWhiteSpace(Me.ZDireccionSalida) Then
                ' Blank values print as Null / Empty; {0,-25} left-aligns each label in a
                ' 25-character column, so the 21-character label gets four spaces of padding
                ' before the colon.
                sw.WriteLine("{0,-25}: [{1}]", " - Dirección salida  ", "Null / Empty")
            Else
                sw.WriteLine("{0,-25}: [{1}]", " - Dirección salida  ", Me.ZDireccionSalida)
            End If
            '
            If String.IsNullOrWhiteSpace(Me.ZDireccionLlegada) Then
                sw.WriteLine("{0,-25}: [{1}]", " - Dirección llegada ", "Null / Empty")
            Else
                sw.WriteLine("{0,-25}: [{1}]", " - Dirección llegada ", Me.ZDireccionLlegada)
            End If
            '
            sw.WriteLine("{0,-25}: [{1}]", " - Tipo              ", Me.ZTipoDireccionQueSeGenera.ToString())
            '
            If String.IsNullOrWhiteSpace(Me.ZUriGenerada) Then
                ' Write instead of WriteLine, so the report ends without a trailing line break.
                sw.Write("{0,-25}: [{1}]", " - Uri generada      ", "Null / Empty")
            Else
                sw.Write("{0,-25}: [{1}]", " - Uri generada      ", Me.ZUriGenerada)
            End If
            '
            sw.Flush()
            Return (sw.ToString())
        End Using

    End Function
    '--- Clonar ---
    Public Function ZToUnaUriVO() As UnaUriVO
        ' Clone with the same four values; the encoding setting and any event handlers are not
        ' carried to the new object.
        Return UnaUriVO.Create(Me)
    End Function
    '
    Public Sub ZFromUnaUriVO(paramObjUnaUriVO As UnaUriVO)
        ' Copies into this instance through the setters, so only values that differ raise
        ' PropertyChanged; a Nothing source throws NullReferenceException.
        Me.ZUriGenerada = paramObjUnaUriVO.ZUriGenerada
        Me.ZDireccionSalida = paramObjUnaUriVO.ZDireccionSalida
        Me.ZDireccionLlegada = paramObjUnaUriVO.ZDireccionLlegada
        Me.ZTipoDireccionQueSeGenera = paramObjUnaUriVO.ZTipoDireccionQueSeGenera
    End Sub
    '

    '--- campos privados ----
    Private campoZUriGenerada As String
    Private campoUltimaDireccionSalida As String
    Private campoUltimaDireccionLlegada As String
    ''' <summary>
    ''' Holds the enum's zero value until the setter runs, since the protected constructor never
    ''' assigns it.
    ''' </summary>
    Private campoTipoDireccionQueSeGenera As ETipoDireccion
    '
    '-- Flag --    Para poder comprobar que el objeto ha sido liberado
    '
    <NonSerialized()> Private campoDisposedValue As Boolean 'Para detectar llamadas redundantes
    '
    Public ReadOnly Property IsDisposed As Boolean
        Get
            ' True once Dispose has run; nothing checks the flag, so the properties and XML
            ' methods still work afterwards.
            Return (Me.campoDisposedValue)
        End Get
    End Property
    '
    '-- Liberador --
    '
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        ' The flag is set before clearing, so a second call does nothing. The setters turn Nothing
        ' into empty text, so after disposal the strings are empty, not Nothing, and Equals,
        ' GetHashCode and the XML writer keep working; each cleared value raises PropertyChanged
        ' to any listener still attached.
        If campoDisposedValue = False Then
            Me.campoDisposedValue = True
            'Si quien me llama es Public Sub Dispose(), paramQuienMeLLama == true 
            'Se están invocando desde el propio interface, así que liberamos tanto recursos
            'finalizables (paramQuienMeLLama == true) como recursos no finalizables == () 
            Me.ZUriGenerada = Nothing
            Me.ZDireccionSalida = Nothing
            Me.ZDireccionLlegada = Nothing
            Me.ZTipoDireccionQueSeGenera = ETipoDireccion.Absoluta
        End If
    End Sub
    '
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        ' No finalizer is declared in this class, so SuppressFinalize only has an effect if a
        ' derived class adds one.
        Call GC.SuppressFinalize(Me)
    End Sub
    '
    '
    '-- Comparadores --
    '
    Public Shared Overloads Function Equals(paramItem1 As UnaUriVO, paramItem2 As UnaUriVO) As Boolean
        Dim iguales As Boolean = False
        ' Both arguments must be non-Nothing, since ToUpper is called on their fields; the fields
        ' themselves never hold Nothing because the setters replace it. ToUpper follows the
        ' current culture, so c:\Temp and C:\TEMP compare equal, while the type must match
        ' exactly.
        If String.Equals(paramItem1.ZUriGenerada.ToUpper(), paramItem2.ZUriGenerada.ToUpper()) AndAlso
           String.Equals(paramItem1.ZDireccionLlegada.ToUpper(), paramItem2.ZDireccionLlegada.ToUpper()) AndAlso
           String.Equals(paramItem1.ZDireccionSalida.ToUpper(), paramItem2.ZDireccionSalida.ToUpper()) AndAlso
           paramItem1.ZTipoDireccionQueSeGenera = paramItem2.ZTipoDireccionQueSeGenera Then
            iguales = True
        Else
            iguales = False
        End If
        Return iguales
    End Function
    '
    Public Overloads Overrides Function GetHashCode() As Integer
        ' The sum is held in a Double so adding three Int32 hash codes cannot overflow; the type
        ' is left out, which keeps hashes equal for objects that Equals calls equal, since those
        ' already share the three strings ignoring case.
        Dim temp As Double
        temp = Me.ZUriGenerada.ToUpper().GetHashCode()
        temp += Me.ZDireccionLlegada.ToUpper().GetHashCode()
        temp += Me.ZDireccionSalida.ToUpper().GetHashCode()
        ' Folds the sum back into Int32 range: a sum of 3,000,000,000 is above 2,147,483,647, so
        ' one subtraction gives 852,516,353; the lowest possible sum, -6,442,450,944, needs three
        ' additions and ends at -3.
        While (temp < System.Int32.MinValue)
            temp += System.Int32.MaxValue
        End While
        While (temp > System.Int32.MaxValue)
            temp -= System.Int32.MaxValue
        End While
        Return System.Convert.ToInt32(temp)
    End Function
    '
    Public Overloads Overrides Function Equals(paramObj As Object) As Boolean
        Dim iguales As Boolean = False
        ' The runtime types must match exactly, so an instance of a derived class never equals a
        ' plain UnaUriVO. A Nothing paramObj gives False.
        If paramObj Is Nothing OrElse paramObj.GetType() IsNot Me.GetType() Then
            iguales = False
        Else
            Dim objOtro = CType(paramObj, UnaUriVO)
            ' The exact-type check above guarantees this cast succeeds; the shared Equals then
            ' compares the fields.
            iguales = Equals(Me, objOtro)
        End If
        Return iguales
    End Function
    '
    Public Overloads Function Equals(ParamOtro As UnaUriVO) As Boolean Implements IEquatable(Of UnaUriVO).Equals
        ' A Nothing ParamOtro throws NullReferenceException rather than returning False, unlike
        ' the Object overload.
        Return UnaUriVO.Equals(Me, ParamOtro)
    End Function
    '
    Public Shared Operator =(paramItem1 As UnaUriVO, paramItem2 As UnaUriVO) As Boolean
        ' Both operands go straight to the shared Equals, so comparing with Nothing through = or
        ' <> throws; test for Nothing with Is Nothing instead.
        Return UnaUriVO.Equals(paramItem1, paramItem2)
    End Operator
    '
    Public Shared Operator <>(paramItem1 As UnaUriVO, paramItem2 As UnaUriVO) As Boolean
        Return Not UnaUriVO.Equals(paramItem1, paramItem2)
    End Operator
    ''' <summary>
    ''' Codificación para leer o escribir el archivo XML
    ''' </summary>    
    Private m_CodificacionXML As System.Text.Encoding

    ''' <summary>
    ''' Read by XMLToCadena, XMLFromCadena, XMLOpenFile and XMLSaveFile; a file without a byte-order
    ''' mark must be read with the same encoding it was written with.
    ''' </summary>
    Public Property XMLCodificacion As Encoding
        Get
            Return Me.m_CodificacionXML
        End Get
        Set(value As Encoding)
            Me.m_CodificacionXML = value
        End Set
    End Property

    ''' <summary>
    ''' The reader matches these names exactly and case-sensitively, so a file whose element name
    ''' differs leaves that value at its Reset default.
    ''' </summary>
    Private Const XML_Nodo_Uri_Generada As String = "UriGenerada"
    Private Const XML_Nodo_Direccion_Salida As String = "DireccionSalida"
    Private Const XML_Nodo_Direccion_Llegada As String = "DireccionLlegada"
    Private Const XML_Nodo_TipoDeDireccionQueSeGenera As String = "TipoDeDireccionQueSeGenera"
    '
    ''' <summary>
    ''' Genera un nombre para el nodo raiz del fichero
    ''' XML. Genera el nombre a partir del nombre de esta clase.
    ''' </summary>
    ''' <returns></returns>

    Public Overloads Shared Function XMLGetNombreNodoRaiz() As String
        'Generamos el nombre del nodo raiz a partir del nombre de esta clase
        Return (MethodBase.GetCurrentMethod().DeclaringType.Name) 'Nombre de esta clase
    End Function
    '
    
    Friend Function XMLGetTextoComentarioFichero() As String
        '
        Using sw As New StringWriter
            sw.WriteLine("")
            sw.WriteLine("     ............................................................ ")
            ' Now() converted to UTC and formatted with the current culture, because the
            ' StringWriter was created without a culture.
            sw.WriteLine("     Fecha (UTC) de generación del archivo  : {0}", Now().ToUniversalTime)
            sw.WriteLine("     Generado por la clase: {0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
            sw.WriteLine("     Autor: mailto:administrador@autor.example")
            sw.WriteLine("     ............................................................ ")
            ' Ends with spaces rather than a hyphen, because XmlWriter.WriteComment rejects text
            ' that ends in a hyphen or contains a double hyphen.
            sw.Write("    ")
            sw.Flush()
            Return (sw.ToString())
        End Using
        '
    End Function

    
    ''' <summary>
    ''' Builds ApplicationData, then a fixed subfolder, then a folder named after the argument,
    ''' holding name.xml; for UnaUriVO that is ...\UnaUriVO\UnaUriVO.xml. The folder is created if
    ''' missing, but the file is not.
    ''' </summary>
    Public Overloads Shared Function XMLGetNombreFichero(ByVal soloElNombreFicheroSinExtension As String) As String
        '
        If String.IsNullOrEmpty(soloElNombreFicheroSinExtension) Then
            Using sw As New StringWriter()
                sw.Write("ERROR EN:")
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("DESCRIPCION: ")
                sw.WriteLine("La cadena recibida como [solo] el nombre del fichero no es correcta ")
                sw.WriteLine("Cadena recibida = [{0} ]", soloElNombreFicheroSinExtension)
                sw.WriteLine("/Eof")
                Throw New ArgumentNullException(sw.ToString())
            End Using
        End If

        Try
            Dim sXMLFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            sXMLFolder = System.IO.Path.Combine(sXMLFolder, "evsatix")
            sXMLFolder = System.IO.Path.Combine(sXMLFolder, soloElNombreFicheroSinExtension)
            Dim rutaFicheroXml As String = System.IO.Path.Combine(sXMLFolder, soloElNombreFicheroSinExtension & ".xml")
            ' CreateDirectory also creates any missing parent folders along the path.
            If IO.Directory.Exists(sXMLFolder) = False Then
                IO.Directory.CreateDirectory(sXMLFolder)
            End If
            '
            '
            Return rutaFicheroXml
            '
        Catch ex As Exception
            ' Any failure, such as an invalid path character or no permission to create the
            ' folder, is rethrown as System.Exception with the original as InnerException.
            Using sw As New StringWriter()
                sw.Write("ERROR EN:")
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                Throw New System.Exception(sw.ToString(), ex)
            End Using
        End Try
    End Function
    '
    ''' <summary>
    ''' Genera el nombre del fichero para este 
    ''' objeto a partir del nombre de la clase,
    ''' y de la ubicación aconsejada por Microsoft
    ''' para generar archivos de aplicación.
    ''' </summary>
    ''' <returns></returns>    
    Public Overloads Shared Function XMLGetNombreFichero() As String
        ' Uses the class name, so the default file is UnaUriVO.xml inside a UnaUriVO folder.
        Return XMLGetNombreFichero(XMLGetNombreNodoRaiz())
    End Function
    '
    ''' <summary>
    ''' Abrir un fichero del que se lee el objeto XML seleccionado.
    ''' </summary>
    ''' <param name="paramNombreFicheroXML">Fichero del que se carga el objeto</param>
    ''' <returns>El documento XML abierto como [cadena]</returns> 
    Public Function XMLOpenFile(paramNombreFicheroXML As String) As String
        Try
            Dim documento = String.Empty
            ' This StreamReader constructor also detects a byte-order mark in the file, which then
            ' takes precedence over XMLCodificacion.
            Using stmLector As New StreamReader(paramNombreFicheroXML, Me.XMLCodificacion)
                documento = stmLector.ReadToEnd()
            End Using
            ' Parsing starts only after the whole file is read; any error from XMLFromCadena,
            ' including XmlException, reaches the caller wrapped as System.Exception by the last
            ' Catch.
            Me.XMLFromCadena(documento)
            Return documento
            '
        Catch ex As IO.FileNotFoundException
            ' Rethrown as FileNotFoundException, so callers can still catch a missing file by
            ' type, with the original kept as InnerException.
            Using sw As New StringWriter()
                sw.Write("ERROR EN:")
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                Throw New IO.FileNotFoundException(sw.ToString(), ex)
            End Using
            '
        Catch ex As System.Exception
            Using sw As New StringWriter()
                sw.Write("ERROR EN:")
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                Throw New System.Exception(sw.ToString(), ex)
            End Using
        End Try
    End Function
    '

    ''' <summary>
    ''' Salva el objeto XML en un fichero. 
    ''' </summary>
    ''' <param name="paramNombreFicheroXML">Fichero en el que se escribe el objeto</param>    
    Public Sub XMLSaveFile(paramNombreFicheroXML As String)
        '
        Try
            ' XMLToDocumento includes the XML declaration and the header comment, so saved files
            ' carry the generation time.
            Dim documento As String = Me.XMLToDocumento()
            ' FileMode.Create overwrites an existing file of that name; the folder must already
            ' exist. Disposing the StreamWriter also closes this stream.
            Dim fs As New System.IO.FileStream(paramNombreFicheroXML, System.IO.FileMode.Create)
            Using sw As New System.IO.StreamWriter(fs, Me.XMLCodificacion)
                sw.Write(documento)
            End Using
            '
        Catch ex As System.Exception
            Using sw As New StringWriter()
                sw.Write("ERROR EN:")
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                Throw New System.Exception(sw.ToString(), ex)
            End Using
        End Try
    End Sub

    '
    ''' <summary>
    ''' Permite seleccionar el nombre del fichero al que 
    ''' salvar el objeto, y lo salva el estado
    ''' del objeto en ese fichero.
    ''' </summary>  
    Public Sub XMLSaveFileDialog()
        Try
            Dim saveFileDialog1 As New Microsoft.Win32.SaveFileDialog()
            saveFileDialog1.DefaultExt = ".xml"
            saveFileDialog1.Filter = "xml documents (.xml)|*.xml"
            Dim direccion As String
            ' ShowDialog returns Nullable(Of Boolean); only an explicit True, meaning the user
            ' confirmed, leads to a save, and cancelling leaves the object and the disk untouched.
            If saveFileDialog1.ShowDialog() = True Then
                direccion = saveFileDialog1.FileName
                Me.XMLSaveFile(direccion)
            End If
            '
        Catch ex As System.Exception
            ' Errors from XMLSaveFile arrive already wrapped, so this adds a second layer naming
            ' this method while the inner chain keeps the original.
            Dim sSalida As String
            Using sw As New StringWriter()
                sw.Write("ERROR EN:")
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                sw.Flush()
                sSalida = sw.ToString()
            End Using
            Throw New System.Exception(sSalida, ex)
        End Try
    End Sub
    '

    Public Sub XMLOpenFileDialog()
        '
        Try
            Dim openFileDialog1 As New Microsoft.Win32.OpenFileDialog()
            openFileDialog1.DefaultExt = ".xml"
            openFileDialog1.Filter = "Xml documents (.xml)|*.xml"
            Dim direccion As String
            ' On confirmation XMLOpenFile replaces all four values from the file; cancelling
            ' changes nothing.
            If openFileDialog1.ShowDialog() = True Then
                direccion = openFileDialog1.FileName
                Me.XMLOpenFile(direccion)
            End If
        Catch ex As Exception
            Using sw As StringWriter = New StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                Throw New System.Exception(sw.ToString(), ex)
            End Using
        End Try
    End Sub
    '
    '
    Public Function XMLToDocumento() As String
        Try
            ' Full form, with the declaration and the header comment; XMLToCadena() without an
            ' argument gives only the bare root element.
            Return (XMLToCadena(True))
        Catch ex As System.Exception
            Using sw As New StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                Throw New System.Exception(sw.ToString(), ex)
            End Using
        End Try
    End Function
    '
    Public Function XMLToCadena() As String
        ' No declaration and no comment; the result is only the root element and its four
        ' children.
        Return Me.XMLToCadena(False)
    End Function

#Region "XMLToCadena Original"
    Public Function XMLToCadena(paramMostrarComentarios As Boolean) As String
        ' La forma más elegante es serializar con XmlWriter
        '   
        Dim xmlSalida As String = String.Empty
        Try
            Dim ms As New System.IO.MemoryStream(1024)
            ' --- Opciones de configuración del XmlWriterSettings ---
            Dim miXMLWriterSetting As New XmlWriterSettings()
            miXMLWriterSetting.Indent = True 'Se generar una salida con "Sangría" 
            miXMLWriterSetting.IndentChars = ("    ")
            miXMLWriterSetting.ConformanceLevel = ConformanceLevel.Document 'El resultado final es un documento XML
            miXMLWriterSetting.Encoding = Me.m_CodificacionXML
            miXMLWriterSetting.OmitXmlDeclaration = True
            ' The declaration is written only in the full form; otherwise the output starts
            ' directly at the root element.
            If paramMostrarComentarios = True Then
                miXMLWriterSetting.OmitXmlDeclaration = False
            End If
            ' --- Tomamos el stream original y lo serializamos ---
            Using miXMLWriter As XmlWriter = XmlWriter.Create(ms, miXMLWriterSetting)
                ' --- Escribimos el documento ---
                ' Los nombres pueden cambiarse, pero el que
                ' elija para estos test/ejemplos es el nombre original 
                ' de la clase
                miXMLWriter.WriteStartElement(XMLGetNombreNodoRaiz())
                ' The header comment goes inside the root, before the values; XMLFromCadena skips
                ' it through IgnoreComments.
                If paramMostrarComentarios = True Then
                    miXMLWriter.WriteComment(Me.XMLGetTextoComentarioFichero())
                End If
                ' The type is written by name through ToString, which Enum.Parse in XMLFromCadena
                ' turns back; these four elements are written in the same order that XMLFromCadena
                ' tests them.
                miXMLWriter.WriteElementString(XML_Nodo_TipoDeDireccionQueSeGenera, Me.ZTipoDireccionQueSeGenera.ToString())
                miXMLWriter.WriteElementString(XML_Nodo_Direccion_Salida, Me.ZDireccionSalida)
                miXMLWriter.WriteElementString(XML_Nodo_Direccion_Llegada, Me.ZDireccionLlegada)
                miXMLWriter.WriteElementString(XML_Nodo_Uri_Generada, Me.ZUriGenerada)
                miXMLWriter.WriteEndElement()
                ' --- Truco: --- Si el XmlWriter es "ms" hay que vaciarlo ---
                ' para poder trabajar con el Memory Stream
                '
                miXMLWriter.Flush()
                ' StreamReader decodes the bytes with m_CodificacionXML, the encoding the writer
                ' used, whether or not a byte-order mark was emitted.
                Dim sr As New IO.StreamReader(ms, Me.m_CodificacionXML)
                ' Rewinds after the flush, because writing left the position at the end and
                ' ReadToEnd would otherwise return nothing.
                ms.Seek(0, SeekOrigin.Begin)
                xmlSalida = sr.ReadToEnd()

                ' --- Devolvemos el valor xmlSalida
            End Using
            '
        Catch ex As System.Exception
            'Los métodos de WriteXML no deberían 
            'provocar errores.
            'Pero por si acaso ...
            Throw
        End Try
        Return xmlSalida
    End Function
#End Region

    Public Sub XMLFromCadena(ParamUnaCadenaXML As String)
        ' Nothing throws ArgumentNullException and an empty string only resets; whitespace-only
        ' text passes this check and reaches the parser, which throws XmlException for the missing
        ' root.
        If ParamUnaCadenaXML Is Nothing Then
            Throw New ArgumentNullException("paramUnaCadenaXML", "La [cadena] con el documento XML no puede ser nothing")
        End If
        '
        If ParamUnaCadenaXML.Length = 0 Then
            Me.Reset()
            Return
        End If
        '
        Me.Reset()
        ' Malformed XML ends the parse with an XmlException to the caller. Fields read before
        ' the bad spot keep their new values, and the rest keep the values Reset gave them.
        Try
            ' The string is turned back into bytes with XMLCodificacion; StreamWriter writes that
            ' encoding's byte-order mark, if it has one, so XmlReader decodes the bytes the same
            ' way.
            Dim ms As New System.IO.MemoryStream(2048)
            Dim sw As New System.IO.StreamWriter(ms, Me.XMLCodificacion)
            sw.Write(ParamUnaCadenaXML)
            sw.Flush()
            ms.Seek(0, SeekOrigin.Begin)
            Dim miXmlReaderSettings = New XmlReaderSettings()
            miXmlReaderSettings.Async = False
            miXmlReaderSettings.IgnoreComments = True

            Using xmlR As XmlReader = XmlReader.Create(ms, miXmlReaderSettings)

                ' MoveToContent stops on the root element and the first Read steps inside it, so
                ' the root's own name is never tested, and a matching element at any depth is
                ' taken.
                xmlR.MoveToContent()
                While xmlR.Read()
                    If (xmlR.NodeType = XmlNodeType.Element) Then
                        ' ReadElementString consumes the whole element and leaves the reader on
                        ' the next node, so these are separate Ifs, not ElseIf: with no whitespace
                        ' between elements, the following element is tested in the same pass. An
                        ' element whose test came earlier in the pass is not read, because the
                        ' next Read moves into its content.
                        If xmlR.Name.Equals(XML_Nodo_TipoDeDireccionQueSeGenera) Then
                            Dim TipoDeDireccionQueSeGenera_Cadena = xmlR.ReadElementString()
                            Dim objTipoDeDireccionQueSeGenera As ETipoDireccion
                            ' Enum.Parse is case-sensitive and also accepts a number; unknown text
                            ' throws ArgumentException, which the last Catch wraps as
                            ' System.Exception.
                            objTipoDeDireccionQueSeGenera = CType([Enum].Parse(GetType(ETipoDireccion), TipoDeDireccionQueSeGenera_Cadena), ETipoDireccion)
                            Me.ZTipoDireccionQueSeGenera = objTipoDeDireccionQueSeGenera
                        End If
                        If xmlR.Name.Equals(XML_Nodo_Direccion_Salida) Then
                            Me.ZDireccionSalida = xmlR.ReadElementString()
                        End If
                        If xmlR.Name.Equals(XML_Nodo_Direccion_Llegada) Then
                            Me.ZDireccionLlegada = xmlR.ReadElementString()
                        End If
                        If xmlR.Name.Equals(XML_Nodo_Uri_Generada) Then
                            Me.ZUriGenerada = xmlR.ReadElementString()
                        End If
                    End If
                End While
            End Using
        Catch exXml As XmlException
            'El texto no es XML bien formado o
            'no existe ningún nodo: se relanza.
            Throw
        Catch exCast As InvalidCastException
            'Alguno de los elementos no permite
            'el Cast a la propiedad
        Catch ex As System.Exception
            ' Any other failure, such as an unknown type name, is rethrown as System.Exception
            ' with the module, class and method names and the original as InnerException.
            Using sw As New StringWriter()
                sw.Write("ERROR EN:")
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                Throw New System.Exception(sw.ToString(), ex)
            End Using
        End Try
    End Sub
    '
    '

End Class
End Namespace
