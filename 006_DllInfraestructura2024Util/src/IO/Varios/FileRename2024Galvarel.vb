' Renames a file by moving it from ValorEntradaFicheroViejoFI to ValorEntradaFicheroNuevoFI,
' reporting success or failure as a ValidationResult instead of throwing.
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.IO

Namespace IO.Varios
    Public Class FileRename2024Galvarel
        Inherits FileCopyRenameBase2024
        Protected Sub New()
        End Sub

        Public Shared Function CreateNew() As FileRename2024Galvarel
            Return New FileRename2024Galvarel()
        End Function

        ''' <summary>
        ''' When CanExecute is False nothing happens, and the stored result is left as it was.
        ''' </summary>
        Public Overrides Sub ExecuteTrabajo()
            If Me.CanExecute Then
                ProcesoCambioNombre()
            End If
        End Sub

        ''' <summary>
        ''' Any exception from the move is caught and turned into an invalid result with the
        ''' exception type and message. Both outcomes are stored through SetResultadoValidacion and
        ''' returned.
        ''' </summary>
        Private Function ProcesoCambioNombre() As ValidationResult

            Dim aux As String
            Dim result As ValidationResult

            Try
                ' Re-reads the old file's state from disk before its path is used.
                Me.ValorEntradaFicheroViejoFI.Refresh()
                ' The new FileInfo's full path is passed, so the file ends at the same path that
                ' validation checked for ValorEntradaFicheroNuevoFI.
                Microsoft.VisualBasic.FileIO.FileSystem.MoveFile(Me.ValorEntradaFicheroViejoFI.FullName, Me.ValorEntradaFicheroNuevoFI.FullName)

                aux = FileCopyRenameBase2024.ComponerMensajeParaErrorContent(True, Me.ValorEntradaFicheroViejoFI.FullName, Nothing, $"Ok. Nombre cambiado por: [{Me.ValorEntradaFicheroNuevoFI.Name}] ")
                result = New ValidationResult(True, aux)

            Catch ex As Exception

                aux = FileCopyRenameBase2024.ComponerMensajeParaErrorContent(False, Me.ValorEntradaFicheroViejoFI.FullName, ex.GetType().ToString(), ex.Message)
                result = New ValidationResult(False, aux)
            End Try

            '---------------------------------------------------
            ' Ultimo paso Refrescar el resultado de validación
            '---------------------------------------------------

            Me.SetResultadoValidacion = result
            Return result
        End Function

    End Class
End Namespace
