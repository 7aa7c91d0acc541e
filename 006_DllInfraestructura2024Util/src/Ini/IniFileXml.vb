Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Xml

Namespace Ini

    ''' <summary>
    ''' Clase para implementar un INI en el formato XML
    ''' <para>Esta clase simula un fichero INI pero bajo el formato XML</para>
    ''' <para>Como cualquier fichero INI, esta formado por SECCIONES y CLAVES</para>
    ''' <para>El fichero se va a encapsular en un cuerpo (XML), con una cabecera, pie y demás información</para>
    ''' <para></para>
    ''' <example>
    ''' <para>Entiendo que el objetivo de un INI es el de poder guardar valores propios de una aplicación de una forma agrupada para su posterior recuperación</para>
    ''' <para>Un ejemplo seria</para>
    ''' <para>[Programa]</para>
    ''' <para>    Ultimo_acceso_programa = 1234566788</para>
    ''' <para></para>
    ''' <para>CLAVE____________: VALOR_______</para>
    ''' <para>Ultimo_Acceso    : 12:45:12 03-03-2024</para>
    ''' </example>
    ''' </summary>
    Public Class IniFileXml
        Implements IIniFile, IDisposable

#Region "Declaracion de variables "
        ''' <summary>
        ''' Este semaforo se utiliza para decir si hay que grabar el XML o es que no hay cambios
        ''' </summary>
        Private semaforoPendienteDeGrabacion As Boolean = False

        ''' <summary>
        ''' Variables utilizadas para guardar los elementos del XML
        ''' </summary>
        Private mXmlDoc As XmlDocument = Nothing
        Private mNodoRaiz As XmlNode = Nothing
        Private mNodoDublinCore As XmlNode = Nothing
        Private mNodoSecciones As XmlNode = Nothing
        ''' <summary>
        ''' mNodoSeccion, mNodoClave and mNodoValor are scratch fields that every lookup overwrites.
        ''' They carry no meaning from one call to the next.
        ''' </summary>
        Private mNodoSeccion As XmlNode = Nothing
        Private mNodoClave As XmlNode = Nothing
        Private mNodoValor As XmlText = Nothing
        Private mNodoIdentificacion As XmlNode = Nothing
        Private mNodoFechaModificacion As XmlNode = Nothing
        Private mNodoFechaModificacionTexto As XmlText = Nothing
        ''' <summary>
        ''' Section, key and value templates are cloned for every new entry. Each has exactly one
        ''' attribute, so the id always sits in the first attribute, which is what
        ''' LocalizarUnNodoPorElPrimerAtributo compares.
        ''' </summary>
        Private mNodoSeccionPlantilla As XmlNode = Nothing
        Private mNodoClavePlantilla As XmlNode = Nothing
        Private mNodoValorPlantilla As XmlText = Nothing

        ''' <summary>
        ''' Cadena utilizada cuando un valor tiene que tener una cadena en blanco
        ''' No pueden generarse valores vacios, se sustituye por el contenido de esta constante
        ''' </summary>
        Private Const CADENA_VACIA As String = "XXEmptyXX"

        ''' <summary>
        ''' Simplemente definimos un (.) punto como constante
        ''' </summary>
        Private Const CADENA_PUNTO As Char = "."c

        ''' <summary>
        ''' Cadena constante con la extension de los ficheros
        ''' </summary>
        Private Const TEXTO_EXTENSION_FICHERO As String = ".IniXml"

        ''' <summary>
        ''' Cadenas constantes que identifica el valor del nodo hijo
        ''' </summary>
        Private Const TEXTO_NODO_RAIZ As String = "ArchivoINIXml"

        ''' <summary>
        ''' These names are both the DTD element names and the tags that LoadXmlIni looks up.
        ''' Renaming one makes existing files fail the structural checks there, and those files are
        ''' then rebuilt empty.
        ''' </summary>
        Private Const TEXTO_SECCIONES As String = "Secciones"
        Private Const TEXTO_SECCION As String = "Sección"
        Private Const TEXTO_ID_SECCION As String = "IdSeccion"
        Private Const TEXTO_CLAVE As String = "Clave"
        Private Const TEXTO_ID_CLAVE As String = "Key"

        ''' <summary>
        ''' Las siguiente cadenas se utilizan para identificar el autor del documento
        ''' </summary>
        Private Const TEXTO_IDENTIFICACION As String = "dc.description"
        ''' <summary>
        ''' These values go only into newly built files. A loaded file keeps the metadata it was
        ''' created with.
        ''' </summary>
        Private Const TEXTO_AUTOR As String = "dc.creator"
        Private Const TEXTO_NOMBRE_AUTOR As String = "Autor Ejemplo"
        Private Const TEXTO_WEB_AUTOR As String = "http://www.autor.example"
        Private Const TEXTO_EMAIL_AUTOR As String = "mailto:autor@correo.example"

        ''' <summary>
        ''' Las siguiente cadenas se utilizan para definir los esquemas a utilizar
        ''' </summary>
        Private Const TEXTO_DUBLIN_CORE As String = "DublinCore"
        Private Const TEXTO_LINK As String = "link"
        Private Const TEXTO_TITLE As String = "dc.title"
        Private Const TEXTO_FORMAT As String = "dc.format"
        Private Const TEXTO_LENGUAJE As String = "dc.language"
        ''' <summary>
        ''' Only dcterms.modified is read back; the creation date is written once and never checked.
        ''' </summary>
        Private Const TEXTO_FECHA_CREACION As String = "dcterms.created"
        Private Const TEXTO_FECHA_MODIFICACION As String = "dcterms.modified"
        Private Const TEXTO_SCHEME As String = "scheme"
        Private Const TEXTO_SCHEME_FECHA_VALUE As String = "dcterms.ISO8601"

#End Region


        ''' <summary>
        ''' No file and no document exist yet. Reads return their defaults, and a file name must be
        ''' assigned before any write or save.
        ''' </summary>
        Public Shared Function CreateNew() As IniFileXml
            Return New IniFileXml
        End Function

        Public Shared Function Create(paramNombreFicheroFileInfo As System.IO.FileInfo) As IniFileXml
            Return New IniFileXml(paramNombreFicheroFileInfo)
        End Function

        Public Shared Function Create(paramFileNameWithoutExtensionString As String) As IniFileXml
            Return New IniFileXml(paramFileNameWithoutExtensionString)
        End Function

        ''' <summary>
        ''' Writes to a fixed path. The constructor creates or loads that file immediately, so the
        ''' drive must exist and be writable.
        ''' </summary>
        Public Shared Sub Autotest()

            Dim localSB As New Text.StringBuilder
            Dim localSeparadorLinea As String = "" & vbNewLine

            localSB.Append("Prueba auto test de fichero INI en XML" & localSeparadorLinea)

            Using localIniFichero As New IniFileXml(New System.IO.FileInfo("E:\pololo.IniXml"))

                ' EscribirINI is called directly, bypassing WriteValue's value encoding. Spaces in
                ' section and key names exercise the name encoding.
                localIniFichero.EscribirINI("Primero", "Alto", "Muy altito")
                localIniFichero.EscribirINI("Primero", "Bajo", "Muy bajito")
                localIniFichero.EscribirINI("Primero", "Medio", "Muy medianito")
                localIniFichero.EscribirINI("Se gundo", "uno", "primero")
                localIniFichero.EscribirINI("Se gundo", "dos", "segundo")
                localIniFichero.EscribirINI("Se gundo", "segun do", "funciona")
                localIniFichero.EscribirINI("Se gundo", "tr es", "tercero")
                localIniFichero.SaveXmlIni()

                If Not localIniFichero.LeerINI("Primero", "Bajo", "Valor_por_defecto_1") = "Muy bajito" Then
                    localSB.Append("Problemas en la lectura(1), o no escribe o no lee bien" & localSeparadorLinea)
                End If

                If Not localIniFichero.LeerINI("Se gundo", "uno", "Valor_por_defecto_2") = "primero" Then
                    localSB.Append("Problemas en la lectura(2), o no escribe o no lee bien" & localSeparadorLinea)
                End If

                ' This deletion and the one below are not saved explicitly. Dispose at End Using
                ' writes them.
                localIniFichero.BorrarClave("Se gundo", "uno")

                If Not localIniFichero.LeerINI("Se gundo", "uno", "Valor_por_defecto_3") = "Valor_por_defecto_3" Then
                    localSB.Append("Problemas en BorrarClave" & localSeparadorLinea)
                End If

                localIniFichero.BorrarSeccion("Primero")
                If Not localIniFichero.LeerINI("Primero", "Medio", "Valor_por_defecto_3") = "Valor_por_defecto_3" Then
                    localSB.Append("Problemas en seccion" & localSeparadorLinea)
                End If

                localSB.Append("Fin del auto test" & localSeparadorLinea)

                ' Failed checks are only listed in the message, and nothing is thrown.
                MessageBox.Show(localSB.ToString, "Resultado del auto test")

            End Using

        End Sub

#Region "Constructores"
        ''' <summary>
        ''' Generamos las rutinas Creadoras o constructoras.
        ''' Ponemos las dos que podamos tener.
        ''' El uso de FileInfo para el paso del nombre del fichero
        ''' El uso del string para dar nombres de fichero "pelados", 
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo">Recibe un FileInfo con la ruta y nombre del fichero INI</param>
        Sub New(paramNombreFicheroFileInfo As FileInfo)
            ' The parameterless constructor runs first and leaves no document. The file name is
            ' what triggers loading.
            Me.New()

            'Hay que tener en cuenta la RESPONSABILIDAD de la clase
            'Esta clase implementa la clase INI pero bajo el formato XML, en este sentido su responsabilidd es generar y manejar su propio INI
            'Pero no tiene la responsabilidad de generarse su propio nombre.
            'Es una Dependencia Inyectada. Por lo tanto la clase sólo debe comprobar que viene el nombre, 
            'Por eso, en la primera versión pasaba todas las comprobaciones aquí, y ahora solo existe una comprobacion para saber que se le ha pasado
            'un fileInfo o su derivado
            '
            If paramNombreFicheroFileInfo Is Nothing Then Throw New ArgumentNullException("paramNombreFicheroFileInfo", "Nombre fichero (INI) valor Nothing no esta permitido")

            ' Setting the property runs CreateIni. Constructing the object creates the folder and
            ' file, or loads the existing file, immediately.
            ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo

        End Sub

        ''' <summary>
        ''' Generador con nombre de fichero de entrada bajo string
        ''' </summary>
        ''' <param name="paramFileNameWithoutExtensionString">Recibe un string con un nombre de clase (fichero) y lo convierte a la ruta y nombre del ensamblado con la extension IniXml</param>
        Sub New(paramFileNameWithoutExtensionString As String)
            Me.New()

            'Podemos comprobar aquí si es null, o todos éstos errores que marca VisualStudio
            ' El tema de si contiene el punto, no realizamos la comprobación.

            If String.IsNullOrWhiteSpace(paramFileNameWithoutExtensionString) Then
                ' Blank names are rejected before path generation, which would otherwise wrap the
                ' same problem in a plain Exception.
                Throw New ArgumentNullException("paramFileNameWithoutExtensionString", "SOLO Nombre fichero String (INI) valor Nothing o EMPTY no esta permitido")
            End If

            Try
                ' The caller's folder and extension are dropped. "C:\Temp\Opciones.cfg" becomes
                ' "<library folder>\DatosPrograma\<version>\Opciones.IniXml".
                ValorEntradaNombreFicheroFI = GenerarNombreFichero(paramFileNameWithoutExtensionString, TEXTO_EXTENSION_FICHERO)
            Catch ex As Exception
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' Generador básico
        ''' </summary>
        Protected Sub New()

        End Sub

#End Region

#Region "Propiedades"
        ''' <summary>
        ''' Es el Nombre de fichero, con la ruta completa y el nombre donde se 
        ''' van a salvar los datos
        ''' </summary>
        ''' <value>Cadena con el nombre</value>
        ''' <returns>Cadena con el nombre</returns>
        Public Property ValorEntradaNombreFicheroFI As System.IO.FileInfo Implements IIniFile.ValorEntradaNombreFicheroFI
            Get
                If campoNombreFicheroFI Is Nothing Then
                    Return Nothing
                End If

                Return campoNombreFicheroFI

            End Get

            Set(value As System.IO.FileInfo)
                ' Clearing the name leaves the loaded document in place. A later SaveXmlIni or
                ' Flush then throws ArgumentNullException until a name is assigned again.
                If value Is Nothing Then
                    campoNombreFicheroFI = value
                Else
                    ' Assigning any file, even the one already loaded, runs CreateIni. That
                    ' reloads or rebuilds the document from disk and clears the pending flag, so
                    ' unsaved changes are discarded without being written.
                    campoNombreFicheroFI = value
                    'Preparamos los datos para el próximo manejo
                    CreateIni()
                End If
            End Set
        End Property


        ''' <summary>
        ''' Almacena el ultimo valor de entrada de SOLO nombre para generar el ini
        ''' </summary>
        ''' <returns>Cadena con el ultimo valor de entrada</returns>
        ''' <value>SOLO nombre</value>
        Public Property ValorEntradaSoloNombreFicheroWithoutExtensionString As String Implements IIniFile.ValorEntradaSoloNombreFicheroWithoutExtensionString
            Get
                ' The string constructor sets the FileInfo directly, so this property reads empty
                ' after it.
                If String.IsNullOrWhiteSpace(campoValorEntradaSoloNombreFicheroWithoutExtensionString) Then
                    Return String.Empty
                End If

                Return campoValorEntradaSoloNombreFicheroWithoutExtensionString

            End Get

            Set(value As String)

                ' The raw name is stored before generation. If GenerarNombreFichero throws, this
                ' property still holds the new value while the file stays unchanged.
                campoValorEntradaSoloNombreFicheroWithoutExtensionString = value

                Try
                    ValorEntradaNombreFicheroFI = GenerarNombreFichero(value, TEXTO_EXTENSION_FICHERO)
                Catch ex As Exception
                    Throw
                End Try

            End Set
        End Property

#End Region

#Region "Parametros y Variables privadas de la clase"

        Private campoNombreFicheroFI As FileInfo = Nothing
        Private campoValorEntradaSoloNombreFicheroWithoutExtensionString As String = String.Empty

#End Region

#Region "Metodos privados"

        ''' <summary>
        ''' Genera el nombre completo del fichero INI a partir del nombre de la clase (fichero),
        ''' en la carpeta DatosPrograma del ensamblado y en una subcarpeta con su version
        ''' </summary>
        ''' <param name="paramSoloNombreClase">Nombre de la clase (fichero)</param>
        ''' <param name="paramExtensionConPunto">Extension del fichero con su punto</param>
        ''' <returns>FileInfo con el nombre completo del fichero</returns>
        Private Shared Function GenerarNombreFichero(paramSoloNombreClase As String, paramExtensionConPunto As String) As FileInfo

            Dim localEnsambladoEnEjecucion As System.Reflection.Assembly = Nothing
            Dim localFileInfoDelEnsamblado As FileInfo = Nothing
            Dim localFileVersionInfo As FileVersionInfo = Nothing
            Dim localVersion As String = String.Empty
            Dim localNombreFicheroConExtension As String = String.Empty
            Dim localRuta As String = String.Empty
            Dim localNombreCompleto As String = String.Empty

            Try

                If String.IsNullOrWhiteSpace(paramSoloNombreClase) Then
                    Throw New ArgumentException("Falta el nombre del fichero (o de la clase)", "paramSoloNombreClase")
                End If

                If String.IsNullOrWhiteSpace(paramExtensionConPunto) Then
                    Throw New ArgumentException("Falta la paramExtensionConPunto (con su punto)", "paramExtensionConPunto")
                End If

                ' An extension given without its dot gets one, so "IniXml" becomes ".IniXml".
                If Not paramExtensionConPunto.StartsWith(CADENA_PUNTO) Then
                    paramExtensionConPunto = "." & paramExtensionConPunto
                End If

                ' GetExecutingAssembly is the assembly holding this class, not the entry program.
                ' The folder and version come from this library's file.
                localEnsambladoEnEjecucion = System.Reflection.Assembly.GetExecutingAssembly()
                localFileInfoDelEnsamblado = New FileInfo(localEnsambladoEnEjecucion.Location)
                localFileVersionInfo = FileVersionInfo.GetVersionInfo(localEnsambladoEnEjecucion.Location)

                'Si nos pasan una ruta, nos quedamos solo con el nombre
                Dim localDirectorio As String = Path.GetDirectoryName(paramSoloNombreClase)
                ' Only the file name of a path is kept, so no caller can choose the folder.
                If Not String.IsNullOrWhiteSpace(localDirectorio) Then
                    paramSoloNombreClase = Path.GetFileName(paramSoloNombreClase)
                End If

                'Si tiene extension, se la quitamos
                If paramSoloNombreClase.Contains(CADENA_PUNTO) Then
                    ' Only the last extension is removed. "a.b.c" becomes "a.b".
                    paramSoloNombreClase = Path.GetFileNameWithoutExtension(paramSoloNombreClase)
                End If

                localNombreFicheroConExtension = paramSoloNombreClase & paramExtensionConPunto

                localRuta = localFileInfoDelEnsamblado.DirectoryName
                localRuta = Path.Combine(localRuta, "DatosPrograma")

                localVersion = String.Format(Globalization.CultureInfo.CurrentCulture, "{0}_{1}_{2}_{3}", localFileVersionInfo.FileMajorPart, localFileVersionInfo.FileMinorPart, localFileVersionInfo.FileBuildPart, localFileVersionInfo.FilePrivatePart)
                localRuta = Path.Combine(localRuta, localVersion)

                ' Path.Combine gives the same result with or without the trailing separator.
                If localRuta.Substring(localRuta.Length - 1, 1) <> Path.DirectorySeparatorChar Then
                    localRuta &= Path.DirectorySeparatorChar
                End If

                localNombreCompleto = Path.Combine(localRuta, localNombreFicheroConExtension)

                If String.IsNullOrWhiteSpace(localNombreCompleto) Then
                    Throw New ArgumentException("Problemas, el nombre de fichero generado en NULL, Empty o WhiteSpace")
                End If

                Return New FileInfo(localNombreCompleto)

            Catch ex As Exception

                Dim localMensaje As String

                ' The report lists each intermediate value that was reached, to show which step
                ' failed.
                Using localSW As New StringWriter(Globalization.CultureInfo.CurrentCulture)
                    localSW.WriteLine("----")
                    localSW.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                    localSW.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                    localSW.WriteLine("Problema en la generación del nombre de fichero para INI.")
                    localSW.WriteLine("El nombre de la clase: [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    localSW.WriteLine("Proceso INI, aquí se genera el nombre de fichero INI y ha dado un error")
                    localSW.WriteLine("Parámetros.")

                    Dim localParamNombre As String = "Problema - [Tiene un valor NULL]"
                    If Not String.IsNullOrWhiteSpace(paramSoloNombreClase) Then
                        localParamNombre = paramSoloNombreClase
                    End If
                    localSW.WriteLine("Parámetro nombre  [{0}]", localParamNombre)

                    Dim localParamExtension As String = "Problema - [Tiene un valor NULL]"
                    If Not String.IsNullOrWhiteSpace(paramExtensionConPunto) Then
                        localParamExtension = paramExtensionConPunto
                    End If
                    localSW.WriteLine("Parámetro Extension [{0}]", localParamExtension)

                    localSW.WriteLine("Valores de trabajo.")

                    If localEnsambladoEnEjecucion Is Nothing Then
                        localSW.WriteLine("localEnsambladoEnEjecucion [Tiene un valor NULL]")
                    End If

                    If localFileInfoDelEnsamblado Is Nothing Then
                        localSW.WriteLine("localFileInfoDelEnsamblado [Tiene un valor NULL]")
                    End If

                    If localFileVersionInfo Is Nothing Then
                        localSW.WriteLine("localFileVersionInfo [Tiene un valor NULL]")
                    End If

                    If String.IsNullOrWhiteSpace(localVersion) Then
                        localSW.WriteLine("localVersion [Tiene un valor NULL o Empty]")
                    Else
                        localSW.WriteLine("localVersion [{0}]", localVersion)
                    End If

                    If String.IsNullOrWhiteSpace(localNombreFicheroConExtension) Then
                        localSW.WriteLine("LocalNombreFicheroConExtension [Tiene un valor NULL o Empty]")
                    Else
                        localSW.WriteLine("LocalNombreFicheroConExtension [{0}]", localNombreFicheroConExtension)
                    End If

                    If String.IsNullOrWhiteSpace(localRuta) Then
                        localSW.WriteLine("localRuta [Tiene un valor NULL o Empty]")
                    Else
                        localSW.WriteLine("localRuta [{0}]", localRuta)
                    End If

                    If String.IsNullOrWhiteSpace(localNombreCompleto) Then
                        localSW.WriteLine("localNombreCompleto [Tiene un valor NULL o Empty]")
                    Else
                        localSW.WriteLine("localNombreCompleto [{0}]", localNombreCompleto)
                    End If

                    localSW.WriteLine("Error no previsto.")
                    localSW.WriteLine("Mensaje de error del sistema:")

                    If ex Is Nothing Then
                        localSW.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If ex.GetType() Is Nothing Then
                            localSW.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            localSW.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                        End If
                        localSW.WriteLine("Message: [{0}]", ex.Message)
                    End If

                    localSW.WriteLine("/ Eof")
                    localSW.Flush()

                    localMensaje = localSW.ToString()

                End Using

                ' Every failure, including the ArgumentExceptions thrown above, surfaces as a
                ' plain Exception. The diagnostic text is the message and the original is the
                ' inner exception, so callers cannot catch ArgumentException from here.
                Throw New Exception(localMensaje, ex)

            End Try

        End Function

        ''' <summary>
        ''' Por defecto este proceso siempre parte del valor de mNombreFichero, lo utiliza, y no lo modifica
        ''' Esto es, a partir en nombre que tiene, genera un INI, no trata de generar su nombre.
        ''' 
        ''' </summary>
        Private Sub CreateIni()

            Dim semaforoExisteElFichero As Boolean = True

            If ValorEntradaNombreFicheroFI Is Nothing Then
                Throw New ArgumentNullException("Nombre fichero (INI) valor Nothing no esta permitido")
            End If

            Try

                ' Comprobamos si existe el FI
                ValorEntradaNombreFicheroFI.Refresh()

                ' Exists is read after Refresh. FileInfo caches file state, and this FileInfo may
                ' have been created before the file existed.
                Dim existeFileInfo As Boolean = ValorEntradaNombreFicheroFI.Exists

                If existeFileInfo = False Then

                    ' Tenemos que crear el directorio, y el fichero
                    If ValorEntradaNombreFicheroFI.Directory.Exists = False Then
                        ' Directory.Create builds every missing level, including DatosPrograma and
                        ' the version folder.
                        ValorEntradaNombreFicheroFI.Directory.Create()
                    End If

                    CrearDocumentoVacio()

                Else

                    ' In this branch existeFileInfo is True, so the load always runs.
                    If existeFileInfo = semaforoExisteElFichero Then
                        'Tenemos un documento disponible
                        'Document already exists
                        'Abrirmoslo
                        LoadXmlIni()

                    End If

                End If

                'Declaramos el nodo para la seccion
                mNodoSeccionPlantilla = mXmlDoc.CreateNode(XmlNodeType.Element, TEXTO_SECCION, Nothing)
                ' The templates must be created after the document is loaded or built. A cloned
                ' node can only be appended inside the XmlDocument that created it.
                mNodoSeccionPlantilla.Attributes.Append(mXmlDoc.CreateAttribute(TEXTO_ID_SECCION))
                mNodoSeccionPlantilla.Attributes(TEXTO_ID_SECCION).Value = String.Empty

                'Declaramos el nodo para las claves
                mNodoClavePlantilla = mXmlDoc.CreateNode(XmlNodeType.Element, TEXTO_CLAVE, Nothing)
                mNodoClavePlantilla.Attributes.Append(mXmlDoc.CreateAttribute(TEXTO_ID_CLAVE))
                mNodoClavePlantilla.Attributes(TEXTO_ID_CLAVE).Value = String.Empty

                'el texto no puede estar vacio.
                mNodoValorPlantilla = mXmlDoc.CreateTextNode(CADENA_VACIA)

            Catch ex As Exception
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' Localiza los puntos en el que haya porque la seccion se guarda dentro del atributo ID
        ''' </summary>
        ''' <param name="UnTexto">Cadena de texto a codificar</param>
        ''' <returns>Nombre valido para un atributo</returns>
        Private Shared Function EncodeSeccion(UnTexto As String) As String

            ' The DTD declares IdSeccion as an ID attribute, and ID values must be XML names,
            ' which EncodeName produces. Section "Se gundo" is stored as "Se_x0020_gundo".
            Return System.Xml.XmlConvert.EncodeName(UnTexto)

        End Function

        ''' <summary>
        ''' Localiza los puntos en el que haya porque el valor se guarda dentro del atributo ID
        ''' </summary>
        ''' <param name="UnTexto">Cadena de texto a codificar</param>
        ''' <returns>Nombre valido para un atributo</returns>
        Private Shared Function EncodeValor(UnTexto As String) As String

            Dim localResultado As String

            If String.IsNullOrWhiteSpace(UnTexto) Then
                ' A blank value is stored as the marker. Empty element content has no Text child
                ' after XmlDocument.Load, and whitespace-only content is dropped while
                ' PreserveWhitespace is False. Either way the read would fall back to the default.
                UnTexto = CADENA_VACIA
            End If

            localResultado = System.Xml.XmlConvert.EncodeLocalName(UnTexto)

            Return localResultado

        End Function

        ''' <summary>
        ''' Como la clase encode nos codifica el punto por el _x002E_ pues lo traducimos,
        ''' tambien el espacio por _x0020_
        ''' Tenemos que considerar que los atributos no pueden tener el punto
        ''' </summary>
        ''' <param name="UnTexto">Texto que queremos convertir</param>
        ''' <returns>TExto reconvertido</returns>
        Private Shared Function Decode(UnTexto As String) As String
            Dim localResultado As String

            ' Reverses the encoding for names and values. "a_x0020_b" becomes "a b". Text without
            ' _xHHHH_ sequences, such as "3.5" or "True", passes through unchanged.
            localResultado = System.Xml.XmlConvert.DecodeName(UnTexto)

            ' The marker is matched in any casing, so a genuine value equal to it, in any case,
            ' always reads back as an empty string.
            If String.Equals(localResultado, CADENA_VACIA, StringComparison.InvariantCultureIgnoreCase) Then
                Return String.Empty
            End If

            Return localResultado

        End Function

        ''' <summary>
        ''' Rutina para borrar una Clave en el XML
        ''' </summary>
        ''' <param name="sSeccion">Seccion de la que queremos borrar la clave</param>
        ''' <param name="sClave">Clave que queremos borrar</param>
        ''' <returns>True o false en caso que salga bien o mal</returns>
        Private Function BorrarClave(sSeccion As String,
                                    sClave As String) As Boolean

            If String.IsNullOrWhiteSpace(sSeccion) Then
                Throw New ArgumentException("La seccion no puede ser NULL, EMPTY O WhiteSpace", "sSeccion")
            End If

            If String.IsNullOrWhiteSpace(sClave) Then
                Throw New ArgumentException("La clave no puede ser NULL, EMPTY O WhiteSpace", "sClave")
            End If

            'Los codificamos
            sSeccion = EncodeSeccion(sSeccion)
            ' Keys go through EncodeValor (XmlConvert.EncodeLocalName) and sections through
            ' EncodeSeccion (EncodeName). They differ on ':'. Key "a:b" is stored as "a_x003A_b",
            ' while section "a:b" stays "a:b". Every write, read and delete must use the same
            ' encoder per field, or lookups miss.
            sClave = EncodeValor(sClave)

            Dim localResultado As Boolean = True

            'Miramos si existe la sección
            mNodoSeccion = LocalizarUnNodoPorElPrimerAtributo(mNodoSecciones, sSeccion)

            ' Nothing to remove, so the pending flag is left untouched and no save is forced.
            If mNodoSeccion Is Nothing Then
                'Si no existe la seccion quieere decir que no existe la Clave - No hay que borrar nada
                Return localResultado
            End If

            mNodoClave = LocalizarUnNodoPorElPrimerAtributo(mNodoSeccion, sClave)

            If mNodoClave Is Nothing Then
                'El valor ya no existe
                Return localResultado
            End If

            Try
                ' Removing the key changes only the in-memory document. The file changes on the
                ' next save or on Dispose.
                mNodoSeccion.RemoveChild(mNodoClave)
            Catch
                ' Si llega el error, el resultado es que no se ha podido eliminar
                localResultado = False
            End Try

            ' Dejamos pendiente de grabar el valor, pero no la grabamos
            semaforoPendienteDeGrabacion = True

            'Y salimos
            Return localResultado

        End Function

        ''' <summary>
        ''' Rutina para borrar una Seccion
        ''' </summary>
        ''' <param name="sSeccion">Seccion que queremos borrar</param>
        ''' <returns>True o false en caso que salga bien o mal</returns>
        Private Function BorrarSeccion(sSeccion As String) As Boolean
            If String.IsNullOrWhiteSpace(sSeccion) Then
                Throw New ArgumentException("La seccion no puede ser NULL, EMPTY O WhiteSpace", "sSeccion")
            End If

            sSeccion = EncodeSeccion(sSeccion)

            Dim localResultado As Boolean = True

            mNodoSeccion = LocalizarUnNodoPorElPrimerAtributo(mNodoSecciones, sSeccion)

            If mNodoSeccion Is Nothing Then
                'Si no existe la seccion - No hay que borrar nada
                Return localResultado
            End If

            Try
                ' Removing a section removes all of its keys with it.
                mNodoSecciones.RemoveChild(mNodoSeccion)
            Catch
                ' Si llega el error, el resultado es que no se ha podido eliminar
                localResultado = False
            End Try

            ' Dejamos pendiente de grabar el valor, pero no la grabamos
            semaforoPendienteDeGrabacion = True

            'Y salimos
            Return localResultado

        End Function

        ''' <summary>
        ''' Funcion para escribir la información en formato INI
        ''' </summary>
        ''' <param name="sSeccion">Cadena con el nombre de la sección</param>
        ''' <param name="sClave">Clave que queremos escribir</param>
        ''' <param name="sValor">Valor que queremos escribir</param>
        ''' <returns>True o False en caso que se pueda escribir o no</returns>
        Private Function EscribirINI(sSeccion As String,
                                    sClave As String,
                                    sValor As String) As Boolean

            ' Values must be non-blank here. Numeric and Boolean callers always produce text, and
            ' WriteValue(String) has already mapped blanks to the marker.
            ArgumentException.ThrowIfNullOrWhiteSpace(sSeccion, "sSeccion")
            ArgumentException.ThrowIfNullOrWhiteSpace(sClave, "sClave")
            ArgumentException.ThrowIfNullOrWhiteSpace(sValor, "sValor")

            'Los codificamos
            sSeccion = EncodeSeccion(sSeccion)
            sClave = EncodeValor(sClave)

            Dim localResultado As Boolean = True

            Try

                'Miramos si existe la sección
                mNodoSeccion = LocalizarUnNodoPorElPrimerAtributo(mNodoSecciones, sSeccion)

                If mNodoSeccion Is Nothing Then

                    'Tenemos que crear la seccion y la clave.
                    mNodoSeccion = mXmlDoc.ImportNode(mNodoSeccionPlantilla, True)
                    ' ImportNode is deep, so each new section gets its own copy of the template's id
                    ' attribute.
                    mNodoSeccion.Attributes(TEXTO_ID_SECCION).Value = sSeccion

                    mNodoClave = mXmlDoc.ImportNode(mNodoClavePlantilla, True)
                    mNodoClave.Attributes(TEXTO_ID_CLAVE).Value = sClave

                    mNodoValor = CType(mXmlDoc.ImportNode(mNodoValorPlantilla, True), XmlText)
                    mNodoValor.Value = sValor

                    mNodoClave.AppendChild(mNodoValor)

                    mNodoSeccion.AppendChild(mNodoClave)
                    ' The section is attached only after its first key is in place, so no empty
                    ' section is added by a write.
                    mNodoSecciones.AppendChild(mNodoSeccion)


                Else

                    'La seccion ya existe, miramos la clave

                    mNodoClave = LocalizarUnNodoPorElPrimerAtributo(mNodoSeccion, sClave)

                    If mNodoClave Is Nothing Then

                        'La clave no existe
                        mNodoClave = mXmlDoc.ImportNode(mNodoClavePlantilla, True)

                        mNodoClave.Attributes(TEXTO_ID_CLAVE).Value = sClave

                        mNodoValor = CType(mXmlDoc.ImportNode(mNodoValorPlantilla, True), XmlText)

                        mNodoValor.Value = sValor

                        mNodoClave.AppendChild(mNodoValor)

                        mNodoSeccion.AppendChild(mNodoClave)

                    Else

                        'Ya existe la clave
                        mNodoValor = CType(LocalizarElPrimerNodoDeTexto(mNodoClave), XmlText)

                        ' A key whose text was removed, for example by hand editing, gets a new
                        ' Text node instead of failing.
                        If mNodoValor Is Nothing Then
                            mNodoValor = mXmlDoc.CreateTextNode(CADENA_VACIA)
                            mNodoClave.AppendChild(mNodoValor)
                        End If

                        mNodoValor.Value = sValor

                    End If

                End If

                ' Dejamos pendiente de grabar el valor, pero no la grabamos
                semaforoPendienteDeGrabacion = True

            Catch
                ' The flag is set and then rethrown, so this function only ever returns True and
                ' failures always propagate.
                localResultado = False
                Throw

            End Try

            'Y salimos
            Return localResultado

        End Function

        ''' <summary>
        ''' A string holding a non-ASCII character needs more UTF-8 bytes than ASCII bytes. "año"
        ''' counts 3 ASCII bytes and 4 UTF-8 bytes, so it returns True. Nothing throws
        ''' ArgumentNullException.
        ''' </summary>
        Private Shared Function AuxIsUnicode(input As String) As Boolean
            Dim asciiBytesCount = System.Text.Encoding.ASCII.GetByteCount(input)
            Dim unicodBytesCount = System.Text.Encoding.UTF8.GetByteCount(input)
            Return asciiBytesCount <> unicodBytesCount
        End Function

        ''' <summary>
        ''' Funcion para leer la información en formato INI a traves del XML
        ''' </summary>
        ''' <param name="sSeccion">Cadena con el nombre de la sección</param>
        ''' <param name="sClave">Clave que queremos leer</param>
        ''' <param name="sValorPorDefecto">Valor por defecto en caso que fuera necesario</param>
        ''' <returns>la cadena de caracteres encontrada o el valor por defecto en caso que no existiera</returns>
        Private Function LeerINI(sSeccion As String, sClave As String, sValorPorDefecto As String) As String

            If String.IsNullOrWhiteSpace(sSeccion) Then
                Throw New ArgumentException("La seccion no puede ser NULL, EMPTY O WhiteSpace", "sSeccion")
            End If

            If String.IsNullOrWhiteSpace(sClave) Then
                Throw New ArgumentException("La clave no puede ser NULL, EMPTY O WhiteSpace", "sClave")
            End If

            If String.IsNullOrWhiteSpace(sValorPorDefecto) Then
                ' A blank default is swapped for an empty string, so a missing key with a blank
                ' default yields an empty string, as a stored blank value does.
                sValorPorDefecto = String.Empty
            End If

            sSeccion = EncodeSeccion(sSeccion)
            sClave = EncodeValor(sClave)

            ' Existe el documento - Asumimos que estan todos los elementos construidos
            If mXmlDoc Is Nothing Then
                ' Reads before any document exists, or after Dispose, return the default instead
                ' of failing.
                Return sValorPorDefecto
            End If

            If mNodoRaiz Is Nothing Then
                Return sValorPorDefecto
            End If

            If mNodoSecciones Is Nothing Then
                Return sValorPorDefecto
            End If

            'Localizamos la seccion donde se encuentra
            mNodoSeccion = LocalizarUnNodoPorElPrimerAtributo(mNodoSecciones, sSeccion)

            'Miramos si existe la sección
            If mNodoSeccion Is Nothing Then

                'No pongo el valor en el documento. Se pone si hay que salvar 
                ' la sección no existe
                Return sValorPorDefecto

            Else

                'La seccion ya existe, miramos la clave

                'Buscamos el nodo con una clave
                mNodoClave = LocalizarUnNodoPorElPrimerAtributo(mNodoSeccion, sClave)

                ' A missing key is not added. Reads never mark the document as pending.
                If mNodoClave Is Nothing Then

                    'No pongo el valor en el documento. Se pone si hay que salvar 
                    'El valor no existe.
                    Return sValorPorDefecto

                Else

                    'Ya existe la clave
                    mNodoValor = CType(LocalizarElPrimerNodoDeTexto(mNodoClave), XmlText)

                    'No hacemos comprobaciones de si existe o no el valor
                    If mNodoValor Is Nothing Then
                        'No pongo el valor en el documento. Se pone si hay que salvar 
                        'El valor no existe.
                        Return sValorPorDefecto
                    End If

                    'como esta salvado, volvemos a leer el dato
                    Return Decode(mNodoValor.Value)

                End If

            End If

        End Function

        ''' <summary>
        ''' Cargamos el xml con los valores que tenga el fichero
        ''' </summary>
        Public Sub LoadXmlIni()

            If ValorEntradaNombreFicheroFI Is Nothing Then
                Throw New ArgumentNullException("El nombre de fichero Tiene un valor NULL. hay que declararlo")
            End If

            'Por que mXml doc existe a primera vista a nivel de constructor
            'Y aquí lo volvemos a definir, como si fuera la 1a vez
            semaforoPendienteDeGrabacion = False

            ' A fresh document is created before loading and the pending flag is reset, so edits
            ' not yet saved are dropped.
            mXmlDoc = New XmlDocument

            Try

                mXmlDoc.Load(Me.ValorEntradaNombreFicheroFI.FullName)

            Catch
                ' Any load failure (missing file, malformed XML, unreadable content) replaces the
                ' document with a fresh empty one, and CrearDocumentoVacio saves it at once, so
                ' the file on disk is overwritten and its previous sections and keys are lost.
                CrearDocumentoVacio()
                Return
            End Try


            '
            ' Rutina que se utiliza Para cargar el XML con valores.
            '
            ' Todo lo dejaremos colgando de la mXMLDoc
            'La idea es que el objeto sea autosuficiente
            '
            '       mXmlDoc: documento general que se cargar del fichero.
            '       mNodoRaiz: Nodo raiz del documento, hay que sacarlo
            '       mNodoSecciones: Nodo que contiene todas las secciones

            'Verificamos si existe el documento si esta generado y sacamos los datos a utilizar

            If mXmlDoc Is Nothing Then
                CrearDocumentoVacio()
                Return
            End If

            'Obtenemos el Elemento raiz del Documento
            mNodoRaiz = ObtenerNodoRaiz(mXmlDoc)

            'Miramos si existe el elemento raiz del documento: el propio documento es un undefined, pero buscamos uno que sea válido
            If mNodoRaiz Is Nothing Then
                ' Each structural check below uses the same fallback. A file lacking the root,
                ' dc.description, dcterms.modified, its text, or Secciones is rebuilt empty and
                ' rewritten, discarding whatever it held.
                CrearDocumentoVacio()
                Return
            End If


            'Obtenemos el Nodo de Identificación del Fichero
            mNodoIdentificacion = LocalizarUnNodoPorSuMarca(mNodoRaiz, TEXTO_IDENTIFICACION)

            'Miramos si existe el Nodo de Identificación del Fichero
            If mNodoIdentificacion Is Nothing Then
                CrearDocumentoVacio()
                Return
            End If

            'Obtenemos el Nodo con la fecha de modificación
            mNodoFechaModificacion = LocalizarUnNodoPorSuMarca(mNodoIdentificacion, TEXTO_FECHA_MODIFICACION)

            'Miramos si existe el Nodo con la fecha de modificación
            If mNodoFechaModificacion Is Nothing Then
                CrearDocumentoVacio()
                Return
            End If

            'El valor no lo verificamos por el hecho que no hay que verificarlo
            mNodoFechaModificacionTexto = CType(LocalizarElPrimerNodoDeTexto(mNodoFechaModificacion), XmlText)

            'Miramos si existe el Nodo con la fecha de modificación
            If mNodoFechaModificacionTexto Is Nothing Then
                CrearDocumentoVacio()
                Return
            End If

            'Obtenemos el nodo con todas las secciones
            mNodoSecciones = LocalizarUnNodoPorSuMarca(mNodoRaiz, TEXTO_SECCIONES)

            If mNodoSecciones Is Nothing Then
                CrearDocumentoVacio()
                Return
            End If

            ' Revisamos el documento, y si ok seguimos.
            ' Si no es el esperable, trataremos de regenerarlo, o volverlo a generar

        End Sub

        ''' <summary>
        ''' Escribimos el XML y principal
        ''' </summary>
        Public Sub SaveXmlIni()

            If ValorEntradaNombreFicheroFI Is Nothing Then
                Throw New ArgumentNullException("El nombre de fichero Tiene un valor NULL. hay que declararlo")
            End If

            'Preparamos la info
            mNodoFechaModificacionTexto.Value = System.Xml.XmlConvert.ToString(Now(), XmlDateTimeSerializationMode.Utc)

            ' The modified timestamp set just above is part of what gets written. On both the load
            ' and the build paths, mNodoFechaModificacionTexto must already be set before any
            ' save.
            Try

                ' XmlTextWriter creates or truncates the file, so every save rewrites the whole
                ' document as UTF-16.
                Using mXmlWriter As XmlTextWriter = New XmlTextWriter(ValorEntradaNombreFicheroFI.FullName, Encoding.Unicode)

                    mXmlWriter.Formatting = Formatting.Indented
                    mXmlWriter.Indentation = 4

                    mXmlWriter.Flush()

                    mXmlDoc.WriteContentTo(mXmlWriter)

                    mXmlWriter.Flush()
                    mXmlWriter.Close()

                End Using

                'Marcamos que no hay nada que Grabar
                semaforoPendienteDeGrabacion = False

            Catch
                ' The pending flag is cleared only after a successful write. If the write throws,
                ' it stays set and Dispose will try again.
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' Localiza el nodo raiz del documento
        ''' </summary>
        ''' <param name="Documento">Documento que queremos revisar</param>
        ''' <returns>Nodo del documento, o nothing si no lo encuentra</returns>
        Private Shared Function ObtenerNodoRaiz(ByRef Documento As XmlDocument) As XmlNode
            'Devolvemos el nodo raiz del documento 
            Return Documento.DocumentElement
        End Function

        ''' <summary>
        ''' Rutina para localizar un nodo por la marca en el documento
        ''' </summary>
        ''' <param name="NodoPadre">Nodo del que queremos localizar</param>
        ''' <param name="EtiquetaABuscar">Etiqueta que queremos localizar</param>
        ''' <returns>Nodo Localizado o NULL si no encuentr nada</returns>
        Private Shared Function LocalizarUnNodoPorSuMarca(ByRef NodoPadre As XmlNode, EtiquetaABuscar As String) As XmlNode

            Dim localEncontrado As Boolean

            Dim localContador As Integer

            'Nodos de busueda
            Dim localNodoMirado As XmlNode

            'Validamos si nos han pasado un nodo padre que este definido
            If NodoPadre Is Nothing Then
                Return Nothing
            End If

            'Validamos si nos han pasado una marca
            If EtiquetaABuscar = "" Then
                ' An empty tag means no match rather than an error.
                Return Nothing
            End If

            ' Si el nodo tiene hijos, hay que buscar
            If NodoPadre.ChildNodes.Count = 0 Then
                'si no tiene hijos, implica que acaba
                Return Nothing
            End If

            ' si tiene hijos vamos a buscar uno que tenga la misma marca
            localEncontrado = False

            'inicialmente no hay ningun nodo
            localNodoMirado = Nothing

            ' The first element child whose Name matches is returned. Comments and whitespace are
            ' skipped.
            For localContador = 0 To NodoPadre.ChildNodes.Count - 1

                'cogemos el valor
                localNodoMirado = NodoPadre.ChildNodes.Item(localContador)

                'Sólo revisamos los nodos que sean Elementos, no los que sean espacios, 
                'comentarios o similares
                If localNodoMirado.NodeType = XmlNodeType.Element Then
                    'Algun nodo tiene con el que casa el valor 
                    If localNodoMirado.Name = EtiquetaABuscar Then
                        localEncontrado = True
                        Exit For
                    End If
                End If

            Next

            'si no esta seteado el nodo, no encontro nada
            If Not localEncontrado Then
                localNodoMirado = Nothing
            End If

            Return localNodoMirado

        End Function

        ''' <summary>
        ''' Localiza un nodo que casa con un valor primero del atributo y devuelve el nodo que lo tenga: por ejemplo el Id= "valor"
        ''' </summary>
        ''' <param name="NodoPadre">Nodo del que estamos buscando los nodos hijos a localizar</param>
        ''' <param name="ValorAtributo">Valor que queremos localizar</param>
        ''' <returns>El nodo o Nothing en caso que no se encuentre nada</returns>
        Private Shared Function LocalizarUnNodoPorElPrimerAtributo(ByRef NodoPadre As XmlNode, ValorAtributo As String) As XmlNode

            Dim localEncontrado As Boolean

            Dim localNodoMirado As XmlNode

            'Validamos si nos han pasado un nodo padre que este definido
            If NodoPadre Is Nothing Then
                Return Nothing
            End If

            'Validamos si nos han pasado una marca
            If ValorAtributo = "" Then
                Return Nothing
            End If

            ' si tiene hijos vamos a buscar uno que tenga la misma marca
            localEncontrado = False

            'Cogemos el primer hijo para probarlo.
            localNodoMirado = NodoPadre.FirstChild

            While (localNodoMirado IsNot Nothing)

                'Sólo revisamos los nodos que sean Elementos, no los que sean espacios, 
                'comentarios o similares
                If localNodoMirado.NodeType = XmlNodeType.Element Then
                    'Algun nodo tiene con el que casa el valor 
                    ' Hay que identificar que tenga atributos para compararlo
                    If localNodoMirado.Attributes.Count > 0 Then
                        ' Only the first attribute is compared, whatever its name, and the first
                        ' matching child wins. If a hand-edited file repeats a section or key,
                        ' later copies are never read or deleted.
                        If localNodoMirado.Attributes.Item(0).Value = ValorAtributo Then
                            localEncontrado = True
                            Exit While
                        End If
                    End If
                End If

                ' Cogemos el siguiente y vamos a mirar.
                localNodoMirado = localNodoMirado.NextSibling

            End While

            'Si no esta seteado el nodo, no encontro nada
            If Not localEncontrado Then
                localNodoMirado = Nothing
            End If

            Return localNodoMirado

        End Function

        ''' <summary>
        ''' Localiza el primer nodo de texto que existe en un Nodo
        ''' </summary>
        ''' <param name="NodoPadre">Nodo del que estamos buscando los nodos hijos a localizar</param>
        ''' <returns>El nodo con el nodo de texto o Nothing en caso que no encontre nada</returns>
        Private Shared Function LocalizarElPrimerNodoDeTexto(ByRef NodoPadre As XmlNode) As XmlNode

            Dim localContador As Integer

            Dim localEncontrado As Boolean

            Dim localNodoMirado As XmlNode

            'Validamos si nos han pasado un nodo padre que este definido
            If NodoPadre Is Nothing Then
                Return Nothing
            End If

            ' Recorremos todos los Nodos hijos, y cuando localicemos el primero que sea un Texto, cortamos

            localEncontrado = False

            localNodoMirado = Nothing

            ' Only XmlNodeType.Text children count. CDATA or whitespace content is not seen, and
            ' reads of such a key return the default.
            For localContador = 0 To NodoPadre.ChildNodes.Count - 1

                localNodoMirado = NodoPadre.ChildNodes.Item(localContador)

                'Sólo revisamos los nodos que sean Texto, no los que sean elementos, 
                'comentarios o similares
                If localNodoMirado.NodeType = XmlNodeType.Text Then
                    'Algun nodo tiene con el que casa el valor
                    localEncontrado = True
                    Exit For
                End If

            Next

            'Si no esta seteado el nodo, no encontro nada
            If Not localEncontrado Then
                localNodoMirado = Nothing
            End If

            Return localNodoMirado

        End Function

        ''' <summary>
        ''' Creamos el Documento XML y lo damos con valores por defecto
        ''' </summary>
        Private Function CrearDocumentoVacio() As String

            'Creamos el documento
            mXmlDoc = New XmlDocument

            '' Creamos el documento desde cero
            mXmlDoc.AppendChild(CrearDeclaracionDocumento(mXmlDoc))

            '' creamos el nodo de comentario ppal

            mXmlDoc.AppendChild(CrearComentarioPrincipal(mXmlDoc))

            '' 3.3. Documento DTD

            mXmlDoc.AppendChild(mXmlDoc.CreateComment(" Definición de La DTD del documento "))

            '' Creamos el documento DTD

            mXmlDoc.AppendChild(CrearDTDDocumento(mXmlDoc))

            '' Creamos la Root del documento.

            ' Sólo puede haber un nodo raiz en el XMl. Toca regularlo..

            mXmlDoc.AppendChild(mXmlDoc.CreateComment(" Nodo Raíz del Documento "))

            ' Created with no prefix or namespace, so LocalizarUnNodoPorSuMarca can match elements
            ' by their plain Name.
            mNodoRaiz = mXmlDoc.CreateNode(XmlNodeType.Element, Nothing, TEXTO_NODO_RAIZ, Nothing)

            ' The children of the document must stay in this order. XmlDocument only accepts the
            ' declaration as the first node and the document type before the single root element.
            mXmlDoc.AppendChild(mNodoRaiz)

            '' Información sobre Dublin Core
            mNodoRaiz.AppendChild(mXmlDoc.CreateComment(" Referencias de Dublin Core "))

            mNodoDublinCore = mXmlDoc.CreateNode(XmlNodeType.Element, Nothing, TEXTO_DUBLIN_CORE, Nothing)
            mNodoRaiz.AppendChild(mNodoDublinCore)

            Dim localNodoLink As XmlNode = mXmlDoc.CreateElement(TEXTO_LINK)
            localNodoLink.Attributes.Append(mXmlDoc.CreateAttribute("rel"))
            localNodoLink.Attributes("rel").Value = "scheme.dc"
            localNodoLink.Attributes.Append(mXmlDoc.CreateAttribute("href"))
            localNodoLink.Attributes("href").Value = "http://purl.org/dc/elements/1.1/"
            mNodoDublinCore.AppendChild(localNodoLink)


            localNodoLink = mXmlDoc.CreateElement(TEXTO_LINK)
            localNodoLink.Attributes.Append(mXmlDoc.CreateAttribute("rel"))
            localNodoLink.Attributes("rel").Value = "scheme.dcterms"
            localNodoLink.Attributes.Append(mXmlDoc.CreateAttribute("href"))
            localNodoLink.Attributes("href").Value = "http://purl.org/dc/terms/"
            mNodoDublinCore.AppendChild(localNodoLink)

            localNodoLink = mXmlDoc.CreateElement(TEXTO_LINK)
            localNodoLink.Attributes.Append(mXmlDoc.CreateAttribute("rel"))
            localNodoLink.Attributes("rel").Value = "scheme.dcmitype"
            localNodoLink.Attributes.Append(mXmlDoc.CreateAttribute("href"))
            localNodoLink.Attributes("href").Value = "http://purl.org/dc/dcmitype/"
            mNodoDublinCore.AppendChild(localNodoLink)

            localNodoLink = mXmlDoc.CreateElement(TEXTO_LINK)
            localNodoLink.Attributes.Append(mXmlDoc.CreateAttribute("rel"))
            localNodoLink.Attributes("rel").Value = "scheme.cld"
            localNodoLink.Attributes.Append(mXmlDoc.CreateAttribute("href"))
            localNodoLink.Attributes("href").Value = "http://purl.org/cld/terms/"
            mNodoDublinCore.AppendChild(localNodoLink)

            localNodoLink = mXmlDoc.CreateElement(TEXTO_LINK)
            localNodoLink.Attributes.Append(mXmlDoc.CreateAttribute("rel"))
            localNodoLink.Attributes("rel").Value = "scheme.accmeth"
            localNodoLink.Attributes.Append(mXmlDoc.CreateAttribute("href"))
            localNodoLink.Attributes("href").Value = "http://purl.org/cld/accmeth/"
            mNodoDublinCore.AppendChild(localNodoLink)

            localNodoLink = mXmlDoc.CreateElement(TEXTO_LINK)
            localNodoLink.Attributes.Append(mXmlDoc.CreateAttribute("rel"))
            localNodoLink.Attributes("rel").Value = "scheme.accpol"
            localNodoLink.Attributes.Append(mXmlDoc.CreateAttribute("href"))
            localNodoLink.Attributes("href").Value = "http://purl.org/cld/accpol/"
            mNodoDublinCore.AppendChild(localNodoLink)

            '' Información sobre este Documento
            mNodoRaiz.AppendChild(mXmlDoc.CreateComment("  Información sobre este Documento "))

            'La marca es la etiqueta "dc.description"
            mNodoIdentificacion = mXmlDoc.CreateNode(XmlNodeType.Element, Nothing, TEXTO_IDENTIFICACION, Nothing)
            mNodoRaiz.AppendChild(mNodoIdentificacion)

            ' Descripción del Documento
            Dim localNodoCreador As XmlElement
            Dim localNodoFecha As XmlElement
            Dim localNodoFormat As XmlElement
            Dim localNodoLenguaje As XmlElement
            Dim localNodoTEXT As XmlText

            Dim localNodo As XmlElement

            localNodo = mXmlDoc.CreateElement(TEXTO_TITLE)
            localNodoTEXT = mXmlDoc.CreateTextNode(" Fichero INI bajo formato XML ")
            localNodo.AppendChild(localNodoTEXT)
            mNodoIdentificacion.AppendChild(localNodo)

            ' Creador del Documento
            localNodoCreador = mXmlDoc.CreateElement(TEXTO_AUTOR)
            localNodoCreador.Attributes.Append(mXmlDoc.CreateAttribute(TEXTO_SCHEME))
            localNodoCreador.Attributes(TEXTO_SCHEME).Value = "dcterms.DCSV"

            Dim localSerieInfoAutor As String
            Using localSW As New System.IO.StringWriter
                localSW.WriteLine("")

                ' The 12-space indent and the trailing 8 spaces line the creator text up with the
                ' 4-space indentation used by SaveXmlIni.
                Dim localSeparador As String = New String(" "c, 12)

                ' Entries are separated with ";" as the dcterms.DCSV scheme on this element
                ' expects.
                localSW.WriteLine("{0}Nombre = {1};", localSeparador, TEXTO_NOMBRE_AUTOR)
                localSW.WriteLine("{0}Web = {1};", localSeparador, TEXTO_WEB_AUTOR)
                localSW.WriteLine("{0}Email = {1}", localSeparador, TEXTO_EMAIL_AUTOR)

                Dim localSeparador2 As String = New String(" "c, 8)
                localSW.Write("{0}", localSeparador2)

                localSW.Flush()

                localSerieInfoAutor = localSW.ToString

            End Using

            localNodoTEXT = mXmlDoc.CreateTextNode(localSerieInfoAutor)
            localNodoCreador.AppendChild(localNodoTEXT)

            mNodoIdentificacion.AppendChild(localNodoCreador)

            ' Expresamos el formato del Documento
            localNodoFormat = mXmlDoc.CreateElement(TEXTO_FORMAT)
            localNodoTEXT = mXmlDoc.CreateTextNode("Text/XML")
            localNodoFormat.AppendChild(localNodoTEXT)
            mNodoIdentificacion.AppendChild(localNodoFormat)

            ' Expresamos el lenguaje que se utiliza en el Documento
            localNodoLenguaje = mXmlDoc.CreateElement(TEXTO_LENGUAJE)
            localNodoLenguaje.Attributes.Append(mXmlDoc.CreateAttribute(TEXTO_SCHEME))
            localNodoLenguaje.Attributes(TEXTO_SCHEME).Value = "dcterms.ISO639-3"
            localNodoTEXT = mXmlDoc.CreateTextNode("spa")
            localNodoLenguaje.AppendChild(localNodoTEXT)
            mNodoIdentificacion.AppendChild(localNodoLenguaje)

            ' Fecha de Creación del Documento
            localNodoFecha = mXmlDoc.CreateElement(TEXTO_FECHA_CREACION)
            localNodoFecha.Attributes.Append(mXmlDoc.CreateAttribute(TEXTO_SCHEME))
            localNodoFecha.Attributes(TEXTO_SCHEME).Value = TEXTO_SCHEME_FECHA_VALUE
            ' Now is local time and the Utc mode converts it. A local 12:00 in a UTC+2 zone is
            ' written as 10:00 with a Z suffix.
            localNodoTEXT = mXmlDoc.CreateTextNode(System.Xml.XmlConvert.ToString(Now(), XmlDateTimeSerializationMode.Utc))
            localNodoFecha.AppendChild(localNodoTEXT)
            mNodoIdentificacion.AppendChild(localNodoFecha)

            'Este dato se actualizara. Creamos el nodo y lo dejamos para la próxima actualización
            mNodoFechaModificacion = mXmlDoc.CreateElement(TEXTO_FECHA_MODIFICACION)
            mNodoFechaModificacion.Attributes.Append(mXmlDoc.CreateAttribute(TEXTO_SCHEME))
            mNodoFechaModificacion.Attributes(TEXTO_SCHEME).Value = TEXTO_SCHEME_FECHA_VALUE
            ' Created and modified both start as the build time. Only the modified node is
            ' refreshed on each save, and LoadXmlIni requires it.
            mNodoFechaModificacionTexto = mXmlDoc.CreateTextNode(System.Xml.XmlConvert.ToString(Now(), XmlDateTimeSerializationMode.Utc))
            mNodoFechaModificacion.AppendChild(mNodoFechaModificacionTexto)
            mNodoIdentificacion.AppendChild(mNodoFechaModificacion)

            'Creamos el Nodo para las secciones
            mNodoRaiz.AppendChild(mXmlDoc.CreateComment(" Valores Guardados en este Documento "))
            mNodoSecciones = mXmlDoc.CreateElement(TEXTO_SECCIONES)
            ' CrearDocumentoVacio ends by saving, so building an empty document immediately
            ' overwrites whatever file is at the path.
            mNodoRaiz.AppendChild(mNodoSecciones)

            '' Grabamos el documento
            Me.SaveXmlIni()

            Return mXmlDoc.OuterXml

        End Function

        Private Shared Function CrearDeclaracionDocumento(NodoDocumento As XmlDocument) As XmlDeclaration

            ' The encoding named in the declaration comes from Encoding.Unicode, the same encoding
            ' SaveXmlIni writes with. Change the two together.
            Return NodoDocumento.CreateXmlDeclaration("1.0", Encoding.Unicode.EncodingName, "yes")

        End Function

        ''' <summary>
        ''' Comment text must never contain "--" or end with "-", because XmlTextWriter rejects such
        ''' comments when saving.
        ''' </summary>
        Private Shared Function CrearComentarioPrincipal(NodoDocumento As XmlDocument) As XmlComment

            Dim local_ComentarioString As String

            Using localSW As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)

                localSW.WriteLine()
                ' "Autor " (6 chars) is padded with 6 dots to 12 characters, then to 13 by
                ' {0,-13}, so every label's colon lines up in the same column.
                localSW.WriteLine("{0,-13}: {1}", "Autor ".PadRight(12, "."c), "Autor Ejemplo")
                localSW.WriteLine("{0,-13}: Generado por la clase {1}", "Generado ".PadRight(12, "."c), System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                localSW.WriteLine("{0,-13}: {1}", "Contenido ".PadRight(12, "."c), "Fichero INI bajo formato XML")
                localSW.WriteLine("{0,-13}: {1}", "Estructura ".PadRight(12, "."c), "La información esta estructurada de la siguiente forma")
                localSW.WriteLine()
                localSW.WriteLine("    Formato INI Tradicional")
                localSW.WriteLine("            [TextoSeccion]")
                localSW.WriteLine("            TextoClave = TextoValor")
                localSW.WriteLine("            TextoClave = TextoValor")
                localSW.WriteLine()
                localSW.WriteLine("   Formato INI en este documento")
                localSW.WriteLine("   <{0}>", TEXTO_SECCIONES)
                localSW.WriteLine("       <{0} {1}=TextoSeccion>", TEXTO_SECCION, TEXTO_ID_SECCION)
                localSW.WriteLine("           <{0} {1}=TextoClave>TextoValor</{0}>", TEXTO_CLAVE, TEXTO_ID_CLAVE)
                localSW.WriteLine("           <{0} {1}=TextoClave>TextoValor</{0}>", TEXTO_CLAVE, TEXTO_ID_CLAVE)
                localSW.WriteLine("       </{0}> ", TEXTO_SECCION)
                localSW.WriteLine("   </{0}>", TEXTO_SECCIONES)
                localSW.WriteLine("")
                localSW.WriteLine("Observaciones.: ")
                ' {0,60} right-aligns each line in 60 columns. The last line is padded with spaces
                ' so that it fills the width as well.
                localSW.WriteLine("{0,60}", "Como ya sabes, cualquier modificación de los valores de ")
                localSW.WriteLine("{0,60}", "este fichero, se realiza bajo tu sola responsabilidad y ")
                localSW.WriteLine("{0,60}", "sabiendo que puede originar que se pierda información o ")
                localSW.WriteLine("{0,60}", "que se cuelgue el programa                              ")
                localSW.WriteLine("")

                localSW.Flush()
                local_ComentarioString = localSW.ToString()

            End Using

            '' Creamos el nodo para el comentario del documento
            Return NodoDocumento.CreateComment(local_ComentarioString.ToString)

        End Function

        Private Shared Function CrearDTDDocumento(NodoDocumento As XmlDocument) As XmlDocumentType

            Dim localDTD As String

            Using localSW As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)

                localSW.WriteLine()
                ' The element content models fix the child order. CrearDocumentoVacio must append
                ' DublinCore, dc.description and Secciones, and the six description children, in
                ' exactly the order listed here.
                localSW.WriteLine("<!ELEMENT {0} ({1}, {2}, {3})>", TEXTO_NODO_RAIZ, TEXTO_DUBLIN_CORE, TEXTO_IDENTIFICACION, TEXTO_SECCIONES)

                localSW.WriteLine("<!ELEMENT {0} ({1})*>", TEXTO_DUBLIN_CORE, TEXTO_LINK)
                localSW.WriteLine("<!ELEMENT {0} EMPTY>", TEXTO_LINK)
                localSW.WriteLine("<!ATTLIST {0} rel CDATA #IMPLIED>", TEXTO_LINK)
                localSW.WriteLine("<!ATTLIST {0} href CDATA #IMPLIED>", TEXTO_LINK)

                localSW.WriteLine("<!ELEMENT {0} ({1}, {2}, {3}, {4}, {5}, {6})>", TEXTO_IDENTIFICACION, TEXTO_TITLE, TEXTO_AUTOR, TEXTO_FORMAT, TEXTO_LENGUAJE, TEXTO_FECHA_CREACION, TEXTO_FECHA_MODIFICACION)
                localSW.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_TITLE)
                localSW.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_AUTOR)
                localSW.WriteLine("<!ATTLIST {0} scheme CDATA #IMPLIED>", TEXTO_AUTOR)
                localSW.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_FORMAT)
                localSW.WriteLine("<!ATTLIST {0} scheme CDATA #IMPLIED>", TEXTO_FORMAT)
                localSW.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_LENGUAJE)
                localSW.WriteLine("<!ATTLIST {0} scheme CDATA #IMPLIED>", TEXTO_LENGUAJE)
                localSW.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_FECHA_CREACION)
                localSW.WriteLine("<!ATTLIST {0} scheme CDATA #IMPLIED>", TEXTO_FECHA_CREACION)
                localSW.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_FECHA_MODIFICACION)
                localSW.WriteLine("<!ATTLIST {0} scheme CDATA #IMPLIED>", TEXTO_FECHA_MODIFICACION)

                localSW.WriteLine("<!ELEMENT {0} ({1})*>", TEXTO_SECCIONES, TEXTO_SECCION)
                localSW.WriteLine("<!ELEMENT {0} ({1})*>", TEXTO_SECCION, TEXTO_CLAVE)
                ' Declaring IdSeccion as ID is why section names are encoded with EncodeName. Keys
                ' are CDATA and only need EncodeLocalName.
                localSW.WriteLine("<!ATTLIST {0} {1} ID #REQUIRED>", TEXTO_SECCION, TEXTO_ID_SECCION)
                localSW.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_CLAVE)
                localSW.WriteLine("<!ATTLIST {0} {1} CDATA #REQUIRED>", TEXTO_CLAVE, TEXTO_ID_CLAVE)

                localSW.Flush()

                localDTD = localSW.ToString()

            End Using

            '' Creamos el nodo para la DTD
            Return NodoDocumento.CreateDocumentType(TEXTO_NODO_RAIZ, Nothing, Nothing, localDTD)

        End Function


#End Region

#Region "Metodos publicos"

        ''' <summary>
        ''' Escribe una cadena de texto en el INI en formato XML
        ''' </summary>
        ''' <param name="sectionName">Nombre de la sección que queremos crear</param>
        ''' <param name="keyName">Nombre de la clave que queremos crear</param>
        ''' <param name="value">Valor de la clave</param>
        Public Sub WriteValue(sectionName As String, keyName As String, value As String) Implements IIniFile.WriteValue
            ' Only the String overload encodes the value. The numeric and Boolean overloads store
            ' plain text, which Decode leaves untouched. Encoding first also turns a blank or
            ' Nothing value into the marker, so EscribirINI's non-blank check passes. "a b" is
            ' stored as "a_x0020_b".
            value = EncodeValor(value)
            EscribirINI(sectionName, keyName, value)
        End Sub

        ''' <summary>
        ''' Escribe un valor en coma flotante en el INI en formato XML
        ''' </summary>
        ''' <param name="sectionName">Nombre de la sección que queremos crear</param>
        ''' <param name="keyName">Nombre de la clave que queremos crear</param>
        ''' <param name="value">Valor de la clave</param>
        Public Sub WriteValue(sectionName As String, keyName As String, value As Double) Implements IIniFile.WriteValue
            ' Written with the invariant culture, so 1.5 is stored as "1.5" in every locale and
            ' matches the invariant parse in GetDouble.
            Dim sValor As String

            ' Lo pasamos a un + y , . como divisorio de la parte entera y decimal
            sValor = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)
            EscribirINI(sectionName, keyName, sValor)

        End Sub

        ''' <summary>
        ''' Escribe un valor de 16 BITS en el INI en formato XML
        ''' </summary>
        ''' <param name="sectionName">Nombre de la sección que queremos crear</param>
        ''' <param name="keyName">Nombre de la clave que queremos crear</param>
        ''' <param name="value">Valor de la clave</param>
        Public Sub WriteValue(sectionName As String, keyName As String, value As Short) Implements IIniFile.WriteValue
            Dim sValor As String

            ' Invariant formatting keeps the stored text independent of the current locale.
            sValor = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)
            EscribirINI(sectionName, keyName, sValor)
        End Sub

        ''' <summary>
        ''' Escribe un valor de 32 BITS en el INI en formato XML
        ''' </summary>
        ''' <param name="sectionName">Nombre de la sección que queremos crear</param>
        ''' <param name="keyName">Nombre de la clave que queremos crear</param>
        ''' <param name="value">Valor de la clave</param>
        Public Sub WriteValue(sectionName As String, keyName As String, value As Integer) Implements IIniFile.WriteValue
            Dim sValor As String

            sValor = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)
            EscribirINI(sectionName, keyName, sValor)
        End Sub

        ''' <summary>
        ''' Escribe un valor flotante en el INI en formato XML
        ''' </summary>
        ''' <param name="sectionName">Nombre de la sección que queremos crear</param>
        ''' <param name="keyName">Nombre de la clave que queremos crear</param>
        ''' <param name="value">Valor de la clave</param>
        Public Sub WriteValue(sectionName As String, keyName As String, value As Single) Implements IIniFile.WriteValue
            Dim sValor As String

            sValor = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)
            EscribirINI(sectionName, keyName, sValor)
        End Sub

        ''' <summary>
        ''' Escribe un valor lógico en el INI en formato XML
        ''' </summary>
        ''' <param name="sectionName">Nombre de la sección que queremos crear</param>
        ''' <param name="keyName">Nombre de la clave que queremos crear</param>
        ''' <param name="value">Valor de la clave</param>
        Public Sub WriteValue(sectionName As String, keyName As String, value As Boolean) Implements IIniFile.WriteValue
            Dim sValor As String

            ' Stored as Boolean.TrueString or FalseString, which GetBoolean compares
            ' case-insensitively.
            If value Then
                sValor = Boolean.TrueString
            Else
                sValor = Boolean.FalseString
            End If

            EscribirINI(sectionName, keyName, sValor)

        End Sub

        ''' <summary>
        ''' Borra una clave del fichero INI en formato XML
        ''' </summary>
        ''' <param name="sectionName">Nombre de la sección de la que queremos borrar</param>
        ''' <param name="claveABorrar">Nombre de la clave que queremos Borrar</param>
        Public Sub DeleteKey(sectionName As String, claveABorrar As String) Implements IIniFile.DeleteKey
            ' Whether anything was removed is not reported. Blank section or key names throw
            ' ArgumentException.
            BorrarClave(sectionName, claveABorrar)
        End Sub

        ''' <summary>
        ''' Borra una seccion del fichero INI en formato XML
        ''' </summary>
        ''' <param name="sectionName">Nombre de la sección que queremos borrar</param>
        Public Sub DeleteSection(sectionName As String) Implements IIniFile.DeleteSection
            ' Deleting a missing section is silently accepted.
            BorrarSeccion(sectionName)
        End Sub

        ''' <summary>
        ''' De una cadena de un INI, "ExtraeLoValores"
        ''' </summary>
        ''' <param name="sectionName">Nombre de la sección que queremos Leer</param>
        ''' <param name="keyClave">Clave que queremos leer</param>
        ''' <param name="defaultValue">Valor por defecto que queremos que nos devuelva en caso de no existir el valor</param>
        ''' <returns>El valor tipado: por ejemplo un double</returns>
        Public Function GetDouble(sectionName As String, keyClave As String, defaultValue As Double) As Double Implements IIniFile.GetDouble
            Dim localValor As String
            Dim ResultValor As Double

            ' Every failure yields 0, not defaultValue: blank section or key, unparsable text.
            ' defaultValue only comes back when the key or section is missing.
            Try
                'Pasamos el valor por defecto a su estado de cadena
                localValor = LeerINI(sectionName, keyClave, Convert.ToString(defaultValue, Globalization.CultureInfo.InvariantCulture))

                'Verificamos si leemos algo o no.
                If localValor = CADENA_VACIA Then
                    ResultValor = 0
                ElseIf localValor = "0" Then
                    ResultValor = 0
                Else
                    ' A blank stored value decodes to an empty string, and a comma-decimal such as
                    ' "1,5" parses as 15 under the invariant culture's thousands rule. An empty
                    ' string fails to parse and lands in the Catch, which yields 0.
                    ResultValor = Double.Parse(localValor, Globalization.CultureInfo.InvariantCulture)
                End If

            Catch ex As Exception
                'Cogemos el valor por defecto.
                ResultValor = 0
            End Try

            Return ResultValor

        End Function

        ''' <summary>
        ''' De una cadena de un INI, "ExtraeLoValores"
        ''' </summary>
        ''' <param name="sectionName">Nombre de la sección que queremos Leer</param>
        ''' <param name="keyClave">Clave que queremos leer</param>
        ''' <param name="defaultValue">Valor por defecto que queremos que nos devuelva en caso de no existir el valor</param>
        ''' <returns>El valor tipado: por ejemplo un Short</returns>
        Public Function GetInt16(sectionName As String, keyClave As String, defaultValue As Short) As Short Implements IIniFile.GetInt16
            Dim localValor As String
            Dim ResultValor As Short

            Try
                'Pasamos el valor por defecto a su estado de cadena
                localValor = LeerINI(sectionName, keyClave, Convert.ToString(defaultValue))

                'Verificamos si leemos algo o no.
                If localValor = CADENA_VACIA Then
                    ResultValor = 0
                ElseIf localValor = "0" Then
                    ResultValor = 0
                Else
                    ' A value outside the Short range, such as "70000", throws OverflowException
                    ' and yields 0.
                    ResultValor = Short.Parse(localValor, Globalization.CultureInfo.InvariantCulture)
                End If

            Catch ex As Exception
                'Cogemos el valor por defecto.
                ResultValor = 0
            End Try

            Return ResultValor

        End Function

        ''' <summary>
        ''' De una cadena de un INI, "ExtraeLoValores"
        ''' </summary>
        ''' <param name="sectionName">Nombre de la sección que queremos Leer</param>
        ''' <param name="keyClave">Clave que queremos leer</param>
        ''' <param name="defaultValue">Valor por defecto que queremos que nos devuelva en caso de no existir el valor</param>
        ''' <returns>El valor tipado: por ejemplo un Integer</returns>
        Public Function GetInt32(sectionName As String, keyClave As String, defaultValue As Integer) As Integer Implements IIniFile.GetInt32
            Dim localValor As String
            Dim ResultValor As Integer

            Try
                'Pasamos el valor por defecto a su estado de cadena
                localValor = LeerINI(sectionName, keyClave, Convert.ToString(defaultValue))

                'Verificamos si leemos algo o no.
                If localValor = CADENA_VACIA Then
                    ResultValor = 0
                ElseIf localValor = "0" Then
                    ResultValor = 0
                Else
                    ' Same rule as GetInt16. "3000000000" overflows Integer and yields 0. Decimal
                    ' text such as "1.5" fails the Integer parse and yields 0 too.
                    ResultValor = Integer.Parse(localValor, Globalization.CultureInfo.InvariantCulture)
                End If

            Catch ex As Exception
                'Cogemos el valor por defecto.
                ResultValor = 0
            End Try

            Return ResultValor

        End Function

        ''' <summary>
        ''' De una cadena de un INI, "ExtraeLoValores"
        ''' </summary>
        ''' <param name="sectionName">Nombre de la sección que queremos Leer</param>
        ''' <param name="keyClave">Clave que queremos leer</param>
        ''' <param name="defaultValue">Valor por defecto que queremos que nos devuelva en caso de no existir el valor</param>
        ''' <returns>El valor tipado: por ejemplo un boolean</returns>
        Public Function GetBoolean(sectionName As String, keyClave As String, defaultValue As Boolean) As Boolean Implements IIniFile.GetBoolean
            Dim localValor As String
            Dim ResultValor As Boolean
            Dim localDefaultValue As String

            Try

                'Pasamos el valor por defecto a su estado de cadena

                If defaultValue Then
                    localDefaultValue = Boolean.TrueString
                Else
                    localDefaultValue = Boolean.FalseString
                End If

                localValor = LeerINI(sectionName, keyClave, localDefaultValue)

                'Verificamos si podemos hacer la conversión o no
                If localValor = CADENA_VACIA Then
                    ResultValor = False
                Else
                    ' Only "True" in any casing reads as True. "yes", "1" or an unparsable value
                    ' all read as False, and so does any failure caught below.
                    If String.Equals(localValor.ToUpper, Boolean.TrueString.ToUpper, StringComparison.CurrentCultureIgnoreCase) Then
                        ResultValor = True
                    Else
                        ResultValor = False
                    End If
                End If

            Catch ex As Exception
                'Cogemos el valor por defecto.
                ResultValor = False
            End Try

            Return ResultValor

        End Function

        ''' <summary>
        ''' De una cadena de un INI, "ExtraeLoValores"
        ''' </summary>
        ''' <param name="sectionName">Nombre de la sección que queremos Leer</param>
        ''' <param name="keyClave">Clave que queremos leer</param>
        ''' <param name="defaultValue">Valor por defecto que queremos que nos devuelva en caso de no existir el valor</param>
        ''' <returns>El valor tipado: por ejemplo un String</returns>
        Public Function GetString(sectionName As String, keyClave As String, defaultValue As String) As String Implements IIniFile.GetString

            ' Unlike the typed getters, blank section or key names throw ArgumentException here.
            ' With a blank defaultValue and a missing key, an empty string comes back.
            Return LeerINI(sectionName, keyClave, defaultValue)

        End Function

        ''' <summary>
        ''' Guarda los datos en caso que hubiera que salvarlas
        ''' </summary>
        Public Sub Flush() Implements IIniFile.Flush

            ' Saves and refreshes the modified timestamp even when nothing is pending.
            Me.SaveXmlIni()

        End Sub

        ''' <summary>
        ''' Devuelve los nombres de las secciones del INI
        ''' </summary>
        ''' <returns>Array con los nombres de las secciones</returns>
        Public Function GetSectionNames() As String() Implements IIniFile.GetSectionNames

            Dim localResultado As New Generic.List(Of String)

            If mNodoSecciones Is Nothing Then
                Return localResultado.ToArray()
            End If

            For Each localNodoMirado As XmlNode In mNodoSecciones.ChildNodes
                'Sólo revisamos los nodos que sean Elementos con atributos
                If localNodoMirado.NodeType = XmlNodeType.Element AndAlso localNodoMirado.Attributes.Count > 0 Then
                    ' Names come back decoded and in document order. Repeats in an edited file are
                    ' kept.
                    localResultado.Add(Decode(localNodoMirado.Attributes.Item(0).Value))
                End If
            Next

            Return localResultado.ToArray()

        End Function

        ''' <summary>
        ''' Devuelve los nombres de las claves de una seccion
        ''' </summary>
        ''' <param name="sectionName">Nombre de la sección que queremos Leer</param>
        ''' <returns>Array con los nombres de las claves</returns>
        Public Function GetKeyNames(sectionName As String) As String() Implements IIniFile.GetKeyNames

            Dim localResultado As New Generic.List(Of String)

            ' Key names are decoded and in document order, including any repeats.
            For Each localPar As Generic.KeyValuePair(Of String, String) In GetSectionValuesToList(sectionName)
                localResultado.Add(localPar.Key)
            Next

            Return localResultado.ToArray()

        End Function

        ''' <summary>
        ''' Devuelve las claves y valores de una seccion en un diccionario
        ''' </summary>
        ''' <param name="sectionName">Nombre de la sección que queremos Leer</param>
        ''' <returns>Diccionario con las claves y sus valores</returns>
        Public Function GetSectionValuesToDictionary(sectionName As String) As Generic.Dictionary(Of String, String) Implements IIniFile.GetSectionValuesToDictionary

            Dim localResultado As New Generic.Dictionary(Of String, String)

            For Each localPar As Generic.KeyValuePair(Of String, String) In GetSectionValuesToList(sectionName)
                ' When keys repeat, the dictionary keeps the last value. LeerINI returns the first
                ' one, so the two can disagree on an edited file.
                localResultado(localPar.Key) = localPar.Value
            Next

            Return localResultado

        End Function

        ''' <summary>
        ''' Devuelve las claves y valores de una seccion en una lista
        ''' </summary>
        ''' <param name="sectionName">Nombre de la sección que queremos Leer</param>
        ''' <returns>Lista con las claves y sus valores</returns>
        Public Function GetSectionValuesToList(sectionName As String) As Generic.List(Of Generic.KeyValuePair(Of String, String)) Implements IIniFile.GetSectionValuesToList

            Dim localResultado As New Generic.List(Of Generic.KeyValuePair(Of String, String))

            ' A blank section name gives an empty list rather than throwing, unlike LeerINI.
            If String.IsNullOrWhiteSpace(sectionName) Then
                Return localResultado
            End If

            ' With no loaded document the lookup finds nothing and an empty list is returned.
            Dim localNodoSeccion As XmlNode = LocalizarUnNodoPorElPrimerAtributo(mNodoSecciones, EncodeSeccion(sectionName))

            If localNodoSeccion Is Nothing Then
                Return localResultado
            End If

            For Each localNodoMirado As XmlNode In localNodoSeccion.ChildNodes
                'Sólo revisamos los nodos que sean Elementos con atributos
                If localNodoMirado.NodeType = XmlNodeType.Element AndAlso localNodoMirado.Attributes.Count > 0 Then

                    Dim localNodoClave As XmlNode = localNodoMirado
                    Dim localNodoTexto As XmlNode = LocalizarElPrimerNodoDeTexto(localNodoClave)

                    Dim localValor As String = String.Empty
                    If localNodoTexto IsNot Nothing Then
                        ' A stored marker decodes to an empty string. A key without text also
                        ' gives an empty string, not a default.
                        localValor = Decode(localNodoTexto.Value)
                    End If

                    localResultado.Add(New Generic.KeyValuePair(Of String, String)(Decode(localNodoClave.Attributes.Item(0).Value), localValor))

                End If
            Next

            Return localResultado

        End Function

#End Region

#Region "SafeHandle IDisposable"

        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed() As Boolean
            Get

                Return campoDisposedValue

            End Get
        End Property

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        ''' <param name="paramQuienMeLLama">
        ''' True si me llama el programador, False si me llama el recolector de basura
        ''' </param>
        ''' <remarks>El paramQuienMeLLama lo que indica es si me llama al final del objeto el propio programador
        ''' Si es TRUE, quiere decir que me llama el programador
        ''' Si es False quiere decir que me ha llamdo el recolector de basura
        ''' </remarks>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

            'Si ya esta Disposed todo, no hacer nada
            If campoDisposedValue = True Then
                Return
            End If

            ' The disposed flag is set before saving. A save that throws is not retried by a
            ' second Dispose, and the references below are then left uncleared.
            If paramQuienMeLLama Then

                'Antes de nada, marcar que ya dispoearon los recursos.
                campoDisposedValue = True

                'Las variables gestionadas se liberan aquí.
                If Me.semaforoPendienteDeGrabacion Then
                    ' Pending changes are written only here, by Flush or by SaveXmlIni. The False
                    ' branch does nothing. Each save here is followed by a 500 ms pause on the
                    ' calling thread.
                    Me.SaveXmlIni()

                    'Lo que vamos a hacer aquí es, en caso que vaya muy rápido, hay dar un pequeño tiempo
                    'Por eso dejamos una espera de 500 milisegundos para que se "pueda" asentar.
                    System.Threading.Thread.Sleep(500)


                End If

                ' After these are cleared, reads return their defaults and a second Dispose
                ' returns at once.
                If mXmlDoc IsNot Nothing Then
                    mXmlDoc = Nothing
                End If

                If mNodoRaiz IsNot Nothing Then
                    mNodoRaiz = Nothing
                End If

                If mNodoSecciones IsNot Nothing Then
                    mNodoSecciones = Nothing
                End If

                If mNodoSeccion IsNot Nothing Then
                    mNodoSeccion = Nothing
                End If

                If mNodoClave IsNot Nothing Then
                    mNodoClave = Nothing
                End If

                If mNodoValor IsNot Nothing Then
                    mNodoValor = Nothing
                End If

                If mNodoIdentificacion IsNot Nothing Then
                    mNodoIdentificacion = Nothing
                End If

                If mNodoFechaModificacion IsNot Nothing Then
                    mNodoFechaModificacion = Nothing
                End If

                If mNodoFechaModificacionTexto IsNot Nothing Then
                    mNodoFechaModificacionTexto = Nothing
                End If

                If mNodoSeccionPlantilla IsNot Nothing Then
                    mNodoSeccionPlantilla = Nothing
                End If

                If mNodoClavePlantilla IsNot Nothing Then
                    mNodoClavePlantilla = Nothing
                End If

                If mNodoValorPlantilla IsNot Nothing Then
                    mNodoValorPlantilla = Nothing
                End If

                If campoNombreFicheroFI IsNot Nothing Then
                    campoNombreFicheroFI = Nothing
                End If

                Me.semaforoPendienteDeGrabacion = False

            Else

                'En esta zona es donde me llama el Recolector de Basura,

            End If

            'Liberar las variables no gestionadas aquí.

        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        ''' <summary>
        ''' Esta rutina la utilizamos para La liberación de recursos.
        ''' </summary>
        ''' <remarks>La primera parte de la rutina se lanza la ejecución del recolector de basura
        ''' La segunda parte, libera los recursos utilizados</remarks>
        Public Sub Dispose() Implements IDisposable.Dispose

            ' Para liberar Recursos, la llamada del programador.
            Dispose(True)

            ' 
            ' Esto se utilizar sólo si hay que poner un Finalize, por defecto esta comentado
            ' y no se utiliza, por lo tanto le indicamos que no nos llame...
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
