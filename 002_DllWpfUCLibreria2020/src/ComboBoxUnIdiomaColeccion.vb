' Wraps a WPF ComboBox around a list of UnIdiomaVO language entries, filled from a freshly built
' UnIdiomaColeccion by one of three load methods, each of which replaces the items only when the
' item count differs. Selection is read and written as a UnIdiomaVO or as its
' Codigo_ISO_3166_ALPHA_3 code, and any code with no matching item falls back to the index of the
' "spa" entry. The constructor loads the minimal set and selects the first item. The base
' SelectionChanged event is re-raised as ZSelectionChanged and marked handled.
Option Explicit On
Option Infer Off
Option Strict On
Imports System.ComponentModel
Imports System.Windows.Controls

<Serializable()>
Public Class ComboBoxUnIdiomaColeccion
    Inherits ComboBox

#Region "Control: Propiedades Generales"
#Region " EVENTOS CONVENIO = AAA_NombreObjeto + SUFIJO Del Evento    "
#Region "1.- 'SelectionChanged' EVENTO  "
    '1.- Cuándo se activa desde el exterior
    Event ZSelectionChanged As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Propagar el evento a cualquier consumidor
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub OnSelectionChanged(sender As Object, e As EventArgs)
        RaiseEvent ZSelectionChanged(sender, e)
    End Sub
    '2.- Cuándo se activa como click desde el Interior

    ''' <summary>
    ''' Evento 'SelectionChanged' que se origina por el usuario
    ''' </summary>
    Protected Sub OnSelectionChanged()
        RaiseEvent ZSelectionChanged(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Manejador de Evento Disparado desde Punto Global
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ComboBoxUnIdiomaColeccion_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles Me.SelectionChanged
        ' Relays the selection change to ZSelectionChanged subscribers; setting Handled afterwards
        ' stops the routed SelectionChanged from reaching handlers further up the element tree
        ' that do not ask for handled events.
        OnSelectionChanged(sender, e)
        '----
        e.Handled = True
    End Sub

#End Region '----------------------        
#End Region '=========================================

    Public Property ZUnIdiomaVO As UnIdiomaVO
        Get
            ' With no selection, the result of UnIdiomaVONothing.CreateNew is returned instead of
            ' the null SelectedItem.
            If Me.SelectedItem Is Nothing Then
                Return UnIdiomaVONothing.CreateNew()
            Else
                ' DirectCast throws if an item of another type was put into Items.
                Return DirectCast(Me.SelectedItem, UnIdiomaVO)
            End If
        End Get
        Set(ByVal value As UnIdiomaVO)
            Dim Existe As Boolean = False
            Dim Indice As Int32 = -1
            ' Linear search for the first item whose code matches, ignoring case through ToUpper;
            ' e.g. items "eng","spa" and value "SPA" stop at Indice 1.
            For Each item As UnIdiomaVO In CType(Me.Items, IEnumerable)
                Indice += 1
                If item.Codigo_ISO_3166_ALPHA_3.ToUpper = value.Codigo_ISO_3166_ALPHA_3.ToUpper Then
                    Existe = True
                    Exit For '---> Sustituye Return
                End If
            Next
            ' Indice is only meaningful when Existe is True, because after a full pass without a
            ' match it holds the last index.
            If Existe Then
                Me.SelectedIndex = Indice
            Else
                ' A code with no matching item selects the "spa" entry instead of clearing the
                ' selection.
                Me.SelectedIndex = ZLocalizaIndiceEspañol()
            End If
        End Set
    End Property

    Public Property ZText As String
        '-----------------------
        Get
            Dim objVO As UnIdiomaVO = Me.ZUnIdiomaVO
            Return objVO.Codigo_ISO_3166_ALPHA_3
        End Get

        '-----------------------
        Set(value As String)
            ' The lookup goes through ZGetElementById, and the result is then matched by code
            ' through the ZUnIdiomaVO setter, so a code not present in Items lands on the "spa"
            ' entry.
            Dim objVO As UnIdiomaVO = Me.ZGetElementById(value)
            Me.ZUnIdiomaVO = objVO
        End Set
    End Property


    Public ReadOnly Property ZSelectedItem As UnIdiomaVO
        Get
            If Me.SelectedItem Is Nothing Then
                Return UnIdiomaVONothing.CreateNew()
            Else
                Return DirectCast(Me.SelectedItem, UnIdiomaVO)
            End If
        End Get
    End Property


#End Region

    Public Sub New()
        '==================
        Me.ZCargaColeccionMinima()
        ' Index 0 is the first entry of the minimal collection just loaded.
        Me.SelectedIndex = 0
        '-----------
        Me.FontFamily = New Windows.Media.FontFamily("Courier New")
        '----------------------
    End Sub

    Friend Sub ZIdiomaPorDefecto()
        Me.SelectedIndex = ZLocalizaIndiceEspañol()
    End Sub

    ''' <summary>
    ''' Compares case-sensitively with "spa", unlike the ZUnIdiomaVO setter. If no item matches, the
    ''' loop ends with Indice on the last item (Items.Count - 1), and an empty list gives -1, which
    ''' clears the selection.
    ''' </summary>
    Friend Function ZLocalizaIndiceEspañol() As Integer
        Dim Indice As Int32 = -1
        For Each item As UnIdiomaVO In CType(Me.Items, IEnumerable)
            Indice += 1
            '-------------  
            If item.Codigo_ISO_3166_ALPHA_3 = "spa" Then
                Exit For ' Sustituye Return
            End If
        Next
        Return Indice
    End Function


    Friend Sub ZCargaColeccionMinima()
        Dim objUnIdiomaColeccion As UnIdiomaColeccion = New UnIdiomaColeccion
        objUnIdiomaColeccion.ZCargaColeccionMinima()
        '-----------------------------------------------    
        If objUnIdiomaColeccion.Count = Me.Items.Count Then
            Exit Sub
        End If
        '----------------------------------------
        ' Vaciar coleccion para llenarla desde cero
        '----------------------------------------
        Me.Items.Clear()
        '----------------------------------------
        ' Volcamos los elementos    
        '----------------------------------------
        For Each objUnIdiomaVO As UnIdiomaVO In objUnIdiomaColeccion
            Me.Items.Add(objUnIdiomaVO)
        Next
        '----------------------
    End Sub




    Friend Sub ZCargaColeccionCodigoDosCarateres()
        '-------------------------------
        Dim objUnIdiomaColeccion As UnIdiomaColeccion = New UnIdiomaColeccion
        ' Same replace-only-if-the-count-differs pattern as ZCargaColeccionMinima, using the
        ' collection's two-character-code load.
        objUnIdiomaColeccion.ZCargaColeccionCodigoDosCarateres()
        '-----------------------------------------------    
        If objUnIdiomaColeccion.Count = Me.Items.Count Then
            Exit Sub
        End If
        '----------------------------------------
        ' Vaciar coleccion para llenarla desde cero
        '----------------------------------------
        Me.Items.Clear()
        Me.Items.Clear()
        '----------------------------------------
        ' Volcamos los elementos    
        '----------------------------------------
        For Each objUnIdiomaVO As UnIdiomaVO In objUnIdiomaColeccion
            Me.Items.Add(objUnIdiomaVO)
        Next
        '----------------------
    End Sub

    Friend Sub ZCargaColeccionTodaLa()
        '-------------------------------
        Dim objUnIdiomaColeccion As UnIdiomaColeccion = New UnIdiomaColeccion
        ' Same pattern again, loading the collection's full list.
        objUnIdiomaColeccion.ZCargaColeccionTodaLa()
        '-----------------------------------------------        
        If objUnIdiomaColeccion.Count = Me.Items.Count Then
            Exit Sub
        End If
        '----------------------------------------
        ' Vaciar coleccion para llenarla desde cero
        '----------------------------------------
        Me.Items.Clear()
        '----------------------------------------
        ' Volcamos los elementos    
        '----------------------------------------
        For Each objUnIdiomaVO As UnIdiomaVO In objUnIdiomaColeccion
            Me.Items.Add(objUnIdiomaVO)
        Next
        '----------------------
    End Sub


    Public Function ZGetElementById(ByVal paramCodigo_ISO_3166_ALPHA As String) As UnIdiomaVO
        ' The lookup runs on a newly constructed UnIdiomaColeccion, not on this control's Items,
        ' so its result does not depend on which load method filled the list.
        Dim objLaColeccion As UnIdiomaColeccion = New UnIdiomaColeccion
        '--------------------------------------------------------
        Return objLaColeccion.ZGetElementById(paramCodigo_ISO_3166_ALPHA)
    End Function

End Class
