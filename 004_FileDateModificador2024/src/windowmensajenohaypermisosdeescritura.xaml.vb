' Code-behind for a message window: the finish button closes it, and hyperlinks open their address
' through the shell, either from a Click handler that checks the address first or directly from
' RequestNavigate.
Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Navigation
Public Class WindowMensajeNoHayPermisosDeEscritura


    Private Sub ButtonTerminar_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub


    Private Sub HiperlinkMyGueb_Click(sender As Object, e As RoutedEventArgs)
        ExecuteHypeLink(sender)
    End Sub

    Private Sub ExecuteHypeLink(sender As Object)
        ' Failures, such as a sender that is not a Hyperlink, are caught and ignored.
        Try
            Dim objHyperlink As Hyperlink = DirectCast(sender, Hyperlink)
            If objHyperlink IsNot Nothing Then
                Dim objUri As New Uri(objHyperlink.NavigateUri.AbsoluteUri)
                If objUri.IsWellFormedOriginalString Then
                    Using objProcess As New Process()
                        With objProcess
                            .StartInfo.FileName = objUri.AbsoluteUri
                            ' Shell execution lets the registered handler open the URL instead of
                            ' running it as a file.
                            .StartInfo.UseShellExecute = True
                            .StartInfo.CreateNoWindow = True
                            .Start()
                        End With
                    End Using
                Else
                    ' A link that fails the well-formed check is disabled so it cannot be clicked
                    ' again.
                    objHyperlink.IsEnabled = False
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Hyperlink_RequestNavigate(sender As Object, e As RequestNavigateEventArgs)
        System.Diagnostics.Process.Start(New ProcessStartInfo(e.Uri.AbsoluteUri) With {.UseShellExecute = True})
    End Sub

End Class
