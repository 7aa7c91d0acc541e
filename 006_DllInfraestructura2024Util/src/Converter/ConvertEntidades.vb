Imports System.Text

Namespace Converter

    ''' <summary>
    ''' Changes characters of a text into HTML or XML entities. The EConvertir flags choose which
    ''' characters; EEntidades chooses named HTML entities (Html) or numeric ones (Xml). With
    ''' EEntidades.None the text comes back as it is.
    ''' </summary>
    Public NotInheritable Class ConvertEntidades

        Private Sub New()
        End Sub

        Public Shared Function CaracterToEntidad(ByVal paramTexto As String,
                                                 ByVal paramConvertir As EConvertir,
                                                 ByVal paramEntidades As EEntidades) As String
            If String.IsNullOrEmpty(paramTexto) OrElse paramEntidades = EEntidades.None Then Return paramTexto

            Dim esHtml As Boolean = (paramEntidades = EEntidades.Html)
            Dim todo As Boolean = (paramConvertir And EConvertir.Todo) = EConvertir.Todo
            Dim resultado As New StringBuilder(paramTexto)

            ' The ampersand goes first, so the entities added afterwards are not converted again.
            If todo OrElse (paramConvertir And EConvertir.SoloAmpersand) = EConvertir.SoloAmpersand Then
                resultado.Replace("&", "&amp;")
            End If
            If todo OrElse (paramConvertir And EConvertir.SoloAngulitos) = EConvertir.SoloAngulitos Then
                resultado.Replace("<", "&lt;").Replace(">", "&gt;")
            End If
            If todo OrElse (paramConvertir And EConvertir.SoloComilasDobles) = EConvertir.SoloComilasDobles Then
                resultado.Replace("""", "&quot;")
            End If
            If todo OrElse (paramConvertir And EConvertir.SoloComilasSencillas) = EConvertir.SoloComilasSencillas Then
                resultado.Replace("'", If(esHtml, "&#39;", "&apos;"))
            End If
            If todo OrElse (paramConvertir And EConvertir.SoloCaracteres) = EConvertir.SoloCaracteres Then
                ' The ñ is written as its number in both cases ("&#241;").
                For Each caracter As Char In "ñÑ"
                    resultado.Replace(caracter.ToString(), AuxEntidad(caracter, False))
                Next
            End If
            If todo OrElse (paramConvertir And EConvertir.SoloVocalesAcentuadas) = EConvertir.SoloVocalesAcentuadas Then
                For Each caracter As Char In "áéíóúÁÉÍÓÚ"
                    resultado.Replace(caracter.ToString(), AuxEntidad(caracter, esHtml))
                Next
            End If

            Return resultado.ToString()
        End Function

        ''' <summary>
        ''' The text ready for a node or attribute of an XHTML document: every character of
        ''' EConvertir.Todo as a numeric (XML) entity.
        ''' </summary>
        Public Shared Function MontarTextoParaNodoXhtml(ByVal paramTexto As String) As String
            Return CaracterToEntidad(paramTexto, EConvertir.Todo, EEntidades.Xml)
        End Function

        ''' <summary>
        ''' Html: the named entity of an accented vowel ("á" gives "&amp;aacute;").
        ''' Otherwise the numeric one ("á" gives "&amp;#225;").
        ''' </summary>
        Private Shared Function AuxEntidad(ByVal paramCaracter As Char, ByVal paramEsHtml As Boolean) As String
            If Not paramEsHtml Then Return String.Concat("&#", AscW(paramCaracter).ToString(Globalization.CultureInfo.InvariantCulture), ";")
            Dim sinAcento As Char = "aeiouAEIOU"("áéíóúÁÉÍÓÚ".IndexOf(paramCaracter))
            Return String.Concat("&", sinAcento, "acute;")
        End Function

    End Class

End Namespace
