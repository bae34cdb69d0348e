''' <summary>
''' Wraps the inner list control UcListBoxDatos so it holds a list of UnaUriVO items, and edits
''' those items through WindowEntraUriDialog. The add and modify handlers open the dialog modally
''' and put its result into the list only when the user confirms. ZFromVO fills the list from a
''' collection and ZToVO reads it back, and both skip empty items. The title properties and ZReset
''' pass straight through to the inner control, and they return defaults or do nothing while that
''' control is Nothing.
''' </summary>
Public Class Uc_Wpf_ColeccionUris2020

#Region "Constructor "

    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

    End Sub
#End Region


#Region "Propiedades"


    ''' <summary>
    ''' The Nothing check lets this be called before the inner list control exists.
    ''' </summary>
    Public Sub ZReset()
        If UcListBoxDatos Is Nothing Then Return
        UcListBoxDatos.ZClear()
    End Sub

    ''' <summary>
    ''' Used only when a new entry is added: it is handed to the dialog as its output address.
    ''' </summary>
    Public Property ZDireccionSalida As String = String.Empty

#End Region

#Region "Eventos propios del control usuario"
    Private Sub UcListBoxDatos_ZEventoBotonAyudaPulsado(sender As Object, e As EventArgs)
    End Sub

    Private Sub UcListBoxDatos_ZEventoDarDeAlta(sender As Object, e As EventArgs)

        Dim objForm As New WindowEntraUriDialog
        objForm.WindowStartupLocation = WindowStartupLocation.CenterOwner

        ' Entries added here are always requested as relative addresses.
        objForm.ZTipoDireccionQueSeGenera = LayerModelo.ETipoDireccion.Relativa
        objForm.ZDireccionSalida = Me.ZDireccionSalida

        objForm.Topmost = False
        ' ShowDialog returns a nullable Boolean, so "= True" is false for both False and Nothing,
        ' and cancelling or closing the dialog adds nothing.
        If objForm.ShowDialog = True Then
            Dim unauri As LayerModelo.UnaUriVO
            unauri = objForm.ZToUnaUriVO()
            'Añadimos sin repetidos
            UcListBoxDatos.ZAddSinRepetidos(unauri)
        End If

    End Sub

    ''' <summary>
    ''' The dialog is prefilled from the chosen item, and on OK the new value replaces that same
    ''' item object in the list.
    ''' </summary>
    Private Sub UcListBoxDatos_ZEventoModificar(sender As Object, e As Uc_Wpf_listboxEventArgs)
        Dim objUnaUriVO As LayerModelo.UnaUriVO = e.ZObjeto

        Dim objForm As New WindowEntraUriDialog
        objForm.ZFromUnaUriVO(objUnaUriVO)

        If objForm.ShowDialog = True Then
            Dim unauri As LayerModelo.UnaUriVO
            unauri = objForm.ZToUnaUriVO()
            UcListBoxDatos.ZReemplazar(objUnaUriVO, unauri)

        End If

    End Sub
#End Region

#Region "Propiedades"

    Public Property ZTituloMensaje As String
        Get
            ' While the inner control is Nothing, reads return these defaults and writes are
            ' dropped.
            If UcListBoxDatos Is Nothing Then Return String.Empty
            Return UcListBoxDatos.ZTituloMensaje
        End Get
        Set(value As String)
            If UcListBoxDatos Is Nothing Then Return
            UcListBoxDatos.ZTituloMensaje = value
        End Set
    End Property

    Public Property ZTituloVisible As Visibility
        Get
            If UcListBoxDatos Is Nothing Then Return Visibility.Visible
            Return UcListBoxDatos.ZTituloVisible
        End Get
        Set(value As Visibility)
            If UcListBoxDatos Is Nothing Then Return
            UcListBoxDatos.ZTituloVisible = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when the list has no items, not an empty collection; if every item is empty
    ''' the result is an empty collection. Example: three items with one empty gives a collection of
    ''' two.
    ''' </summary>
    Public Function ZToVO() As LayerModelo.UnaUriVO_Coleccion
        Dim resultado As LayerModelo.UnaUriVO_Coleccion = Nothing
        Try


            If UcListBoxDatos.ZCount() > 0 Then
                resultado = LayerModelo.UnaUriVO_Coleccion.CreateNew
                For i As Integer = 0 To UcListBoxDatos.ZCount() - 1
                    Dim objUnaUriVO As LayerModelo.UnaUriVO = UcListBoxDatos.ZItem(i)
                    If objUnaUriVO.IsEmpty Then Continue For
                    resultado.Add(objUnaUriVO)

                Next
            End If
        Catch ex As Exception
            Throw
        End Try
        Return resultado
    End Function

    ''' <summary>
    ''' The list is cleared first, so Nothing or an empty collection leaves it empty, as in the
    ''' authors list.
    ''' </summary>
    Public Sub ZFromVO(paramUnaUriVO_Coleccion As LayerModelo.UnaUriVO_Coleccion)
        Try
            UcListBoxDatos.ZClear()
            If paramUnaUriVO_Coleccion IsNot Nothing Then
                If paramUnaUriVO_Coleccion.Count > 0 Then
                    ' Uses ZAdd rather than ZAddSinRepetidos, so duplicates in the input
                    ' collection are kept.
                    For Each unUnaUriVO As LayerModelo.UnaUriVO In paramUnaUriVO_Coleccion
                        If unUnaUriVO.IsEmpty Then Continue For
                        UcListBoxDatos.ZAdd(unUnaUriVO)
                    Next
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region


End Class
