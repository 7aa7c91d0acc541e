Imports System.IO
Imports FileDateModificador2024
Imports Xunit

Namespace Tests

    ''' <summary>
    ''' 004 FileDateModificador2024: MainViewModel, the view model of Uc_FileDateModified.
    ''' On Linux a file's creation time cannot be set apart from its last-write time, so only
    ''' last-write and last-access are asserted.
    ''' </summary>
    Public Class Part004Tests
        Implements IDisposable

        ''' <summary>
        ''' Two dates far apart: every test file starts at FechaOriginal and MainViewModel is asked
        ''' to write FechaNueva, so any time that still reads FechaOriginal was left untouched.
        ''' </summary>
        Private Shared ReadOnly FechaOriginal As New Date(2010, 6, 15, 12, 0, 0)
        Private Shared ReadOnly FechaNueva As New Date(2001, 2, 3, 4, 5, 6)

        ''' <summary>
        ''' Each test gets its own class instance from xUnit, so the GUID gives every test its own
        ''' folder and no files are shared; Dispose deletes the folder with everything in it.
        ''' </summary>
        Private ReadOnly carpeta As String = Path.Combine(Path.GetTempPath(), "Part004Tests_" & Guid.NewGuid().ToString("N"))

        Public Sub New()
            Directory.CreateDirectory(carpeta)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Directory.Exists(carpeta) Then Directory.Delete(carpeta, True)
        End Sub

        ''' <summary>
        ''' Writes one character and then sets last-write and last-access to FechaOriginal, the
        ''' baseline the asserts compare with; the creation time is not touched.
        ''' </summary>
        Private Function CrearFichero(nombre As String) As String
            Dim fichero As String = Path.Combine(carpeta, nombre)
            File.WriteAllText(fichero, "x")
            File.SetLastWriteTime(fichero, FechaOriginal)
            File.SetLastAccessTime(fichero, FechaOriginal)
            Return fichero
        End Function

        ''' <summary>
        ''' Three of the four flag pairs; False, False is tested on its own because Actualizar then
        ''' returns False instead of True.
        ''' </summary>
        <Theory>
        <InlineData(True, True)>
        <InlineData(True, False)>
        <InlineData(False, True)>
        Public Sub Actualizar_Fichero_CambiaSoloLasFechasMarcadas(modificacion As Boolean, acceso As Boolean)
            Dim fichero As String = CrearFichero("a.txt")
            Dim vm As New MainViewModel With {
                .ZNombreElemento = fichero,
                .ZFechaHora = FechaNueva,
                .ZCambiarFechaUltimaModificacion = modificacion,
                .ZCambiarFechaUltimoAcceso = acceso}

            Assert.True(vm.Actualizar())

            ' If picks the expected time for each flag: with modificacion True and acceso False,
            ' last-write must read FechaNueva and last-access must still read FechaOriginal.
            Assert.Equal(If(modificacion, FechaNueva, FechaOriginal), File.GetLastWriteTime(fichero))
            Assert.Equal(If(acceso, FechaNueva, FechaOriginal), File.GetLastAccessTime(fichero))
        End Sub

        ''' <summary>
        ''' With ZEsDirectorio set, the update must reach the folder itself, two nested levels of
        ''' subfolders and one file at each level, so the change is checked to go all the way down
        ''' rather than stop at the top folder.
        ''' </summary>
        <Fact>
        Public Sub Actualizar_Directorio_CambiaElDirectorioYTodoLoQueContiene()
            Dim raiz As String = Path.Combine(carpeta, "raiz")
            Dim sub1 As String = Path.Combine(raiz, "sub1")
            Dim sub2 As String = Path.Combine(sub1, "sub2")
            Directory.CreateDirectory(sub2)
            Dim ficheros As String() = {Path.Combine(raiz, "f0.txt"), Path.Combine(sub1, "f1.txt"), Path.Combine(sub2, "f2.txt")}
            For Each f As String In ficheros
                File.WriteAllText(f, "x")
            Next

            Dim vm As New MainViewModel With {
                .ZNombreElemento = raiz,
                .ZEsDirectorio = True,
                .ZFechaHora = FechaNueva,
                .ZCambiarFechaUltimaModificacion = True,
                .ZCambiarFechaUltimoAcceso = True}

            Assert.True(vm.Actualizar())

            For Each d As String In {raiz, sub1, sub2}
                Assert.Equal(FechaNueva, Directory.GetLastWriteTime(d))
                Assert.Equal(FechaNueva, Directory.GetLastAccessTime(d))
            Next
            For Each f As String In ficheros
                Assert.Equal(FechaNueva, File.GetLastWriteTime(f))
                Assert.Equal(FechaNueva, File.GetLastAccessTime(f))
            Next
        End Sub

        ''' <summary>
        ''' No ZCambiar flag is set: Actualizar returns False, both times stay at FechaOriginal, and
        ''' ZInforme still gets a non-blank text to show.
        ''' </summary>
        <Fact>
        Public Sub Actualizar_SinNingunaFechaMarcada_NoCambiaNada()
            Dim fichero As String = CrearFichero("b.txt")
            Dim vm As New MainViewModel With {.ZNombreElemento = fichero, .ZFechaHora = FechaNueva}

            Assert.False(vm.Actualizar())

            Assert.Equal(FechaOriginal, File.GetLastWriteTime(fichero))
            Assert.Equal(FechaOriginal, File.GetLastAccessTime(fichero))
            Assert.False(String.IsNullOrWhiteSpace(vm.ZInforme))
        End Sub

        ''' <summary>
        ''' ZFechaHora holds a valid date, but ZTextoFechaHora holds 31 February, which does not
        ''' exist; the bad text alone makes Actualizar refuse, and ZInforme quotes that text.
        ''' </summary>
        <Fact>
        Public Sub Actualizar_FechaQueNoEsFecha_NoCambiaNadaYLoInforma()
            Dim fichero As String = CrearFichero("c.txt")
            Dim vm As New MainViewModel With {
                .ZNombreElemento = fichero,
                .ZFechaHora = FechaNueva,
                .ZTextoFechaHora = "31/02/2024",
                .ZCambiarFechaUltimaModificacion = True,
                .ZCambiarFechaUltimoAcceso = True}

            Assert.False(vm.Actualizar())

            Assert.Equal(FechaOriginal, File.GetLastWriteTime(fichero))
            Assert.Equal(FechaOriginal, File.GetLastAccessTime(fichero))
            Assert.Contains("31/02/2024", vm.ZInforme)
        End Sub

        ''' <summary>
        ''' Runs once with a file path and once with a directory path; in both cases the missing
        ''' path is named in ZInforme and Actualizar creates nothing at it.
        ''' </summary>
        <Theory>
        <InlineData(False)>
        <InlineData(True)>
        Public Sub Actualizar_ElementoQueNoExiste_LoInforma(esDirectorio As Boolean)
            Dim noExiste As String = Path.Combine(carpeta, "no-existe")
            Dim vm As New MainViewModel With {
                .ZNombreElemento = noExiste,
                .ZEsDirectorio = esDirectorio,
                .ZFechaHora = FechaNueva,
                .ZCambiarFechaUltimaModificacion = True}

            Assert.False(vm.Actualizar())

            Assert.Contains(noExiste, vm.ZInforme)
            Assert.False(File.Exists(noExiste) OrElse Directory.Exists(noExiste))
        End Sub

    End Class

End Namespace
