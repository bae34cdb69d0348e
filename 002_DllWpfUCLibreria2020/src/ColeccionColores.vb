''' <summary>
''' Holds a fixed table of named colours, each carrying an English name, a Spanish name, an
''' uppercase "#RRGGBB" code and its three 0–255 components, and translates between names and codes.
''' The constructor fills the list once through CargaColores. After that, the three lookup functions
''' scan the list from the start and stop at the first match. Because several entries share a code,
''' the order in which CargaColores adds them decides which name a code lookup returns. Each lookup
''' returns a fallback value when nothing matches, and never signals the miss.
''' </summary>
Friend Class ColeccionColores
  Inherits List(Of UnColor)
  ''' <summary>
  ''' Fills the list as soon as it is built, so a new instance is ready for lookups with no further
  ''' call.
  ''' </summary>
  Public Sub New()
    ' CargaColores only appends entries. Calling it again on the same instance would add every
    ' colour a second time. Lookups would still return the same first matches, but Count would
    ' double.
    Call CargaColores()
  End Sub

  ''' <summary>
  ''' Each entry is English name, Spanish name, hex code, then red, green and blue. The components
  ''' equal the hex pairs; for example "#F0F8FF" gives F0=240, F8=248, FF=255.
  ''' </summary>
  Sub CargaColores()

    ' This entry is first and shares "#FFFFFF" with "white". A code lookup for "#FFFFFF" therefore
    ' always stops here and returns "unnamed" or "Sin nombre", never "white".
    Add(New UnColor("unnamed", "Sin nombre", "#FFFFFF", 255, 255, 255))
    Add(New UnColor("aliceblue", "Azul Alicia", "#F0F8FF", 240, 248, 255))
    Add(New UnColor("amethyst", "Amatista", "#9966CC", 153, 102, 204))
    Add(New UnColor("antiquewhite", "Blanco Antiguo", "#FAEBD7", 250, 235, 215))
    Add(New UnColor("aqua", "Agua", "#00FFFF", 0, 255, 255))
    Add(New UnColor("aquamarine", "Aguamarina", "#7FFFD4", 127, 255, 212))
    Add(New UnColor("azure", "Azul Celeste", "#F0FFFF", 240, 255, 255))

    Add(New UnColor("beige", "Beige", "#F5F5DC", 245, 245, 220))
    Add(New UnColor("bisque", "Bizcocho", "#FFE4C4", 255, 228, 196))
    Add(New UnColor("black", "Negro", "#000000", 0, 0, 0))
    Add(New UnColor("blanchedalmond", "Almendra", "#FFEBCD", 255, 235, 205))
    Add(New UnColor("blue", "Azul", "#0000FF", 0, 0, 255))
    Add(New UnColor("blueviolet", "Azul Violeta", "#8A2BE2", 138, 43, 226))
    Add(New UnColor("brown", "Marrón", "#A52A2A", 165, 42, 42))
    Add(New UnColor("burlywood", "Madera Fuerte", "#DEB887", 222, 184, 135))

    Add(New UnColor("cadetblue", "Azul Cadete", "#5F9EA0", 95, 158, 160))
    Add(New UnColor("chartreuse", "Verde Cartujano", "#7FFF00", 127, 255, 0))
    Add(New UnColor("chocolate", "Marrón Chocolate", "#D2691E", 210, 105, 30))
    Add(New UnColor("coral", "Naranja Coral", "#FF7F50", 255, 127, 80))
    Add(New UnColor("cornsilk", "Seda de Maíz", "#FFF8DC", 255, 248, 220))
    Add(New UnColor("cornflowerblue", "Azul Añil", "#6495ED", 100, 149, 237))
    Add(New UnColor("crimson", "Carmesí", "#DC143C", 220, 20, 60))
    ' This entry shares "#00FFFF" with "aqua", which is added earlier. Code lookups for "#00FFFF"
    ' return "aqua", and "cyan" is reachable only by name.
    Add(New UnColor("cyan", "Cian Azul claro saturado", "#00FFFF", 0, 255, 255))

    Add(New UnColor("darkmagenta", "Magenta Oscuro", "#8B008B", 139, 0, 139))
    Add(New UnColor("darkblue", "Azul Oscuro", "#00008B", 0, 0, 139))
    Add(New UnColor("darkcyan", "Cyan Oscuro", "#008B8B", 0, 139, 139))
    Add(New UnColor("darkgoldenrod", "Vara de Oro Oscura", "#B8860B", 184, 134, 11))
    Add(New UnColor("darkgray", "Gris Oscuro", "#A9A9A9", 169, 169, 169))
    Add(New UnColor("darkgreen", "Verde Oscuro", "#006400", 0, 100, 0))
    Add(New UnColor("darkkhaki", "Amarillo Caqui Oscuro", "#BDB76B", 189, 183, 107))
    Add(New UnColor("darkorange", "Naranja Oscuro", "#FF8C00", 255, 140, 0))
    Add(New UnColor("darkorchid", "Orquídea Oscuro", "#9932CC", 153, 50, 204))
    Add(New UnColor("darkred", "Rojo Oscuro", "#8B0000", 139, 0, 0))
    Add(New UnColor("darksalmon", "Salmón Oscuro", "#E9967A", 233, 150, 122))
    Add(New UnColor("darkseagreen", "Verde Mar Oscuro", "#8FBC8F", 143, 188, 143))
    Add(New UnColor("darkslateblue", "Azul Pizarra Oscuro", "#483D8B", 72, 61, 139))
    Add(New UnColor("darkslategray", "Gris Pizarra Oscuro", "#2F4F4F", 47, 79, 79))
    Add(New UnColor("darkturquoise", "Turquesa Oscuro", "#00CED1", 0, 206, 209))
    Add(New UnColor("darkviolet", "Violeta Oscuro", "#9400D3", 148, 0, 211))

    Add(New UnColor("darkolivegreen", "Verde Oliva Oscuro", "#556B2F", 85, 107, 47))
    Add(New UnColor("deeppink", "Rosa Profundo", "#FF1493", 255, 20, 147))
    Add(New UnColor("deepskyblue", "Azul Cielo Profundo", "#00BFFF", 0, 191, 255))
    Add(New UnColor("dimgray", "Gris Tenue", "#696969", 105, 105, 105))
    Add(New UnColor("dodgerblue", "Azul Capota", "#1E90FF", 30, 144, 255))
    Add(New UnColor("firebrick", "Rojo Fuego", "#B22222", 178, 34, 34))
    Add(New UnColor("floralwhite", "Blanco Floral", "#FFFAF0", 255, 250, 240))
    Add(New UnColor("forestgreen", "Verde Bosque", "#228B22", 34, 139, 34))
    ' This entry shares "#FF00FF" with "magenta", which is added later. Code lookups for "#FF00FF"
    ' return "fuchsia".
    Add(New UnColor("fuchsia", "Fucsia", "#FF00FF", 255, 0, 255))
    Add(New UnColor("gainsboro", "Gris Gainsboro", "#DCDCDC", 220, 220, 220))
    Add(New UnColor("ghostwhite", "Blanco Fantasma", "#F8F8FF", 248, 248, 255))
    Add(New UnColor("gold", "Amarillo Oro", "#FFD700", 255, 215, 0))
    Add(New UnColor("goldenrod", "Vara de Oro", "#DAA520", 218, 165, 32))
    Add(New UnColor("gray", "Gris", "#808080", 128, 128, 128))
    Add(New UnColor("green", "Verde", "#008000", 0, 128, 0))
    Add(New UnColor("greenyellow", "Verde Amarillento", "#ADFF2F", 173, 255, 47))

    Add(New UnColor("honeydew", "Miel Crema", "#F0FFF0", 240, 255, 240))
    Add(New UnColor("hotpink", "Rosa Cálido", "#FF69B4", 255, 105, 180))
    Add(New UnColor("indianred", "Rojo Indio", "#CD5C5C", 205, 92, 92))
    Add(New UnColor("indigo", "Indigo", "#4B0082", 75, 0, 130))
    Add(New UnColor("ivory", "Blanco Marfil", "#FFFFF0", 255, 255, 240))

    Add(New UnColor("khaki", "Amarillo Caqui", "#F0E68C", 240, 230, 140))
    Add(New UnColor("lavender", "Espliego", "#E6E6FA", 230, 230, 250))
    Add(New UnColor("lavenderblush", "Lavanda", "#FFF0F5", 255, 240, 245))
    Add(New UnColor("lawngreen", "Verde Césped", "#7CFC00", 124, 252, 0))
    Add(New UnColor("lemonchiffon", "Amarillo Limón", "#FFFACD", 255, 250, 205))
    Add(New UnColor("lightblue", "Azul Claro", "#ADD8E6", 173, 216, 230))
    Add(New UnColor("lightcoral", "Coral Suave", "#F08080", 240, 128, 128))
    Add(New UnColor("lightcyan", "Cyan Suave", "#E0FFFF", 224, 255, 255))
    Add(New UnColor("lightgoldenrodyellow", "Amarillo Manzana Suave", "#FAFAD2", 250, 250, 210))
    Add(New UnColor("lightgray", "Gris Claro", "#D3D3D3", 211, 211, 211))
    Add(New UnColor("lightgreen", "Verde Claro", "#90EE90", 144, 238, 144))
    Add(New UnColor("lightpink", "Rosa Suave", "#FFB6C1", 255, 182, 193))
    Add(New UnColor("lightsalmon", "Salmón Suave", "#FFA07A", 255, 160, 122))
    Add(New UnColor("lightseagreen", "Verde Mar Claro", "#20B2AA", 32, 178, 170))
    Add(New UnColor("lightskyblue", "Azul Cielo Claro", "#87CEFA", 135, 206, 250))
    Add(New UnColor("lightsteelblue", "Azul Acero Claro", "#B0C4DE", 176, 196, 222))
    Add(New UnColor("lightyellow", "Amarillo Suave", "#FFFFE0", 255, 255, 224))
    Add(New UnColor("lime", "Lima", "#00FF00", 0, 255, 0))
    Add(New UnColor("limegreen", "Verde Lima", "#32CD32", 50, 205, 50))
    Add(New UnColor("linen", "Blanco Lino", "#FAF0E6", 250, 240, 230))
    ' Entries are grouped by first letter but are not strictly sorted; this one, "darkmagenta" and
    ' "rebeccapurple" are out of order. Code that needs a sorted list must sort it first.
    Add(New UnColor("lightslategray", "Gris Pizarra Claro", "#778899", 119, 136, 153))

    Add(New UnColor("magenta", "Magenta", "#FF00FF", 255, 0, 255))
    Add(New UnColor("maroon", "Castaño", "#800000", 128, 0, 0))
    Add(New UnColor("mediumaquamarine", "Aguamarina Medio", "#66CDAA", 102, 205, 170))
    Add(New UnColor("mediumblue", "Azul Medio", "#0000CD", 0, 0, 205))
    Add(New UnColor("mediumorchid", "Orquídea Medio", "#BA55D3", 186, 85, 211))
    Add(New UnColor("mediumpurple", "Púrpura Medio", "#9370DB", 147, 112, 219))
    Add(New UnColor("mediumseagreen", "Verde Mar Medio", "#3CB371", 60, 179, 113))
    Add(New UnColor("mediumslateblue", "Azul Pizarra Medio", "#7B68EE", 123, 104, 238))
    Add(New UnColor("mediumspringgreen", "Verde Primavera Medio", "#00FA9A", 0, 250, 154))
    Add(New UnColor("mediumturquoise", "Turquesa Medio", "#48D1CC", 72, 209, 204))
    Add(New UnColor("mediumvioletred", "Medio Violeta Rojo", "#C71585", 199, 21, 133))
    Add(New UnColor("midnightblue", "Azul Media Noche", "#191970", 25, 25, 112))
    Add(New UnColor("mistyrose", "Rosa Palo", "#FFE4E1", 255, 228, 225))
    Add(New UnColor("moccasin", "Amarillo Mocasín", "#FFE4B5", 255, 228, 181))
    Add(New UnColor("navajowhite", "Marrón Navaja", "#FFDEAD", 255, 222, 173))
    Add(New UnColor("navy", "Azul Naval", "#000080", 0, 0, 128))

    Add(New UnColor("oldlace", "Blanco Cordón Viejo", "#FDF5E6", 253, 245, 230))
    Add(New UnColor("olive", "Oliva", "#808000", 128, 128, 0))
    Add(New UnColor("olivedrab", "Verde Oliva", "#6B8E23", 107, 142, 35))
    Add(New UnColor("orange", "Naranja Puro", "#FFA500", 255, 165, 0))
    Add(New UnColor("orangered", "Naranja Rojizo", "#FF4500", 255, 69, 0))
    Add(New UnColor("orchid", "Orquídea", "#DA70D6", 218, 112, 214))

    Add(New UnColor("palegoldenrod", "Amarillo Oro Pálido", "#EEE8AA", 238, 232, 170))
    Add(New UnColor("palegreen", "Verde Pálido", "#98FB98", 152, 251, 152))
    Add(New UnColor("paleturquoise", "Turquesa Pastel", "#AFEEEE", 175, 238, 238))
    Add(New UnColor("palevioletred", "Rosa Pastel", "#DB7093", 219, 112, 147))
    Add(New UnColor("papayawhip", "Amarillo Papaya", "#FFEFD5", 255, 239, 213))
    Add(New UnColor("peachpuff", "Amarillo Melocotón", "#FFDAB9", 255, 218, 185))
    Add(New UnColor("peru", "Marrón Perú", "#CD853F", 205, 133, 63))
    Add(New UnColor("pink", "Rosa", "#FFC0CB", 255, 192, 203))
    Add(New UnColor("plum", "Ciruelo", "#DDA0DD", 221, 160, 221))
    Add(New UnColor("powderblue", "Azul Pálido", "#B0E0E6", 176, 224, 230))
    Add(New UnColor("purple", "Púrpura", "#800080", 128, 0, 128))

    Add(New UnColor("red", "Rojo Puro", "#FF0000", 255, 0, 0))
    Add(New UnColor("rosybrown", "Marrón Atractivo", "#BC8F8F", 188, 143, 143))
    Add(New UnColor("royalblue", "Azul Real", "#4169E1", 65, 105, 225))

    Add(New UnColor("saddlebrown", "Marrón Silla", "#8B4513", 139, 69, 19))
    Add(New UnColor("seashell", "Concha de Mar", "#FFF5EE", 255, 245, 238))
    Add(New UnColor("salmon", "Salmón", "#FA8072", 250, 128, 114))
    Add(New UnColor("sandybrown", "Marrón Arenoso", "#F4A460", 244, 164, 96))
    Add(New UnColor("seagreen", "Verde Mar", "#2E8B57", 46, 139, 87))
    Add(New UnColor("sienna", "Marrón Siena", "#A0522D", 160, 82, 45))
    Add(New UnColor("silver", "Plata", "#C0C0C0", 192, 192, 192))
    Add(New UnColor("skyblue", "Azul Cielo", "#87CEEB", 135, 206, 235))
    Add(New UnColor("slateblue", "Azul Pizarra", "#6A5ACD", 106, 90, 205))
    Add(New UnColor("slategray", "Gris Pizarra", "#708090", 112, 128, 144))
    Add(New UnColor("snow", "Blanco Nieve", "#FFFAFA", 255, 250, 250))
    Add(New UnColor("springgreen", "Verde Primavera", "#00FF7F", 0, 255, 127))
    Add(New UnColor("steelblue", "Azul Acero", "#4682B4", 70, 130, 180))

    Add(New UnColor("tan", "Marrón bronceado", "#D2B48C", 210, 180, 140))
    Add(New UnColor("teal", "Cárcel", "#008080", 0, 128, 128))
    Add(New UnColor("thistle", "Cardo", "#D8BFD8", 216, 191, 216))
    Add(New UnColor("tomato", "Tomate", "#FF6347", 255, 99, 71))
    Add(New UnColor("turquoise", "Turquesa", "#40E0D0", 64, 224, 208))

    Add(New UnColor("violet", "Violeta", "#EE82EE", 238, 130, 238))

    Add(New UnColor("wheat", "Marrón Trigo", "#F5DEB3", 245, 222, 179))
    ' A name lookup for "white" finds this entry and returns "#FFFFFF". That is the same result as
    ' an unknown name, because "#FFFFFF" is also BuscarCodigoExadecimal's fallback.
    Add(New UnColor("white", "Blanco", "#FFFFFF", 255, 255, 255))
    Add(New UnColor("whitesmoke", "Blanco Humo", "#F5F5F5", 245, 245, 245))

    Add(New UnColor("yellow", "Amarillo Puro", "#FFFF00", 255, 255, 0))
    Add(New UnColor("yellowgreen", "Amarillo Verdoso", "#9ACD32", 154, 205, 50))

    ' Added last, so it is matched after every other entry. Its code is unique, so its position
    ' does not affect any lookup.
    Add(New UnColor("rebeccapurple", "purpura de Rebeca", "#663399", 102, 51, 153))

  End Sub
  ''' <summary>
  ''' Returns the English name for an exact hex code, or echoes the input when no entry matches. A
  ''' caller cannot tell a miss from a hit by type alone, only by comparing the result with the
  ''' argument.
  ''' </summary>
  Public Function BuscarNombreIngles(paramCodigoHexadecimalRgb As String) As String
    'Devolver el nombre del color, si existe
    Dim result As String = paramCodigoHexadecimalRgb
    ' Linear scan in insertion order; the first match wins, which is what settles the duplicate
    ' codes.
    For Each itemCol As UnColor In Me
      ' String.Equals here is ordinal and case-sensitive. "#F0F8FF" matches, but "#f0f8ff" or a
      ' code without "#" matches nothing and comes back unchanged. A Nothing argument never
      ' matches and returns Nothing.
      If String.Equals(itemCol.ValorHexadecimalRgb, paramCodigoHexadecimalRgb) Then
        result = itemCol.NombreIngles
        Exit For
      End If
    Next
    ' Either the matched name or the untouched argument.
    Return result
  End Function
  ''' <summary>
  ''' Same scan as BuscarNombreIngles, but returns the Spanish name. Its fallback and case rules are
  ''' the same: "#ffffff" returns "#ffffff", while "#FFFFFF" returns "Sin nombre".
  ''' </summary>
  Public Function BuscarNombreEspañol(paramCodigoHexadecimalRgb As String) As String
    'Devolver el nombre del color, si existe
    Dim result As String = paramCodigoHexadecimalRgb
    For Each itemCol As UnColor In Me
      ' The match is exact and case-sensitive, as in BuscarNombreIngles, so both functions agree
      ' on which codes they recognise.
      If String.Equals(itemCol.ValorHexadecimalRgb, paramCodigoHexadecimalRgb) Then
        result = itemCol.NombreEspañol
        Exit For
      End If
    Next
    Return result
  End Function
  ''' <summary>
  ''' Maps an English name to its hex code, ignoring letter case, with "#FFFFFF" as the fallback.
  ''' For example, "AliceBlue" lowercases to "aliceblue" and returns "#F0F8FF", while "nocolor"
  ''' returns "#FFFFFF".
  ''' </summary>
  Public Function BuscarCodigoExadecimal(paramNombreInglesDelColor As String) As String
    ' The fallback is the same code as "unnamed" and "white", so a returned "#FFFFFF" does not
    ' show whether the name was found.
    Dim result As String = "#FFFFFF"
    For Each itemCol As UnColor In Me
      ' Both sides are lowercased before an ordinal comparison, which makes the match
      ' case-insensitive. A Nothing argument makes ToLower throw NullReferenceException before any
      ' comparison runs. Names with spaces, such as "alice blue", do not match.
      If String.Equals(itemCol.NombreIngles.ToLower, paramNombreInglesDelColor.ToLower) Then
        result = itemCol.ValorHexadecimalRgb
        Exit For
      End If
    Next
    ' Always a "#" followed by six uppercase hex digits, whether from the table or from the
    ' fallback.
    Return result
  End Function

  Public Sub CreateColor(paramTrasparencia As Integer, paramComponenteRojo As Integer,
                         paramComponenteVerde As Integer, paramComponenteAzul As Integer)
    Dim kolor As String = String.Format("#{0}{1}{2}{3}",
                                        paramTrasparencia.ToString("X"),
                                        paramTrasparencia.ToString("X"),
                                        paramTrasparencia.ToString("X"),
                                        paramTrasparencia.ToString("X"))


  End Sub

End Class
