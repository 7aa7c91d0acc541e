Imports System.Linq
Imports System.Xml.XPath


Namespace Net.Mime

    Partial Public Class MimeTypeColeccion
        Inherits List(Of MimeTypeVO)
        Implements IDisposable

#Region "Constantes..."
        Private Const PUNTO As Char = "."c
#End Region

#Region "Campos..."
        Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes
#End Region

        Private Sub AddLocal(paramMimeType As String, paramMimefile As String)
            ' Trim before the dot check, so " .pdf" becomes ".pdf" rather than "..pdf".
            Dim extension As String = paramMimeType.Trim()

            ' "pdf" and ".pdf" both end as ".pdf"; an empty value becomes ".".
            If Not extension.StartsWith(PUNTO) Then
                extension = String.Concat(PUNTO, extension)
            End If

            Dim nombreFichero As String = paramMimefile.Trim()

            Dim objPartialMime As New MimeTypeVO(extension, nombreFichero)
            Add(objPartialMime)
        End Sub

    End Class

End Namespace
