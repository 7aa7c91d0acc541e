Namespace Net

  ''' <summary>
  ''' Only the extension is read, so the file need not exist. ToUpper makes the match
  ''' case-insensitive, e.g. "foto.Cr2" matches ".CR2".
  ''' </summary>
  Public Class IsImageRaw

#Region "Constructores"

    Private Sub New()

    End Sub

#End Region

    ''' <summary>
    ''' Comprueba si el fichero proporcionado es una imagen raw
    ''' </summary>
    ''' <param name="paramNombreFicheroFileInfo">Nombre del fichero a testear</param>
    ''' <returns>True si es un fichero raw</returns>
    ''' <remarks>Opcionalmente se permiten extensiones raw al estilo 
    ''' cr2, arw, dng, nef, nrw, orf, raf, rw2, srw
    ''' </remarks>
    Public Shared Function IsRaw(ByVal paramNombreFicheroFileInfo As System.IO.FileInfo) As Boolean
      Try
        If paramNombreFicheroFileInfo Is Nothing Then
          Return False
        End If

        Dim extNom As String = paramNombreFicheroFileInfo.Extension.ToUpper

        Select Case (extNom)

          Case ".RAW", ".CR2"
            Return True

          Case ".ARW"
            Return True

          Case ".DNG"
            Return True

          Case ".NEF"
            Return True

          Case ".NRW"
            Return True

          Case ".ORF"
            Return True

          Case ".RAF"
            Return True

          Case ".RW2"
            Return True

          Case ".SRW"
            Return True

          Case Else

        End Select
        Return False

      Catch ex As Exception

        ' Any exception gives False, so False covers both "not raw" and a failed check.
        Return False

      End Try

    End Function

  End Class
End Namespace
