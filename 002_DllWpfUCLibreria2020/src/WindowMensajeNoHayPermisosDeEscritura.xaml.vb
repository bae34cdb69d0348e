' Shows a message window that closes on its finish button and opens hyperlink targets through
' shell execution, disabling any link whose address is not well formed.
Imports System.Windows.Navigation
Imports System.Diagnostics

Imports System
Imports System.Net.WebRequestMethods
Imports System.Windows.Markup
Imports System.Windows
Imports System.Windows.Documents

Public Class WindowMensajeNoHayPermisosDeEscritura
    Private Sub ButtonTerminar_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub HiperlinkMyGueb_Click(sender As Object, e As RoutedEventArgs)
        ExecuteHypeLink(sender)

    End Sub


    'For Deal whit Hyperlinck XAML
    Private Sub ExecuteHypeLink(ByVal sender As Object)

        ' Any failure, such as a sender that is not a Hyperlink or a link without NavigateUri, is
        ' swallowed by the empty Catch, so the click simply does nothing.
        Try
            Dim link As Hyperlink = DirectCast(sender, Hyperlink)

            If link IsNot Nothing Then

                Dim destinoUrl As New Uri(link.NavigateUri.AbsoluteUri)

                If destinoUrl.IsWellFormedOriginalString() Then

                    Using myProcess As New Process

                        With myProcess
                            .StartInfo.FileName = destinoUrl.AbsoluteUri
                            ' Shell execution lets the system choose the handler for the URL
                            ' instead of running it as a program.
                            .StartInfo.UseShellExecute = True
                            .StartInfo.CreateNoWindow = True
                            .Start()
                        End With

                    End Using


                Else
                    link.IsEnabled = False
                End If

            End If

        Catch ex As Exception


        End Try


    End Sub

    Private Sub Hyperlink_RequestNavigate(sender As Object, e As RequestNavigateEventArgs)

        ' Opens the requested address directly, without ExecuteHypeLink's well-formedness check.
        Process.Start(New ProcessStartInfo(e.Uri.AbsoluteUri))
    End Sub

End Class
