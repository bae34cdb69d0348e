Imports System.ComponentModel
Imports Dll_Wpf_UC_Libreria_2020.LayerModelo
Imports Dll_Wpf_UC_Libreria_2020.Util

''' <summary>
''' Lógica de interacción para Uc_Wpf_MuchosAutores.xaml
''' </summary>
Public Class Uc_Wpf_MuchosAutores
#Region "Procs Bucle clase.vb"


#End Region 'Procs Bucle Clase.vb

#Region "Propiedades"

    ''' <summary>
    ''' This title text also decides the author type of the add dialog.
    ''' </summary>
    Public Property ZTituloMensaje() As String
        Get
            Return Me.UcListBoxDatos.ZTituloMensaje
        End Get
        Set(value As String)
            Me.UcListBoxDatos.ZTituloMensaje = value
        End Set
    End Property

    ''' <summary>
    ''' Esta visible el Titulo del Mensaje
    ''' </summary>
    ''' <returns></returns>
    Public Property ZTituloVisible() As Visibility
        Get
            Return Me.UcListBoxDatos.ZTituloVisible
        End Get
        Set(value As Visibility)
            Me.UcListBoxDatos.ZTituloVisible = value
        End Set
    End Property
#End Region 'Propiedades

#Region "Eventos de uc_ListBox"

    Private Sub UcListBoxDatos_ZEventoBotonAyudaPulsado(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Manejador del evento de 'Alta' .
    ''' En el ListBox hay información de varios tipos de 'Autor'.
    ''' Mostramos el Windows Dialog '.dll' Correpondiente
    ''' 
    ''' </summary>
    Private Sub UcListBoxDatos_ZEventoDarDeAlta(sender As Object, e As EventArgs)

        ' Creamos una instacia del Dialog.
        Dim objDialog As New Uc_Wpf_Autor_WinEntradaDatosDialog With {
            .ShowInTaskbar = True,
            .WindowStartupLocation = Windows.WindowStartupLocation.CenterOwner,
            .Topmost = True
        }

        ' Le decimos que tipo de Autor estamos manejando,
        ' miramos el titulo del mensaje y buscamos 'Autor', etc.

        ' El Valor txt_ con que definamos el titulo
        '  no es relevante, realmente podemos elegir ese valor,
        ' al marcar desde el UC, como queramos, 
        '   siempre que lo definamos en el enum 'EnumTipoAutor'
        ' cuestion de estar atento al definir el nuevo UC
        ' a no haberlo facilitado desde MuchosAutores.xaml

        ' Analizamos el titulo.
        Dim texto As String = Me.ZTituloMensaje.ToLower.Trim

        ' The checks run in order and each match overwrites the previous one, so the last match
        ' wins: a title of "Autor editor" gives Publicador. If nothing matches, the type is never
        ' set and the title stays " Datos  Dialog ". A title of Nothing throws on ToLower before
        ' any check runs.
        Dim indice As Integer = texto.IndexOf(EnumTipoAutor.Autor.ToString.ToLower)
        If indice >= 0 Then
            objDialog.ZTipoDeAutor = EnumTipoAutor.Autor
        End If
        indice = texto.IndexOf(EnumTipoAutor.Colaborador.ToString.ToLower)
        If indice >= 0 Then
            objDialog.ZTipoDeAutor = EnumTipoAutor.Colaborador
        End If
        indice = texto.IndexOf(EnumTipoAutor.Publicador.ToString.ToLower)
        If indice >= 0 Then
            objDialog.ZTipoDeAutor = EnumTipoAutor.Publicador
        End If

        indice = texto.IndexOf("editor")
        If indice >= 0 Then
            objDialog.ZTipoDeAutor = EnumTipoAutor.Publicador
        End If


        ' mostramos el Dialogo
        Dim result As Boolean? = objDialog.ShowDialog
        ' A result of Nothing, meaning the window closed without a DialogResult, counts as False,
        ' so nothing is added.
        If result Then
            ' En el caso que nos afecta, 
            ' despues de comprobar el valor ciego 'result',
            ' Deberemos:
            ' Agregar un nuevo item al lociste de lista Box.

            ' Obtenemos el VO creado.
            Dim newVO As UnAutorVO = objDialog.ZToVO

            UcListBoxDatos.ZAdd(newVO)

        End If

    End Sub


    ''' <summary>
    ''' Manejador del evento de 'Modificar'.
    ''' Mostramos el Dialog con los datos del elemento y,
    ''' si se aceptan, lo reemplazamos en la lista.
    ''' </summary>
    Private Sub UcListBoxDatos_ZEventoModificar(sender As Object, e As Uc_Wpf_listboxEventArgs)

        ' The item's own type sets the dialog type in the initializer, before ZFromVO fills the
        ' fields, so editing needs no title parsing.
        Dim objVO As UnAutorVO = e.ZObjeto
        ' Creamos una instacia del Dialog.
        Dim objDialog As New Uc_Wpf_Autor_WinEntradaDatosDialog With {
            .ZTipoDeAutor = objVO.TipoDeAutor,
            .ShowInTaskbar = True,
            .WindowStartupLocation = Windows.WindowStartupLocation.CenterOwner,
            .Topmost = True
        }

        ' Rellenamos con los datos iniciales. 
        objDialog.ZFromVO(objVO)

        Dim result As Boolean? = objDialog.ShowDialog
        If result Then
            ' Obtenemos el VO creado.
            Dim newVO As UnAutorVO = objDialog.ZToVO

            ' The original object is passed so the list can find the item to replace.
            UcListBoxDatos.ZReemplazar(objVO, newVO)
        End If

    End Sub

#End Region 'Eventos de uc_MuchoAutores

#Region "Convertir MuchosAutores_VO"

    ''' <summary>
    ''' Devuelve los datos que contiene el componente en un objeto 'MuchosAutoresVO'
    ''' </summary>
    ''' <returns></returns>
    Public Function ZToVO() As MuchosAutoresVO

        Dim objVO As MuchosAutoresVO = Nothing

        Try
            ' An empty list returns Nothing rather than an empty MuchosAutoresVO, so callers must
            ' check for it.
            If Me.UcListBoxDatos.ZCount > 0 Then
                objVO = MuchosAutoresVO.CreateNew

                ' Numero de elementos = count_Objetos - 1
                Dim index As Integer = 0
                For index = 0 To (Me.UcListBoxDatos.ZCount - 1)
                    ' Every item must be a UnAutorVO, or this throws InvalidCastException.
                    objVO.Add(DirectCast(Me.UcListBoxDatos.ZItem(index), UnAutorVO))
                Next

            End If

        Catch ex As Exception
            Throw
        End Try

        Return objVO

    End Function

#End Region 'Convertir MuchosAutores_VO


#Region "Convertir_VO"


    ''' <summary>
    ''' Recibe los datos de una colección de componentes en una lista
    ''' Destino: 
    ''' lista temporal o lista principal.
    ''' </summary>
    ''' <param name="paramMuchosAutoresVO"></param>
    Public Sub ZFromVO(ByVal paramMuchosAutoresVO As MuchosAutoresVO)
        Try
            ' The list is cleared first, so Nothing or an empty collection leaves it empty.
            ' limpiamos la lista taget
            Me.UcListBoxDatos.ZClear()
            If Not paramMuchosAutoresVO Is Nothing Then
                If paramMuchosAutoresVO.Count > 0 Then
                    Dim index As Integer = 0
                    For index = 0 To (paramMuchosAutoresVO.Count - 1)
                        UcListBoxDatos.ZAdd(paramMuchosAutoresVO(index))
                    Next

                End If
            End If

        Catch ex As Exception
            Throw
        End Try

    End Sub

#End Region 'Convertir_VO


#Region "Metodos"

    Public Sub ZReset()

        ' UcListBoxDatos is Nothing until InitializeComponent has run.
        If Me.UcListBoxDatos Is Nothing Then Exit Sub

        Me.UcListBoxDatos.ZClear()

    End Sub


#End Region  '.Metodos

End Class 'Uc_Wpf_MuchosAutores
