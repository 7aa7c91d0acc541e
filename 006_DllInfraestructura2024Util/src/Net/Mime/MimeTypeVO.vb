Namespace Net.Mime

    ''' <summary>
    ''' One entry of the MIME catalogue: a file extension (with its leading dot) and its MIME string.
    ''' </summary>
    <Serializable()>
    Public Class MimeTypeVO

        Public ReadOnly Property Extension As String

        Public ReadOnly Property CadenaMime As String

        ''' <summary>
        ''' The main type, the text of CadenaMime before the slash ("image" for "image/png").
        ''' </summary>
        Public ReadOnly Property TipoMimePrincipal As String
            Get
                Dim posicion As Integer = Me.CadenaMime.IndexOf("/"c)
                If posicion < 0 Then Return Me.CadenaMime
                Return Me.CadenaMime.Substring(0, posicion)
            End Get
        End Property

        Public Sub New(paramExtension As String, paramCadenaMime As String)
            Me._Extension = paramExtension
            Me._CadenaMime = paramCadenaMime
        End Sub

    End Class

End Namespace
