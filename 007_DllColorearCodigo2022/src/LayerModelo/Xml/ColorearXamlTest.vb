' Reads the XAML sample file TextoXamlParaPruebasXml.txt from the folder of the module holding
' this code, then colors it with ColorearXamlCqs and returns the HTML. The file is read first
' because the colorer takes its text in the constructor.
Imports Dll_ColorearCodigo2022.LayerModelo
Imports System.Reflection
Imports System.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.IO

Namespace LayerModelo.Xml

    Public Class ColorearXamlTest

        Public Function Test() As String

            'https://stackoverflow.com/questions/52797/how-do-i-retrieve-the-data-directory-path-in-a-net-desktop-application

            'Esto es la ruta de la dll...
            Dim appPath As String = MethodBase.GetCurrentMethod.Module.FullyQualifiedName
            'Esto es el split de esa ruta completa ...
            Dim appDirectory As String = Path.GetDirectoryName(appPath)

            ' Adds a trailing separator only when the folder path lacks one.
            If Not appDirectory.EndsWith(Path.DirectorySeparatorChar) AndAlso Not appDirectory.EndsWith(Path.AltDirectorySeparatorChar) Then
                appDirectory = appDirectory & Path.DirectorySeparatorChar
            End If
            Dim fullPath As String
            fullPath = Path.Combine(appDirectory, "TextoXamlParaPruebasXml.txt")

            Dim textoCargado As String

            Using cargaCqs As New Dll_Wpf_UC_Libreria_2020.Util.IO.FileLoadTxtCqs2021(New System.IO.FileInfo(fullPath))
                cargaCqs.ExecuteTrabajo()
                textoCargado = cargaCqs.TextoLeidoDelDisco
            End Using

            Dim cqs As ColorearXamlCqs = New ColorearXamlCqs(textoCargado)

            ' Coloring failures are not thrown here: they come back as a plain-text error report
            ' inside the pre block instead of colored XAML.
            cqs.ExecuteOperacion()

            Return cqs.TextoColoreado

        End Function

    End Class

End Namespace
