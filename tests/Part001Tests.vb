Imports System.IO
Imports System.Text.RegularExpressions
Imports Dll_Infraestructura2024.Util.Directorios
Imports H_FotosComprobarEstandarNombres2024.LayerAccesoDatos
Imports Xunit

Namespace Tests

    ''' <summary>
    ''' 001 H_DirectoriosRulesRenameRegEx: its own classes are built on WPF's ValidationResult and cannot
    ''' load on Linux. What runs here is the part of jobs 2-4 that needs no WPF: the date mode's patterns
    ''' (002's GlobalCodigosRegEx), the new name built as BuscarCoincidenciasDirectoriosGalvarelTask builds
    ''' it (last folder replaced, put back under its parent with UtilDirectorios), and the path comparison
    ''' UtilDirectorios.Equals with which the check of job 4 finds two folders given the same new name;
    ''' and the Acerca de window's install date (GetVersionInfo, which needs no WPF).
    ''' </summary>
    Public Class Part001Tests

        <Fact>
        Public Sub ModoFechas_DosDirectoriosConElMismoNombreNuevoSonUnaColision()
            Dim padre As String = Path.Combine(Path.GetTempPath(), "Fotos")
            Dim nuevos As New List(Of DirectoryInfo)
            For Each nombre In {"2017-05-03-Paseo", "2017-05-03_Paseo"}
                Dim partes = UtilDirectorios.RutaExtraerLaUltimaCarpeta(Path.Combine(padre, nombre))
                Dim ultima As String = Regex.Replace(partes.UltimaCarpeta,
                                                     GlobalCodigosRegEx.PatronRegExBuscarDirectorioGuiones,
                                                     GlobalCodigosRegEx.PatronRegExReemplazarPorDirectorio)
                nuevos.Add(New DirectoryInfo(UtilDirectorios.RutaCombine(partes.RutaAntesDeLaUltimaCarpeta, ultima)))
            Next

            ' The preview column shows DirectorioNuevoDI.Name.
            Assert.Equal("2017_05_03_Paseo", nuevos(0).Name)
            Assert.Equal(Path.Combine(padre, "2017_05_03_Paseo") & Path.DirectorySeparatorChar, nuevos(1).FullName)
            Assert.False(Object.Equals(nuevos(0), nuevos(1)))
            Assert.True(UtilDirectorios.Equals(nuevos(0), nuevos(1)))
        End Sub

        <Fact>
        Public Sub AcercaDe_InstaladaEsLaFechaDelFicheroDelEnsamblado()
            ' WindowAyudaAcercaDe shows GetVersionFechaCompilacion; the date comes from the entry
            ' assembly's file (here the test host), not from the time the window opens.
            Dim fichero As String = Reflection.Assembly.GetEntryAssembly().Location
            Dim fecha As Date = File.GetCreationTime(fichero)
            Using info As New H_DirectoriosRulesRenameRegEx.Util.Menus.GetVersionInfo("Acerca de")
                Assert.Equal(Path.GetFileNameWithoutExtension(fichero), info.NombreEnsamblado)
                Assert.Equal($"Instalada: {fecha.Year:0000}/{fecha.Month:00}/{fecha.Day:00} T {fecha.Hour:00}:{fecha.Minute:00} ", info.FechaCompilacion)
            End Using
        End Sub

    End Class

End Namespace
