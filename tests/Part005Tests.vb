Imports Xunit
Imports Dll_Infraestructura2024.Util.Log
Imports H_ComprobarCopiaDirectorios2025

''' <summary>
''' Part 005. The comparison itself runs through 007's search tasks, which rest on WPF's
''' ValidationResult and cannot load on Linux; only the two reports of ClasesParaLogs.vb are tested,
''' used as TrabajoComprobacionCopiasDirectoriosTaskGALVAREL uses them (through ILogParaInformes2025,
''' cleared first, then written and saved to the file each one names).
''' </summary>
Public Class Part005Tests

    <Fact>
    Public Sub LosDosInformes_LlevanSuEncabezadoSusEntradasYSuPropioFichero()
        Using informeTodo As ILogParaInformes2025 = InformeLogCopiaDirectorios.CreateNew(),
              informeErrores As ILogParaInformes2025 = InformeLogErroresEnCopiaDirectorios.CreateNew()

            informeTodo.Reset()
            informeErrores.Reset()
            informeTodo.WriteEntrySuccessAudit("Copiado OK - Fichero [a.txt]")
            informeTodo.WriteEntryFailureAudit("Fichero [b.txt] no copiado")
            informeErrores.WriteEntryFailureAudit("Fichero [b.txt] no copiado")

            Dim textoTodo As String = informeTodo.ToString()
            Dim textoErrores As String = informeErrores.ToString()

            Assert.Contains("Este informe muestra TODOS los eventos", textoTodo)
            Assert.Contains("Copiado OK - Fichero [a.txt]", textoTodo)
            Assert.Contains("Fichero [b.txt] no copiado", textoTodo)
            ' The header comes before the entries.
            Assert.True(textoTodo.IndexOf("TODOS los eventos") < textoTodo.IndexOf("Copiado OK"))

            Assert.Contains("Se muestran ÚNICAMENTE los errores", textoErrores)
            Assert.Contains("Fichero [b.txt] no copiado", textoErrores)

            ' Both are saved beside each other, each into a file of its own.
            Assert.Equal(informeTodo.NombreDeFicheroLogUsadoFI.DirectoryName, informeErrores.NombreDeFicheroLogUsadoFI.DirectoryName)
            Assert.NotEqual(informeTodo.NombreDeFicheroLogUsadoFI.Name, informeErrores.NombreDeFicheroLogUsadoFI.Name)
        End Using
    End Sub

End Class
