Namespace Net

    ''' <summary>
    ''' Asks whether a network connection is available. ExecuteTrabajo fills IsAvailable and
    ''' ResultadoOperacion.
    ''' </summary>
    Public Class ConexionInternetGalvarel2023
        Implements IDisposable

        ''' <summary>
        ''' False until ExecuteTrabajo runs. Each call replaces it with a fresh reading, so it can
        ''' change between calls.
        ''' </summary>
        Public ReadOnly Property IsAvailable As Boolean

        ''' <summary>
        ''' Before the first ExecuteTrabajo this already reports failure, so a False result alone
        ''' cannot tell "not run" from "no network". Only the message differs.
        ''' </summary>
        Public ReadOnly Property ResultadoOperacion As ValidationResult = New ValidationResult(False, "Proceso [ExecuteTrabajo] no ejecutado")

        Public Shared Function CreateNew() As ConexionInternetGalvarel2023
            Return New ConexionInternetGalvarel2023()
        End Function

        Public Sub ExecuteTrabajo()
            ' GetIsNetworkAvailable only says whether some network interface is up. It does not
            ' show that the internet itself is reachable.
            Me._IsAvailable = System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable()
            If Me.IsAvailable Then
                Me._ResultadoOperacion = New ValidationResult(True, "Hay conexión con la red")
            Else
                Me._ResultadoOperacion = New ValidationResult(False, "Problema - No hay conexión con la red")
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
