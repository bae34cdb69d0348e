' Prints plain text through the WPF print dialog by wrapping it in a one-paragraph FlowDocument
' with 100-unit padding on every side and passing its paginator to the dialog. Instances come from
' the factory methods or the public constructor that takes the text. The parameterless PrintDialog
' beeps and stops when the stored text is blank; otherwise it calls the overload with a fixed job
' name. Dispose clears the stored text.
Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Controls
Namespace Util.IO.Printer

Public Class Wpf_ImpresionFlowDocument
    Implements IDisposable
    ''' <summary>
    ''' Protected, so callers outside the class and its subclasses must use CreateNew or Create.
    ''' </summary>
    Protected Sub New()
    End Sub
    Public Shared Function CreateNew() As Wpf_ImpresionFlowDocument
        Return New Wpf_ImpresionFlowDocument
    End Function
    Public Shared Function Create(paramTextoParaImprimir As String) As Wpf_ImpresionFlowDocument
        Dim retorno = New Wpf_ImpresionFlowDocument
        retorno.TextoParaImprimir = paramTextoParaImprimir
        Return retorno
    End Function


    Property TextoParaImprimir As String = String.Empty

    Sub New(paramTextoParaImprimir As String)
        TextoParaImprimir = paramTextoParaImprimir
    End Sub


    ''' <summary>
    ''' Prints the stored text; blank or null text only plays the system beep and shows no dialog.
    ''' </summary>
    Public Sub PrintDialog()

        If String.IsNullOrWhiteSpace(TextoParaImprimir) Then
            Dim Audio = New Microsoft.VisualBasic.Devices.Audio
            Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
            Exit Sub
        End If


        ' The job name is always the class name here.
        Me.PrintDialog(TextoParaImprimir, "Wpf_ImpresionFlowDocument")

    End Sub

    ''' <summary>
    ''' This overload does not check for blank text, and the job name defaults to an empty string.
    ''' </summary>
    Public Sub PrintDialog(paramTextoParaImprimir As String, Optional paramNombreTrabajoImpresion As String = "")

        Dim Dialog1 As System.Windows.Controls.PrintDialog

        Dialog1 = New System.Windows.Controls.PrintDialog()
        ' All pages are preselected, and the dialog still lets the user enter a page range.
        Dialog1.PageRangeSelection = PageRangeSelection.AllPages
        Dialog1.UserPageRangeEnabled = True

        Dim BloqueTexto As New Run(paramTextoParaImprimir)
        Dim FirstParagraph As New Paragraph(BloqueTexto)


        'https://docs.microsoft.com/en-us/dotnet/desktop/wpf/documents/fixeddocument?view=netframeworkdesktop-4.8
        Dim FlowDocument1Var = New FlowDocument(FirstParagraph)
        ' Thickness values are device-independent units of 1/96 inch, so 100 is a little over one
        ' inch on each side.
        Dim unMargen As New Thickness
        unMargen.Bottom = 100
        unMargen.Left = 100
        unMargen.Right = 100
        unMargen.Top = 100
        FlowDocument1Var.PagePadding = unMargen 'pagePadding property is something that more denotes margins..

        ':::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
        If Dialog1.ShowDialog() = True Then
            ' ShowDialog returns a nullable Boolean; only True prints, so cancelling or closing
            ' the dialog does nothing.
            Dialog1.PrintDocument(CType(FlowDocument1Var, System.Windows.Documents.IDocumentPaginatorSource).DocumentPaginator, paramNombreTrabajoImpresion)
        End If
        ':::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::

    End Sub

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

        'To detect redundant calls
        If Not campoDisposedValue Then
            campoDisposedValue = True
            If paramQuienMeLLama Then

            End If

            ' After disposal the text is Nothing, so a later PrintDialog() call only beeps.
            TextoParaImprimir = Nothing
        End If

    End Sub

#Region "Instance fields"
    Private campoDisposedValue As Boolean = False
#End Region

#Region " IDisposable Support "


    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambies el código, limpialo en el Dispose(paramQuienMeLLama As Boolean) de arriba
        Me.Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub
#End Region

End Class
End Namespace
