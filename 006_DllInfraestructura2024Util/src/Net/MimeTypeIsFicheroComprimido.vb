Imports Dll_Infraestructura2024.Util.Net.Mime

Namespace Net

  Public Class MimeTypeIsFicheroComprimido

    Private Sub New()

    End Sub

    ''' <summary>
    ''' Valida si el fichero es un fichero comprimido
    ''' </summary>
    ''' <param name="paramNombreFicheroFileInfo"></param>
    ''' <returns>Si o No</returns>
    Public Shared Function IsComprimido(
                            ByVal paramNombreFicheroFileInfo As System.IO.FileInfo
                            ) As Boolean

      ' A Nothing argument throws when Extension is read. That and any lookup failure are caught
      ' and give False, so False also covers a failed check.
      Dim resultado As Boolean
      Dim misFicherosMimeTypeListV0 As List(Of MimeTypeVO) = Nothing

      Try

        Using iana_MymeTypeTest As New Net.Mime.InternetMimeType()

          ' Realizar la búsqueda de todos los tipos MymeTipe que son iguales a la extensión
          iana_MymeTypeTest.BuscarTiposMime(paramNombreFicheroFileInfo.Extension)
          misFicherosMimeTypeListV0 = New List(Of MimeTypeVO)(iana_MymeTypeTest.ListaMimeTypesEncontrados)

        End Using

        resultado = False
        If misFicherosMimeTypeListV0.Count > 0 Then

          For Each mymeVO0 As Net.Mime.MimeTypeVO In misFicherosMimeTypeListV0
            ' ToUpper makes the match case-insensitive. Any entry whose subtype is "compressed"
            ' (application/compressed) makes the result True.
            Dim subtipo = mymeVO0.CadenaMime.Substring(mymeVO0.CadenaMime.IndexOf("/"c) + 1).ToUpper
            If String.Equals(subtipo, "COMPRESSED") Then
              resultado = True
              Exit For
            End If

          Next

        End If

      Catch ex As Exception
        resultado = False
      End Try

      Return resultado

    End Function

  End Class

End Namespace
