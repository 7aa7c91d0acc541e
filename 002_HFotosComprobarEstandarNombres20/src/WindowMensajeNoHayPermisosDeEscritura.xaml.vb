' Shows a message window with a close button and links that open outside the app. The Click path
' checks the address and swallows failures, while RequestNavigate starts the address directly.
Imports System.Diagnostics
Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Navigation

Public Class WindowMensajeNoHayPermisosDeEscritura

    Private Sub ButtonTerminar_Click(sender As Object, e As RoutedEventArgs)

        Close()

    End Sub

    Private Sub HiperlinkMyGueb_Click(sender As Object, e As RoutedEventArgs)

        ExecuteHypeLink(sender)

    End Sub

    ''' <summary>
    ''' Any failure, such as a sender that is not a Hyperlink or a link with no NavigateUri, is
    ''' caught and ignored.
    ''' </summary>
    Private Sub ExecuteHypeLink(sender As Object)

        Try

            Dim objHyperLink As Hyperlink = CType(sender, Hyperlink)

            If objHyperLink IsNot Nothing Then

                Dim objUri As New Uri(objHyperLink.NavigateUri.AbsoluteUri)

                If objUri.IsWellFormedOriginalString() Then

                    Using objProceso As New Process()

                        With objProceso
                            .StartInfo.FileName = objUri.AbsoluteUri
                            ' Lets the operating system open the URI with its default handler.
                            .StartInfo.UseShellExecute = True
                            .StartInfo.CreateNoWindow = True
                            .Start()
                        End With

                    End Using

                Else

                    ' A malformed address disables the link.
                    objHyperLink.IsEnabled = False

                End If

            End If

        Catch ex As Exception

            ' Sin acciones

        End Try

    End Sub

    Private Sub Hyperlink_RequestNavigate(sender As Object, e As RequestNavigateEventArgs)

        Dim psi As New ProcessStartInfo(e.Uri.AbsoluteUri)
        psi.UseShellExecute = True
        Process.Start(psi)

    End Sub

End Class
