Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace Util.Ini

    ''' <summary>
    ''' Fichero INI ([Seccion] y lineas Clave=Valor) leído al crearlo y guardado en disco con Flush
    ''' o al liberarlo (Dispose). Secciones y claves no distinguen mayúsculas de minúsculas; los
    ''' números se escriben y leen con la cultura invariante.
    ''' </summary>
    Public Class IniFile
        Implements IIniFile

        ''' <summary>
        ''' The file's location is fixed at construction. The file is read only in the constructor,
        ''' and written only by Flush.
        ''' </summary>
        Private ReadOnly campoIniFileInfo As FileInfo
        ''' <summary>
        ''' Sections and their keys live in lists of pairs, not dictionaries, so both keep the order
        ''' of the file on the next Flush. Every lookup is a linear, case-insensitive scan. A
        ''' section header that repeats in the file merges into the first one found. A key that
        ''' repeats inside a section is kept as separate entries.
        ''' </summary>
        Private ReadOnly campoSecciones As New List(Of KeyValuePair(Of String, List(Of KeyValuePair(Of String, String))))
        ''' <summary>
        ''' WriteValue sets this flag, and so does any delete that removes something. Flush returns
        ''' without touching the disk while it is False.
        ''' </summary>
        Private campoPendienteDeGrabar As Boolean

        ''' <summary>
        ''' Un nombre sin ruta, como el del módulo sin extensión, va a la carpeta de datos de la
        ''' aplicación del usuario (ApplicationData\datos_app) con la extensión ".ini".
        ''' </summary>
        Public Sub New(paramNombreFichero As String)
            ' For example, "Opciones" becomes ApplicationData\datos_app\Opciones.ini.
            Me.New(New FileInfo(NombreCompleto(paramNombreFichero)))
        End Sub

        Public Sub New(paramFicheroIni As FileInfo)
            campoIniFileInfo = paramFicheroIni
            ' A missing file gives an empty INI without any error. The file is created by the
            ' first Flush after a write.
            If Not File.Exists(paramFicheroIni.FullName) Then Return
            Dim seccion As List(Of KeyValuePair(Of String, String)) = Nothing
            ' Lines that come before the first [Seccion] header are dropped, because seccion is
            ' still Nothing. Lines starting with ";" are dropped too, as are lines whose "=" is
            ' the first character.
            For Each linea As String In File.ReadAllLines(paramFicheroIni.FullName, Encoding.UTF8)
                linea = linea.Trim
                If linea.StartsWith("[") AndAlso linea.EndsWith("]") Then
                    ' The name between the brackets is trimmed: "[ Datos ]" gives "Datos".
                    ' GetSeccion with True reuses an existing section, so repeated headers append
                    ' to the same list.
                    seccion = GetSeccion(linea.Substring(1, linea.Length - 2).Trim, True)
                ElseIf seccion IsNot Nothing AndAlso linea.IndexOf("="c) > 0 AndAlso Not linea.StartsWith(";") Then
                    ' The line splits at the first "=" only, so "Ruta=C:\a=b" gives key "Ruta" and
                    ' value "C:\a=b". Both sides are trimmed.
                    Dim posicion As Integer = linea.IndexOf("="c)
                    seccion.Add(New KeyValuePair(Of String, String)(linea.Substring(0, posicion).Trim, linea.Substring(posicion + 1).Trim))
                End If
            Next
        End Sub

        Private Shared Function NombreCompleto(paramNombreFichero As String) As String
            ' A rooted path is used exactly as given, and no ".ini" is added to it.
            If Path.IsPathRooted(paramNombreFichero) Then Return paramNombreFichero
            ' A name that already has an extension keeps it: "config.txt" stays "config.txt".
            If Not Path.HasExtension(paramNombreFichero) Then paramNombreFichero &= ".ini"
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "datos_app", paramNombreFichero)
        End Function

        Public ReadOnly Property IniFileInfo As FileInfo Implements IIniFile.IniFileInfo
            Get
                Return campoIniFileInfo
            End Get
        End Property

        ''' <summary>
        ''' Readers pass False, so looking up a missing section never creates an empty one.
        ''' WriteValue passes True.
        ''' </summary>
        Private Function GetSeccion(paramSeccion As String, paramCrear As Boolean) As List(Of KeyValuePair(Of String, String))
            For Each s In campoSecciones
                If String.Equals(s.Key, paramSeccion, StringComparison.OrdinalIgnoreCase) Then Return s.Value
            Next
            If Not paramCrear Then Return Nothing
            Dim nueva As New List(Of KeyValuePair(Of String, String))
            campoSecciones.Add(New KeyValuePair(Of String, List(Of KeyValuePair(Of String, String)))(paramSeccion, nueva))
            Return nueva
        End Function

        Private Function IndiceClave(paramSeccion As List(Of KeyValuePair(Of String, String)), paramClave As String) As Integer
            ' Returns the index of the first key that matches, or -1. That is why, with duplicate
            ' keys, only the first is read or overwritten.
            Return paramSeccion.FindIndex(Function(kv) String.Equals(kv.Key, paramClave, StringComparison.OrdinalIgnoreCase))
        End Function

#Region "Lectura"
        ''' <summary>
        ''' Devuelve defaultValue si no existe la sección o la clave.
        ''' </summary>
        Public Function GetString(sectionName As String, keyName As String, defaultValue As String) As String Implements IIniFile.GetString
            Dim seccion = GetSeccion(sectionName, False)
            If seccion Is Nothing Then Return defaultValue
            Dim indice As Integer = IndiceClave(seccion, keyName)
            ' A present key with an empty value, as in "Clave=", returns "" and not defaultValue.
            Return If(indice < 0, defaultValue, seccion(indice).Value)
        End Function

        ''' <summary>
        ''' Las lecturas numéricas y lógicas devuelven defaultValue si falta la clave o su valor
        ''' no se puede convertir.
        ''' </summary>
        Public Function GetDouble(sectionName As String, keyName As String, defaultValue As Double) As Double Implements IIniFile.GetDouble
            Dim resultado As Double
            ' A missing key yields Nothing, TryParse fails, and defaultValue is returned. Parsing
            ' is invariant, so "1.5" reads as 1.5 but "1,5" falls back to the default. Float
            ' allows exponents but not thousands separators.
            Return If(Double.TryParse(GetString(sectionName, keyName, Nothing), NumberStyles.Float, CultureInfo.InvariantCulture, resultado), resultado, defaultValue)
        End Function

        Public Function GetInt16(sectionName As String, keyName As String, defaultValue As Short) As Short Implements IIniFile.GetInt16
            Dim resultado As Short
            ' A value out of the Short range, such as "40000", fails TryParse and returns
            ' defaultValue.
            Return If(Short.TryParse(GetString(sectionName, keyName, Nothing), NumberStyles.Integer, CultureInfo.InvariantCulture, resultado), resultado, defaultValue)
        End Function

        Public Function GetInt32(sectionName As String, keyName As String, defaultValue As Integer) As Integer Implements IIniFile.GetInt32
            Dim resultado As Integer
            Return If(Integer.TryParse(GetString(sectionName, keyName, Nothing), NumberStyles.Integer, CultureInfo.InvariantCulture, resultado), resultado, defaultValue)
        End Function

        Public Function GetBoolean(sectionName As String, keyName As String, defaultValue As Boolean) As Boolean Implements IIniFile.GetBoolean
            Dim resultado As Boolean
            ' TryParse accepts "True"/"false" in any case, matching what WriteValue(Boolean)
            ' writes. A value such as "1" or "yes" gives defaultValue.
            Return If(Boolean.TryParse(GetString(sectionName, keyName, Nothing), resultado), resultado, defaultValue)
        End Function

        Public Function GetSectionNames() As String() Implements IIniFile.GetSectionNames
            ' Names come back in the order they were first read or created, with the casing of
            ' that first occurrence.
            Return campoSecciones.Select(Function(s) s.Key).ToArray
        End Function

        Public Function GetKeyNames(sectionName As String) As String() Implements IIniFile.GetKeyNames
            Return GetSectionValuesToList(sectionName).Select(Function(kv) kv.Key).ToArray
        End Function

        Public Function GetSectionValuesToDictionary(sectionName As String) As Dictionary(Of String, String) Implements IIniFile.GetSectionValuesToDictionary
            Dim resultado As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each kv In GetSectionValuesToList(sectionName)
                ' When a key appears more than once, the first value wins, just as in GetString.
                If Not resultado.ContainsKey(kv.Key) Then resultado.Add(kv.Key, kv.Value)
            Next
            Return resultado
        End Function

        Public Function GetSectionValuesToList(sectionName As String) As List(Of KeyValuePair(Of String, String)) Implements IIniFile.GetSectionValuesToList
            Dim seccion = GetSeccion(sectionName, False)
            ' The caller always gets a new list, empty when the section is missing. Changing that
            ' list leaves the INI's contents as they were.
            Return If(seccion Is Nothing, New List(Of KeyValuePair(Of String, String)), New List(Of KeyValuePair(Of String, String))(seccion))
        End Function
#End Region

#Region "Escritura"
        Public Sub WriteValue(sectionName As String, keyName As String, value As String) Implements IIniFile.WriteValue
            Dim seccion = GetSeccion(sectionName, True)
            Dim indice As Integer = IndiceClave(seccion, keyName)
            ' Nothing is stored as an empty string. On replace, the key's casing becomes the
            ' caller's casing.
            Dim par As New KeyValuePair(Of String, String)(keyName, If(value, String.Empty))
            If indice < 0 Then seccion.Add(par) Else seccion(indice) = par
            ' The flag is raised even when the new value equals the old one, so the next Flush
            ' rewrites the file.
            campoPendienteDeGrabar = True
        End Sub

        Public Sub WriteValue(sectionName As String, keyName As String, value As Double) Implements IIniFile.WriteValue
            ' "R" keeps enough digits for GetDouble to parse back the same Double.
            WriteValue(sectionName, keyName, value.ToString("R", CultureInfo.InvariantCulture))
        End Sub

        Public Sub WriteValue(sectionName As String, keyName As String, value As Short) Implements IIniFile.WriteValue
            WriteValue(sectionName, keyName, value.ToString(CultureInfo.InvariantCulture))
        End Sub

        Public Sub WriteValue(sectionName As String, keyName As String, value As Integer) Implements IIniFile.WriteValue
            WriteValue(sectionName, keyName, value.ToString(CultureInfo.InvariantCulture))
        End Sub

        Public Sub WriteValue(sectionName As String, keyName As String, value As Single) Implements IIniFile.WriteValue
            ' The Single is written with "R" as well. It has no reader of its own and is read back
            ' through GetDouble.
            WriteValue(sectionName, keyName, value.ToString("R", CultureInfo.InvariantCulture))
        End Sub

        Public Sub WriteValue(sectionName As String, keyName As String, value As Boolean) Implements IIniFile.WriteValue
            WriteValue(sectionName, keyName, value.ToString)
        End Sub

        Public Sub DeleteKey(sectionName As String, claveABorrar As String) Implements IIniFile.DeleteKey
            Dim seccion = GetSeccion(sectionName, False)
            If seccion Is Nothing Then Return
            ' RemoveAll removes every duplicate of the key. The flag is raised only if something
            ' was removed, and OrElse keeps a pending state from earlier writes.
            campoPendienteDeGrabar = seccion.RemoveAll(Function(kv) String.Equals(kv.Key, claveABorrar, StringComparison.OrdinalIgnoreCase)) > 0 OrElse campoPendienteDeGrabar
        End Sub

        Public Sub DeleteSection(sectionName As String) Implements IIniFile.DeleteSection
            ' Every section matching the name is removed, together with all of its keys.
            campoPendienteDeGrabar = campoSecciones.RemoveAll(Function(s) String.Equals(s.Key, sectionName, StringComparison.OrdinalIgnoreCase)) > 0 OrElse campoPendienteDeGrabar
        End Sub

        ''' <summary>
        ''' Graba en disco los cambios pendientes, creando la carpeta si no existe.
        ''' </summary>
        Public Sub Flush() Implements IIniFile.Flush
            If Not campoPendienteDeGrabar Then Return
            ' Creating a directory that already exists does nothing, so this is safe to repeat on
            ' every Flush.
            Directory.CreateDirectory(campoIniFileInfo.DirectoryName)
            ' False overwrites the file with the in-memory contents. Comment lines and any lines
            ' outside a section that were read at load time are not written back.
            Using sw As New StreamWriter(campoIniFileInfo.FullName, False, Encoding.UTF8)
                For Each s In campoSecciones
                    sw.WriteLine("[{0}]", s.Key)
                    For Each kv In s.Value
                        sw.WriteLine("{0}={1}", kv.Key, kv.Value)
                    Next
                    ' The blank line separates sections. The constructor skips blank lines when
                    ' reading the file again.
                    sw.WriteLine()
                Next
            End Using
            ' The flag is cleared only after the whole file was written. If the writer throws, the
            ' changes stay pending for another Flush.
            campoPendienteDeGrabar = False
        End Sub
#End Region

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Dispose only flushes, so a Using block saves any pending changes. The object is
            ' still usable afterwards.
            Flush()
        End Sub

    End Class

End Namespace
