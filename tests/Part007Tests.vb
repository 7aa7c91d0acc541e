Imports System.IO
Imports Xunit
Imports Wpf_Dll_Libreria_2024
Imports Wpf_Dll_Libreria_2024.Util.Ficheros.Busquedas
Imports Wpf_Dll_Libreria_2024.LayerModelo

Namespace Tests

    ''' <summary>
    ''' Part 007 (Wpf_Dll_Libreria_2024): the jobs of the library whose code runs without WPF.
    ''' The controls and windows need WPF at run time and have no test here.
    ''' </summary>
    Public Class Part007Tests
        Implements IDisposable

        ''' <summary>
        ''' Each test gets its own folder, because xUnit builds a new instance of the class for
        ''' every test method and the GUID in "N" format (32 hex digits, no dashes) makes the name
        ''' unique under the temp path.
        ''' </summary>
        Private ReadOnly carpeta As String = Path.Combine(Path.GetTempPath(), "Part007_" & Guid.NewGuid().ToString("N"))

        Public Sub New()
            ' The folder must exist before any test writes into it: the folder tests expect their
            ' paths to resolve under it, and the file tests need it as the parent of their files.
            Directory.CreateDirectory(carpeta)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Deleting recursively removes whatever files and sub-folders a test left behind; the
            ' Exists check keeps Dispose from throwing if the folder is already gone.
            If Directory.Exists(carpeta) Then Directory.Delete(carpeta, True)
        End Sub

        ' ---- Countries (UnPaisColeccion) ----

        <Fact>
        Public Sub UnPaisColeccion_EncuentraUnPaisPorSuCodigoDeDosYDeTresLetras()
            ' The collection is built fresh here, so the lookups below share no state with other
            ' tests.
            Dim paises As New UnPaisColeccion()

            ' Two letters search alpha-2, in any case.
            Dim espana As UnPaisVo = paises.GetElementById("es")
            ' The lowercase "es" still resolves, which shows the two-letter lookup ignores case
            ' and returns the full record with its alpha-3 code, English name and capital.
            Assert.Equal("ESP", espana.Codigo_ISO_3166_ALPHA_3)
            Assert.Equal("Spain", espana.Nombre_Ingles)
            Assert.Equal("Madrid", espana.Capital_DelPais)

            ' Three letters search alpha-3.
            Dim reinoUnido As UnPaisVo = paises.GetElementById("GBR")
            Assert.Equal("GB", reinoUnido.Codigo_ISO_3166_ALPHA_2)
            Assert.Equal(".uk", reinoUnido.Dominio_Nivel_Superior)
        End Sub

        <Fact>
        Public Sub UnPaisColeccion_UnCodigoDesconocidoDaUnPaisVacioYUnaLongitudErroneaLanzaExcepcion()
            Dim paises As New UnPaisColeccion()

            ' "ZZ" has the valid length but matches no country, so the lookup returns a
            ' UnPaisVoNothing instance instead of Nothing, and its fields read as Nothing.
            Dim desconocido As UnPaisVo = paises.GetElementById("ZZ")
            Assert.IsType(Of UnPaisVoNothing)(desconocido)
            Assert.Null(desconocido.Codigo_ISO_3166_ALPHA_2)
            Assert.Null(desconocido.Nombre_Ingles)

            ' A one-letter code is neither alpha-2 nor alpha-3, and the lookup rejects it with
            ' ArgumentException rather than returning the empty country.
            Assert.Throws(Of ArgumentException)(Function() paises.GetElementById("E"))
        End Sub

        ' ---- Languages (UnIdiomaColeccion) ----

        <Theory>
        <InlineData("fr", "fre", "French")>
        <InlineData("SPA", "spa", "Spanish; Castilian")>
        <InlineData("pt-BR", "por", "Portuguese")>
        Public Sub UnIdiomaColeccion_EncuentraUnIdiomaPorCodigoOLocale(codigo As String, alfa3Esperado As String, nombreInglesEsperado As String)
            ' The three rows cover each route: "fr" (two letters) finds alpha-3 "fre", "SPA"
            ' (three letters, uppercase) finds "spa", and the locale "pt-BR" resolves to "por".
            Dim idiomas As New UnIdiomaColeccion()

            Dim idioma As UnIdiomaVO = idiomas.ZGetElementById(codigo)

            Assert.Equal(alfa3Esperado, idioma.Codigo_ISO_3166_ALPHA_3)
            Assert.Equal(nombreInglesEsperado, idioma.Nombre_Ingles)
        End Sub

        <Fact>
        Public Sub UnIdiomaColeccion_UnCodigoDesconocidoDaElIdiomaVacioYUnaLongitudErroneaLanzaExcepcion()
            Dim idiomas As New UnIdiomaColeccion()

            ' Unlike the country lookup, an unknown language code gives a placeholder whose fields
            ' hold the filler values "--", "---" and "none" instead of Nothing.
            Dim desconocido As UnIdiomaVO = idiomas.ZGetElementById("qq")
            Assert.IsType(Of UnIdiomaVONothing)(desconocido)
            Assert.Equal("--", desconocido.Codigo_ISO_3166_ALPHA_2)
            Assert.Equal("---", desconocido.Codigo_ISO_3166_ALPHA_3)
            Assert.Equal("none", desconocido.Nombre_Ingles)

            ' The four-letter "span" throws, while the five-character locale "pt-BR" in the theory
            ' above resolves, so the accepted input is not simply any length up to five.
            Assert.Throws(Of ArgumentException)(Function() idiomas.ZGetElementById("span"))
        End Sub

        ' ---- Search options (OpcionesDeBusquedaVO) ----

        <Fact>
        Public Sub OpcionesDeBusquedaVO_LaCopiaEsIndependienteYTodoFalseCuentaComoVacio()
            Dim opciones As New OpcionesDeBusquedaVO()
            ' The defaults search sub-folders and leave hidden files out.
            Assert.True(opciones.PermitirBusquedasRecursivasEnSubdirectorios)
            Assert.False(opciones.PermitirFicherosOcultos)
            ' IsEmpty is False on the defaults because recursion into sub-folders is switched on.
            Assert.False(opciones.IsEmpty())

            opciones.TamañoMaximo = 2048
            ' Create builds a new object from an existing one; the size limit of 2048 (a Long) and
            ' the recursion flag come across.
            Dim copia As OpcionesDeBusquedaVO = OpcionesDeBusquedaVO.Create(opciones)
            Assert.NotSame(opciones, copia)
            Assert.Equal(2048L, copia.TamañoMaximo)
            Assert.True(copia.PermitirBusquedasRecursivasEnSubdirectorios)

            ' Setting every value to False makes IsEmpty True; the asserts that follow show the
            ' source object keeps 2048 and its recursion flag, so the two do not share state.
            copia.EstablecerValoresComoFalse()
            Assert.True(copia.IsEmpty())
            ' The original keeps its values.
            Assert.True(opciones.PermitirBusquedasRecursivasEnSubdirectorios)
            Assert.Equal(2048L, opciones.TamañoMaximo)
        End Sub

        ' ---- Folder check (DirectorioStringValidationRule) ----

        <Fact>
        Public Sub DirectorioStringValidationRule_AceptaUnDirectorioConContenidoYRechazaUnoQueNoExiste()
            ' Writing one file makes the folder non-empty, so it passes with the default options.
            File.WriteAllText(Path.Combine(carpeta, "a.txt"), "hola")
            Using regla As New DirectorioStringValidationRule(OpcionesDeBusquedaVO.CreateNew)
                Dim bueno As ResultadoValidacionPersonalizada = regla.Validate(carpeta)
                Assert.True(bueno.IsValid)
                Assert.Equal(TipoProblemaValidacionE.None, bueno.TipoProblema)
                ' After a successful check the rule keeps a DirectoryInfo for the path it just
                ' validated.
                Assert.Equal(carpeta, regla.DirectorioQueSeAnalizaDI.FullName)

                ' With the default options a missing folder is invalid and is reported as
                ' DirectoryNotFoundException, not as a general Exception.
                Dim malo As ResultadoValidacionPersonalizada = regla.Validate(Path.Combine(carpeta, "no_existe"))
                Assert.False(malo.IsValid)
                Assert.Equal(TipoProblemaValidacionE.DirectoryNotFoundException, malo.TipoProblema)
            End Using
        End Sub

        <Fact>
        Public Sub DirectorioStringValidationRule_UnDirectorioVacioSoloPasaSiLasOpcionesLoPermiten()
            Dim vacio As String = Path.Combine(carpeta, "vacio")
            Directory.CreateDirectory(vacio)
            Dim opciones As OpcionesDeBusquedaVO = OpcionesDeBusquedaVO.CreateNew
            opciones.PermitirDirectoriosVacios = False
            ' This constructor stores the path, so the Validate calls below take no argument.
            Using regla As New DirectorioStringValidationRule(opciones, vacio)
                Dim resultado As ResultadoValidacionPersonalizada = regla.Validate()
                Assert.False(resultado.IsValid)
                Assert.Equal(TipoProblemaValidacionE.DirectoryEmpty, resultado.TipoProblema)

                ' The options are changed after the rule was built and the next Validate already
                ' sees the change, so the rule reads the options object it was given at each call
                ' rather than a copy made at construction.
                opciones.PermitirDirectoriosVacios = True
                Assert.True(regla.Validate().IsValid)
            End Using
        End Sub

        <Fact>
        Public Sub DirectorioStringValidationRule_UnDirectorioQueNoExisteSoloPasaSiLasOpcionesLoPermiten()
            Dim opciones As OpcionesDeBusquedaVO = OpcionesDeBusquedaVO.CreateNew
            ' With this option on, a path that does not exist on disk is valid and reports no
            ' problem.
            opciones.PermitirDirectoriosQueNoExistenEnDisco = True
            Using regla As New DirectorioStringValidationRule(opciones)
                Dim resultado As ResultadoValidacionPersonalizada = regla.Validate(Path.Combine(carpeta, "no_existe"))
                Assert.True(resultado.IsValid)
                Assert.Equal(TipoProblemaValidacionE.None, resultado.TipoProblema)
            End Using
        End Sub

        <Fact>
        Public Sub DirectorioStringValidationRule_UnDirectorioOcultoPermitidoSigueSiendoErroneoSiEstaVacio()
            ' A name that starts with a dot is Hidden on Linux; on Windows the attribute is set.
            Dim oculto As String = Path.Combine(carpeta, ".oculto")
            Directory.CreateDirectory(oculto)
            ' The Or keeps the attributes the folder already has and only adds Hidden.
            File.SetAttributes(oculto, File.GetAttributes(oculto) Or FileAttributes.Hidden)
            Dim opciones As OpcionesDeBusquedaVO = OpcionesDeBusquedaVO.CreateNew
            opciones.PermitirDirectoriosVacios = False
            ' Allowing hidden folders does not lift the empty-folder rule: the folder is empty and
            ' empty folders are not allowed, so it fails.
            opciones.PermitirDirectoriosOcultos = True
            Using regla As New DirectorioStringValidationRule(opciones, oculto)
                Assert.False(regla.Validate().IsValid)
            End Using
        End Sub

        ' ---- File-name check (NombreFicheroStringValidationRule) ----

        <Fact>
        Public Sub NombreFicheroStringValidationRule_AceptaUnFicheroQueExisteYRechazaUnoQueNo()
            Dim fichero As String = Path.Combine(carpeta, "datos.txt")
            File.WriteAllText(fichero, "contenido")
            Using regla As New NombreFicheroStringValidationRule(OpcionesDeBusquedaVO.CreateNew)
                Dim bueno As ResultadoValidacionPersonalizada = regla.Validate(fichero)
                Assert.True(bueno.IsValid)
                Assert.Equal(TipoProblemaValidacionE.None, bueno.TipoProblema)
                ' The rule keeps a FileInfo for the file it just validated.
                Assert.Equal(fichero, regla.NombreFicheroQueSeAnalizaFI.FullName)

                Dim malo As ResultadoValidacionPersonalizada = regla.Validate(Path.Combine(carpeta, "no_existe.txt"))
                Assert.False(malo.IsValid)
                Assert.Equal(TipoProblemaValidacionE.FileNotFoundException, malo.TipoProblema)
                ' After a failed check the stored FileInfo is Nothing, so the FileInfo from the
                ' earlier success does not linger.
                Assert.Null(regla.NombreFicheroQueSeAnalizaFI)
            End Using
        End Sub

        <Fact>
        Public Sub NombreFicheroStringValidationRule_RechazaUnaCarpetaQueNoExisteYUnFicheroVacioNoPermitido()
            Dim vacio As String = Path.Combine(carpeta, "vacio.txt")
            File.WriteAllText(vacio, String.Empty)
            Dim opciones As OpcionesDeBusquedaVO = OpcionesDeBusquedaVO.CreateNew
            opciones.PermitirFicherosVacios = False
            Using regla As New NombreFicheroStringValidationRule(opciones)
                ' The parent folder is missing, and the result names DirectoryNotFoundException
                ' rather than FileNotFoundException, so the folder is checked before the file.
                Dim enCarpetaInexistente As ResultadoValidacionPersonalizada = regla.Validate(Path.Combine(carpeta, "sin_carpeta", "a.txt"))
                Assert.False(enCarpetaInexistente.IsValid)
                Assert.Equal(TipoProblemaValidacionE.DirectoryNotFoundException, enCarpetaInexistente.TipoProblema)

                Dim ficheroVacio As ResultadoValidacionPersonalizada = regla.Validate(vacio)
                Assert.False(ficheroVacio.IsValid)
                ' A zero-length file fails with FileEmpty because PermitirFicherosVacios was set
                ' to False above.
                Assert.Equal(TipoProblemaValidacionE.FileEmpty, ficheroVacio.TipoProblema)
            End Using
        End Sub

        <Fact>
        Public Sub NombreFicheroStringValidationRule_UnaCarpetaQueNoSePuedeLeerComoRutaEsUnError()
            ' A NUL character makes DirectoryInfo throw, which the rule reports as Exception.
            Dim rutaImposible As String = Path.Combine(carpeta, "mal" & ChrW(0) & "nombre", "a.txt")
            Using regla As New NombreFicheroStringValidationRule(OpcionesDeBusquedaVO.CreateNew)
                ' The invalid path does not escape as an exception; Validate returns a result
                ' whose problem kind is Exception.
                Dim resultado As ResultadoValidacionPersonalizada = regla.Validate(rutaImposible)
                Assert.False(resultado.IsValid)
                Assert.Equal(TipoProblemaValidacionE.Exception, resultado.TipoProblema)
            End Using
        End Sub

        <Fact>
        Public Sub NombreFicheroStringValidationRule_UnaRaizSinCarpetaPadreDaUnResultado()
            ' A root has no parent directory, so GetDirectoryName gives Nothing.
            Using regla As New NombreFicheroStringValidationRule(OpcionesDeBusquedaVO.CreateNew)
                ' The root (for example "/" or "C:\") gives an ordinary invalid result of kind
                ' FileNotFoundException instead of an exception.
                Dim resultado As ResultadoValidacionPersonalizada = regla.Validate(Path.GetPathRoot(carpeta))
                Assert.False(resultado.IsValid)
                Assert.Equal(TipoProblemaValidacionE.FileNotFoundException, resultado.TipoProblema)
            End Using
        End Sub

        ' ---- Authors (UnAutorVO) ----

        <Fact>
        Public Sub UnAutorVO_UnAutorSinCompañiaNiComentariosDaSuEtiquetaMeta()
            Dim autor As UnAutorVO = UnAutorVO.CreateNew()
            autor.Nombre = "Ana"
            autor.TipoDeAutor = EnumTipoAutor.Autor

            ' With only a name and an author type set, ToMeta produces an HTML meta tag with
            ' name="author".
            Assert.StartsWith("<meta name=""author""", autor.ToMeta())
            ' The Dublin Core list carries the name as a "name=" pair.
            Assert.Contains("name=Ana", autor.ToListaDeValoresDublinCore())
        End Sub

        <Fact>
        Public Sub UnAutorVO_UnFicheroGuardadoSeAbreYUnoQueNoEsXmlBienFormadoLanzaExcepcion()
            Dim fichero As String = Path.Combine(carpeta, "autor.xml")
            Using autor As UnAutorVO = UnAutorVO.CreateNew()
                autor.Nombre = "Ana"
                autor.TipoDeAutor = EnumTipoAutor.Autor
                ' The author is saved inside its own Using block and the file is read back by a
                ' separate instance, so the values below come only from the file.
                autor.XMLSaveFile(fichero)
            End Using

            Using leido As UnAutorVO = UnAutorVO.CreateNew()
                leido.XMLOpenFile(fichero)
                Assert.Equal("Ana", leido.Nombre)
                Assert.Equal(EnumTipoAutor.Autor, leido.TipoDeAutor)

                ' A truncated file is an error for the caller, not an empty author.
                File.WriteAllText(fichero, "<UnAutorVO><Nombre>Ana</Nombre>", System.Text.Encoding.Unicode)
                ' ThrowsAny accepts any exception type because only the inner exception is
                ' checked: XMLOpenFile wraps the parser's XmlException instead of returning an
                ' empty author.
                Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() leido.XMLOpenFile(fichero))
                Assert.IsType(Of System.Xml.XmlException)(ex.InnerException)
            End Using

            ' UnaUriVO reads its files the same way.
            Dim ficheroUri As String = Path.Combine(carpeta, "uri.xml")
            ' The same truncated-XML case is checked for UnaUriVO, and here too the XmlException
            ' arrives as the inner exception.
            File.WriteAllText(ficheroUri, "<UnaUriVO><UriGenerada>http://a.example</UriGenerada>", System.Text.Encoding.Unicode)
            Using uri As UnaUriVO = UnaUriVO.CreateNew()
                Dim exUri As Exception = Assert.ThrowsAny(Of Exception)(Function() uri.XMLOpenFile(ficheroUri))
                Assert.IsType(Of System.Xml.XmlException)(exUri.InnerException)
            End Using
        End Sub

    End Class

End Namespace
