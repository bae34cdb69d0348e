Namespace LayerModelo
''' <summary>
''' Creado: 03 de Septiembre 2019.
''' </summary>
''' <remarks>
''' La Colección contendrá MUCHAS URLs por tanto, está
''' personalizado y en lugar de ser qué objeto le pasas ,
''' es una colección genérica para guardar elementos de tipo 
''' UnaUriVO.
''' Permite trabajar a nivel gruesoo y fino.
''' A nivel fino
''' AddSinRepetidos(UnaUriVO)  permite añadir un elemento en concreto.
''' A nivel grueso
''' ZFromUnaUriVOColeccionVo(UnaUriVO_Coleccion)  Carga en el objeto la colección pasada
''' por parámetro.
''' </remarks>
<Serializable()>
Public Class UnaUriVO_Coleccion
    Inherits List(Of UnaUriVO)
    Implements IDisposable
    ''' <summary>
    ''' Dirección de salida de la colección.
    ''' </summary>
    Public Property ZDireccionSalida As String

    ''' <summary>
    ''' Outside the assembly, callers must use CreateNew; ZDireccionSalida starts as an empty
    ''' string, not Nothing.
    ''' </summary>
    Protected Friend Sub New()
        ZDireccionSalida = String.Empty
    End Sub

    Public Shared Function CreateNew() As UnaUriVO_Coleccion
        Return New UnaUriVO_Coleccion()
    End Function

    ''' <summary>
    ''' The item is added without any duplicate or empty check, even when it is Nothing.
    ''' </summary>
    Public Shared Function CreateNew(paramUnaUriVo As UnaUriVO) As UnaUriVO_Coleccion
        Dim colUriVO As UnaUriVO_Coleccion = New UnaUriVO_Coleccion()
        colUriVO.Add(paramUnaUriVo)
        Return colUriVO
    End Function

    ''' <summary>
    ''' Añade un objeto uri VO a la lista comprobando previamente si está repetido.
    ''' 12 Octubre 2019.
    ''' </summary>
    ''' <param name="paramUriVo">
    ''' Contiene la dirección de la Uri.</param>
    ''' <returns>
    ''' TRUE: Lo ha añadido.
    ''' FALSE: No lo ha añadido porque estaba repetido.
    ''' </returns>
    Public Function AddSinRepetidos(paramUriVo As UnaUriVO) As Boolean
        Dim repetido As Boolean = False
        For Each elemento In Me
            ' Only this method checks for repeats, using UnaUriVO.Equals; Add, CreateNew and
            ' ZFromUnaUriVOColeccionVo never do. The scan is linear, so adding n items this way
            ' costs O(n²).
            If UnaUriVO.Equals(elemento, paramUriVo) Then
                repetido = True
                Exit For
            End If
        Next
        If Not repetido Then
            Me.Add(paramUriVo)
        End If
        ' True means the item was added; False means an equal item was already present.
        Return Not repetido
    End Function


    ''' <summary>
    ''' Devuelve una copia de la colección sin los elementos vacíos.
    ''' </summary>
    Public Function ZToVo() As UnaUriVO_Coleccion
        Return ZToUnaUriVOColeccionVo()
    End Function

    ''' <summary>
    ''' Estamos en Get.- Prepara el Obj Coleccion para salir a disco
    ''' Devuelve un Objeto de este tipo copia, sin los elementos vacíos.
    ''' </summary>
    Public Function ZToUnaUriVOColeccionVo() As UnaUriVO_Coleccion

        Dim mUnaUriVO As UnaUriVO
        ' The result holds the same UnaUriVO instances, and its ZDireccionSalida is empty.
        Dim resultado As New UnaUriVO_Coleccion

        For Each mUnaUriVO In Me
            ' Items must not be Nothing, because IsEmpty is read on each one.
            If Not mUnaUriVO.IsEmpty Then
                resultado.Add(mUnaUriVO)
            End If
        Next
        Return resultado
    End Function

    ''' <summary>
    ''' Dado un objeto UnaUriVOColeccion, este método guarda sus elementos no vacíos
    ''' en este objeto.
    ''' </summary>
    Public Sub ZFromVo(paramColeccionUri As UnaUriVO_Coleccion)
        ZFromUnaUriVOColeccionVo(paramColeccionUri)
    End Sub

    Public Sub ZFromUnaUriVOColeccionVo(paramColeccionUri As UnaUriVO_Coleccion)

        ' A Nothing source leaves this collection unchanged, while an empty source clears it.
        If paramColeccionUri Is Nothing Then
            Exit Sub
        End If

        Dim mUnaUriVO As UnaUriVO

        If paramColeccionUri.Count = 0 Then
            Me.Clear()
        Else
            ' Clearing comes before copying, so passing this same collection as the source leaves
            ' it empty.
            Me.Clear()
            For Each mUnaUriVO In paramColeccionUri
                ' Empty items are dropped and repeats are kept; for example, a source of 3 items
                ' with 1 empty gives 2.
                If Not mUnaUriVO.IsEmpty Then
                    Me.Add(mUnaUriVO)
                End If
            Next
        End If
    End Sub


#Region "Implementación de  Destrucción"
    Private campoDisposedValue As Boolean = False

    ''' <summary>
    ''' VERSION 2020.001
    ''' </summary>
    ''' <returns>En todas las clases que se implemente, poner esta
    ''' propiedad de solo lectura.
    ''' </returns>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Dispose(Boolean disposing) se ejecuta en dos 
    ''' escenarios distintos.
    ''' - Si distintos es true, el método se ha invocado
    ''' directamente o indirectamente por el código de usuario.
    ''' Los recursos administrados y no administrados se pueden eliminar.
    ''' - Si distintos es false, el método ha sido invocado 
    ''' por el tiempo de ejecución desde dentro del  finalizador y
    ''' no debe hacerse referencia a otros objetos.
    ''' Sólo se pueden limpiar los recursos no administrados.
    ''' VERSION 2020.001
    ''' </summary>
    ''' <param name="ParamQuienMeLLama"></param>
    Protected Overridable Overloads Sub Dispose(paramQuienMeLLama As Boolean)
        If Not Me.campoDisposedValue Then
            ' The flag is set before the work, so repeated calls do nothing.
            campoDisposedValue = True
            If paramQuienMeLLama Then
                ' Liberamos los campos IDisposable aquí:
                For Each elemento In Me
                    If Not elemento Is Nothing Then
                        If Not elemento.IsDisposed Then
                            elemento.Dispose()
                        End If
                    End If
                Next
            End If

            'Siempre tienen que ir aquí ambas instrucciones
            Me.Clear()
            ' Variable String.
            ZDireccionSalida = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fíjate que el código de Visual Basic para implementar IDisposable se agregó 
    ''' automáticamente cuando se eligió implementar la interfaz IDisposable. Por eso, en vez de 
    ''' tener grabado a fuego un objeto.Dispose()- que quiere decir que hay que llamarlo a mano y
    ''' que esperemos que funcione, ahora se llama, porque esta interfaz fuerza a implementar dichas
    ''' líneas de código y por tanto, no están dispoibles para no ser utilizadas
    ''' estamos dispuestos a que sean utilizadas.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Llamar al método Dispose de esta clase (la de arriba "Overloads Sub Dispose"). No cambiar el "True". Siempre tiene que ser TRUE
        Dispose(True)

        ' Instruir al recolector de basura para que no llame al método Finalize.
        GC.SuppressFinalize(Me)
    End Sub


#End Region

End Class
End Namespace
