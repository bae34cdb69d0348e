Option Strict On

Imports System.IO

Namespace Util.Directorios


    ''' <summary>
    ''' Conjunto de métodos que actúan sobre la cadena de un directorio.  
    ''' </summary>
    Public NotInheritable Class UtilDirectorios

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Añadir un <see cref="F:System.IO.DirectorySeparatorChar"/>  a una ruta
        ''' </summary>
        Public Shared Function RutaAñadirAlFinalElCaracterDirectorySeparatorChar(paramUnaRuta As String) As String

            ' Blank input gives String.Empty instead of an exception.
            If String.IsNullOrWhiteSpace(paramUnaRuta) Then
                Return String.Empty
            End If

            'Normaliza los caracteres
            paramUnaRuta = paramUnaRuta.Replace(
                                        Path.AltDirectorySeparatorChar,
                                        Path.DirectorySeparatorChar
                                        )

            paramUnaRuta = paramUnaRuta.Trim

            ' Any single character other than a separator or "." is treated as a drive letter,
            ' so "C" becomes "C:\" and "x" becomes "x:\".
            If paramUnaRuta.Length = 1 AndAlso
               paramUnaRuta(0) <> Path.DirectorySeparatorChar AndAlso
               paramUnaRuta(0) <> "."c Then
                paramUnaRuta = paramUnaRuta & ":" & Path.DirectorySeparatorChar
            End If

            ' Example: "C:/datos" becomes "C:\datos\". An existing trailing separator is kept and
            ' no second one is added.
            If Not paramUnaRuta.EndsWith(Path.DirectorySeparatorChar) Then
                paramUnaRuta = paramUnaRuta & Path.DirectorySeparatorChar
            End If

            Return paramUnaRuta

        End Function


        ''' <summary>
        ''' Quitar un <see cref="F:System.IO.DirectorySeparatorChar"/> si hubiera 
        ''' al final de la cadena de la ruta.
        ''' </summary>
        Public Shared Function RutaQuitarDelFinalElCaracterDirectorySeparatorChar(paramUnaRuta As String) As String

            If String.IsNullOrWhiteSpace(paramUnaRuta) Then
                Return String.Empty
            End If

            'Normaliza los caracteres
            paramUnaRuta = paramUnaRuta.Replace(
                                        Path.AltDirectorySeparatorChar,
                                        Path.DirectorySeparatorChar
                                        )

            'Si la longitud de la ruta no es muy corta 
            'c:\xx
            'NO toca la ruta.
            If paramUnaRuta.Length > 3 Then

                ' Only one trailing separator is removed, so "C:\datos\\" becomes "C:\datos\".
                ' Three characters or fewer are never changed, so "C:\" stays a root.
                If paramUnaRuta.EndsWith(Path.DirectorySeparatorChar) Then
                    'Quitamos el último caracter
                    'Por si esta repetido un separador.
                    paramUnaRuta = paramUnaRuta.Substring(0, paramUnaRuta.Length - 1)
                End If
            End If

            Return paramUnaRuta
        End Function


        ''' <summary>
        ''' Extraer el último directorio del nombre del directorio.
        ''' </summary>
        ''' <param name="paramUnaRuta">
        ''' Una cadena que contiene el nombre de un directorio
        ''' </param>
        Public Shared Function RutaExtraerLaUltimaCarpeta(paramUnaRuta As String) As String

            ' Example: "C:\datos\logs\" gives "logs". A root such as "C:\", or text with no
            ' separator such as "datos", gives String.Empty.
            Dim localBackupDir As String = RutaQuitarDelFinalElCaracterDirectorySeparatorChar(paramUnaRuta)
            Dim carpeta As String = String.Empty

            If Not String.IsNullOrWhiteSpace(localBackupDir) Then

                Dim index = localBackupDir.LastIndexOf(Path.DirectorySeparatorChar)

                '¿Hay separador path?...
                If Not index = -1 Then

                    ' Caso (1) ¿es una raiz? NO hemos quitado ningún "\"
                    ' Directorios de ls catalogos de WXX
                    If index = 2 Then
                        ' For "C:\x" the separator is at index 2 and "x" is returned. For "C:\"
                        ' nothing follows it.
                        If localBackupDir.Length > 3 Then
                            carpeta = localBackupDir.Substring(index + 1)
                        End If
                    Else
                        carpeta = localBackupDir.Substring(index + 1)
                    End If

                Else

                    'No hay separadores (son incorrectos ...)

                End If

            End If

            Return carpeta
        End Function


        ''' <summary>
        ''' Cambiar los elementos separadores de directorio <see cref="Path.DirectorySeparatorChar"/> por
        ''' el separador alternativo <see cref="Path.AltDirectorySeparatorChar"/>
        ''' </summary>
        Public Shared Function RutaNormalizaSeparadores(paramUnaRuta As String) As String

            ' Unlike the methods above, this throws on blank or whitespace input.
            If String.IsNullOrWhiteSpace(paramUnaRuta) Then
                Throw New ArgumentNullException(paramName:=NameOf(paramUnaRuta), message:="(1)No se permiten  nombres de fichero vacíos o nulos")
            End If

            Dim tmpFileName As String
            ' Example: "C:\a\b" becomes "C:/a/b". This is the opposite direction from the other
            ' methods in this class.
            tmpFileName = paramUnaRuta.Replace(
                                        Path.DirectorySeparatorChar,
                                        Path.AltDirectorySeparatorChar)

            Return tmpFileName

        End Function

        Public Shared Function RutaCombine(paramRutaPadre As String,
                                           paramRutaHija As String) As String
            Try
                ' The result always ends with a separator, so ("C:\datos", "logs") gives
                ' "C:\datos\logs\". A rooted child replaces the parent, so ("C:\a", "D:\b") gives
                ' "D:\b\". A single-letter parent becomes a drive root.
                paramRutaPadre = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(paramRutaPadre)
                Dim tmpCombine As String = Path.Combine(paramRutaPadre, paramRutaHija)
                tmpCombine = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(tmpCombine)
                Return tmpCombine
            Catch exPadre As Exception
                Throw
            End Try

        End Function

        Public Shared Function RutaCombine(paramRutaPadreDI As DirectoryInfo,
                                           paramRutaHija As String) As String
            ' A Nothing DirectoryInfo throws NullReferenceException.
            Return RutaCombine(paramRutaPadreDI.FullName, paramRutaHija)
        End Function

    End Class

End Namespace
