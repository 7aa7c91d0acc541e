Option Explicit On
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports Dll_Infraestructura2024.Util.Ini

Namespace Ini
''' <summary>
''' Esta clase se utiliza para manejar ficheros .INI
''' </summary>
<Serializable>
Public Class IniFile
    Implements IIniFile, IDisposable

#Region "Definiciones del fichero de propiedades de usuario"
    Const SECCION_INFORMACION As String = "Información"
    Const CLAVE_FECHA_ACTUALIZACION As String = "Fecha última actualización"
    Const CADENA_VACIA As String = "XXEmptyXX"
    Const CADENA_PUNTO As Char = "."c
    Const TEXTO_EXTENSION_FICHERO As String = ".Ini"
    Public Const MaxSectionSize As Integer = &H7FFF
#End Region

#Region "Campos"
    Private campoNombreFicheroFI As FileInfo
    Private campoValorEntradaSoloNombreFicheroWithoutExtensionString As String
    Private _elFicheroHasidoCreadoNuevo As Boolean = False
#End Region

#Region "Propiedades"
    Public Property ValorEntradaNombreFicheroFI As FileInfo Implements IIniFile.ValorEntradaNombreFicheroFI
        Get
            If campoNombreFicheroFI Is Nothing Then Return Nothing
            Return campoNombreFicheroFI
        End Get
        Set(value As FileInfo)
            If value Is Nothing Then
                campoNombreFicheroFI = value

            Else
                campoNombreFicheroFI = value
                ' Setting a non-null file creates it with the header if it does not exist yet;
                ' setting Nothing only clears the reference.
                CreateIni()

            End If

        End Set
    End Property

    ''' <summary>
    ''' Contiene un valor con el único nombre necesario para generar el fichero de propiedades. El valor de entrada que debe ser usado únicamente es el del <u>NOMBRE DEL FICHERO</u> Es decir el valor despues de la última  <c>"\"</c> a la derecha y antes de la extensión.
    ''' </summary>
    ''' <returns></returns>
    Public Property ValorEntradaSoloNombreFicheroWithoutExtensionString As String Implements IIniFile.ValorEntradaSoloNombreFicheroWithoutExtensionString
        Get
            ' A blank stored name reads as an empty string, never Nothing.
            If String.IsNullOrWhiteSpace(campoValorEntradaSoloNombreFicheroWithoutExtensionString) Then Return String.Empty

            Return campoValorEntradaSoloNombreFicheroWithoutExtensionString

        End Get
        Set(value As String)
            campoValorEntradaSoloNombreFicheroWithoutExtensionString = value
            Try
                ' Rebuilds the full path under the versioned folder and, through the setter above,
                ' creates the file if absent.
                ValorEntradaNombreFicheroFI = GenerarNombreFichero(value, TEXTO_EXTENSION_FICHERO)
            Catch ex As Exception
                Throw
            End Try
        End Set
    End Property

    Public ReadOnly Property ElFicheroHasidoCreadoNuevo As Boolean
        Get
            Return _elFicheroHasidoCreadoNuevo
        End Get
    End Property

    Public Shared ReadOnly Property CompanyName As String
        Get
            Return ("Compañía de ejemplo - Desarrollador de ejemplo")
        End Get
    End Property

    ''' <summary>
    ''' El nombre del producto.
    ''' </summary>
    ''' <value>
    ''' String value that contains the name of the product.
    ''' </value>
    Public Shared ReadOnly Property ProductName As String
        Get
            ' Returns the declaring type's name, "IniFile", not the host program's name.
            Return MethodBase.GetCurrentMethod().DeclaringType.Name

        End Get
    End Property


    ''' <summary>
    ''' Obtiene la versión del programa que es usada para crear 
    ''' No se utiliza el valor de la Asseblies, se utiliza un valor que se cambia con cada subida a produccion
    ''' </summary>
    ''' <returns></returns>
    Public Shared ReadOnly Property ProductVersion As String
        Get
            ' Fixed text written into new headers; it does not follow the assembly or file
            ' version.
            Return "23.12.12.1517."
        End Get
    End Property
#End Region

#Region "Constructores"
    ''' <summary>
    ''' Inicializa una nueva instancia de la clase <see cref="IniFile" /> y almacena las propiedades requeridas para manejar el fichero.
    ''' </summary>
    ''' <param name="nombreFicheroIni">Nombre completo del fichero que contiene las propiedades.</param>
    ''' <exception cref="ArchivoIniException">Si el valor proporcionado es null ( Nothing ), se lanza una excepción</exception>
    Public Sub New(nombreFicheroIni As FileInfo)
        If nombreFicheroIni Is Nothing Then
            Throw New ArchivoIniException("nombreFicheroIni, valor Nothing o valor vacío no están permitidos")

        End If
        ' Assigned to the field, not the property, so CreateIni runs only once here.
        Me.campoNombreFicheroFI = nombreFicheroIni

        'Si el fichero con las propiedades no ha sido creado, se debe de crear con los valores por defecto
        CreateIni()

    End Sub
    ''' <summary>
    ''' Inicializa una nueva instancia de la clase <see cref="IniFile" /> y almacena las propiedades requeridas para manejar el fichero.
    ''' </summary>
    ''' <param name="soloNombreFichero">Solo el nombre del fichero, sin extensión y sin ruta completa.</param>
    ''' <exception cref="ArchivoIniException">Si el valor proporcionado no es valido, se lanza una excepción</exception>
    Public Sub New(soloNombreFichero As String)
        If String.IsNullOrWhiteSpace(soloNombreFichero) Then
            Throw New ArchivoIniException("El nombre proporcionado para le fichero 'INI' no puede ser una cadena vacía")
        End If
        ' Any failure while building the path or creating the file reaches the caller as
        ' ArchivoIniException, with the original as inner exception.
        Try
            campoNombreFicheroFI = GenerarNombreFichero(soloNombreFichero, "ini")

            CreateIni()
        Catch ex As Exception
            Throw New ArchivoIniException(ex)

        End Try

    End Sub

#End Region

#Region "Métodos publicos"



    ''' <summary>
    ''' Genera el nombre del fichero de propiedades a partir del nombre del ensamblado y una propiedad lógica del ensamblado
    ''' </summary>
    ''' <param name="nombreClase">Nombre a usar para generar el nombre del fichero de propiedades (este valor será complementado con una versión del ensamblado)</param>
    ''' <param name="extension">Cadena que contiene al extension a usar, debe incluir el punto delante del texto ".ini" por ejemplo.</param>
    ''' <returns>
    ''' Nombre del fichero de propiedades.
    ''' </returns>
    Private Shared Function GenerarNombreFichero(nombreClase As String, extension As String) As FileInfo

        Dim localEnsambladoEnEjecucion As [Assembly] = Nothing
        Dim localFileInfoDelEnsamblado As FileInfo = Nothing
        Dim localFileVersionInfo As FileVersionInfo = Nothing
        Dim localVersion As String = String.Empty
        Dim LocalNombreFicheroConExtension As String = String.Empty
        Dim localRuta As String = String.Empty
        Dim localNombreCompleto As String = String.Empty

        Try

            If String.IsNullOrWhiteSpace(nombreClase) Then Throw New ArgumentException("Falta el nombre del fichero (o de la clase)", "nombreClase")
            If String.IsNullOrWhiteSpace(extension) Then Throw New ArgumentException("Falta la extension (con su punto)", "extension")

            ' An extension given as "ini" becomes ".ini".
            If Not extension.StartsWith(CADENA_PUNTO) Then extension = "." + extension


            ' GetExecutingAssembly is this library, so the folder and the version come from this
            ' DLL, not from the host program.
            localEnsambladoEnEjecucion = [Assembly].GetExecutingAssembly()
            localFileInfoDelEnsamblado = New FileInfo(localEnsambladoEnEjecucion.Location)
            localFileVersionInfo = FileVersionInfo.GetVersionInfo(localEnsambladoEnEjecucion.Location)

            'sacar la extension actual si hay en el nombre de la clase
            If nombreClase.Contains(CADENA_PUNTO) Then nombreClase = Path.GetFileNameWithoutExtension(nombreClase)

            LocalNombreFicheroConExtension = nombreClase + extension

            localRuta = localFileInfoDelEnsamblado.DirectoryName
            localRuta = Path.Combine(localRuta, "DatosPrograma")

            ' The file version, not the assembly version, sets the folder name.
            localVersion = String.Format(CultureInfo.CurrentCulture, "{0}_{1}_{2}_{3}", localFileVersionInfo.FileMajorPart, localFileVersionInfo.FileMinorPart, localFileVersionInfo.FileBuildPart, localFileVersionInfo.FilePrivatePart)
            localRuta = Path.Combine(localRuta, localVersion)

            'Comprobar si hay barra al final, si no hay se le añade
            If localRuta.Substring(localRuta.Length - 1, 1) <> Path.DirectorySeparatorChar Then localRuta += Path.DirectorySeparatorChar.ToString()

            localNombreCompleto = Path.Combine(localRuta, LocalNombreFicheroConExtension)

            Return New FileInfo(localNombreCompleto)

        Catch ex As Exception
            ' Any failure, including the argument checks above, is rethrown as a plain Exception
            ' whose message lists the parameters and the working values reached so far, with the
            ' original as inner exception.
            Dim msg As String

            Using sw As StringWriter = New System.IO.StringWriter(CultureInfo.CurrentCulture)

                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problema en la generación del nombre de fichero para INI.")
                sw.WriteLine("El nombre de la clase: [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.WriteLine("Proceso INI, aquí se genera el nombre de fichero INI y ha dado un error")
                sw.WriteLine("Parámetros.")
                Dim valorNombreClase As String = "Problema - [Tiene un valor NULL]"
                If Not String.IsNullOrWhiteSpace(nombreClase) Then valorNombreClase = nombreClase
                sw.WriteLine("Parámetro nombre  [{0}]", valorNombreClase)

                Dim valorExtension As String = "Problema - [Tiene un valor NULL]"
                If Not String.IsNullOrWhiteSpace(extension) Then valorExtension = extension
                sw.WriteLine("Parámetro Extension [{0}]", valorExtension)

                sw.WriteLine("Valores de trabajo.")
                If localEnsambladoEnEjecucion Is Nothing Then sw.WriteLine("localEnsambladoEnEjecucion [Tiene un valor NULL]")
                If localFileInfoDelEnsamblado Is Nothing Then sw.WriteLine("localFileInfoDelEnsamblado [Tiene un valor NULL]")
                If localFileVersionInfo Is Nothing Then sw.WriteLine("localFileVersionInfo [Tiene un valor NULL]")
                If String.IsNullOrWhiteSpace(localVersion) Then sw.WriteLine("localVersion [Tiene un valor NULL o Empty]") Else sw.WriteLine("localVersion [{0}]", localVersion)
                If String.IsNullOrWhiteSpace(LocalNombreFicheroConExtension) Then sw.WriteLine("LocalNombreFicheroConExtension [Tiene un valor NULL o Empty]") Else sw.WriteLine("LocalNombreFicheroConExtension [{0}]", LocalNombreFicheroConExtension)
                If String.IsNullOrWhiteSpace(localRuta) Then sw.WriteLine("localRuta [Tiene un valor NULL o Empty]") Else sw.WriteLine("localRuta [{0}]", localRuta)
                If String.IsNullOrWhiteSpace(localNombreCompleto) Then sw.WriteLine("localNombreCompleto [Tiene un valor NULL o Empty]") Else sw.WriteLine("localNombreCompleto [{0}]", localNombreCompleto)

                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")

                Else

                    If ex.GetType Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType.ToString())

                    End If

                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If

                sw.WriteLine("/ Eof")
                sw.Flush()

                msg = sw.ToString()

            End Using

            Throw New Exception(msg, ex)

        End Try

    End Function

    ' Crea un archivo de propiedades .ini
    ''' <summary>
    ''' Crea y genera un fichero INI, solo si el fichero no existe. Si el fichero existe, no se realiza ninún cambio en su contenido.
    ''' </summary>
    ''' <returns>Si se genera y crea un fichero de propiedades, se devuelve el valor: <c>TRUE</c> Si el fichero existe previamente no se modifica y se devuelve: <c>FALSE</c></returns>
    Private Function CreateIni() As Boolean

        Dim Valorretorno As Boolean = True
        Dim estadoFicheroVF As Boolean

        ' Reset first, so the flag reflects only the most recent CreateIni call.
        _elFicheroHasidoCreadoNuevo = False

        Try

            ' FileInfo caches Exists; Refresh makes the check reflect the disk at this moment.
            campoNombreFicheroFI.Refresh()
            estadoFicheroVF = campoNombreFicheroFI.Exists

            ' The header is written only when the file is missing; an existing file is never
            ' changed here.
            If Not estadoFicheroVF Then

                'Comprobar si el directorio existe
                If Not campoNombreFicheroFI.Directory.Exists Then campoNombreFicheroFI.Directory.Create()

                ' Keys are written in this order and appear in the section in the same order,
                ' which puts the update date between the two separator lines.
                SafeNativeMethods.WritePrivateProfileString(SECCION_INFORMACION, "Generador nombre", ProductName, campoNombreFicheroFI.FullName)
                SafeNativeMethods.WritePrivateProfileString(SECCION_INFORMACION, "Generador versión", ProductVersion, campoNombreFicheroFI.FullName)
                SafeNativeMethods.WritePrivateProfileString(SECCION_INFORMACION, "Generador compañía", CompanyName, campoNombreFicheroFI.FullName)

                SafeNativeMethods.WritePrivateProfileString(SECCION_INFORMACION, "Autor", "Autor de ejemplo", campoNombreFicheroFI.FullName)
                SafeNativeMethods.WritePrivateProfileString(SECCION_INFORMACION, "Mail", "administrador@ejemplo.example", campoNombreFicheroFI.FullName)

                SafeNativeMethods.WritePrivateProfileString(SECCION_INFORMACION, "Fecha Creación", DateTime.UtcNow.ToString("u", CultureInfo.CurrentCulture), campoNombreFicheroFI.FullName)
                SafeNativeMethods.WritePrivateProfileString(SECCION_INFORMACION, "Modificación 2016/10/26", " Permite escribir / Leer textos en formato Unicode", campoNombreFicheroFI.FullName)

                SafeNativeMethods.WritePrivateProfileString(SECCION_INFORMACION, "SEP01", " ------------------------------------------------------- ", campoNombreFicheroFI.FullName)
                EscribirFechaModificacionEnINI()
                SafeNativeMethods.WritePrivateProfileString(SECCION_INFORMACION, "SEP02", " ------------------------------------------------------- ", campoNombreFicheroFI.FullName)

                ' Set only after the whole header is written; a failure before this leaves it
                ' False.
                _elFicheroHasidoCreadoNuevo = True

            Else

                If estadoFicheroVF = Valorretorno Then
                    _elFicheroHasidoCreadoNuevo = False
                End If

            End If
            Return _elFicheroHasidoCreadoNuevo

        Catch ex As Exception
            Throw New ArchivoIniException(ex)
        End Try

    End Function

    ' Escribe la fecha de Modificación del Fichero en la Sección: "Información"
    ''' <summary>
    ''' Actualiza el valor de la fecha de modificación en la clave : "Fecha última actualización" dentro de la sección <c>SECCION_INFORMACION</c>
    ''' </summary>
    Private Sub EscribirFechaModificacionEnINI()
        ' The "u" format gives the culture-independent pattern "yyyy-MM-dd HH:mm:ssZ" from UTC
        ' time.
        SafeNativeMethods.WritePrivateProfileString(SECCION_INFORMACION, CLAVE_FECHA_ACTUALIZACION, DateTime.UtcNow.ToString("u", CultureInfo.CurrentCulture), campoNombreFicheroFI.FullName)
    End Sub

    ''' <summary>
    ''' Obliga a que el sistema vuelque los datos en disco, también se debe de forzar en el sistema operativo para que se vacíe el buffer, los dos métodos con complementarios.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Flush() Implements IIniFile.Flush
        SafeNativeMethods.Flush(Me.ValorEntradaNombreFicheroFI.FullName)
    End Sub

    Public Sub DeleteKey(seccion As String, claveABorrar As String) Implements IIniFile.DeleteKey

        ValidarParametros("DeleteKey", seccion, claveABorrar)

        Try
            If claveABorrar.Length = 0 Then
                SafeNativeMethods.WritePrivateProfileString(seccion, 0, 0, campoNombreFicheroFI.FullName)
            Else
                ' Passing 0 as the value asks the profile API to remove the key rather than write
                ' one.
                SafeNativeMethods.WritePrivateProfileString(seccion, claveABorrar, 0, campoNombreFicheroFI.FullName)
            End If

        Catch ex As Exception
            Throw GenerarArchivoIniException(MethodBase.GetCurrentMethod().Name, campoNombreFicheroFI, seccion, claveABorrar, String.Empty, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Borra una sección completa del fichero INI.
    ''' </summary>
    ''' <param name="seccionABorrar">Nombre de la sección a borrar.</param>
    Public Sub DeleteSection(seccionABorrar As String) Implements IIniFile.DeleteSection

        ValidarParametros("DeleteSection", seccionABorrar)

        Try
            ' Passing 0 for both key and value removes the whole section with all its keys.
            SafeNativeMethods.WritePrivateProfileString(seccionABorrar, 0, 0, campoNombreFicheroFI.FullName)

        Catch ex As Exception
            Throw GenerarArchivoIniException(MethodBase.GetCurrentMethod().Name, campoNombreFicheroFI, seccionABorrar, String.Empty, String.Empty, ex.Message)

        End Try

    End Sub


    ''' <summary>
    ''' Obtiene el valor de una clave a partir de la sección 
    ''' </summary>
    ''' <param name="seccion">Sección a explorar</param>
    ''' <param name="clave">Clave con el valor para devolver</param>
    ''' <param name="valorPorDefecto">Valor en caso de que no exista, no se encuentre sección, no se encuentre clave, error en el fichero, no exista, etc</param>
    ''' <returns>valor asignado a la clave buscada</returns>
    ''' <remarks></remarks>
    Public Function GetString(seccion As String, clave As String, valorPorDefecto As String) As String Implements IIniFile.GetString

        ' A blank default is swapped for the XXEmptyXX marker so validation accepts it; the marker
        ' becomes an empty string again before returning.
        If String.IsNullOrWhiteSpace(valorPorDefecto) Then valorPorDefecto = CADENA_VACIA

        ValidarParametros("GetString", seccion, clave, valorPorDefecto)

        ' The buffer is prefilled with NUL, and only the first returned-length characters are read
        ' from it.
        Dim bufferPrincipal As String = New String(NullChar(), MaxSectionSize)
        Dim longitudetorno As Integer
        Dim localvalorRetorno As String

        Try
            ' The buffer holds MaxSectionSize (32767) characters; the return value is the number
            ' of characters copied, without the terminating NUL.
            longitudetorno = SafeNativeMethods.GetPrivateProfileString(seccion, clave, valorPorDefecto, bufferPrincipal, MaxSectionSize, campoNombreFicheroFI.FullName)

        Catch ex As Exception
            Throw GenerarArchivoIniException(MethodBase.GetCurrentMethod().Name, campoNombreFicheroFI, seccion, clave, valorPorDefecto, ex.Message)
        End Try

        ' Zero means nothing was copied; a whitespace-only stored value is also treated as missing
        ' after the trim below.
        If longitudetorno = 0 Then
            localvalorRetorno = valorPorDefecto
        Else
            localvalorRetorno = bufferPrincipal.Substring(0, longitudetorno)
            localvalorRetorno = localvalorRetorno.Trim()

            If String.IsNullOrEmpty(localvalorRetorno) Then localvalorRetorno = valorPorDefecto

        End If

        ' Maps both a stored blank and a blank default to an empty string.
        If localvalorRetorno = CADENA_VACIA Then localvalorRetorno = String.Empty

        ' A value equal to the default is returned undecoded, so a default is never parsed as
        ' escapes.
        If Not String.IsNullOrEmpty(localvalorRetorno) AndAlso Not localvalorRetorno = valorPorDefecto AndAlso Not localvalorRetorno = CADENA_VACIA Then

            'Se ha encontrado un valor

            ' A value without any '#' holds no escapes and is returned as stored.
            localvalorRetorno = DecodificarValor(localvalorRetorno)

        End If
        Return localvalorRetorno
    End Function

    ''' <summary>
    ''' Devuelve el carácter 0 (Char Null) el carácter de fin de cadena para las cadenas de texto
    ''' </summary>
    ''' <returns>Un carácter NULL</returns>
    Private Shared Function NullChar() As Char
        ' ConvertFromUtf32(0) returns a one-character string, and CChar keeps that NUL, which
        ' fills the buffers and separates the names in the API output.
        Return CChar(Char.ConvertFromUtf32(0))
    End Function

    ''' <summary>
    ''' Devuelve el texto original de un valor guardado por WriteValue (marcador de vacío y códigos entre '#').
    ''' </summary>
    Private Shared Function DecodificarValor(valor As String) As String
        If valor = CADENA_VACIA Then Return String.Empty
        If String.IsNullOrEmpty(valor) OrElse Not valor.Contains("#"c) Then Return valor

        Dim caracterSeparador As Char = "#"c

        ' Escaped codes land at odd indexes after the split: "a#8364#b" gives {"a",
        ' "8364", "b"} and index 1 becomes "€"; "x#35#y" decodes to "x#y".
        Dim valoresTrozos() As String = valor.Split(caracterSeparador)

        Dim i As Integer

        For i = 1 To valoresTrozos.GetUpperBound(0) Step 2
            Dim entero As Integer = Convert.ToInt32(valoresTrozos(i))
            Dim caracterConvertido As Char = Convert.ToChar(entero)
            valoresTrozos(i) = caracterConvertido
        Next

        Return String.Join("", valoresTrozos)
    End Function

    ''' <summary>
    ''' Obtiene el valor de una clave a partir de la sección 
    ''' </summary>
    ''' <param name="seccion">Sección a explorar</param>
    ''' <param name="clave">Clave con el valor para devolver</param>
    ''' <param name="valorPorDefecto">Valor en caso de que no exista, no se encuentre sección, no se encuentre clave, error en el fichero, no exista, etc</param>
    ''' <returns>valor asignado a la clave buscada</returns>
    ''' <remarks></remarks>
    Public Function GetDouble(seccion As String, clave As String, valorPorDefecto As Double) As Double Implements IIniFile.GetDouble

        Dim objetoretorno As Double = 0
        Dim proveedorFormato As IFormatProvider = CultureInfo.CurrentCulture

        Try

            Dim cadenaTemp As String = String.Empty
            ' The default goes through GetString as text in the current culture, so it is returned
            ' only if that text parses back.
            cadenaTemp = GetString(seccion, clave, valorPorDefecto.ToString(proveedorFormato))

            ' A stored value that does not parse yields 0, not the default.
            If Not Double.TryParse(cadenaTemp, NumberStyles.Number Or NumberStyles.AllowExponent, proveedorFormato, objetoretorno) Then
                objetoretorno = 0
            End If

        Catch Ex As FormatException
            Throw New ArchivoIniException(Ex)

        Catch ex As Exception
            Throw New ArchivoIniException(ex)

        End Try

        Return objetoretorno

    End Function
    ''' <summary>
    ''' Obtiene el valor de una clave a partir de la sección 
    ''' </summary>
    ''' <param name="seccion">Sección a explorar</param>
    ''' <param name="clave">Clave con el valor para devolver</param>
    ''' <param name="valorPorDefecto">Valor en caso de que no exista, no se encuentre sección, no se encuentre clave, error en el fichero, no exista, etc</param>
    ''' <returns>valor asignado a la clave buscada</returns>
    ''' <remarks></remarks>
    Public Function GetInt16(seccion As String, clave As String, valorPorDefecto As Int16) As Int16 Implements IIniFile.GetInt16

        Dim ObjetoRetorno As Int16 = 0
        Dim proveedorFormato As IFormatProvider = CultureInfo.CurrentCulture

        Try

            Dim cadenaTemp As String = String.Empty
            cadenaTemp = GetString(seccion, clave, valorPorDefecto.ToString(proveedorFormato))

            ' Text out of the Int16 range, such as "40000", also fails to parse and yields 0.
            If Not Int16.TryParse(cadenaTemp, NumberStyles.Integer, proveedorFormato, ObjetoRetorno) Then
                ObjetoRetorno = 0
            End If

        Catch Ex As FormatException
            Throw New ArchivoIniException(Ex)

        Catch ex As Exception
            Throw New ArchivoIniException(ex)
        End Try

        Return ObjetoRetorno

    End Function

    ''' <summary>
    ''' Obtiene el valor de una clave a partir de la sección 
    ''' </summary>
    ''' <param name="seccion">Sección a explorar</param>
    ''' <param name="clave">Clave con el valor para devolver</param>
    ''' <param name="valorPorDefecto">Valor en caso de que no exista, no se encuentre sección, no se encuentre clave, error en el fichero, no exista, etc</param>
    ''' <returns>valor asignado a la clave buscada</returns>
    ''' <remarks></remarks>
    Public Function GetInt32(seccion As String, clave As String, valorPorDefecto As Int32) As Int32 Implements IIniFile.GetInt32

        Dim ObjetoRetorno As Int32 = 0
        Dim proveedorFormato As IFormatProvider = CultureInfo.CurrentCulture

        Try

            Dim cadenaTemp As String = String.Empty
            cadenaTemp = GetString(seccion, clave, valorPorDefecto.ToString(proveedorFormato))

            ' A stored value that does not parse as Int32 yields 0, not the default.
            If Not Int32.TryParse(cadenaTemp, NumberStyles.Integer, proveedorFormato, ObjetoRetorno) Then
                ObjetoRetorno = 0
            End If

        Catch Ex As FormatException
            Throw New ArchivoIniException(Ex)

        Catch ex As Exception
            Throw New ArchivoIniException(ex)
        End Try

        Return ObjetoRetorno

    End Function


    ''' <summary>
    ''' Obtiene el valor de una clave a partir de la sección 
    ''' </summary>
    ''' <param name="seccion">Sección a explorar</param>
    ''' <param name="clave">Clave con el valor para devolver</param>
    ''' <param name="valorPorDefecto">Valor en caso de que no exista, no se encuentre sección, no se encuentre clave, error en el fichero, no exista, etc</param>
    ''' <returns>valor asignado a la clave buscada</returns>
    Public Function GetBoolean(seccion As String, clave As String, valorPorDefecto As Boolean) As Boolean Implements IIniFile.GetBoolean

        Dim localtemporal As String
        Dim localRetorno As Boolean
        Dim defaultsuperado As String
        If valorPorDefecto = True Then defaultsuperado = Boolean.TrueString Else defaultsuperado = Boolean.FalseString

        Try

            localtemporal = GetString(seccion, clave, defaultsuperado)
            ' Boolean.TryParse accepts "True" or "False" in any letter case, with surrounding
            ' spaces; anything else gives False, whatever the default.
            If Not Boolean.TryParse(localtemporal, localRetorno) Then localRetorno = False

        Catch ex As Exception
            Throw New ArchivoIniException(ex)
        End Try

        Return localRetorno

    End Function

    ''' <summary>
    ''' Devuelve un array con los nombres de todas las secciones que hay en un Fichero de Propiedades "ini"
    ''' </summary>
    Public Function GetSectionNames() As String() Implements IIniFile.GetSectionNames

        Dim LongitudARetornar As Integer
        ' When the API returns 0, the result is a one-element array whose only element is Nothing.
        Dim ArrayLocalNombres(0) As String
        Dim BufferRetorno As String = New String(NullChar(), MaxSectionSize)
        ' The API separates names with NUL and ends the list with an extra NUL that the count
        ' excludes; "A\0B\0\0" returns 4, and cutting one more character leaves "A\0B", split into
        ' {"A", "B"}.
        LongitudARetornar = SafeNativeMethods.GetProfileSectionNames(BufferRetorno, BufferRetorno.Length, ValorEntradaNombreFicheroFI.FullName)

        If LongitudARetornar > 0 Then
            BufferRetorno = BufferRetorno.Substring(0, LongitudARetornar - 1).TrimEnd()
            ArrayLocalNombres = BufferRetorno.Split(NullChar())
        End If

        Return ArrayLocalNombres

    End Function

    ''' <summary>
    ''' Obtiene los nombres de todas las claves existentes en la sección seleccionada, junto a sus valores
    ''' </summary>
    ''' <param name="seccion">Nombre de la seccion a explorar</param>
    ''' <returns>Un vector de textos con el nombre de las claves y sus valores alternados</returns>
    Private Function AuxCalculosGetSectionToArray(seccion As String) As String()
        'Alojar en un String -> obtener String, convertir en array; retornar Array
        Dim ArrayRetorno() As String = New String() {}

        Dim longitudaRetornar As Integer
        Dim bufferLocal As String = New String(NullChar(), MaxSectionSize)

        ' Same layout as the section names, with each entry as "key=value": "a=1\0b=2\0\0" returns
        ' 8 and, split on NUL and then on the first '=', gives {"a", "1", "b", "2"}.
        longitudaRetornar = SafeNativeMethods.GetPrivateProfileSection(seccion, bufferLocal, bufferLocal.Length, ValorEntradaNombreFicheroFI.FullName)

        If longitudaRetornar > 0 Then
            bufferLocal = bufferLocal.Substring(0, longitudaRetornar - 1).TrimEnd()
            ' Pairs are read back by position, so each entry must split into exactly two pieces:
            ' one key and one value.
            Dim listaPiezas As New List(Of String)
            For Each entrada As String In bufferLocal.Split(NullChar())
                Dim posicionIgual As Integer = entrada.IndexOf("="c)
                If posicionIgual < 0 Then
                    listaPiezas.Add(entrada)
                    listaPiezas.Add(String.Empty)
                Else
                    listaPiezas.Add(entrada.Substring(0, posicionIgual))
                    listaPiezas.Add(entrada.Substring(posicionIgual + 1))
                End If
            Next
            ArrayRetorno = listaPiezas.ToArray()
        End If

        Return ArrayRetorno

    End Function

    ''' <summary>
    ''' Obtiene todas las claves de una sección y las pasa a un Diccionario.
    ''' </summary>
    ''' <param name="SectionName">Nombre se la sección.</param>
    ''' <returns>Un objeto Dictionary<String,String> que contiene el nombre y el valor de cada clave en la sección.</returns>
    Public Function GetSectionValuesToDictionary(sectionName As String) As Dictionary(Of String, String) Implements IIniFile.GetSectionValuesToDictionary

        'Inicializacion de variables
        Dim Cuenta As Integer
        Dim arrayDatosCrudos() As String = AuxCalculosGetSectionToArray(sectionName)
        Dim miDiccionarioRetorno As Dictionary(Of String, String) = New Dictionary(Of String, String)

        ' An empty section gives an empty array, so the loop does not run and an empty dictionary
        ' comes back.
        For Cuenta = arrayDatosCrudos.GetLowerBound(0) To arrayDatosCrudos.GetUpperBound(0) Step 2
            ' Dictionary.Add throws ArgumentException if the same key appears twice in the
            ' section.
            miDiccionarioRetorno.Add(arrayDatosCrudos(Cuenta), DecodificarValor(arrayDatosCrudos(Cuenta + 1)))
        Next

        Return miDiccionarioRetorno

    End Function

    ''' <summary>
    ''' Obtiene todas las claves y su valor en una seccion para crear un elemento KeyValuePair para
    ''' </summary>
    ''' <param name="sectionName">Nombre de la seccion a explorar</param>
    ''' <returns>Lista (Generic.List) de elementos KeyValuePair con el nombre de las claves y su valor asignado</returns>
    Public Function GetSectionValuesToList(sectionName As String) As List(Of KeyValuePair(Of String, String)) Implements IIniFile.GetSectionValuesToList

        'Inicializacion de variables
        Dim obtenidoEntero() As String = AuxCalculosGetSectionToArray(sectionName)
        Dim ValorKeyValuePair As KeyValuePair(Of String, String)
        Dim miListaRetorno As List(Of KeyValuePair(Of String, String)) = New List(Of KeyValuePair(Of String, String))
        Dim cuenta As Integer

        ' Unlike the dictionary, the list keeps duplicate keys and the order of the file.
        For cuenta = obtenidoEntero.GetLowerBound(0) To obtenidoEntero.GetUpperBound(0) Step 2
            ValorKeyValuePair = New KeyValuePair(Of String, String)(obtenidoEntero(cuenta), DecodificarValor(obtenidoEntero(cuenta + 1)))
            miListaRetorno.Add(ValorKeyValuePair)
        Next

        Return miListaRetorno

    End Function

    ''' <summary>
    ''' Devuelve un Array con todos los nombres de clave que hay en una sección
    ''' </summary>
    ''' <param name="sectionName">Sección que se desea consultar</param>
    ''' <returns>Una array con el nombre de las claves</returns>
    Public Function GetKeyNames(sectionName As String) As String() Implements IIniFile.GetKeyNames

        Dim miDiccionario As Dictionary(Of String, String) = GetSectionValuesToDictionary(sectionName)
        ' Count - 1 is -1 for an empty section, which declares a zero-length array.
        Dim miArrayStringRetorno(miDiccionario.Keys.Count - 1) As String
        miDiccionario.Keys.CopyTo(miArrayStringRetorno, 0)
        Return miArrayStringRetorno

    End Function

    ''' <summary>
    ''' Escribe o actualiza el valor de una número Entero Largo (32 bits con signo)
    ''' </summary>
    ''' <param name="seccion">Sección que se desea cambiar o crear</param>
    ''' <param name="clave">Clave que se desea cambiar o crear</param>
    ''' <param name="valor">Valor, para la clave, que se desea cambiar o crear</param>
    Public Sub WriteValue(seccion As String, clave As String, valor As Int32) Implements IIniFile.WriteValue
        Try
            Dim proveedorFormato As IFormatProvider = CultureInfo.CurrentCulture
            ' Formatted with the current culture, the same culture GetInt32 uses to parse it back.
            Dim valorPasoIntermedio As String = valor.ToString(proveedorFormato)
            WriteValue(seccion, clave, valorPasoIntermedio)
        Catch ex As Exception
            Throw New ArchivoIniException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Escribe o actualiza el valor de una número con coma flotante (o decimal, punto flotante, double, real, numérico, etc) de doble precisión (64 bits)
    ''' </summary>
    ''' <param name="seccion">Sección que se desea cambiar o crear</param>
    ''' <param name="clave">Clave que se desea cambiar o crear</param>
    ''' <param name="valor">Valor, para la clave, que se desea cambiar o crear</param>
    Public Sub WriteValue(seccion As String, clave As String, valor As Double) Implements IIniFile.WriteValue
        Try
            Dim proveedorFormato As IFormatProvider = CultureInfo.CurrentCulture
            ' 1.5 is written as "1,5" under es-ES; GetDouble reads it back correctly only under a
            ' culture with the same separators.
            Dim valorPasoIntermedio As String = valor.ToString(proveedorFormato)
            WriteValue(seccion, clave, valorPasoIntermedio)
        Catch ex As Exception
            Throw New ArchivoIniException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Escribe o actualiza el valor de una número Entero (16 bits con signo)
    ''' </summary>
    ''' <param name="seccion">Sección que se desea cambiar o crear</param>
    ''' <param name="clave">Clave que se desea cambiar o crear</param>
    ''' <param name="valor">Valor, para la clave, que se desea cambiar o crear</param>
    Public Sub WriteValue(seccion As String, clave As String, valor As Int16) Implements IIniFile.WriteValue
        Try
            Dim proveedorFormato As IFormatProvider = CultureInfo.CurrentCulture
            Dim valorPasoIntermedio As String = valor.ToString(proveedorFormato)
            WriteValue(seccion, clave, valorPasoIntermedio)
        Catch ex As Exception
            Throw New ArchivoIniException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Escribe o actualiza el valor de una número con coma flotante (o decimal, punto flotante, double, real, numérico, etc) de simple precisión (32 bits)
    ''' </summary>
    ''' <param name="seccion">Sección que se desea cambiar o crear</param>
    ''' <param name="clave">Clave que se desea cambiar o crear</param>
    ''' <param name="valor">Valor, para la clave, que se desea cambiar o crear</param>
    Public Sub WriteValue(seccion As String, clave As String, valor As Single) Implements IIniFile.WriteValue
        Try
            Dim proveedorFormato As IFormatProvider = CultureInfo.CurrentCulture
            ' Formatted with the current culture like the Double overload; GetDouble reads it back
            ' as a Double.
            Dim valorPasoIntermedio As String = valor.ToString(proveedorFormato)
            WriteValue(seccion, clave, valorPasoIntermedio)
        Catch ex As Exception
            Throw New ArchivoIniException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Escribe o actualiza el valor de una Bandera Lógica
    ''' </summary>
    ''' <param name="seccion">Sección que se desea cambiar o crear</param>
    ''' <param name="clave">Clave que se desea cambiar o crear</param>
    ''' <param name="valor">Valor, para la clave, que se desea cambiar o crear</param>
    Public Sub WriteValue(seccion As String, clave As String, valor As Boolean) Implements IIniFile.WriteValue
        Try
            ' "True" and "False" are the strings GetBoolean parses back.
            Dim valorPasoIntermedio As String = Boolean.FalseString
            If valor Then
                valorPasoIntermedio = Boolean.TrueString
            End If
            WriteValue(seccion, clave, valorPasoIntermedio)
        Catch ex As Exception
            Throw New ArchivoIniException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Escribe o actualiza el valor de una clave en el Fichero de Propiedades "ini"
    ''' </summary>
    ''' <param name="seccion">Sección que se desea cambiar o crear</param>
    ''' <param name="clave">Clave que se desea cambiar o crear</param>
    ''' <param name="valor">Valor, para la clave, que se desea cambiar o crear</param>
    Public Sub WriteValue(seccion As String, clave As String, valor As String) Implements IIniFile.WriteValue

        ' A blank value is stored as the XXEmptyXX marker, which GetString turns back into an
        ' empty string; this also lets the validation below pass.
        If String.IsNullOrWhiteSpace(valor) Then valor = CADENA_VACIA

        ValidarParametros("WriteValue", seccion, clave, valor)

        Try

            ' Every string write, and so every typed overload, first rewrites the update date in
            ' the header section, even when the value write that follows fails.
            EscribirFechaModificacionEnINI()

            Dim localCaracterCR As Char = ChrW(13) ' char(13). &H0D (13)
            Dim localCaracterLF As Char = ChrW(10) ' char(10). &H0A (10)
            Dim localCaracterNull As Char = ChrW(0) ' char(0). &H00 (0)

            ' A literal '#' is written as "#35#", 35 being its code, so the reader can treat every
            ' '#' as a delimiter; "a#b" is stored as "a#35#b".
            Dim valorPasoIntermedio As String = valor.Replace("#", "#" & Convert.ToInt32("#"c) & "#")

            ' CR and LF are written as their codes between '#' so the value stays on a single INI
            ' line; a line break would end the entry and leave the rest as a separate line.
            valorPasoIntermedio = valorPasoIntermedio.Replace(localCaracterCR.ToString(), "#" & Convert.ToInt32(localCaracterCR) & "#")
            valorPasoIntermedio = valorPasoIntermedio.Replace(localCaracterLF.ToString(), "#" & Convert.ToInt32(localCaracterLF) & "#")

            Dim valorAGrabar As String = valorPasoIntermedio

            ' IsUnicode is true only when some character is above 127, so pure ASCII text is
            ' written without the per-character loop below.
            If IsUnicode(valorPasoIntermedio) Then
                'Dosificar la conversión a ANSI solo si fuera necesario

                valorAGrabar = String.Empty

                For Each item As Char In valorPasoIntermedio

                    Dim valorEntero As Int32 = Convert.ToInt32(item)
                    Dim valorRetorno As String = item

                    ' Only characters above 255 are escaped as their decimal code between '#'
                    ' marks; "ñ" (241) is written as is, while "€" (8364) becomes "#8364#".
                    If valorEntero > 255 OrElse valorEntero < 0 Then
                        'Está fuera del rango, pasarlo a un literal porque en ANSI solo se almacena un Byte y el rango:
                        ' ANSI_Mínimo = 0 / ANSI_Máximo = 255 / UNICODE_Min = 0x0000 (0) / UNICODE_Max = 0xFFFF (65535)
                        valorRetorno = "#" & Convert.ToString(valorEntero) & "#"
                    End If

                    valorAGrabar += valorRetorno

                Next

            End If

            'Guardar el parámetro en el Archivo de Propiedades "ini"
            SafeNativeMethods.WritePrivateProfileString(seccion, clave, valorAGrabar, campoNombreFicheroFI.FullName)

        Catch ex As Exception
            Throw GenerarArchivoIniException(MethodBase.GetCurrentMethod().Name, campoNombreFicheroFI, seccion, String.Empty, String.Empty, ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' ASCII encodes every character as one byte, non-ASCII ones as '?', while UTF-8 uses two or
    ''' more bytes above 127; "ñ" counts 1 against 2, so the counts differ exactly when a non-ASCII
    ''' character is present.
    ''' </summary>
    Private Shared Function IsUnicode(input As String) As Boolean
        Dim asciiBytesCount As Integer = System.Text.Encoding.ASCII.GetByteCount(input)
        Dim unicodeBytesCount As Integer = System.Text.Encoding.UTF8.GetByteCount(input)
        Return asciiBytesCount <> unicodeBytesCount
    End Function

    Private Sub ValidarParametros(funcionLlamadora As String, seccion As String)

        If String.IsNullOrWhiteSpace(funcionLlamadora) Then funcionLlamadora = "No se ha proporcionado"

        If String.IsNullOrWhiteSpace(seccion) Then
            Throw GenerarArchivoIniException(funcionLlamadora, campoNombreFicheroFI, seccion, String.Empty, String.Empty, " [Sección] - Los valores [Nothing], [Empty], o [WhiteSpace] no están permitidos")
        End If

    End Sub

    ''' <summary>
    ''' All blank parameters are collected into one message before throwing, so the exception lists
    ''' every missing one at once.
    ''' </summary>
    Private Sub ValidarParametros(funcionLlamadora As String, seccion As String, clave As String)

        If String.IsNullOrWhiteSpace(funcionLlamadora) Then funcionLlamadora = "No se ha proporcionado"

        Dim mensaje As String = String.Empty

        If String.IsNullOrWhiteSpace(seccion) Then
            mensaje += " [Sección] - Los valores [Nothing], [Empty], o [WhiteSpace] no están permitidos"
            mensaje += Environment.NewLine
        End If

        If String.IsNullOrWhiteSpace(clave) Then
            mensaje += " [clave] - Los valores [Nothing], [Empty], o [WhiteSpace] no están permitidos"
            mensaje += Environment.NewLine
        End If

        If Not String.IsNullOrWhiteSpace(mensaje) Then
            Throw GenerarArchivoIniException(funcionLlamadora, campoNombreFicheroFI, seccion, clave, String.Empty, mensaje)

        End If

    End Sub
    Private Sub ValidarParametros(funcionLlamadora As String, seccion As String, clave As String, valor As String)
        If String.IsNullOrWhiteSpace(funcionLlamadora) Then funcionLlamadora = "No se ha proporcionado"

        Dim mensaje As String = String.Empty

        If String.IsNullOrWhiteSpace(seccion) Then
            mensaje += " [Sección] - Los valores [Nothing], [Empty], o [WhiteSpace] no están permitidos"
            mensaje += Environment.NewLine
        End If

        If String.IsNullOrWhiteSpace(clave) Then
            mensaje += " [clave] - Los valores [Nothing], [Empty], o [WhiteSpace] no están permitidos"
            mensaje += Environment.NewLine
        End If

        If String.IsNullOrWhiteSpace(valor) Then
            mensaje += " [valor] - Los valores [Nothing], [Empty], o [WhiteSpace] no están permitidos"
            mensaje += Environment.NewLine
        End If

        If Not String.IsNullOrWhiteSpace(mensaje) Then
            Throw GenerarArchivoIniException(funcionLlamadora, campoNombreFicheroFI, seccion, clave, valor, mensaje)

        End If

    End Sub

    ''' <summary>
    ''' Returns the exception instead of throwing it, so callers write Throw and the stack trace
    ''' starts at them; blank inputs get placeholder text so every field line shows something.
    ''' </summary>
    Private Shared Function GenerarArchivoIniException(funcionLlamadora As String, nombreCompletoFicheroINI As FileInfo, seccion As String, clave As String, valor As String, mensajeError As String) As ArchivoIniException

        If String.IsNullOrWhiteSpace(funcionLlamadora) Then funcionLlamadora = "No se ha proporcionado"
        If String.IsNullOrWhiteSpace(seccion) Then seccion = "No se ha proporcionado"
        If String.IsNullOrWhiteSpace(clave) Then clave = "No se ha proporcionado"
        If String.IsNullOrWhiteSpace(valor) Then valor = "No se ha proporcionado"
        If String.IsNullOrWhiteSpace(mensajeError) Then mensajeError = "No se ha proporcionado"

        Using sw As StringWriter = New System.IO.StringWriter(CultureInfo.CurrentCulture)

            sw.WriteLine("### ERROR ### ")
            sw.WriteLine("Hora (UTC) ....: [{0}] ", DateTime.UtcNow.ToString("u", CultureInfo.CurrentCulture))
            sw.WriteLine("-----------------------")
            sw.WriteLine("Clase .........: [{0}] ", MethodBase.GetCurrentMethod().DeclaringType.Name)
            sw.WriteLine("Función .......: [{0}] ", funcionLlamadora)
            sw.WriteLine("-----------------------")
            sw.WriteLine("Fichero INI ...: [{0}] ", nombreCompletoFicheroINI.Name)
            sw.WriteLine("Sección .......: [{0}] ", seccion)
            sw.WriteLine("Clave .........: [{0}] ", clave)
            sw.WriteLine("Valor .........: [{0}] ", valor)
            sw.WriteLine("-----------------------")
            sw.WriteLine("Mensaje Error .:       ")
            sw.WriteLine(mensajeError)
            sw.WriteLine("-----------------------")
            sw.Flush()


            Return New ArchivoIniException(sw.ToString())

        End Using

    End Function

#Region "Miembros de IDisposable y RelaeseResource"
    Private _disposedValue As Boolean ' Para detectar llamadas redundantes

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The class holds no handle of its own, since each call passes the path to the API, so
        ' disposing only drops the file reference.
        If Not Me._disposedValue Then
            If disposing Then
            End If

            campoNombreFicheroFI = Nothing
        End If
        Me._disposedValue = True
    End Sub

    ' Código agregado por Visual Basic para implementar correctamente el patrón descartable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean) anterior.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class

End Namespace
