' Fills a generic list of MimeTypeVO entries with pairs of an extension or subtype key and a MIME
' string, and searches that list by extension. The constructor runs a fixed sequence of loader
' routines, CargaText and CargaVideo among them. Each loader calls AddLocal once per pair, so the
' list order is the order of those calls. BuscarTiposMime normalizes the requested extension
' through ControlExtension, scans every element, and returns all elements whose Extension matches
' ignoring case, in list order. Both checks reject null, empty or whitespace input with a
' MimeTypeException built from a multi-line diagnostic text, and rewrap any other failure the same
' way under a different problem kind.
Namespace Net.Mime
Partial Public Class MimeTypeColeccion
    Inherits Generic.List(Of MimeTypeVO)
    Implements IDisposable

#Region "implementando a partir de desde Microsoft"

    ''' <summary>
    ''' Altas para los textos
    ''' </summary>
    Private Sub CargaText()
        'text',

        AddLocal(" 1d-interleaved-parityfec ", " text/1d-interleaved-parityfec ")

        ' This first group passes each key and MIME string exactly as written, with a leading and
        ' trailing space and no dot. BuscarTiposMime compares against a key that always starts
        ' with a dot and is never trimmed. An entry here is found only if the Extension that
        ' AddLocal stores is equal, ignoring case, to that normalized form.
        AddLocal(" cache-manifest ", " text/cache-manifest ")

        AddLocal(" calendar ", " text/calendar ")

        AddLocal(" cql ", " text/cql ")
        AddLocal(" cql-expression ", " text/cql-expression ")
        AddLocal(" cql-identifier ", " text/cql-identifier ")

        AddLocal(" css ", " text/css ")

        AddLocal(" csv ", " text/csv ")
        AddLocal(" csv-schema ", " text/csv-schema ")

        ' The key here is a whole phrase rather than a single word, so a search matches this entry
        ' only when given that same phrase.
        AddLocal(" directory - DEPRECATED by RFC6350 ", " text/directory ")

        AddLocal(" dns ", " text/dns ")

        AddLocal(" encaprtp ", " text/encaprtp ")

        AddLocal(" enriched ", " text/enriched ")


        AddLocal(" example ", " text/example ")

        AddLocal(" fhirpath ", " text/fhirpath ")

        AddLocal(" flexfec ", " text/flexfec ")

        AddLocal(" fwdred ", " text/fwdred ")

        AddLocal(" gff3 ", " text/gff3 ")


        AddLocal(" grammar-ref-list ", " text/grammar-ref-list ")


        AddLocal(" html ", " text/html ")

        AddLocal(" jcr-cnd ", " text/jcr-cnd ")

        AddLocal(" markdown ", " text/markdown ")

        AddLocal(" mizar ", " text/mizar ")

        AddLocal(" n3 ", " text/n3 ")

        AddLocal(" parameters ", " text/parameters ")

        AddLocal(" parityfec ", " text/parityfec ")

        AddLocal(" plain ", " text/plain ")

        AddLocal(" provenance-notation ", " text/provenance-notation ")

        AddLocal(" prs.fallenstein.rst ", " text/prs.fallenstein.rst ")
        AddLocal(" prs.lines.tag ", " text/prs.lines.tag ")
        AddLocal(" prs.prop.logic ", " text/prs.prop.logic ")

        AddLocal(" raptorfec ", " text/raptorfec ")

        ' Keys in upper or mixed case, such as this one, still match a search written in any case,
        ' because BuscarTiposMime upper-cases both sides before comparing.
        AddLocal(" RED ", " text/RED ")

        AddLocal(" rfc822-headers ", " text/rfc822-headers ")

        AddLocal(" richtext ", " text/richtext ")

        AddLocal(" rtf ", " text/rtf ")

        AddLocal(" rtp-enc-aescm128 ", " text/rtp-enc-aescm128 ")

        AddLocal(" rtploopback ", " text/rtploopback ")

        AddLocal(" rtx ", " text/rtx ")

        AddLocal(" SGML ", " text/SGML ")

        AddLocal(" shaclc ", " text/shaclc ")

        AddLocal(" shex ", " text/shex ")

        AddLocal(" spdx ", " text/spdx ")

        AddLocal(" strings ", " text/strings ")

        AddLocal(" t140 ", " text/t140 ")

        AddLocal(" tab-separated-values ", " text/tab-separated-values ")

        AddLocal(" troff ", " text/troff ")

        AddLocal(" turtle ", " text/turtle ")

        AddLocal(" ulpfec ", " text/ulpfec ")

        AddLocal(" uri-list ", " text/uri-list ")

        AddLocal(" vcard ", " text/vcard ")

        AddLocal(" vnd.a ", " text/vnd.a ")

        AddLocal(" vnd.abc ", " text/vnd.abc ")

        AddLocal(" vnd.ascii-art ", " text/vnd.ascii-art ")

        AddLocal(" vnd.curl ", " text/vnd.curl ")

        AddLocal(" vnd.debian.copyright ", " text/vnd.debian.copyright ")

        AddLocal(" vnd.DMClientScript ", " text/vnd.DMClientScript ")

        AddLocal(" vnd.dvb.subtitle ", " text/vnd.dvb.subtitle ")

        AddLocal(" vnd.esmertec.theme-descriptor ", " text/vnd.esmertec.theme-descriptor ")

        AddLocal(" vnd.ficlab.flt ", " text/vnd.ficlab.flt ")

        AddLocal(" vnd.fly ", " text/vnd.fly ")

        AddLocal(" vnd.fmi.flexstor ", " text/vnd.fmi.flexstor ")

        AddLocal(" vnd.gml ", " text/vnd.gml ")

        AddLocal(" vnd.graphviz ", " text/vnd.graphviz ")

        AddLocal(" vnd.hans ", " text/vnd.hans ")

        AddLocal(" vnd.hgl ", " text/vnd.hgl ")

        AddLocal(" vnd.in3d.3dml ", " text/vnd.in3d.3dml ")

        AddLocal(" vnd.in3d.spot ", " text/vnd.in3d.spot ")

        AddLocal(" vnd.IPTC.NewsML ", " text/vnd.IPTC.NewsML ")

        AddLocal(" vnd.IPTC.NITF ", " text/vnd.IPTC.NITF ")

        AddLocal(" vnd.latex-z ", " text/vnd.latex-z ")

        AddLocal(" vnd.motorola.reflex ", " text/vnd.motorola.reflex ")

        AddLocal(" vnd.ms-mediapackage ", " text/vnd.ms-mediapackage ")

        AddLocal(" vnd.net2phone.commcenter.command ", " text/vnd.net2phone.commcenter.command ")

        AddLocal(" vnd.radisys.msml-basic-layout ", " text/vnd.radisys.msml-basic-layout ")

        AddLocal(" vnd.senx.warpscript ", " text/vnd.senx.warpscript ")

        AddLocal(" vnd.sun.j2me.app-descriptor ", " text/vnd.sun.j2me.app-descriptor ")

        AddLocal(" vnd.sosi ", " text/vnd.sosi ")

        AddLocal(" vnd.trolltech.linguist ", " text/vnd.trolltech.linguist ")

        AddLocal(" vnd.wap.si ", " text/vnd.wap.si ")

        AddLocal(" vnd.wap.sl ", " text/vnd.wap.sl ")

        AddLocal(" vnd.wap.wml ", " text/vnd.wap.wml ")

        AddLocal(" vnd.wap.wmlscript ", " text/vnd.wap.wmlscript ")

        AddLocal(" vtt ", " text/vtt ")

        AddLocal(" xml ", " text/xml ")

        AddLocal(" xml-external-parsed-entity ", " text/xml-external-parsed-entity ")

        '''''''''''''''''''
        ' otro contenido
        AddLocal("asp", "text/asp")

        ' From here keys carry no padding. Some have a leading dot and some do not.
        ' ControlExtension turns both "htm" and ".htm" into ".htm", so whether an undotted key
        ' here is found depends on the Extension that AddLocal stores for it.
        AddLocal("acgi", "text/html")
        AddLocal("htm", "text/html")
        ' "html" maps to text/html-sandboxed here, while the padded html key earlier maps to
        ' text/html. Both pairs stay in the list.
        AddLocal("html", "text/html-sandboxed")
        AddLocal("htx", "text/html")
        AddLocal("shtm", "text/html")

        AddLocal("mcf", "text/mcf")

        AddLocal("pas", "text/pascal")

        ' Several of these extensions, for example ".c", ".f90", ".h" and ".java", are registered
        ' again further down with more specific types. The list keeps every pair, so a search for
        ' "C" normalizes to ".C" and returns this text/plain entry first, then the text/c one,
        ' because this one was added earlier.
        AddLocal(".c", "text/plain")
        AddLocal(".c++", "text/plain")
        AddLocal("cc", "text/plain")
        AddLocal("com", "text/plain")
        AddLocal("conf", "text/plain")
        AddLocal("cxx", "text/plain")
        AddLocal("def", "text/plain")
        AddLocal(".f90", "text/plain")
        AddLocal(".for", "text/plain")
        AddLocal(".g", "text/plain")
        AddLocal(".h", "text/plain")
        AddLocal(".hh", "text/plain")
        AddLocal(".idc", "text/plain")
        AddLocal(".jav", "text/plain")
        AddLocal(".java", "text/plain")
        AddLocal(".list", "text/plain")
        AddLocal(".log", "text/plain")
        AddLocal(".lst", "text/plain")
        AddLocal(".m", "text/plain")
        AddLocal(".mar", "text/plain")
        AddLocal(".pl", "text/plain")
        AddLocal(".sdml", "text/plain")
        AddLocal(".text", "text/plain")
        AddLocal(".txt", "text/plain")

        AddLocal(".rt", "text/richtext")

        AddLocal(".rtf", "text/richtext")

        AddLocal(".rtx", "text/richtext")

        AddLocal(".wsc", "text/richtext")

        AddLocal(".tsv", "text/tab-separated-values")

        AddLocal(".uni", "text/uri-list")
        AddLocal(".unis", "text/uri-list")
        AddLocal(".uri", "text/uri-list")
        AddLocal(".uris", "text/uri-list")

        AddLocal("flx", " text/vnd.fmi.flexstor")

        ' ".rt" gets a second mapping here, after the text/richtext entry above. A lookup for it
        ' returns both, text/richtext first.
        AddLocal(".rt", "text/vnd.rn-realtext")

        AddLocal(".wml", "text/vnd.wap.wml")
        AddLocal(".wmls", "text/vnd.wap.wmlscript")

        AddLocal(".htt", "text/webviewhtml")

        AddLocal(".asm", "text/asm")
        AddLocal(".s", "text/asm")

        AddLocal("aip", "text/audiosoft-intra")

        AddLocal(".c", "text/c")
        AddLocal(".cc", "text/c")
        AddLocal(".ccp", "text/c")

        AddLocal(".htc", "text/component")

        AddLocal(".f", "text/fortran")
        AddLocal(".f77", "text/fortran")
        AddLocal(".f90", "text/fortran")
        AddLocal(".for", "text/fortran")

        AddLocal(".h", "text/h")
        AddLocal(".hh", "text/h")

        AddLocal(".jav", "text/java-source")
        AddLocal(".java", "text/java-source")

        AddLocal(".lsx", "text/la-asf")

        AddLocal(".m", "text/m")

        AddLocal(".p", "text/pascal")

        AddLocal("hlb", "text/script")

        AddLocal("csh", "text/script")

        AddLocal("el", "text/script.elisp")

        AddLocal("scm", "text/script.guile")

        AddLocal("ksh", "text/script.ksh")

        AddLocal("lsp", "text/script.lsp")

        AddLocal("pl", "text/script.perl")

        AddLocal("pm", "text/script.perl-module")

        AddLocal("py", "text/script.phyton")

        AddLocal("rexx", "text/script.rexx")

        ' "scm" is registered a second time with a different script type. The earlier
        ' text/script.guile entry stays ahead of this one in search results.
        AddLocal("scm", "text/script.scheme")

        AddLocal("sh", "text/script.sh")

        AddLocal("tcl", "text/script.tcl")

        AddLocal("tcsh", "text/script.tcsh")

        AddLocal("zsh", "text/script.zsh")

        ' "shtm" already has a text/html entry above, so a lookup for it returns text/html before
        ' text/server-parsed-html.
        AddLocal("shtm", "text/server-parsed-html")
        AddLocal("ssi", "text/server-parsed-html")

        AddLocal("etx", "text/setext")

        AddLocal("sgm", "text/sgml")

        AddLocal("spc", "text/speech")
        AddLocal("talk", "text/speech")

        ' Enlace de interés para este caso acerca de Syntax mode ACE
        ' https://ace.c9.io/demo/kitchen-sink.html

        AddLocal("uil", "text/uil")

        AddLocal("uu", "text/uuencode")
        AddLocal("uue", "text/uuencode")

        AddLocal("vcs", "text/vcalendar")

        'text/javascript o 'application/javascript
        AddLocal(".js", "text/ecmascript      ")
        ' Together with the line above, this run gives ".js" twelve entries. Their MIME strings
        ' are passed to AddLocal padded on the right with spaces. A search for "js" returns all
        ' twelve in this order.
        AddLocal(".js", "text/javascript      ")
        AddLocal(".js", "text/javascript1.0   ")
        AddLocal(".js", "text/javascript1.1   ")
        AddLocal(".js", "text/javascript1.2   ")
        AddLocal(".js", "text/javascript1.3   ")
        AddLocal(".js", "text/javascript1.4   ")
        AddLocal(".js", "text/javascript1.5   ")
        AddLocal(".js", "text/jscript         ")
        AddLocal(".js", "text/livescript      ")
        AddLocal(".js", "text/x-ecmascript    ")
        AddLocal(".js", "text/x-javascript    ")

    End Sub


    ''' <summary>
    ''' Altas para los contenidos de video
    ''' </summary>
    Private Sub CargaVideo()

        'video
        AddLocal(" 1d-interleaved-parityfec ", "video/1d-interleaved-parityfec ")

        ' Video keys follow the same padded style as the first text group, but the MIME strings
        ' keep only a trailing space. The constructor calls CargaVideo last, so all of these
        ' entries sit after the text entries in the list.
        AddLocal(" 3gpp ", "video/3gpp ")

        AddLocal(" 3gpp2 ", "video/3gpp2 ")

        AddLocal(" 3gpp-tt ", "video/3gpp-tt ")

        AddLocal(" AV1 ", "video/AV1 ")

        AddLocal(" BMPEG ", "video/BMPEG ")

        AddLocal(" BT656 ", "video/BT656 ")

        AddLocal(" CelB ", "video/CelB ")

        AddLocal(" DV ", "video/DV ")

        AddLocal(" encaprtp ", "video/encaprtp ")

        AddLocal(" example ", "video/example ")

        AddLocal(" FFV1 ", "video/FFV1 ")

        AddLocal(" flexfec ", "video/flexfec ")

        AddLocal(" H261 ", "video/H261 ")

        AddLocal(" H263 ", "video/H263 ")
        AddLocal(" H263-1998 ", "video/H263-1998 ")
        AddLocal(" H263-2000 ", "video/H263-2000 ")

        AddLocal(" H264 ", "video/H264 ")

        AddLocal(" H264-RCDO ", "video/H264-RCDO ")

        AddLocal(" H264-SVC ", "video/H264-SVC ")

        AddLocal(" H265 ", "video/H265 ")

        AddLocal(" iso.segment ", "video/iso.segment ")

        AddLocal(" JPEG ", "video/JPEG ")

        AddLocal(" jpeg2000 ", "video/jpeg2000 ")

        AddLocal(" jxsv ", "video/jxsv ")

        AddLocal(" mj2 ", "video/mj2 ")

        AddLocal(" MP1S ", "video/MP1S ")

        AddLocal(" MP2P ", "video/MP2P ")

        AddLocal(" MP2T ", "video/MP2T ")

        AddLocal(" mp4 ", "video/mp4 ")

        AddLocal(" MP4V-ES ", "video/MP4V-ES ")

        AddLocal(" MPV ", "video/MPV ")

        AddLocal(" mpeg ", "video/mpeg ")

        AddLocal(" mpeg4-generic ", "video/mpeg4-generic ")

        AddLocal(" nv ", "video/nv ")

        AddLocal(" ogg ", "video/ogg ")


        AddLocal(" parityfec ", "video/parityfec ")

        AddLocal(" pointer ", "video/pointer ")

        AddLocal(" quicktime ", "video/quicktime ")

        AddLocal(" raptorfec ", "video/raptorfec ")

        AddLocal(" raw ", "video/raw ")

        AddLocal(" rtp-enc-aescm128 ", "video/rtp-enc-aescm128 ")

        AddLocal(" rtploopback ", "video/rtploopback ")

        AddLocal(" rtx ", "video/rtx ")

        AddLocal(" scip ", "video/scip ")

        AddLocal(" smpte291 ", "video/smpte291 ")

        AddLocal(" SMPTE292M ", "video/SMPTE292M ")

        AddLocal(" ulpfec ", "video/ulpfec ")

        AddLocal(" vc1 ", "video/vc1 ")

        AddLocal(" vc2 ", "video/vc2 ")

        AddLocal(" vnd.CCTV ", "video/vnd.CCTV ")

        AddLocal(" vnd.dece.hd ", "video/vnd.dece.hd ")

        AddLocal(" vnd.dece.mobile ", "video/vnd.dece.mobile ")

        AddLocal(" vnd.dece.mp4 ", "video/vnd.dece.mp4 ")

        AddLocal(" vnd.dece.pd ", "video/vnd.dece.pd ")

        AddLocal(" vnd.dece.sd ", "video/vnd.dece.sd ")

        AddLocal(" vnd.dece.video ", "video/vnd.dece.video ")

        AddLocal(" vnd.directv.mpeg ", "video/vnd.directv.mpeg ")

        AddLocal(" vnd.directv.mpeg-tts ", "video/vnd.directv.mpeg-tts ")

        AddLocal(" vnd.dlna.mpeg-tts ", "video/vnd.dlna.mpeg-tts ")

        AddLocal(" vnd.dvb.file ", "video/vnd.dvb.file ")

        AddLocal(" vnd.fvt ", "video/vnd.fvt ")

        AddLocal(" vnd.hns.video ", "video/vnd.hns.video ")

        AddLocal(" vnd.iptvforum.1dparityfec-1010 ", "video/vnd.iptvforum.1dparityfec-1010 ")
        AddLocal(" vnd.iptvforum.1dparityfec-2005 ", "video/vnd.iptvforum.1dparityfec-2005 ")

        AddLocal(" vnd.iptvforum.2dparityfec-1010 ", "video/vnd.iptvforum.2dparityfec-1010 ")
        AddLocal(" vnd.iptvforum.2dparityfec-2005 ", "video/vnd.iptvforum.2dparityfec-2005 ")

        AddLocal(" vnd.iptvforum.ttsavc ", "video/vnd.iptvforum.ttsavc ")
        AddLocal(" vnd.iptvforum.ttsmpeg2 ", "video/vnd.iptvforum.ttsmpeg2 ")

        AddLocal(" vnd.motorola.video ", "video/vnd.motorola.video ")
        AddLocal(" vnd.motorola.videop ", "video/vnd.motorola.videop ")

        AddLocal(" vnd.mpegurl ", "video/vnd.mpegurl ")

        AddLocal(" vnd.ms-playready.media.pyv ", "video/vnd.ms-playready.media.pyv ")


        ' This is the only MIME string in this group passed without a trailing space.
        AddLocal(" vnd.nokia.interleaved-multimedia ", "video/vnd.nokia.interleaved-multimedia") ' Es raro que no continue con /mp4vr

        AddLocal(" vnd.nokia.mp4vr ", "video/vnd.nokia.mp4vr ")

        AddLocal(" vnd.nokia.videovoip ", "video/vnd.nokia.videovoip ")

        AddLocal(" vnd.objectvideo ", "video/vnd.objectvideo ")

        AddLocal(" vnd.radgamettools.bink ", "video/vnd.radgamettools.bink ")
        AddLocal(" vnd.radgamettools.smacker ", "video/vnd.radgamettools.smacker ")

        AddLocal(" vnd.sealed.mpeg1 ", "video/vnd.sealed.mpeg1 ")
        AddLocal(" vnd.sealed.mpeg4 ", "video/vnd.sealed.mpeg4 ")
        AddLocal(" vnd.sealed.swf ", "video/vnd.sealed.swf ")

        AddLocal(" vnd.sealedmedia.softseal.mov ", "video/vnd.sealedmedia.softseal.mov ")

        AddLocal(" vnd.uvvu.mp4 ", "video/vnd.uvvu.mp4 ")

        AddLocal(" vnd.youtube.yt ", "video/vnd.youtube.yt ")

        AddLocal(" vnd.vivo ", "video/vnd.vivo ")

        AddLocal(" VP8 ", "video/VP8 ")

        AddLocal(" VP9 ", "video/VP9 ")

        '''''''''''''''''''''
        ' FIN. A partir de la ayuda de Microsoft (MSDN)

        AddLocal(".afl ", "video/animaflex")

        ' From here keys have a leading dot and a trailing space, as in ".avi ". ControlExtension
        ' does not trim, so a search for "avi" becomes ".avi" and equals these keys only if
        ' AddLocal drops the space. ".avi" gets two entries, video/avi followed by video/msvideo.
        AddLocal(".avi ", "video/avi")
        AddLocal(".avi ", "video/msvideo")

        AddLocal(".avs ", "video/avs-video")

        AddLocal(".dl ", "video/dl")

        AddLocal(".fli ", "video/fli")

        AddLocal(".gl ", "video/gl")

        AddLocal(".m1v ", "video/mpeg")

        AddLocal(".m2v ", "video/mpeg")

        ' Nota. Por la experiencia obtenida con Microsoft, se
        ' mapea el mismo valor en ambos casos.
        AddLocal(".mp2 ", "video/mpeg")
        ' ".mp2" keeps both mappings, and lookups return video/mpeg first because it was added
        ' first.
        AddLocal(".mp2 ", "video/mpeq2a")

        AddLocal(".mp3 ", "video/mpeg")

        AddLocal(".mpa ", "video/mpeg")

        AddLocal(".mpe ", "video/mpeg")

        AddLocal(".mpg ", "video/mpeg")

        AddLocal(".moov ", "video/quicktime")

        AddLocal(".mov ", "video/quicktime")

        AddLocal(".qt ", "video/quicktime")

        AddLocal(".vdo ", "video/vdo")

        AddLocal(".viv ", "video/vivo")
        ' ".viv" and ".vivo" each end up with two entries, video/vivo followed by video/vnd.vivo.
        ' ".vid" is added between them. Per extension, search results come back in that order.
        AddLocal(".vid ", "video/(indefinido)") ' Portada de jmagazineonline.com http://www.jmagazineonline.com/videos_magazine/2008/07/03/videomagazineonline/
        AddLocal(".viv ", "video/vnd.vivo") ' Portada Microsoft
        AddLocal(".vivo ", "video/vivo") ' Portada Microsoft
        AddLocal(".vivo ", "video/vnd.vivo") ' Portada Microsoft

        AddLocal(".rv ", "video/vnd.rn-realvideo")

        AddLocal(".vos ", "video/vosaic")

        AddLocal(".xdr ", "video/amt-demorun")

        AddLocal(".xsr ", "video/amt-showrun")

        AddLocal(".fmf ", "video/atomic3d-feature")

        AddLocal(".dif ", "video/dv")

        AddLocal(".dv ", "video/dv")

        AddLocal(".isu ", "video/isvideo")

        AddLocal(".mjpg ", "video/motion-jpeg")

        AddLocal(".asf ", "video/ms-asf")

        AddLocal(".asx ", "video/ms-asf")

        ' ".asx" gets a second entry after video/ms-asf, so both are returned for that extension.
        AddLocal(".asx ", "video/ms-asf-plugin")

        AddLocal(".qtc ", "video/qtc")

        AddLocal(".scm ", "video/scm")

        AddLocal(".movi ", "video/sgi-movie")
        AddLocal(".mv ", "video/sgi-movie")


    End Sub

#End Region

#Region "Creadores"
    ''' <summary>
    ''' Runs each loader exactly once, in this order, so a new instance starts fully loaded with no
    ''' separate load step. Entries are appended, so this order decides which MIME type comes first
    ''' when one extension has several.
    ''' </summary>
    Public Sub New()

        Me.CargaApplication()
        Me.CargaAudio()
        Me.CargaFont()
        Me.CargaImage()
        Me.CargaMessage()
        Me.CargaModel()
        Me.CargaMultipart()
        Me.CargaText()
        Me.CargaVideo()

    End Sub

#End Region

#Region "funciones auxiliares"
    ''' <summary>
    ''' Función estática para la creación instancias de MimeTypeColeccion. 
    ''' Solamente hay que invocar el método Shared y proceder a la carga de los datos de la colección
    ''' Clase instanciada de modo automático, con todas las compatibilidades soportadasEstablecidos los valores de código:
    ''' </summary>
    ''' <returns>Nueva instancia de MimeTypeColeccion</returns>
    Public Shared Function CreateNew() As MimeTypeColeccion

        ' Equivalent to calling New. The constructor already runs every loader, so the returned
        ' instance is ready for BuscarTiposMime.
        Return New MimeTypeColeccion

    End Function

    ''' <summary>
    ''' Función para el control de que el valor de la extension sea correcto.
    ''' En caso de ser Null o Empty disparará una excepción del tipo MimeTypeException
    ''' Adicionalmente realiza los ajustes para que resulte coherente con el mapa
    '''     Si llega null, emite una excepción
    '''     La extensión debe tener el punto en cabecera
    '''     Pasar a minúsculas
    ''' </summary>
    ''' <param name="paramExtension">Valor que se está proponiendo para la extensión</param>
    ''' <returns>Valor que ha resultado fiable para usar en las búsquedas.</returns>
    Friend Function ControlExtension(ByVal paramExtension As String) As String

        ' This guard sits outside the Try. As a result, the MimeTypeException it throws reaches
        ' the caller with ExtensionConValorNull instead of being caught below and rewrapped as
        ' ExcepcionNoControlada.
        If (String.IsNullOrWhiteSpace(paramExtension)) Then

            Dim sb As String
            Dim ar As ArgumentException

            ' The diagnostic text is built in a StringWriter formatted with the current culture,
            ' so the date written into it follows local formatting rules.
            Using sw As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("")
                ' Identificación del módulo de trabajo
                sw.Write("ERROR EN:")
                ' GetCurrentMethod reports ControlExtension itself. The header reads "ERROR EN:"
                ' followed by the module, declaring type and method name, each prefixed with '>'
                ' and closed by a period.
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(".")

                ' Now.ToUniversalTime converts the local clock to UTC at the moment the failure is
                ' reported.
                sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)

                ' Descripcion del método
                sw.WriteLine("DESCRIPCION  : ")
                sw.WriteLine("Proceso que calcula un valor Mime correspondiente a una extensión")

                ' Proceso de control del parámetro de entrada
                sw.WriteLine("Control de que la extension sea valida: ")
                sw.WriteLine("La extension proporcionada tiene un valor NULL, Empty, o WhiteSpace")
                sw.WriteLine("La regla de negocio, indica que la extension debe existir, y ademas llevar el punto")
                sw.WriteLine("/Eof ")

                sw.Flush()
                sb = sw.ToString()
            End Using

            ' The ArgumentException carries the same text and names the offending parameter. It is
            ' handed to MimeTypeException together with that text and the problem kind, and the
            ' MimeTypeException is what the caller receives.
            ar = New ArgumentException(sb, "paramExtension")

            Throw New MimeTypeException(sb, ar, MimeTypeException.TipoProblemaE.ExtensionConValorNull)

        End If

        Try

            Dim valor As String = paramExtension

            ' Control si ha llegado con el punto inicial.
            If (Not (valor.StartsWith("."c))) Then
                ' A missing dot is added: "txt" becomes ".txt", and ".txt" is left alone. No
                ' trimming happens, so " txt" becomes ". txt".
                valor = "." & valor
            End If

            ' Pasamos a minúsculas para su tratamiento
            ' Tener en cuenta que utiliza la referencia de cultura actual del ordenador
            ' una alternativa sería usar InvariantCulture
            valor = valor.ToLower(Globalization.CultureInfo.CurrentCulture)

            ' The value comes back lower-cased in the current culture, so "Log" gives ".log". Any
            ' further comparison must apply the same casing to both sides, as BuscarTiposMime does
            ' by upper-casing its key and each element.
            Return valor

        Catch ex As Exception

            ' Any unexpected failure during normalization is rewrapped with ExcepcionNoControlada.
            ' Unlike the guard's message, this text adds the received extension plus the type and
            ' message of the original exception.
            Dim sb As String
            Dim ar As ArgumentException

            Using sw As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("")
                ' Identificación del módulo de trabajo
                sw.Write("ERROR EN:")
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(".")

                sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)

                ' Descripcion del método
                sw.WriteLine("DESCRIPCION  : ")
                sw.WriteLine("Proceso que calcula un valor Mime correspondiente a una extensión")

                ' Proceso de control del parámetro de entrada
                sw.WriteLine("Control de que la extension sea valida: ")

                sw.WriteLine("Error no previsto")

                sw.WriteLine("----")
                sw.WriteLine("Valores de trabajo de la clase")

                If (String.IsNullOrWhiteSpace(paramExtension)) Then
                    sw.WriteLine("Extension tratada [{0}]", "¡PROBLEMA! Tiene un valor NULL")
                Else
                    sw.WriteLine("Extension tratada [{0}]", paramExtension)
                End If

                sw.WriteLine("----")

                sw.WriteLine("Mensaje de error del sistema:")
                If (ex Is Nothing) Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If (ex.GetType Is Nothing) Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If

                    sw.WriteLine("Message: [{0}]", ex.Message)

                End If

                sw.WriteLine("/ Eof")

                sw.Flush()
                sb = sw.ToString()
            End Using

            ar = New ArgumentException(sb, "paramExtension")

            ' The caller always gets a MimeTypeException from this method, never the raw exception
            ' caught here.
            Throw New MimeTypeException(sb, ar, MimeTypeException.TipoProblemaE.ExcepcionNoControlada)

        End Try

    End Function


    ''' <summary>
    '''  Proceso para buscar los tipos Mime que corresponden con una extensión dada
    ''' </summary>
    ''' <param name="paramExtension">Extensión buscada</param>
    ''' <returns>Colección de los tipos Mime que corresponden a la extensión</returns>
    Friend Function BuscarTiposMime(ByVal paramExtension As String) As Generic.List(Of MimeTypeVO)

        ' Rejects null, empty or whitespace input before ControlExtension is reached. The problem
        ' kind is CadenaMimeBuscadaNull rather than the ExtensionConValorNull that
        ' ControlExtension itself would report.
        If (String.IsNullOrWhiteSpace(paramExtension)) Then

            Dim sb As String
            Dim ar As ArgumentException

            Using sw As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("")
                ' Identificación del módulo de trabajo
                sw.Write("ERROR EN:")
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(".")

                sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)

                ' Descripcion del método
                sw.WriteLine("DESCRIPCION  : ")
                ' The diagnostic text for this method follows the same layout as in
                ' ControlExtension. GetCurrentMethod here reports BuscarTiposMime.
                sw.WriteLine("Proceso para buscar las extensiones que corresponden a un valor Mime")

                ' Proceso de control del parámetro de entrada
                sw.WriteLine("La cadena que corresponde a la extensión tiene un valor NULL, Empty, o WhiteSpace")
                sw.WriteLine("La regla de negocio, indica que la extensión debe existir.")
                sw.WriteLine("/Eof ")

                sw.Flush()
                sb = sw.ToString()
            End Using

            ar = New ArgumentException(sb, "paramExtension")

            ' Lanza excepción controlada
            Throw New MimeTypeException(sb, ar, MimeTypeException.TipoProblemaE.CadenaMimeBuscadaNull)

        End If

        Try

            ' Control y normalización del valor buscado
            Dim valor As String
            ' ControlExtension adds the dot and lower-cases, and the following line upper-cases,
            ' giving the comparison form. For example, "Txt" becomes ".txt" and then ".TXT".
            valor = ControlExtension(paramExtension)
            ' ToUpper with no argument uses the current culture, the same as for each element's
            ' Extension in the loop. Both sides therefore go through identical casing rules.
            valor = valor.ToUpper

            Dim valorLocal As String

            ' Colección que se devuelve
            Dim coleccionDevuelta As New List(Of MimeTypeVO)

            ' The class itself is the list, so this walks every stored element. The cost grows
            ' with the number of entries, and all matches are collected, not just the first one.
            For Each elemento As MimeTypeVO In Me

                ' Como elemento de trabajo nos llevamos el valor de la extensión
                ' asegurando que está en mayúsculas, para comparar con el valor buscado
                ' en las mismas pautas.
                valorLocal = elemento.Extension.ToUpper

                ' String.Equals here is an ordinal, case-sensitive comparison, which is why both
                ' sides were upper-cased first. An element whose Extension is Nothing raises an
                ' exception at the ToUpper above, and that exception ends up in the Catch below.
                If (String.Equals(valor, valorLocal)) Then
                    ' Añadimos el elemento a la colección que devolvemos
                    coleccionDevuelta.Add(elemento)
                End If

            Next


            ' Returns a new list in collection order. It is empty, not Nothing, when no element
            ' matches.
            Return coleccionDevuelta

        Catch ex As Exception

            ' Any failure in the scan is caught here and rethrown as ExcepcionNoControlada, with
            ' the extension and the original message in its text. This includes a
            ' MimeTypeException raised by ControlExtension, since that call sits inside the Try.
            Dim sb As String
            Dim ar As ArgumentException

            Using sw As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("")
                ' Identificación del módulo de trabajo
                sw.Write("ERROR EN:")
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(".")

                sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)

                ' Descripcion del método
                sw.WriteLine("DESCRIPCION  : ")
                sw.WriteLine("Proceso que calcula un valor Mime correspondiente a una extensión")

                sw.WriteLine("Error no previsto")

                sw.WriteLine("----")
                sw.WriteLine("Valores de trabajo de la clase")

                If (String.IsNullOrWhiteSpace(paramExtension)) Then
                    sw.WriteLine("Extension tratada [{0}]", "¡PROBLEMA! Tiene un valor NULL")
                Else
                    sw.WriteLine("Extension tratada [{0}]", paramExtension)
                End If

                sw.WriteLine("----")

                sw.WriteLine("Mensaje de error del sistema:")
                If (ex Is Nothing) Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If (ex.GetType Is Nothing) Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If

                    sw.WriteLine("Message: [{0}]", ex.Message)

                End If

                sw.WriteLine("/ Eof")

                sw.Flush()
                sb = sw.ToString()
            End Using

            ar = New ArgumentException(sb, "paramExtension")

            ' As in ControlExtension, only a MimeTypeException leaves this method on failure,
            ' carrying an ArgumentException that names paramExtension.
            Throw New MimeTypeException(sb, ar, MimeTypeException.TipoProblemaE.ExcepcionNoControlada)

        End Try


    End Function
#End Region

End Class
End Namespace
