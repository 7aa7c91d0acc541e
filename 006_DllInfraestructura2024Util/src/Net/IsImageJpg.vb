' Classifies a file as JPEG only from its extension, accepting .jpg and .jpeg in any letter case.
' The file's content and existence are never examined.
Imports System
Imports System.IO

Namespace Net
    Public Class IsImageJpg

        Private Sub New()
            'nadie creará objetos de esta clase
        End Sub

        Public Shared Function IsJpg(paramNombreFicheroFileInfo As FileInfo) As Boolean
            Try
                If (paramNombreFicheroFileInfo Is Nothing) Then
                    Return False
                End If

                ' Upper-casing makes ".Jpg" and ".jpeg" match. A name with no extension gives an
                ' empty string and falls through to False.
                Dim miExtension As String = paramNombreFicheroFileInfo.Extension.ToUpper

                If String.Equals(miExtension, ".JPEG") Then
                    Return True
                End If

                If String.Equals(miExtension, ".JPG") Then
                    Return True
                End If

                Return False

            Catch ex As Exception
                Return False
            End Try

        End Function

    End Class
End Namespace
