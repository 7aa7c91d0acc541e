Imports System.IO

Namespace Ensamblado

    ''' <summary>
    ''' Full name of a file kept in the resources folder (HH_ImagenesResources) of the program's
    ''' folder. ExecuteTrabajo fills ValorSalidaNombreCompletoFicheroString; the file itself is not
    ''' checked.
    ''' </summary>
    Public Class GeneradorNombreCompletoEnCarpetaRecursos2024
        Implements IDisposable

        Private Const CARPETA_RECURSOS As String = "HH_ImagenesResources"

        Public ReadOnly Property ValorEntradaSoloNombreFicheroString As String

        Public ReadOnly Property ValorEntradaNombreCarpetaRecursosString As String

        Public ReadOnly Property ValorSalidaNombreCompletoFicheroString As String = String.Empty

        Public Sub New(ByVal paramSoloNombreFichero As String,
                       Optional ByVal paramNombreCarpetaRecursos As String = CARPETA_RECURSOS)
            Me._ValorEntradaSoloNombreFicheroString = paramSoloNombreFichero
            Me._ValorEntradaNombreCarpetaRecursosString = paramNombreCarpetaRecursos
        End Sub

        Public Sub ExecuteTrabajo()
            Dim rutaRaiz As String
            Using generadorRuta As New GeneradorRutaFichero2024
                rutaRaiz = generadorRuta.FabricaRutas(GeneradorRutaTipoDeRutaE.EnCarpetaEjecutable)
            End Using
            Me._ValorSalidaNombreCompletoFicheroString =
                Path.Combine(rutaRaiz, Me.ValorEntradaNombreCarpetaRecursosString, Me.ValorEntradaSoloNombreFicheroString)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
