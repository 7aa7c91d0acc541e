Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports H_FotosComprobarEstandarNombres2024.LayerAccesoDatos
Imports Xunit

Namespace Tests

    ''' <summary>
    ''' 002 H_FotosComprobarEstandarNombres2024: the naming rules that FotosComprobarEstandarNombresGalvarel
    ''' applies, Regex.IsMatch(name, pattern) with the two GlobalCodigosRegEx patterns: folders
    ''' yyyy_mm_dd_Texto, files yyyy_mm_dd_nnn_Texto. The walk and its report run inside a class built
    ''' on WPF's ValidationResult, which cannot load on Linux, so they have no test here. Ayuda >
    ''' Acerca de shows GetVersionInfo's date: the creation time of the entry assembly's file.
    ''' </summary>
    Public Class Part002Tests

        <Theory>
        <InlineData("2024_03_25_Farasdues", True)>
        <InlineData("2024_03_25", True)>
        <InlineData("2024-03-25-Farasdues", False)>
        <InlineData("2024_3_25_Viaje", False)>
        <InlineData("Fotos del viaje", False)>
        Public Sub NombreDeDirectorio_CumpleElEstandar(nombre As String, esperado As Boolean)
            Assert.Equal(esperado, Regex.IsMatch(nombre, GlobalCodigosRegEx.PatronRegExBuscarDirectorioSubrayados))
        End Sub

        <Theory>
        <InlineData("2024_05_26_024_Texto.jpg", True)>
        <InlineData("2024_05_26_0024_Playa.JPG", True)>
        <InlineData("2024-05-26-024-Texto.jpg", False)>
        <InlineData("2024_05_26_Texto.jpg", False)>
        <InlineData("2024_05_26_24_Texto.jpg", False)>
        <InlineData("IMG_20240526_120000.jpg", False)>
        Public Sub NombreDeFichero_CumpleElEstandar(nombre As String, esperado As Boolean)
            Assert.Equal(esperado, Regex.IsMatch(nombre, GlobalCodigosRegEx.PatronRegExBuscarNomficMasNumeroSubrayados))
        End Sub

        <Fact>
        Public Sub AcercaDe_MuestraLaFechaDelFicheroDelEnsamblado()
            Dim fecha As Date = File.GetCreationTime(Assembly.GetEntryAssembly.Location)
            Using info As New H_FotosComprobarEstandarNombres2024.Util.Menus.GetVersionInfo("Acerca de")
                Assert.EndsWith(String.Format(Globalization.CultureInfo.InvariantCulture, "Instalada: {0:yyyy/MM/dd} T {0:HH:mm} ", fecha), info.GetVersionFechaCompilacion)
            End Using
        End Sub

    End Class

End Namespace
