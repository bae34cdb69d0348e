' Supplies the multi-line about text explaining that the tool colours Visual Basic code the way
' the Visual Studio editor does, returned inside pre tags for pasting into an HTML page. The text
' is built on the first call and cached in a shared field. Every later call returns that same
' string without rebuilding it.
Imports System.Globalization
Imports System.IO

Namespace Util.Menus

    Public Class TextoDescripcionAplicacion
        ''' <summary>
        ''' Shared cache for the text. It stays Nothing until GetDescripcion first runs, and every
        ''' caller in the process reads the same value.
        ''' </summary>
        Private Shared campoTextoDescripcion As String

        Public Shared Function GetDescripcion() As String

            ' A null or whitespace cache triggers the build. Because the built text is never
            ' blank, the build happens only once per process under sequential calls.
            If String.IsNullOrWhiteSpace(campoTextoDescripcion) Then

                ' Each WriteLine ends with Environment.NewLine. The writer's culture would affect
                ' only formatted values, and none are written here.
                Using sWriter As StringWriter = New StringWriter(CultureInfo.CurrentCulture)

                    sWriter.WriteLine("")
                    sWriter.WriteLine("=====================================")
                    sWriter.WriteLine(" Herramienta coloreado de código ")
                    sWriter.WriteLine("====================================")
                    sWriter.WriteLine("")
                    sWriter.WriteLine("Es una herramienta para programadores ")
                    sWriter.WriteLine("")
                    sWriter.WriteLine("Esta herramienta está diseñada para colorear un código (de momento solo de Visual Basic .Net) para simular la forma en la que el IDE de Visual Studio colorea y muestra el código")
                    sWriter.WriteLine("")
                    sWriter.WriteLine("Devuelve un texto que simula la forma en la que muestra el IDE de Visual Studio el código, utilizando distintos colores para los distintos elementos del código fuente")
                    sWriter.WriteLine("")
                    sWriter.WriteLine("El texto devuelto esta dentro de unas etiquetas <pre>, y esta preparado para incluirlo mediante [copy / paste] en el cuerpo de una pagina Html, y esa es realmente la razón de haber escrito este código")
                    sWriter.WriteLine("")
                    sWriter.WriteLine("La idea original de este texto la tuvo hace muuuuccchhhooooo tiempo el Maestro (Pedro Ejemplo) con su utilidad [gsColorearCodigo]")
                    sWriter.WriteLine("https://www.autor-original.example/net/vs2005/utilidades/gsColorearCodigo.htm")
                    sWriter.WriteLine("")
                    ' Using Write rather than WriteLine joins this call and the next two into a
                    ' single output line.
                    sWriter.Write("Que, (tengo que reconocer que),")
                    sWriter.Write(" he usado muchas veces, pero ha llegado un momento en el que necesitaba esta funcionalidad desde código, y,")
                    sWriter.WriteLine(" a modo de desafío la he escrito y ¡¡ Funciona !!")
                    sWriter.WriteLine("")
                    sWriter.WriteLine("Una última advertencia")
                    sWriter.Write("Este código lo he escrito para satisfacer una necesidad mía, si lo encuentras útil, úsalo,")
                    sWriter.WriteLine("pero no te quejes (demasiado) si no hace lo que tu necesitas que haga")
                    sWriter.WriteLine("")

                    sWriter.WriteLine("--------------------------------------------")
                    sWriter.WriteLine("Zaragoza a 8 de Febrero de 2022 ")
                    ' Flush comes before ToString, which then reads the writer's buffer after the
                    ' last write.
                    sWriter.Flush()

                    campoTextoDescripcion = sWriter.ToString()

                End Using ' End Using sWriter As StringWriter = New StringWriter()
            End If

            Return campoTextoDescripcion
        End Function


    End Class

End Namespace
