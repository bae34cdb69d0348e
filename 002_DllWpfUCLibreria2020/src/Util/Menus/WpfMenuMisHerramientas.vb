' Gathers the shared actions behind a Tools menu: starting the calculator, Notepad or the default
' browser, opening the options window, and opening a word-count dialog. Each action is a Shared
' method that can be wired straight to a menu handler. The word-count actions first check the text
' and show a message box instead of the dialog when there is nothing to count.
Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020.Util.Logica

Namespace Util.Menus
    Public NotInheritable Class WpfMenuMisHerramientas

#Region "Constructor de la clase"
        ''' <summary>
        ''' Private so the class cannot be created and only its Shared members are used.
        ''' </summary>
        Private Sub New()
        End Sub

#End Region

#Region "SubMenu de Menu de Herramientas"
        Public Shared Sub AccionMenuHerramientasCalculadora()
            Call Util.Lanzar.WpfLanzarCalculadora.TryLanzarCalculadora()
        End Sub
        Public Shared Sub AccionMenuHerramientasBlokDeNotas()
            Call Util.Lanzar.WpfLanzarNotepad.TryLanzarNotepad()
        End Sub
        Public Shared Sub AccionMenuHerramientasNavegador()
            Call Util.Lanzar.WpfLanzarUnTextoToNavegador.TryLanzarNavegadorPorDefecto()
        End Sub
        Public Shared Sub AccionMenuHerramientasOpciones()

            Dim VarUnaVentanaOpciones As New WindowMenuHerramientasOpciones
            ' Manual placement makes the window open at its own Left and Top values instead of
            ' being centred on an owner.
            VarUnaVentanaOpciones.WindowStartupLocation = System.Windows.WindowStartupLocation.Manual
            ' ShowDialog blocks until the user closes the options window. Close then runs on the
            ' window after the dialog has returned.
            VarUnaVentanaOpciones.ShowDialog()
            VarUnaVentanaOpciones.Close()

        End Sub
        ''' <summary>
        ''' The TextBox must not be Nothing, because its Text is read at once. Text that is empty or
        ''' only whitespace gets a message box, while any other text opens the count dialog centred
        ''' on paramVentanaPadre.
        ''' </summary>
        Public Shared Sub AccionMenuHerramientasContarPalabras(ByRef paramVentanaPadre As Window, paramTextoBoxParaAnalizar As TextBox)
            'Comprobar que hay texto para contar
            If String.IsNullOrWhiteSpace(paramTextoBoxParaAnalizar.Text) Then
                Dim VarTitulo As String = "Estadísticas"

                Dim VarMensaje As String
                Using VarStringwriter As New System.IO.StringWriter()
                    ' The time is stamped in UTC, so the message shows the same clock whatever the
                    ' local time zone.
                    VarStringwriter.WriteLine(" Fecha (UTC) : {0}", DateAndTime.Now.ToUniversalTime)
                    VarStringwriter.WriteLine("Estadísticas  : ")
                    VarStringwriter.WriteLine("---------------------------------------------")
                    VarStringwriter.WriteLine("PROBLEMA")
                    VarStringwriter.WriteLine("El texto esta vacío, no se puede contar nada")

                    VarStringwriter.WriteLine("/Eof")
                    VarStringwriter.Flush()
                    VarMensaje = VarStringwriter.ToString()
                End Using
                MessageBox.Show(VarMensaje, VarTitulo, MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)
            Else
                Dim VarVentanaDeContar As New WindowMenuHerramientasContarPalabrasDialog
                ' Setting the owner is what lets CenterOwner below centre the dialog over the
                ' parent window.
                VarVentanaDeContar.Owner = paramVentanaPadre
                VarVentanaDeContar.WindowStartupLocation = WindowStartupLocation.CenterOwner
                ' Hands the TextBox to the dialog before ShowDialog, so the dialog has its input
                ' when it appears.
                VarVentanaDeContar.ZAccionMenuHerramientasContarPalabras(paramTextoBoxParaAnalizar)
                VarVentanaDeContar.ShowDialog()
                VarVentanaDeContar.Close()
            End If

        End Sub
        ''' <summary>
        ''' Same check and message as the TextBox overload, but it takes plain text. It sets no
        ''' owner, so the dialog uses its own default start position.
        ''' </summary>
        Public Shared Sub AccionMenuHerramientasContarPalabras(paramTextoParaAnalizar As String)
            'Comprobar que hay texto para contar
            If String.IsNullOrWhiteSpace(paramTextoParaAnalizar) Then
                Dim VarTitulo As String = "Estadísticas"

                Dim VarMensaje As String
                Using VarStringwriter As New System.IO.StringWriter()
                    VarStringwriter.WriteLine(" Fecha (UTC) : {0}", DateAndTime.Now.ToUniversalTime)
                    VarStringwriter.WriteLine("Estadísticas  : ")
                    VarStringwriter.WriteLine("---------------------------------------------")
                    VarStringwriter.WriteLine("PROBLEMA")
                    VarStringwriter.WriteLine("El texto esta vacío, no se puede contar nada")

                    VarStringwriter.WriteLine("/Eof")
                    VarStringwriter.Flush()
                    VarMensaje = VarStringwriter.ToString()
                End Using
                MessageBox.Show(VarMensaje, VarTitulo, MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)
            Else
                Dim VarVentanaDeContar As New WindowMenuHerramientasContarPalabrasDialog
                VarVentanaDeContar.ZAccionMenuHerramientasContarPalabras(paramTextoParaAnalizar)
                VarVentanaDeContar.ShowDialog()
                VarVentanaDeContar.Close()
            End If

        End Sub
#End Region

    End Class
End Namespace
