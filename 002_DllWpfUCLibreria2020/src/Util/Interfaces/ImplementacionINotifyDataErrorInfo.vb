Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace Util.Interfaces
    ''' <summary>
    ''' When Implementenlos la Interfaz INotifyDataErrorInfo esta se puede definir de la forma
    ''' - Si es indefinida porque solo se dispone de una máscara regular.
    ''' - Si es final porque la mascara son fechas, numeros, etc. 
    ''' Lo más interesante en el caso de haber Errores es obtener-visualizar el origen
    ''' de estos: que propiedad(es) son las que se encuentra erroneas. 
    ''' Entre las técnicas de implementacion, tendremos la siguiente :
    ''' 1.- La entidad que se ha definido con la propiedad [ErrorString].
    ''' 2.- Su propiedad devuelve un texto [String] sin errores.
    ''' 3.- De tener algún error aparece visualizado si es una [String].
    ''' 4.- Estas situaciones erróneas son volcados en los tooltip 
    '''     - En los errores se visulizan los textos de las listas.
    '''     - En los correctos desaparecen.
    ''' 5.- Con el error resulta cuando se privocan situaciones de Warning.
    ''' 6.- El texto se traduce contra la fuente si es necesario.  
    ''' Objetos incluidos en estos pasos 
    ''' - [System.ComponentModel.IDataErrorInfo]
    ''' - [System.ComponentModel.INotifyPropertyChanged]
    ''' - [System.ComponentModel.INotifyDataErrorInfo]
    '''
    ''' NotifyDataErrorInfo diccionario de errores del objeto
    '''   Clave        : Nombre de la propiedad
    '''   - Lista de errores fecha de la propiedad propiedad
    ''' NotifyDataErrorInfoAddTodosLosErrores añadimos un listado de errores a una propiedad
    ''' NotifyDataErrorInfoRemoveTodosLosErrores eliminamos la totalidad de errores de la propiedad
    ''' NotifyDataErrorAddUnError
    ''' NotifyDataErrorRemoveUnError 
    ''' NotifyDataErrorInfoToListaErrores Devuelve la lista de errores de las propiedades 
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ImplementacionINotifyDataErrorInfo
        Inherits ImplementacionINotifyPropertyChanged
        Implements INotifyDataErrorInfo


#Region "Campos o Miembros Privados"
        ''' <summary>
        ''' The key is the property name. HasErrors is True whenever any key exists, even one mapped
        ''' to an empty list. Keys cannot be Nothing, so passing Nothing explicitly as propertyName
        ''' throws ArgumentNullException in every writer.
        ''' </summary>
        Private _diccionarioErrores As New Dictionary(Of String, List(Of String))()

        ''' <summary>
        ''' Guards the writers; GetErrors, HasErrors and the summary read without it.
        ''' </summary>
        Private ReadOnly _lockDiccionarioErrores As New Object()

#End Region


#Region "Metodos con Errores Soportados"
        ''' <summary>
        ''' The caller's list is stored as is, not copied, so later changes to it alter the errors
        ''' without raising ErrorsChanged. An empty list still makes HasErrors True.
        ''' </summary>
        Protected Sub NotifyDataErrorInfoAddTodosLosErrores(ByVal listaDeErrores As List(Of String), <CallerMemberName> Optional ByVal propertyName As String = Nothing)
            SyncLock _lockDiccionarioErrores
                ' Borramos la entrada antigua en la lista de errores (diccionario) para ahorrarnos la comprobación
                _diccionarioErrores.Remove(propertyName)
                ' Insertamos la lista en el diccionario 
                _diccionarioErrores.Add(propertyName, listaDeErrores)
                ' ErrorsChanged is raised inside the lock, here and in the other writers. Monitor
                ' is reentrant, so a handler on the same thread can call back in, while other
                ' threads wait until the handlers return.
                OnErrorsChanged(propertyName)
            End SyncLock

        End Sub

        Protected Sub NotifyDataErrorInfoRemoveTodosLosErrores(<CallerMemberName> Optional ByVal propertyName As String = Nothing)
            SyncLock _lockDiccionarioErrores
                ' En el caso de que no haya errores y llamemos a remove, la cosa no tiene efecto
                _diccionarioErrores.Remove(propertyName)
                ' Raised even when the property had no errors.
                OnErrorsChanged(propertyName)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Public, unlike the other writers. A duplicate message is ignored and raises no event; a
        ''' new property first gets an empty list.
        ''' </summary>
        Public Sub NotifyDataErrorInfoAddUnError(ByVal unError As String, <CallerMemberName> Optional ByVal propertyName As String = Nothing)

            SyncLock (_lockDiccionarioErrores)
                ' Comprobamos la existencia de la propiedad en el diccionario
                If Not _diccionarioErrores.ContainsKey(propertyName) Then
                    _diccionarioErrores.Add(propertyName, New List(Of String)())
                End If
                ' Comprobamos que no está duplicado el error.
                If Not _diccionarioErrores(propertyName).Contains(unError) Then
                    _diccionarioErrores(propertyName).Add(unError)
                    OnErrorsChanged(propertyName)
                End If
            End SyncLock

        End Sub

        Protected Sub NotifyDataErrorInfoRemoveUnError(ByVal unError As String, <CallerMemberName> Optional ByVal propertyName As String = Nothing)
            SyncLock (_lockDiccionarioErrores)
                ' Si existe el error, lo eliminaremos
                If _diccionarioErrores.ContainsKey(propertyName) AndAlso _diccionarioErrores(propertyName).Contains(unError) Then
                    ' Removing the last message drops the key, so HasErrors can turn False. A
                    ' message that is not present raises nothing.
                    _diccionarioErrores(propertyName).Remove(unError)
                    ' Si no quedan mas errores en la propiedad eliminamos el listado entero del diccionario
                    If _diccionarioErrores(propertyName).Count = 0 Then
                        _diccionarioErrores.Remove(propertyName)
                    End If
                    OnErrorsChanged(propertyName)
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' Transforma el diccionario donde ordena [String - List(of Errores)]
        ''' en un diccionario [String - String]
        ''' La clave es el nombre de la propiedad 
        ''' y el valor es uno de los errores de la propiedad
        ''' </summary>
        ''' <value>valor en entrada</value>
        ''' <returns>devuelve el valor de la propiedad</returns>
        ''' <remarks>
        ''' NotifyDataErrorInfoToListaErrores Devuelve la lista de errores de las propiedades 
        ''' </remarks>
        Public Property NotifyDataErrorInfoToListaErrores() As Dictionary(Of String, String)
            Get
                Return NotifyDataErrorInfoGetListaErrores()
            End Get
            Set(ByVal listaErrores As Dictionary(Of String, String))
                NotifyDataErrorInfoSetListaErrores(listaErrores)
            End Set
        End Property

        ''' <summary>
        ''' Summary view holding only the first message of each property, in the order added;
        ''' properties whose list is empty are left out.
        ''' </summary>
        Private Function NotifyDataErrorInfoGetListaErrores() As Dictionary(Of String, String)
            Dim resultadoListaErrores As New Dictionary(Of String, String)()
            If _diccionarioErrores Is Nothing OrElse _diccionarioErrores.Count = 0 Then
                Return resultadoListaErrores
            End If

            For Each elemento As KeyValuePair(Of String, List(Of String)) In _diccionarioErrores
                Dim clave As String = elemento.Key
                ' Este listado puede contener mas de un error
                ' Como solo es un resumen de todos los errores existentes en el objeto 
                ' nos quedamos con uno de los errores de cada propiedad.
                For Each miError As String In elemento.Value
                    If Not resultadoListaErrores.ContainsKey(clave) Then
                        resultadoListaErrores.Add(clave, miError)
                    End If
                Next
            Next
            Return resultadoListaErrores
        End Function

        Private Sub NotifyDataErrorInfoSetListaErrores(ByVal listaErrores As Dictionary(Of String, String))
            ' The clear runs before the null check, so Nothing or an empty dictionary removes all
            ' errors. Each cleared property gets ErrorsChanged; re-added ones also get one event
            ' each.
            SyncLock _lockDiccionarioErrores
                Dim propiedadesBorradas As New List(Of String)(_diccionarioErrores.Keys)
                _diccionarioErrores.Clear()
                For Each propiedad As String In propiedadesBorradas
                    OnErrorsChanged(propiedad)
                Next
                If listaErrores Is Nothing OrElse listaErrores.Count = 0 Then
                    Return
                End If

                For Each elemento As KeyValuePair(Of String, String) In listaErrores
                    NotifyDataErrorInfoAddUnError(elemento.Value, elemento.Key)
                Next
            End SyncLock
        End Sub

#End Region


#Region "Implementacion de la Interfaces INotyDataErrorInfo"
        Public Event ErrorsChanged As EventHandler(Of DataErrorsChangedEventArgs) Implements INotifyDataErrorInfo.ErrorsChanged

        Protected Sub OnErrorsChanged(e As DataErrorsChangedEventArgs)
            RaiseEvent ErrorsChanged(Me, e)
        End Sub

        Protected Sub OnErrorsChanged(propertyName As String)
            OnErrorsChanged(New DataErrorsChangedEventArgs(propertyName))
        End Sub


        Public Function GetErrors(propertyName As String) As IEnumerable Implements INotifyDataErrorInfo.GetErrors

            ' Si no viene la propiedad por parametro o es vacio,
            ' devolvemos todos los errores
            If String.IsNullOrEmpty(propertyName) Then
                ' Returns the dictionary's live value collection: each item is a List(Of String),
                ' not a message, and it reflects later changes.
                Return _diccionarioErrores.Values
            End If

            ' An unknown property returns Nothing, which WPF treats as no errors.
            If _diccionarioErrores.ContainsKey(propertyName) Then
                ' Devolvemos el listado de la propiedad indicada
                Return _diccionarioErrores(propertyName)
            End If
            ' No hay errores en la propiedad por tanto 
            Return Nothing
        End Function

        Public ReadOnly Property HasErrors() As Boolean Implements INotifyDataErrorInfo.HasErrors
            Get
                Return _diccionarioErrores.Count > 0
            End Get
        End Property

#End Region


#Region "IDisposableSupport"

        Private _disposedValue As Boolean ' Para detectar llamadas redundantes

        Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Para que las clases derivadas puedan vaciar los objetos sin usar la reflexión.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If Not Me._disposedValue Then
                Me._disposedValue = True
                If disposing Then
                End If

                MyBase.Dispose(True)
            End If
        End Sub

#End Region
    End Class
End Namespace
