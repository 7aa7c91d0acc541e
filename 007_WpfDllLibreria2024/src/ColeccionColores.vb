''' <summary>
''' Holds a fixed table of named colours and answers lookups between their hexadecimal codes and
''' their English or Spanish names. The class is itself a list of UnColor, filled by the constructor
''' through CargaColores. Every search walks that list from the start and returns the first entry
''' that matches, so entry order decides the answer wherever two names share a code. The lookups
''' fall back to a default instead of failing: code searches return their input, and the name search
''' returns #FFFFFF. CreateColor builds a #-prefixed string from four numeric components.
''' </summary>
Friend Class ColeccionColores
    Inherits List(Of UnColor)
    ''' <summary>
    ''' Instacia del objeto ColeccionDeColores y le agrega colores
    ''' </summary>
    Public Sub New()
        ' Filling the list here means a new instance is ready for lookups with no further call.
        ' Calling CargaColores again later appends a second copy of every entry, which doubles
        ' Count but leaves lookup results unchanged, because the first copy is always found first.
        Me.CargaColores()
    End Sub
    ''' <summary>
    ''' Appends 142 entries in a fixed order, each with an English key, a Spanish label, a code
    ''' written as # plus six uppercase hex digits, and three decimal components. The code searches
    ''' below compare strings exactly, so callers need this same uppercase, #-prefixed form to get a
    ''' match.
    ''' </summary>
    Public Sub CargaColores()
        ' This entry comes before "white" and is given the same code #FFFFFF, so a search by that
        ' code stops here. The English result is "unnamed" and the Spanish one is "Sin nombre",
        ' never "white" or "Blanco".
        Me.Add(New UnColor("unnamed", "Sin nombre", "#FFFFFF", 255, 255, 255))
        Me.Add(New UnColor("aliceblue", "Azul Alicia", "#F0F8FF", 240, 248, 255))
        Me.Add(New UnColor("amethyst", "Amatista", "#9966CC", 153, 102, 204))
        Me.Add(New UnColor("antiquewhite", "Blanco Antiguo", "#FAEBD7", 250, 235, 215))
        ' "aqua" here and "cyan" further down are both given #00FFFF; because this one is added
        ' first, code searches for #00FFFF return "aqua" or "Agua".
        Me.Add(New UnColor("aqua", "Agua", "#00FFFF", 0, 255, 255))
        Me.Add(New UnColor("aquamarine", "Aguamarina", "#7FFFD4", 127, 255, 212))
        Me.Add(New UnColor("azure", "Azul Celeste", "#F0FFFF", 240, 255, 255))
        Me.Add(New UnColor("beige", "Beige", "#F5F5DC", 245, 245, 220))
        Me.Add(New UnColor("bisque", "Bizcocho", "#FFE4C4", 255, 228, 196))
        Me.Add(New UnColor("black", "Negro", "#000000", 0, 0, 0))
        Me.Add(New UnColor("blanchedalmond", "Almendra", "#FFEBCD", 255, 235, 205))
        Me.Add(New UnColor("blue", "Azul", "#0000FF", 0, 0, 255))
        Me.Add(New UnColor("blueviolet", "Azul Violeta", "#8A2BE2", 138, 43, 226))
        Me.Add(New UnColor("brown", "Marrón", "#A52A2A", 165, 42, 42))
        Me.Add(New UnColor("burlywood", "Madera Fuerte", "#DEB887", 222, 184, 135))
        Me.Add(New UnColor("cadetblue", "Azul Cadete", "#5F9EA0", 95, 158, 160))
        Me.Add(New UnColor("chartreuse", "Verde Cartujano", "#7FFF00", 127, 255, 0))
        Me.Add(New UnColor("chocolate", "Marrón Chocolate", "#D2691E", 210, 105, 30))
        Me.Add(New UnColor("coral", "Naranja Coral", "#FF7F50", 255, 127, 80))
        Me.Add(New UnColor("cornsilk", "Seda de Maíz", "#FFF8DC", 255, 248, 220))
        Me.Add(New UnColor("cornflowerblue", "Azul Añil", "#6495ED", 100, 149, 237))
        Me.Add(New UnColor("crimson", "Carmesí", "#DC143C", 220, 20, 60))
        ' Only a search by English name can reach this entry; a code search for #00FFFF stops at
        ' "aqua" earlier in the list.
        Me.Add(New UnColor("cyan", "Cian Azul claro saturado", "#00FFFF", 0, 255, 255))
        Me.Add(New UnColor("darkmagenta", "Magenta Oscuro", "#8B008B", 139, 0, 139))
        Me.Add(New UnColor("darkblue", "Azul Oscuro", "#00008B", 0, 0, 139))
        Me.Add(New UnColor("darkcyan", "Cyan Oscuro", "#008B8B", 0, 139, 139))
        Me.Add(New UnColor("darkgoldenrod", "Vara de Oro Oscura", "#B8860B", 184, 134, 11))
        Me.Add(New UnColor("darkgray", "Gris Oscuro", "#A9A9A9", 169, 169, 169))
        Me.Add(New UnColor("darkgreen", "Verde Oscuro", "#006400", 0, 100, 0))
        Me.Add(New UnColor("darkkhaki", "Amarillo Caqui Oscuro", "#BDB76B", 189, 183, 107))
        Me.Add(New UnColor("darkorange", "Naranja Oscuro", "#FF8C00", 255, 140, 0))
        Me.Add(New UnColor("darkorchid", "Orquídea Oscuro", "#9932CC", 153, 50, 204))
        Me.Add(New UnColor("darkred", "Rojo Oscuro", "#8B0000", 139, 0, 0))
        Me.Add(New UnColor("darksalmon", "Salmón Oscuro", "#E9967A", 233, 150, 122))
        Me.Add(New UnColor("darkseagreen", "Verde Mar Oscuro", "#8FBC8F", 143, 188, 143))
        Me.Add(New UnColor("darkslateblue", "Azul Pizarra Oscuro", "#483D8B", 72, 61, 139))
        Me.Add(New UnColor("darkslategray", "Gris Pizarra Oscuro", "#2F4F4F", 47, 79, 79))
        Me.Add(New UnColor("darkturquoise", "Turquesa Oscuro", "#00CED1", 0, 206, 209))
        Me.Add(New UnColor("darkviolet", "Violeta Oscuro", "#9400D3", 148, 0, 211))
        Me.Add(New UnColor("darkolivegreen", "Verde Oliva Oscuro", "#556B2F", 85, 107, 47))
        Me.Add(New UnColor("deeppink", "Rosa Profundo", "#FF1493", 255, 20, 147))
        Me.Add(New UnColor("deepskyblue", "Azul Cielo Profundo", "#00BFFF", 0, 191, 255))
        Me.Add(New UnColor("dimgray", "Gris Tenue", "#696969", 105, 105, 105))
        Me.Add(New UnColor("dodgerblue", "Azul Capota", "#1E90FF", 30, 144, 255))
        Me.Add(New UnColor("firebrick", "Rojo Fuego", "#B22222", 178, 34, 34))
        Me.Add(New UnColor("floralwhite", "Blanco Floral", "#FFFAF0", 255, 250, 240))
        Me.Add(New UnColor("forestgreen", "Verde Bosque", "#228B22", 34, 139, 34))
        ' "fuchsia" and the later "magenta" share #FF00FF, so a code search for it returns
        ' "fuchsia" or "Fucsia".
        Me.Add(New UnColor("fuchsia", "Fucsia", "#FF00FF", 255, 0, 255))
        Me.Add(New UnColor("gainsboro", "Gris Gainsboro", "#DCDCDC", 220, 220, 220))
        Me.Add(New UnColor("ghostwhite", "Blanco Fantasma", "#F8F8FF", 248, 248, 255))
        Me.Add(New UnColor("gold", "Amarillo Oro", "#FFD700", 255, 215, 0))
        Me.Add(New UnColor("goldenrod", "Vara de Oro Oscura", "#DAA520", 218, 165, 32))
        Me.Add(New UnColor("gray", "Gris", "#808080", 128, 128, 128))
        Me.Add(New UnColor("green", "Verde", "#008000", 0, 128, 0))
        Me.Add(New UnColor("greenyellow", "Verde Amarillento", "#ADFF2F", 173, 255, 47))
        Me.Add(New UnColor("honeydew", "Miel Crema", "#F0FFF0", 240, 255, 240))
        Me.Add(New UnColor("hotpink", "Rosa Cálido", "#FF69B4", 255, 105, 180))
        Me.Add(New UnColor("indianred", "Rojo Indio", "#CD5C5C", 205, 92, 92))
        Me.Add(New UnColor("indigo", "Indigo", "#4B0082", 75, 0, 130))
        Me.Add(New UnColor("ivory", "Blanco Marfil", "#FFFFF0", 255, 255, 240))
        Me.Add(New UnColor("khaki", "Amarillo Caqui", "#F0E68C", 240, 230, 140))
        Me.Add(New UnColor("lavender", "Espliego", "#E6E6FA", 230, 230, 250))
        Me.Add(New UnColor("lavenderblush", "Lavanda", "#FFF0F5", 255, 240, 245))
        Me.Add(New UnColor("lawngreen", "Verde Césped", "#7CFC00", 124, 252, 0))
        Me.Add(New UnColor("lemonchiffon", "Amarillo Limón", "#FFFACD", 255, 250, 205))
        Me.Add(New UnColor("lightblue", "Azul Claro", "#ADD8E6", 173, 216, 230))
        Me.Add(New UnColor("lightcoral", "Coral Suave", "#F08080", 240, 128, 128))
        Me.Add(New UnColor("lightcyan", "Cyan Suave", "#E0FFFF", 224, 255, 255))
        Me.Add(New UnColor("lightgoldenyellow", "Amarillo Manzana Suave", "#FAFAD2", 250, 250, 210))
        Me.Add(New UnColor("lightgray", "Gris Claro", "#D3D3D3", 211, 211, 211))
        Me.Add(New UnColor("lightgreen", "Verde Claro", "#90EE90", 144, 238, 144))
        Me.Add(New UnColor("lightpink", "Rosa Suave", "#FFB6C1", 255, 182, 193))
        Me.Add(New UnColor("lightsalmon", "Salmón Suave", "#FFA07A", 255, 160, 122))
        Me.Add(New UnColor("lightseagreen", "Verde Mar Claro", "#20B2AA", 32, 178, 170))
        Me.Add(New UnColor("lightskyblue", "Azul Cielo Claro", "#87CEFA", 135, 206, 250))
        Me.Add(New UnColor("lightsteelblue", "Azul Acero Claro", "#B0C4DE", 176, 196, 222))
        Me.Add(New UnColor("lightyellow", "Amarillo Suave", "#FFFFE0", 255, 255, 224))
        Me.Add(New UnColor("lime", "Lima", "#00FF00", 0, 255, 0))
        Me.Add(New UnColor("limegreen", "Verde Lima", "#32CD32", 50, 205, 50))
        Me.Add(New UnColor("linen", "Blanco Lino", "#FAF0E6", 250, 240, 230))
        Me.Add(New UnColor("lightslategray", "Gris Pizarra Claro", "#778899", 119, 136, 153))
        ' As with cyan, this entry is found only by its English name, since "fuchsia" holds the
        ' same code earlier in the list.
        Me.Add(New UnColor("magenta", "Magenta", "#FF00FF", 255, 0, 255))
        Me.Add(New UnColor("maroon", "Castaño", "#800000", 128, 0, 0))
        Me.Add(New UnColor("mediumaquamarine", "Aguamarina Medio", "#66CDAA", 102, 205, 170))
        Me.Add(New UnColor("mediumblue", "Azul Medio", "#0000CD", 0, 0, 205))
        Me.Add(New UnColor("mediumorchid", "Orquídea Medio", "#BA55D3", 186, 85, 211))
        Me.Add(New UnColor("mediumpurple", "Púrpura Medio", "#9370DB", 147, 112, 219))
        Me.Add(New UnColor("mediumseagreen", "Verde Mar Medio", "#3CB371", 60, 179, 113))
        Me.Add(New UnColor("mediumslateblue", "Azul Pizarra Medio", "#7B68EE", 123, 104, 238))
        Me.Add(New UnColor("mediumspringgreen", "Verde Primavera Medio", "#00FA9A", 0, 250, 154))
        Me.Add(New UnColor("mediumturquoise", "Turquesa Medio", "#48D1CC", 72, 209, 204))
        Me.Add(New UnColor("mediumvioletred", "Medio Violeta Rojo", "#C71585", 199, 21, 133))
        Me.Add(New UnColor("midnightblue", "Azul Media Noche", "#191970", 25, 25, 112))
        Me.Add(New UnColor("mistyrose", "Rosa Palo", "#FFE4E1", 255, 228, 225))
        Me.Add(New UnColor("moccasin", "Amarillo Mocasín", "#FFE4B5", 255, 228, 181))
        Me.Add(New UnColor("navajowhite", "Marrón Navaja", "#FFDEAD", 255, 222, 173))
        Me.Add(New UnColor("navy", "Azul Naval", "#000080", 0, 0, 128))
        Me.Add(New UnColor("oldlace", "Blanco Cordón Viejo", "#FDF5E6", 253, 245, 230))
        Me.Add(New UnColor("olive", "Oliva", "#808000", 128, 128, 0))
        Me.Add(New UnColor("olivedrab", "Verde Oliva", "#6B8E23", 107, 142, 35))
        Me.Add(New UnColor("orange", "Naranja Puro", "#FFA500", 255, 165, 0))
        Me.Add(New UnColor("orangered", "Naranja Rojizo", "#FF4500", 255, 69, 0))
        Me.Add(New UnColor("orchid", "Orquídea", "#DA70D6", 218, 112, 214))
        Me.Add(New UnColor("palegoldenrod", "Amarillo Oro Pálido", "#EEE8AA", 238, 232, 170))
        Me.Add(New UnColor("palegreen", "Verde Pálido", "#98FB98", 152, 251, 152))
        Me.Add(New UnColor("paleturquoise", "Turquesa Pastel", "#AFEEEE", 175, 238, 238))
        Me.Add(New UnColor("palevioletred", "Rosa Pastel", "#DB7093", 219, 112, 147))
        Me.Add(New UnColor("papayawhip", "Amarillo Papaya", "#FFEFD5", 255, 239, 213))
        Me.Add(New UnColor("peachpuff", "Amarillo Melocotón", "#FFDAB9", 255, 218, 185))
        Me.Add(New UnColor("peru", "Marrón Perú", "#CD853F", 205, 133, 63))
        Me.Add(New UnColor("pink", "Rosa", "#FFC0CB", 255, 192, 203))
        Me.Add(New UnColor("plum", "Ciruelo", "#DDA0DD", 221, 160, 221))
        Me.Add(New UnColor("powderblue", "Azul Pálido", "#B0E0E6", 176, 224, 230))
        Me.Add(New UnColor("purple", "Púrpura", "#800080", 128, 0, 128))
        Me.Add(New UnColor("red", "Rojo Puro", "#FF0000", 255, 0, 0))
        Me.Add(New UnColor("rosybrown", "Marrón Atractivo", "#BC8F8F", 188, 143, 143))
        Me.Add(New UnColor("royalblue", "Azul Real", "#4169E1", 65, 105, 225))
        Me.Add(New UnColor("saddlebrown", "Marrón Silla", "#8B4513", 139, 69, 19))
        Me.Add(New UnColor("seashell", "Concha de Mar", "#FFF5EE", 255, 245, 238))
        Me.Add(New UnColor("salmon", "Salmón Oscuro", "#FA8072", 250, 128, 114))
        Me.Add(New UnColor("sandybrown", "Marrón Arenoso", "#F4A460", 244, 164, 96))
        Me.Add(New UnColor("seagreen", "Verde Mar", "#2E8B57", 46, 139, 87))
        Me.Add(New UnColor("sienna", "Marrón Siena", "#A0522D", 160, 82, 45))
        Me.Add(New UnColor("silver", "Plata", "#C0C0C0", 192, 192, 192))
        Me.Add(New UnColor("skyblue", "Azul Cielo", "#87CEEB", 135, 206, 235))
        Me.Add(New UnColor("slateblue", "Azul Pizarra", "#6A5ACD", 106, 90, 205))
        Me.Add(New UnColor("slategray", "Gris Pizarra", "#708090", 112, 128, 144))
        Me.Add(New UnColor("snow", "Blanco Nieve", "#FFFAFA", 255, 250, 250))
        Me.Add(New UnColor("springgreen", "Verde Primavera", "#00FF7F", 0, 255, 127))
        Me.Add(New UnColor("steelblue", "Azul Acero", "#4682B4", 70, 130, 180))
        Me.Add(New UnColor("tan", "Marrón bronceado", "#D2B48C", 210, 180, 140))
        Me.Add(New UnColor("teal", "Cárcel", "#008080", 0, 128, 128))
        Me.Add(New UnColor("thistle", "Cardo", "#D8BFD8", 216, 191, 216))
        Me.Add(New UnColor("tomato", "Tomate", "#FF6347", 255, 99, 71))
        Me.Add(New UnColor("turquoise", "Turquesa", "#40E0D0", 64, 224, 208))
        Me.Add(New UnColor("violet", "Violeta Oscuro", "#EE82EE", 238, 130, 238))
        Me.Add(New UnColor("wheat", "Marrón Trigo", "#F5DEB3", 245, 222, 179))
        ' Searching by the name "white" returns #FFFFFF from this entry, but searching by #FFFFFF
        ' returns the "unnamed" entry added first.
        Me.Add(New UnColor("white", "Blanco", "#FFFFFF", 255, 255, 255))
        Me.Add(New UnColor("whitesmoke", "Blanco Humo", "#F5F5F5", 245, 245, 245))
        Me.Add(New UnColor("yellow", "Amarillo Puro", "#FFFF00", 255, 255, 0))
        Me.Add(New UnColor("yellowgreen", "Amarillo Verdoso", "#9ACD32", 154, 205, 50))
        ' Added last, so any code search that matches nothing runs through all 142 entries, ending
        ' after this one, before falling back to its default.
        Me.Add(New UnColor("rebeccapurple", "purpura de Rebeca", "#663399", 102, 51, 153))
    End Sub
    ''' <summary>
    ''' Recibe un nombre de código exadecimal RGB (51569) y devuelve el nombre en INGLES del color. "si no se encuentra le código devuelve el mismo código"
    ''' </summary>
    ''' <param name="paramCodigoHexadecimalRgb">código hexadecimal RGB del color, ejemplo 51569</param>
    ''' <returns>String</returns>
    Public Function BuscarNombreIngles(ByVal paramCodigoHexadecimalRgb As String) As String
        ' Assigning to the function name sets the value returned if the loop finds no match, so an
        ' unknown code comes back unchanged. For example, "#123456" returns "#123456" and "ffffff"
        ' returns "ffffff".
        BuscarNombreIngles = paramCodigoHexadecimalRgb
        ' Entries are visited in insertion order, and the Return leaves on the first hit, so later
        ' entries that carry the same code are never reached.
        For Each color As UnColor In Me
            ' String.Equals with two strings compares ordinally and is case-sensitive. "#ffffff"
            ' therefore matches nothing, while "#FFFFFF" matches the unnamed entry.
            If String.Equals(color.ValorHexadecimalRgb, paramCodigoHexadecimalRgb) Then
                Return color.NombreIngles
            End If
        Next
    End Function
    ''' <summary>
    ''' Recibe un nombre de código exadecimal RGB (51569) y devuelve el nombre en ESPAÑOL del color. "si no se encuentra le código devuelve el mismo código"
    ''' </summary>
    ''' <param name="paramCodigoHexadecimalRgb">código hexadecimal RGB del color, ejemplo 51569</param>
    ''' <returns>String</returns>
    Public Function BuscarNombreEspañol(ByVal paramCodigoHexadecimalRgb As String) As String
        ' Same fallback as the English search: the input is returned as-is when no entry carries
        ' that exact code.
        BuscarNombreEspañol = paramCodigoHexadecimalRgb
        For Each color As UnColor In Me
            If String.Equals(color.ValorHexadecimalRgb, paramCodigoHexadecimalRgb) Then
                ' For shared codes the label comes from the entry added first, so "#FFFFFF" gives
                ' "Sin nombre" rather than "Blanco", and "#00FFFF" gives "Agua" rather than the
                ' cyan label.
                Return color.NombreEspañol
            End If
        Next
    End Function
    ''' <summary>
    ''' Recibe un nombre de color del ingles ("aliceblue") y busca el codigo hexadecimal RGB (2533) sino se encuetra devuelve blanco #FFFFFF
    ''' </summary>
    ''' <param name="paramNombreInglesDelColor">string Ej:amethyst</param>
    ''' <returns>String</returns>
    Public Function BuscarCodigoExadecimal(ByVal paramNombreInglesDelColor As String) As String
        ' The fallback equals the white code, so the result alone cannot tell an unknown name from
        ' "white". For example, "whte" and "white" both give #FFFFFF.
        BuscarCodigoExadecimal = "#FFFFFF"
        ' Names are unique in the table except in letter case, so the first match is the only
        ' match; "aqua" and "cyan" still both give #00FFFF.
        For Each color As UnColor In Me
            ' Both sides are lowercased before the ordinal compare, so "AliceBlue" finds
            ' "aliceblue". ToLower follows the current culture, and passing Nothing raises
            ' NullReferenceException on the first iteration, since the list is never empty after
            ' construction.
            If String.Equals(color.NombreIngles.ToLower, paramNombreInglesDelColor.ToLower) Then
                Return color.ValorHexadecimalRgb
            End If
        Next
    End Function
    ''' <summary>
    ''' Takes the four components in the order transparency, red, green, blue, and writes them into
    ''' the string in that same order.
    ''' </summary>
    Public Sub CreateColor(ByVal paramTrasparencia As Integer, ByVal paramComponenteRojo As Integer, ByVal paramComponenteVerde As Integer, ByVal paramComponenteAzul As Integer)
        ' The "X" format gives uppercase hex using only as many digits as the value needs: 255
        ' gives FF, 128 gives 80 and 10 gives A. So (255, 128, 10, 0) yields "#FF80A0".
        Dim vHex As String = String.Format("#{0}{1}{2}{3}", paramTrasparencia.ToString("X"), paramComponenteRojo.ToString("X"), paramComponenteVerde.ToString("X"), paramComponenteAzul.ToString("X"))
    End Sub

End Class
'https://www.colores-com.es/colores-lista-completa.html
'https://cssauthor.com/css-color-code/
'https://www.w3schools.com/colors/colors_names.asp
'https://www.w3schools.com/tags/ref_colorpicker.asp
