' Builds, once per process, a fixed multi-line help text that describes the file-renaming tool,
' and returns it on every call. GetDescripcion fills a shared field the first time it runs and
' returns that cached string afterwards. The class holds no instance state, so callers use the
' shared function directly.
Imports System.IO
Imports System.Globalization

Namespace Util.Menus
''' <summary>
''' Clase que devuelve un texto  con las características de la App
''' </summary>
''' <remarks></remarks>
Public Class TextoDescripcionAplicacion

    ''' <summary>
    ''' Shared cache for the text. It stays Nothing until the first call to GetDescripcion and then
    ''' holds the full text for the life of the process.
    ''' </summary>
    Private Shared campoTextoDescripcion As String

    ''' <summary>
    ''' Método que da la descripción del programa.
    ''' Se ha optado por dar todo el texto en forma de función para poder crear una instancia más sencilla.
    ''' No ha implicaciones-relaciones con el resto de los campos de la clase.
    ''' </summary>
    ''' <returns>Cadena de texto</returns>
    ''' <remarks></remarks>
    Public Shared Function GetDescripcion() As String

        ' Nothing, empty and whitespace-only values all count as "not built yet", so only the
        ' first call pays for writing the lines.
        If String.IsNullOrWhiteSpace(TextoDescripcionAplicacion.campoTextoDescripcion) Then

            ' The writer's culture affects only how values are formatted; every line written here
            ' is a literal, so the resulting text does not change with the culture.
            Using miStringWriter As New IO.StringWriter(CultureInfo.CurrentCulture)
                ' The empty first line makes the returned text begin with a line break, which puts
                ' the heading one line below wherever the text is shown.
                miStringWriter.WriteLine("")
                miStringWriter.WriteLine("============================================================")
                miStringWriter.WriteLine("Herramienta para cambiar el nombre de un grupo de ficheros")
                miStringWriter.WriteLine("============================================================")
                miStringWriter.WriteLine("")
                miStringWriter.WriteLine("Es una herramienta para programadores ")
                miStringWriter.WriteLine("")
                miStringWriter.WriteLine("Esta herramienta permite reemplazar un texto del nombre de un fichero por uno nuevo y después grabarlo en el disco")
                miStringWriter.WriteLine("")
                miStringWriter.WriteLine("Es decir, reemplaza el texto viejo por el texto nuevo en el nombre de los ficheros")
                miStringWriter.WriteLine("")
                miStringWriter.WriteLine("Actúa únicamente sobre los nombres de fichero contenidos en una carpeta  que se elije en la ventana principal")
                miStringWriter.WriteLine("")
                miStringWriter.WriteLine("Solo actúa sobre los ficheros de esta ventana, no trabaja ni busca en las ventanas hijas")
                miStringWriter.WriteLine("")
                miStringWriter.WriteLine("Después se introduce el texto viejo (que deberá coincidir exactamente ( mayúsculas y minúsculas y se introduce el texto nuevo que sera reemplazado.")
                miStringWriter.WriteLine("")
                miStringWriter.WriteLine("El texto nuevo se admite que sea una cadena vacía, de esta forma se sustituye un texto por nada.")
                miStringWriter.WriteLine("")
                miStringWriter.WriteLine("La herramienta recorre TODOS los ficheros buscando coincidencias en el nombre, si existen se genera una lista con los nombres viejos y los nuevos.")
                miStringWriter.WriteLine("")
                miStringWriter.WriteLine("Si existe algún problema de conflicto de nombres no se permite el cambio de nombres.")
                miStringWriter.WriteLine("")
                miStringWriter.WriteLine("Si todo esta correcto, pulsando el botón [Aceptar], se inicia el proceso del cambio de nombres")
                miStringWriter.WriteLine("")
                miStringWriter.WriteLine("Una última Observación:")
                miStringWriter.WriteLine("Esta Herramienta ha sido diseñada para resolver un problema concreto mio, si a ti te sirve de ayuda me alegrare por ello.")
                miStringWriter.WriteLine("-----------------------------------")
                miStringWriter.WriteLine("Zaragoza a 09 de diciembre del 2021")
                miStringWriter.WriteLine("-----------------------------------")
                ' Flush runs before ToString so that every written line is part of the captured
                ' text.
                miStringWriter.Flush()
                ' The text is captured inside the Using block, before the writer is disposed at
                ' End Using.
                campoTextoDescripcion = miStringWriter.ToString
            End Using

        End If

        ' On later calls this returns the same cached string without touching a writer.
        Return campoTextoDescripcion

    End Function

End Class

End Namespace
