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

        Private ReadOnly campoSoloNombreFichero As String

        Public ReadOnly Property ValorSalidaNombreCompletoFicheroString As String = String.Empty

        Public Sub New(ByVal paramSoloNombreFichero As String)
            Me.campoSoloNombreFichero = paramSoloNombreFichero
        End Sub

        Public Sub ExecuteTrabajo()
            Dim rutaRaiz As String
            Using generadorRuta As New GeneradorRutaFichero2024
                rutaRaiz = generadorRuta.FabricaRutas(GeneradorRutaTipoDeRutaE.EnCarpetaEjecutable)
            End Using
            Me._ValorSalidaNombreCompletoFicheroString =
                Path.Combine(rutaRaiz, CARPETA_RECURSOS, Me.campoSoloNombreFichero)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
