Imports System.Diagnostics
Imports System.IO
Imports System.Text
Imports Xunit
Imports Dll_Infraestructura2024.Util.Ini
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.IO
Imports Dll_Infraestructura2024.Util.IO.Json
Imports Dll_Infraestructura2024.Util.IO.Xml
Imports Dll_Infraestructura2024.Util.IO.Test
Imports Dll_Infraestructura2024.Util.Directorios
Imports Dll_Infraestructura2024.Util.NomFic
Imports Dll_Infraestructura2024.Util.Net
Imports Dll_Infraestructura2024.Util.Net.Mime
Imports Dll_Infraestructura2024.Util.Numeros

Namespace Tests

    ''' <summary>
    ''' Part 006 (Dll_Infraestructura2024.Util): the jobs of the library whose code runs without WPF.
    ''' GeneradorNombreFicheroBak, GeneradorNombreFicheroLog and GeneradorNombreFicheroParaCopias are
    ''' not tested here: their result (NombreCompletoFicheroGeneradoFileInfo) goes through
    ''' StringToFileInfoConverter, an IValueConverter, and the Bak one through UnFicheroFI, which
    ''' build WPF types.
    ''' </summary>
    Public Class Part006Tests
        Implements IDisposable

        ''' <summary>
        ''' A new GUID-named folder for each test instance, so parallel tests never share files;
        ''' Dispose removes it recursively.
        ''' </summary>
        Private ReadOnly carpeta As String = Path.Combine(Path.GetTempPath(), "Part006_" & Guid.NewGuid().ToString("N"))

        Public Sub New()
            Directory.CreateDirectory(carpeta)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Directory.Exists(carpeta) Then Directory.Delete(carpeta, True)
        End Sub

        ' ---- INI settings in the XML INI file ----

        <Fact>
        Public Sub IniFileXml_LoQueSeEscribeSeLeeAlAbrirDeNuevoElFichero()
            ' The values are written through one IniFileXml and read through a second one on the
            ' same file, so they must have reached the disk when the first was disposed, not just
            ' stayed in memory.
            Dim fichero As New FileInfo(Path.Combine(carpeta, "Opciones.IniXml"))
            Using ini As New IniFileXml(fichero)
                ini.WriteValue("Ventana", "Titulo", "Hola mundo")
                ' An Int32 and a Boolean are written here and later read back with the typed
                ' getters GetInt32 and GetBoolean.
                ini.WriteValue("Ventana", "Ancho", 640)
                ini.WriteValue("Ventana", "Maximizada", True)
            End Using

            Using ini As New IniFileXml(fichero)
                Assert.Equal("Hola mundo", ini.GetString("Ventana", "Titulo", "otro"))
                Assert.Equal(640, ini.GetInt32("Ventana", "Ancho", 0))
                Assert.True(ini.GetBoolean("Ventana", "Maximizada", False))
                ' A missing key or section gives the default.
                Assert.Equal(99, ini.GetInt32("Ventana", "Alto", 99))
                ' A section that was never written also returns the default, rather than throwing.
                Assert.Equal("defecto", ini.GetString("Colores", "Fondo", "defecto"))
            End Using
        End Sub

        <Fact>
        Public Sub IniFileXml_UnaClaveQueFaltaConDefectoVacioDevuelveTextoVacio()
            ' For a missing key with an empty default, the result is String.Empty.
            Using ini As New IniFileXml(New FileInfo(Path.Combine(carpeta, "Vacio.IniXml")))
                ini.WriteValue("Ventana", "Titulo", "Hola")
                Assert.Equal(String.Empty, ini.GetString("Ventana", "Subtitulo", ""))
            End Using
        End Sub

        ' ---- Report logs (LogParaInformesBase2025) ----

        Private NotInheritable Class InformeDePrueba
            Inherits LogParaInformesBase2025

            ''' <summary>
            ''' The header text of the report; the tests check that it appears in ToString together
            ''' with the entries.
            ''' </summary>
            Public Overrides ReadOnly Property TextoEncabezadoDelInfome As String
                Get
                    Return "Informe de prueba"
                End Get
            End Property

            ''' <summary>
            ''' Supplies only the bare file name, without path or extension.
            ''' </summary>
            Protected Overrides Function SoloNombreDeFicheroSinRutaSinExtension() As String
                Return "InformeDePrueba"
            End Function
        End Class

        <Fact>
        Public Sub LogParaInformes_ReuneLasLineasYCuentaAceptadasYRechazadas()
            ' One Info line and one Error line: the counters must show two processed, one accepted
            ' and one rejected, and the Info text goes through String.Format with its argument, so
            ' it reads "Copiado a.txt".
            Dim informe As New InformeDePrueba()
            informe.WriteEntryInfo("Copiado {0}", "a.txt")
            informe.WriteEntryError("No se pudo copiar b.txt")

            Dim texto As String = informe.ToString()
            Assert.Contains("Informe de prueba", texto)
            Assert.Contains("Copiado a.txt", texto)
            Assert.Contains("No se pudo copiar b.txt", texto)
            Assert.Equal(2, informe.Contadores.GetValorTotalTratados())
            Assert.Equal(1, informe.Contadores.GetValorTotalAceptados())
            Assert.Equal(1, informe.Contadores.GetValorTotalRechazados())
        End Sub

        <Fact>
        Public Sub LogParaInformes_UnFormatoSinArgumentoLanzaSuExcepcionSinContar()
            Dim informe As New InformeDePrueba()
            ' The format asks for two arguments and gets one: the FormatException comes back
            ' wrapped in LogParaInformesBaseException2025, whose message names the method, and the
            ' counters stay at zero, so a line that fails is not counted.
            Dim ex = Assert.Throws(Of LogParaInformesBaseException2025)(Sub() informe.WriteEntryWarning("{0} y {1}", "solo uno"))
            Assert.IsType(Of FormatException)(ex.InnerException)
            Assert.Contains("WriteEntryWarning", ex.Message)
            Assert.Equal(0, informe.Contadores.GetValorTotalTratados())
        End Sub

        <Fact>
        Public Sub LogParaInformes_UnTipoDeEventoDesconocidoLanzaEnumeracionElse()
            Dim informe As New InformeDePrueba()
            ' 99 is cast to MyEventLogEntryType as a value that the entry-type handling does not
            ' cover, so WriteEntry ends with EnumeracionElseException2020 as the inner exception
            ' of its own exception.
            Dim ex = Assert.Throws(Of LogParaInformesBaseException2025)(
                Sub() informe.WriteEntry(CType(99, MyEventLogEntryType), "texto {0}", 1))
            Assert.IsType(Of Dll_Infraestructura2024.Util.Enumeraciones.EnumeracionElseException2020)(ex.InnerException)
        End Sub

        ' ---- JSON and XML serialisation ----

        <Fact>
        Public Sub Json_ElObjetoGuardadoSeRecuperaIgual()
            ' The Json subfolder does not exist yet, so the later File.Exists check also shows
            ' that the serializer creates the missing folder.
            Dim fichero As New FileInfo(Path.Combine(carpeta, "Json", "Usuario.json"))
            Dim usuario As New SerializacionJsonTEST.Usuario With {
                .Name = "Ana Ejemplo",
                .Age = 41,
                .IsAlive = True,
                .Languages = New List(Of String) From {"Español", "Inglés"},
                .Addresses = New Dictionary(Of String, SerializacionJsonTEST.Direccion) From {
                    {"Office", New SerializacionJsonTEST.Direccion With {.City = "Madrid", .Zip = "28080"}}
                }
            }

            ' The serializer gets its file and its object in the constructor and writes them on
            ' ExecuteTrabajo; the deserializer is set up through properties instead, including the
            ' Type to build, and its result is cast back from Object.
            Using serializar As New SerializaJson2024GALVAREL(fichero, usuario)
                serializar.ExecuteTrabajo()
            End Using
            Assert.True(File.Exists(fichero.FullName))

            Dim leido As SerializacionJsonTEST.Usuario
            Using deserializar As New DeserializaJson2024GALVAREL
                deserializar.ValorEntradaNombreFicheroFI = fichero
                deserializar.ValorEntradaTypeObjetoQueSeDeserializa = GetType(SerializacionJsonTEST.Usuario)
                deserializar.ExecuteTrabajo()
                leido = CType(deserializar.ValorSalidaObjetoQueSeDeserializa, SerializacionJsonTEST.Usuario)
            End Using

            Assert.Equal("Ana Ejemplo", leido.Name)
            Assert.Equal(41, leido.Age)
            Assert.True(leido.IsAlive)
            ' A list and a dictionary of nested objects must survive the round trip, not only the
            ' flat properties.
            Assert.Equal({"Español", "Inglés"}, leido.Languages)
            Assert.Equal("Madrid", leido.Addresses("Office").City)
            Assert.Equal("28080", leido.Addresses("Office").Zip)
        End Sub

        <Fact>
        Public Sub Xml_ElObjetoGuardadoSeRecuperaIgual()
            Dim fichero As New FileInfo(Path.Combine(carpeta, "Direccion.xml"))
            Dim direccion As New FileSerializacionXml2021_Test.Direccion With {
                .Nombre = "Oficina", .Line1 = "Calle Mayor 1", .Ciudad = "Toledo", .CodigoPostal = "45001"}

            ' Unlike the JSON serializer, the object to write is given through a property after
            ' construction.
            Using serializar As New FileSerializaXmlGalvarel2021(fichero)
                serializar.ObjetoQueSeSerializa = direccion
                serializar.ExecuteTrabajo()
            End Using

            Dim leida As FileSerializacionXml2021_Test.Direccion
            ' The second argument is an empty Direccion that gives the type to read; the result
            ' still comes back as Object through ObjetoQueSeDeserializa and is cast.
            Using deserializar As New FileDeserializaGalvarelXml2021(fichero, New FileSerializacionXml2021_Test.Direccion)
                deserializar.ExecuteTrabajo()
                leida = CType(deserializar.ObjetoQueSeDeserializa, FileSerializacionXml2021_Test.Direccion)
            End Using

            Assert.Equal("Oficina", leida.Nombre)
            Assert.Equal("Calle Mayor 1", leida.Line1)
            Assert.Equal("Toledo", leida.Ciudad)
            Assert.Equal("45001", leida.CodigoPostal)
        End Sub

        <Fact>
        Public Sub Xml_ConOtraCodificacionElTextoSeRecuperaIgual()
            Dim fichero As New FileInfo(Path.Combine(carpeta, "DireccionLatin1.xml"))
            Dim direccion As New FileSerializacionXml2021_Test.Direccion With {
                .Nombre = "Peñalara", .Line1 = "Calle Mayor 1", .Ciudad = "Cádiz", .CodigoPostal = "11001"}

            Using serializar As New FileSerializaXmlGalvarel2021(fichero)
                ' Latin1 is set on both the writer and the reader, and ñ and á must come back
                ' unchanged with that encoding.
                serializar.Codificacion = Encoding.Latin1
                serializar.ObjetoQueSeSerializa = direccion
                serializar.ExecuteTrabajo()
            End Using

            Dim leida As FileSerializacionXml2021_Test.Direccion
            Using deserializar As New FileDeserializaGalvarelXml2021(fichero, New FileSerializacionXml2021_Test.Direccion)
                deserializar.Codificacion = Encoding.Latin1
                deserializar.ExecuteTrabajo()
                leida = CType(deserializar.ObjetoQueSeDeserializa, FileSerializacionXml2021_Test.Direccion)
            End Using

            Assert.Equal("Peñalara", leida.Nombre)
            Assert.Equal("Cádiz", leida.Ciudad)
        End Sub

        ' ---- Loading and saving a text file ----

        <Fact>
        Public Sub FicheroTexto_LoGrabadoSeLeeIgual()
            ' The Sub folder does not exist, so saving must create it; the text holds an ñ and a
            ' line break, so both the encoding and the newline must survive the round trip.
            Dim fichero As New FileInfo(Path.Combine(carpeta, "Sub", "Nota.txt"))
            Dim texto As String = "Línea uno con ñ" & Environment.NewLine & "Línea dos"

            Using grabar As New FileSaveTxtGalvarel2024(fichero, texto)
                grabar.ExecuteTrabajo()
            End Using

            Using leer As New FileLoadTxtGalvarel2024()
                Assert.Equal(texto, leer.LoadFile(fichero))
            End Using
        End Sub

        <Fact>
        Public Sub FicheroTexto_GrabarUnTextoEnBlancoDevuelveElErrorAlQueLlama()
            Dim fichero As New FileInfo(Path.Combine(carpeta, "Blanco.txt"))
            ' A text made only of spaces is refused: ExecuteTrabajo throws an AggregateException
            ' with FileSaveException inside it, and no file is left on disk.
            Using grabar As New FileSaveTxtGalvarel2024(fichero, "   ")
                Dim ex = Assert.Throws(Of AggregateException)(Sub() grabar.ExecuteTrabajo())
                Assert.IsType(Of FileSaveException)(ex.InnerException)
            End Using
            Assert.False(File.Exists(fichero.FullName))
        End Sub

        <Fact>
        Public Sub FicheroTexto_LeerUnFicheroQueNoExisteLanzaFileLoadException()
            Using leer As New FileLoadTxtGalvarel2024()
                ' The type name is written in full because System.IO, which has its own
                ' FileLoadException, is also imported.
                Assert.Throws(Of Dll_Infraestructura2024.Util.IO.FileLoadException)(
                    Function() leer.LoadFile(New FileInfo(Path.Combine(carpeta, "NoExiste.txt"))))
            End Using
        End Sub

        ' ---- Path utilities ----

        <Fact>
        Public Sub UtilDirectorios_ManejaElSeparadorFinal()
            ' The separator is '/' on Linux and '\' on Windows, so building the expected strings
            ' from it keeps the asserts valid on both.
            Dim sep As Char = Path.DirectorySeparatorChar
            Dim padre As String = Path.Combine(carpeta, "Fotos")

            Assert.Equal(padre & sep, UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(padre))
            ' Adding the separator can be repeated safely: a path that already ends with it comes
            ' back unchanged, not doubled.
            Assert.Equal(padre & sep, UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(padre & sep))
            Assert.Equal(padre, UtilDirectorios.RutaQuitarDelFinalElCaracterDirectorySeparatorChar(padre & sep))
            ' RutaCombine ends the joined path with a separator, unlike Path.Combine.
            Assert.Equal(Path.Combine(padre, "2024") & sep, UtilDirectorios.RutaCombine(padre, "2024"))

            ' A trailing separator on the input does not hide the last folder: for .../Fotos/2024/
            ' the parent is .../Fotos/ with its separator, and the last folder is 2024 without
            ' one.
            Dim partes = UtilDirectorios.RutaExtraerLaUltimaCarpeta(Path.Combine(padre, "2024") & sep)
            Assert.Equal(padre & sep, partes.RutaAntesDeLaUltimaCarpeta)
            Assert.Equal("2024", partes.UltimaCarpeta)
        End Sub

        ''' <summary>
        ''' A bare drive letter is upper-cased and given its colon and separator, so "d" becomes
        ''' "D:" plus the separator, while "E:" only gains the separator.
        ''' </summary>
        <Theory>
        <InlineData("d", "D:")>
        <InlineData("E:", "E:")>
        Public Sub UtilDirectorios_UnaUnidadSinSeparadorLoRecibe(ruta As String, unidad As String)
            Assert.Equal(unidad & Path.DirectorySeparatorChar, UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(ruta))
        End Sub

        ''' <summary>
        ''' Short inputs that are not a drive (a parent-folder mark, a digit before the colon, a
        ''' drive letter followed by text) throw ArgumentException instead of getting a separator.
        ''' </summary>
        <Theory>
        <InlineData("..")>
        <InlineData("1:")>
        <InlineData("C:x")>
        Public Sub UtilDirectorios_UnaRutaCortaMalFormadaLanzaArgumentException(ruta As String)
            Assert.Throws(Of ArgumentException)(Function() UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(ruta))
        End Sub

        ' ---- File-name generator ----

        <Fact>
        Public Sub NombreFicheroGenerador_ColocaElNombreEnDatosProgramaYSuVersion()
            ' The expected folder is DatosPrograma beside the library's own dll.
            Dim dll As String = GetType(NombreFicheroGeneradorGalvarel2021).Assembly.Location
            Dim v As FileVersionInfo = FileVersionInfo.GetVersionInfo(dll)
            Dim datosPrograma As String = Path.Combine(Path.GetDirectoryName(dll), "DatosPrograma")
            Dim version As String = $"{v.FileMajorPart}_{v.FileMinorPart}_{v.FileBuildPart}_{v.FilePrivatePart}"

            ' The given extension replaces the name's own, and the dot is added: "Traza.vb" with
            ' "log" gives Traza.log, placed by default under the version folder.
            Using generador As New NombreFicheroGeneradorGalvarel2021("Traza.vb", "log")
                Assert.True(generador.CanExecute())
                generador.ExecuteTrabajo()
                Assert.Equal(Path.Combine(datosPrograma, version, "Traza.log"), generador.NombreFicheroFileInfo.FullName)
            End Using

            ' With False as the third argument no version folder is added, and an extension passed
            ' with its dot is not doubled.
            Using generador As New NombreFicheroGeneradorGalvarel2021("Traza", ".txt", False)
                generador.ExecuteTrabajo()
                Assert.Equal(Path.Combine(datosPrograma, "Traza.txt"), generador.NombreFicheroFileInfo.FullName)
            End Using
        End Sub

        <Fact>
        Public Sub NombreFicheroGenerador_SinNombreNoPuedeEjecutarse()
            ' A blank name makes CanExecute False, and calling ExecuteTrabajo anyway throws
            ' ArgumentException instead of building a name.
            Using generador As New NombreFicheroGeneradorGalvarel2021(" ", ".log")
                Assert.False(generador.CanExecute())
                Assert.Throws(Of ArgumentException)(Sub() generador.ExecuteTrabajo())
            End Using
        End Sub

        ' ---- MIME types ----

        <Fact>
        Public Sub Mime_UnTipoMimeDaTodasSusExtensiones()
            Using mime As New InternetMimeType()
                Dim lista = mime.BuscarLasExtensionesDeUnValorMime("image/jpeg")
                ' image/jpeg gives four extensions in this order; the first one becomes Extension,
                ' and the string that was looked up becomes MimeType.
                Assert.Equal({".jpg", ".jpeg", ".jfif", ".jpe"}, lista.Select(Function(m) m.Extension))
                Assert.All(lista, Sub(m) Assert.Equal("image", m.TipoMimePrincipal))
                Assert.Equal(".jpg", mime.Extension)
                Assert.Equal("image/jpeg", mime.MimeType)
            End Using
        End Sub

        <Fact>
        Public Sub Mime_LaExtensionDeUnFicheroDaSuTipoMimeInventado()
            Using mime As MimeTipeFileInfo = MimeTipeFileInfo.CreateNew()
                ' The extension is lower-cased (.ABC to .abc), and MimeType is made from it
                ' without its dot, followed by /file.
                mime.BuscarLosTiposMimeDeLaExtensionDelFicheroFI(New FileInfo(Path.Combine(carpeta, "informe.ABC")))
                Assert.Equal(".abc", mime.Extension)
                Assert.Equal("abc/file", mime.MimeType)
            End Using
        End Sub

        <Theory>
        <InlineData("copia.ZIP", True)>
        <InlineData("foto.png", False)>
        <InlineData("datos.sinmime", False)>
        Public Sub Mime_LaExtensionDiceSiElFicheroEsComprimido(nombre As String, esperado As Boolean)
            ' .zip is listed as application/compressed, .png only as image/png; an extension
            ' that is not listed makes the lookup throw, which IsComprimido reports as False.
            Assert.Equal(esperado, MimeTypeIsFicheroComprimido.IsComprimido(New FileInfo(Path.Combine(carpeta, nombre))))
        End Sub

        ''' <summary>
        ''' An unknown type and a blank string give different TipoProblema values, and after either
        ''' failure MimeType is left empty.
        ''' </summary>
        <Theory>
        <InlineData("tipo/inexistente", MimeTypeException.TipoProblemaE.CadenaMimeBuscadaNoExisteEnLaListaMime)>
        <InlineData(" ", MimeTypeException.TipoProblemaE.CadenaMimeBuscadaNull)>
        Public Sub Mime_UnTipoMimeDesconocidoOVacioLanzaMimeTypeException(cadena As String, problema As MimeTypeException.TipoProblemaE)
            Using mime As New InternetMimeType()
                Dim ex = Assert.Throws(Of MimeTypeException)(Function() mime.BuscarLasExtensionesDeUnValorMime(cadena))
                Assert.Equal(problema, ex.TipoProblema)
                Assert.Equal(String.Empty, mime.MimeType)
            End Using
        End Sub

        <Theory>
        <InlineData("foto.NEF")>
        <InlineData("foto.dng")>
        Public Sub IsImageRaw_LasExtensionesRawDeLaListaSonRaw(nombre As String)
            ' The match ignores case: the upper-case .NEF and the lower-case .dng both count as
            ' raw.
            Assert.True(IsImageRaw.IsRaw(New FileInfo(Path.Combine(carpeta, nombre))))
        End Sub

        ' ---- Counters and progress percentage ----

        <Fact>
        Public Sub DiccionarioContadores_SumaReemplazaYResume()
            Using contadores As New DiccionarioContadores("Copia de fotos")
                contadores.SumarUno("Jpg")
                contadores.SumarUno("Jpg")
                ' SumarUno returns the new count, so the third call on the same key gives 3.
                Assert.Equal(3, contadores.SumarUno("Jpg"))
                ' AddOrUpdate replaces the count instead of adding to it, and a key that was never
                ' used reads as 0.
                contadores.AddOrUpdate("Jpg", 10)
                Assert.Equal(10, contadores.GetValor("Jpg"))
                Assert.Equal(0, contadores.GetValor("Png"))

                ' Information counts as accepted, while Warning and Error both count as rejected;
                ' all three count as processed, so the totals are 3, 1 and 2, and Clear resets
                ' them to zero.
                contadores.SumarUnoTotalEventoInformation()
                contadores.SumarUnoTotalEventoWarning()
                contadores.SumarUnoTotalEventoError()
                Assert.Equal(3, contadores.GetValorTotalTratados())
                Assert.Equal(1, contadores.GetValorTotalAceptados())
                Assert.Equal(2, contadores.GetValorTotalRechazados())

                Assert.Contains("Valores de Copia de fotos", contadores.ToInforme())
                contadores.Clear()
                Assert.Equal(0, contadores.GetValorTotalTratados())
            End Using
        End Sub

        ''' <summary>
        ''' Worked cases: 1 of 3 is 33.33, rounded to two decimals; 5 of 3 is capped at 100; a total
        ''' of 0 gives 0 instead of dividing by zero; and a negative part gives 0. In each case the
        ''' undone share is 100 minus that value, and the Int32 form is its floor.
        ''' </summary>
        <Theory>
        <InlineData(1L, 3L, "33.33")>
        <InlineData(5L, 3L, "100")>
        <InlineData(2L, 0L, "0")>
        <InlineData(-4L, 10L, "0")>
        Public Sub PorcentajeRealizado_CalculaYLimitaElPorcentaje(parcial As Long, total As Long, esperado As String)
            Using porcentaje As New PorcentajeRealizado2021(parcial, total)
                ' The expected value is parsed with InvariantCulture, so "33.33" means the same
                ' number whatever the culture of the machine.
                Dim valor As Decimal = Decimal.Parse(esperado, Globalization.CultureInfo.InvariantCulture)
                Assert.Equal(valor, porcentaje.ProcentajeRealizado)
                Assert.Equal(100D - valor, porcentaje.ProcentajeTareaNoRealizada)
                Assert.Equal(CInt(Math.Floor(valor)), porcentaje.ProcentajeRealizadoValorInt32)
            End Using
        End Sub

    End Class

    ''' <summary>
    ''' LogAplicacion2020 moves a log that is not on a fixed drive (every path on Linux) to
    ''' "Log_Borrable" under the Desktop folder, which on Linux is empty, so the file lands under
    ''' the current folder. These tests point the current folder at a temporary one, so they run
    ''' alone.
    ''' </summary>
    <CollectionDefinition("Part006CarpetaActual", DisableParallelization:=True)>
    Public Class Part006CarpetaActualCollection
    End Class

    ''' <summary>
    ''' Kept in a collection that never runs in parallel, because the constructor changes
    ''' Environment.CurrentDirectory for the whole process, and another test running at the same
    ''' time would see the wrong folder.
    ''' </summary>
    <Collection("Part006CarpetaActual")>
    Public Class Part006LogAplicacionTests
        Implements IDisposable

        Private ReadOnly carpeta As String = Path.Combine(Path.GetTempPath(), "Part006Log_" & Guid.NewGuid().ToString("N"))
        ''' <summary>
        ''' Field initializers run before the constructor body, so this captures the folder before
        ''' it is changed, and Dispose can put it back.
        ''' </summary>
        Private ReadOnly carpetaAnterior As String = Environment.CurrentDirectory

        Public Sub New()
            Directory.CreateDirectory(carpeta)
            ' Pointing the current folder at the temporary one makes the moved log land there,
            ' where Dispose will delete it.
            Environment.CurrentDirectory = carpeta
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The process goes back to its previous folder first, and only then is the temporary
            ' folder deleted.
            Environment.CurrentDirectory = carpetaAnterior
            If Directory.Exists(carpeta) Then Directory.Delete(carpeta, True)
        End Sub

        <Fact>
        Public Sub LogAplicacion_LasLineasLleganASuFichero()
            Dim ficheroUsado As FileInfo
            ' The file is read from NombreDeFicheroLogUsadoFI, not from the FileInfo passed in,
            ' because the log may use another location; StartsWith checks that it still ended up
            ' under the temporary folder.
            Using log As New LogAplicacion2020(New FileInfo(Path.Combine(carpeta, "Aplicacion.AppLandavelLog")))
                ficheroUsado = log.NombreDeFicheroLogUsadoFI
                ' Covers both WriteEntry forms, a ready LineaLog2020 and a type, source and text,
                ' and each entry type's name is expected as text in the file.
                log.WriteEntry(New LineaLog2020(MyEventLogEntryType.Other, "Programa V1.0", "Application Startup"))
                log.WriteEntry(MyEventLogEntryType.Warning, "Copia", "Falta el fichero a.txt")
            End Using

            Assert.StartsWith(carpeta, ficheroUsado.FullName)
            ' The file is read only after the Using block ends, once the log is disposed and its
            ' lines are expected to be on disk.
            Dim texto As String = File.ReadAllText(ficheroUsado.FullName)
            Assert.Contains("Other", texto)
            Assert.Contains("Application Startup", texto)
            Assert.Contains("Warning", texto)
            Assert.Contains("Falta el fichero a.txt", texto)
        End Sub

    End Class

End Namespace
