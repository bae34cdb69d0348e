Namespace Util.NomFic

    ''' <summary>
    ''' Base de los nombres de fichero que se piden con un cuadro de diálogo (Open / Save):
    ''' título, extensión por defecto y filtro del diálogo.
    ''' </summary>
    Public MustInherit Class NombreDeFicheroFileDialogBASE2021
        Inherits NombreDeFichero2020

        Public Property DefaultTituloVentanaFileDialog As String = String.Empty
        Public Property DefaultExtension As String = String.Empty
        ''' <summary>
        ''' Filtro completo del diálogo, p.ej. "Soap (*.soap)|*.soap". Vacío: todos los archivos.
        ''' </summary>
        Public Property FiltroFileDialog As String = String.Empty

        Protected Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Texto para la propiedad Filter del diálogo.
        ''' </summary>
        Protected Function GenerarTextoFiltro() As String
            If String.IsNullOrWhiteSpace(Me.FiltroFileDialog) Then Return Util.IO.WpfFiltros.GetFiltroGenerico()
            Return Me.FiltroFileDialog
        End Function

        ''' <summary>
        ''' Informe de los valores del diálogo, para los mensajes de error.
        ''' </summary>
        Public Function ToInforme() As String
            Using sw As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                Dim formato As String = "{0,-25}: [{1}]"
                sw.WriteLine("----")
                sw.WriteLine(formato, "Clase", Me.GetType.Name)
                sw.WriteLine(formato, "- Título", Me.DefaultTituloVentanaFileDialog)
                sw.WriteLine(formato, "- Extensión por defecto", Me.DefaultExtension)
                sw.WriteLine(formato, "- Filtro", Me.FiltroFileDialog)
                sw.WriteLine(formato, "- Nombre de fichero", Me.NombreCompletoFicheroString)
                sw.WriteLine("/ Eof informe")
                Return sw.ToString
            End Using
        End Function

    End Class

End Namespace
