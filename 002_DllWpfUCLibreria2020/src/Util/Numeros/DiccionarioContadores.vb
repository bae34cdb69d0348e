Option Explicit On
Option Strict On
Imports System.IO
Imports System.Globalization

Namespace Util.Numeros

''' <summary>
''' Named Int32 counters. The three totals live under fixed keys beside any other keys added through
''' ZSumarUno.
''' </summary>
Public Class DiccionarioContadores
    Inherits System.Collections.Generic.Dictionary(Of String, Int32)
    Implements System.ICloneable
    Implements IDisposable

#Region "Campos Constantes"
    'Campos Constantes
    Protected Const CONTADOR_TOTAL_TRATADOS As String = "Total tratados"
    Protected Const CONTADOR_TOTAL_ACEPTADOS As String = "Total aceptados"
    Protected Const CONTADOR_TOTAL_RECHAZADOS As String = "Total rechazados"
#End Region
#Region "Campos"
    'Campos privados
    Private campoSincronizadorDiccionario As New Object
#End Region
#Region "Constructores"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal paramObjetoDiccionarioContadores As DiccionarioContadores)
        MyBase.New()

        FromClone(paramObjetoDiccionarioContadores)
    End Sub

    ''' <summary>
    ''' Nothing gives an empty dictionary here, while the copy constructor throws
    ''' ArgumentNullException.
    ''' </summary>
    Public Shared Function Create(paramObjetoDiccionarioContadores As DiccionarioContadores) As DiccionarioContadores
        If paramObjetoDiccionarioContadores Is Nothing Then
            Return New DiccionarioContadores
        Else
            Return New DiccionarioContadores(paramObjetoDiccionarioContadores)
        End If
    End Function

    Public Sub FromClone(paramObjetoDiccionarioContadores As DiccionarioContadores)

        If paramObjetoDiccionarioContadores Is Nothing Then
            Throw New ArgumentNullException("El diccionario de contadores recibido tiene un valor NULL")
        End If

        ' Clearing first makes the copy replace the current contents. Without it, Add would throw
        ' on any key already present.
        Me.Clear()

        'Y si tuviera alguna cantidad la recorremos todas y añadimos una nueva.
        If paramObjetoDiccionarioContadores.Count > 0 Then
            For Each auxKeyValuePair In paramObjetoDiccionarioContadores
                Me.Add(auxKeyValuePair.Key, auxKeyValuePair.Value)

            Next
        End If

    End Sub


#End Region

#Region "Métodos clone"
    ''' <summary>
    ''' Devuelve un clon de si mismo
    ''' </summary>
    Public Function ToClone() As DiccionarioContadores
        Dim auxClonDiccionarioContadores As New DiccionarioContadores


        'Recorremos el diccionario y vamos añadiendo cada valor
        For Each auxKeyValuePair In Me
            auxClonDiccionarioContadores.Add(auxKeyValuePair.Key, auxKeyValuePair.Value)
        Next

        'Y lo devolvemos
        Return auxClonDiccionarioContadores
    End Function

    ''' <summary>
    ''' Clona desde el método
    ''' </summary>
    Protected Function ClonaMe() As Object
        Return ToClone()
    End Function

    ''' <summary>
    ''' Reached only through ICloneable. Clone, ClonaMe and ToClone all return the same kind of
    ''' independent copy.
    ''' </summary>
    Private Function ICloneClone() As Object Implements ICloneable.Clone
        Return ClonaMe()
    End Function
#End Region
#Region "Métodos Sub"

    ''' <summary>
    ''' Sumar uno al valor clave indicado
    ''' </summary>
    Public Sub ZSumarUno(ByVal paramClave As String)
        ' Only this increment takes the lock. ZGetValor, ToClone and the inherited Dictionary
        ' members read and write without it.
        SyncLock campoSincronizadorDiccionario
            'Si no existe la clave indicada creamos el registro 
            If Me.ContainsKey(paramClave) = False Then
                ' A new key starts at 0, so its first call leaves it at 1.
                Me.Add(paramClave, 0)
            End If

            'Una vez que el valor existe lo obtenemos
            Dim auxValor As Int32 = Me.Item(paramClave)

            'Ahora añadimos uno, valor
            auxValor += 1

            'Y añadimos el valor incrementado
            Me.Item(paramClave) = auxValor
        End SyncLock
    End Sub


    Public Sub ZSumarUnoTotalTratados()
        ZSumarUno(CONTADOR_TOTAL_TRATADOS)
    End Sub

    Public Sub ZSumarUnoTotalAceptados()
        ZSumarUno(CONTADOR_TOTAL_ACEPTADOS)
    End Sub

    Public Sub ZSumarUnoTotalRechazados()
        ZSumarUno(CONTADOR_TOTAL_RECHAZADOS)
    End Sub


#End Region
#Region "Métodos Get"
    ''' <summary>
    ''' A missing key gives 0, never Nothing. The HasValue checks in ZToInforme therefore always
    ''' pass, and the three totals are always printed, as 0 if never counted.
    ''' </summary>
    Public Function ZGetValor(paramClave As String) As Int32?
        If Me.ContainsKey(paramClave) = False Then
            Return 0
        End If

        Return Me(paramClave)

    End Function

    Public Function ZGetTotalTratados() As Int32?
        Return ZGetValor(CONTADOR_TOTAL_TRATADOS)
    End Function

    Public Function ZGetTotalAceptados() As Int32?
        Return ZGetValor(CONTADOR_TOTAL_ACEPTADOS)
    End Function

    Public Function ZGetTotalRechazados() As Int32?
        Return ZGetValor(CONTADOR_TOTAL_RECHAZADOS)
    End Function

#End Region

#Region "Métodos Informe"

    Public Function ZToInforme() As String
        ' The name is left-aligned in 30 characters and the count right-aligned in 5, with the
        ' current culture's group separators. For example, 1234 prints as "[1,234]" under en-US
        ' and "[1.234]" under es-ES. Longer values widen the field.
        Dim auxCadenaModelo = "{0,-30}: [{1,5:N0}]"
        Dim auxIdentificadorValorLeido As Int32? = 0

        Using auxSW = New StringWriter(CultureInfo.CurrentCulture)
            auxSW.WriteLine("------------------------------------")
            auxSW.WriteLine(" A modo de resumen     ")
            auxSW.WriteLine("------------------------------------")

            'Sacamos el total tratados
            auxIdentificadorValorLeido = Me.ZGetValor(CONTADOR_TOTAL_TRATADOS)
            If auxIdentificadorValorLeido.HasValue = True Then
                auxSW.WriteLine(auxCadenaModelo, CONTADOR_TOTAL_TRATADOS, auxIdentificadorValorLeido)
            End If

            'Sacamos el total aceptados
            auxIdentificadorValorLeido = Me.ZGetValor(CONTADOR_TOTAL_ACEPTADOS)
            If auxIdentificadorValorLeido.HasValue = True Then
                auxSW.WriteLine(auxCadenaModelo, CONTADOR_TOTAL_ACEPTADOS, auxIdentificadorValorLeido)
            End If
            'Sacamos el total rechazados
            auxIdentificadorValorLeido = Me.ZGetValor(CONTADOR_TOTAL_RECHAZADOS)
            If auxIdentificadorValorLeido.HasValue = True Then
                auxSW.WriteLine(auxCadenaModelo, CONTADOR_TOTAL_RECHAZADOS, auxIdentificadorValorLeido)
            End If


            'Y devolvemos la informacion que falta
            Dim auxSeImprimeUnaLineaDentroIteracion As Boolean = False
            ' Extra counters follow in Dictionary enumeration order, which the type does not
            ' specify. The three totals are skipped here because they were already printed.
            For Each auxKeyValuePair In Me
                'Si es un valor Total tratados siguiente iteración
                If auxKeyValuePair.Key = CONTADOR_TOTAL_TRATADOS OrElse
                   auxKeyValuePair.Key = CONTADOR_TOTAL_ACEPTADOS OrElse
                   auxKeyValuePair.Key = CONTADOR_TOTAL_RECHAZADOS Then
                    Continue For
                End If

                ' The separator goes only before the first extra counter, so none appears when
                ' only the totals exist.
                If auxSeImprimeUnaLineaDentroIteracion = False Then
                    auxSW.WriteLine("------------------------------------")
                    auxSeImprimeUnaLineaDentroIteracion = True
                End If

                auxSW.WriteLine(auxCadenaModelo, auxKeyValuePair.Key, auxKeyValuePair.Value)
            Next

            'Volcamos la linea del separador
            auxSW.WriteLine("------------------------------------")

            auxSW.Flush()
            Return auxSW.ToString
        End Using
    End Function
#End Region

#Region "IDisposable"


    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' Rutina de destruccion de la clase
    ''' </summary>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Not campoDisposedValue Then
            ' Libera todos los recursos administrados existentes cuando se llama a Dispose.
            ' Recibe el valor paraQuienMeLLama en true de un llamado a Dispose(), 
            ' o false de un llamado desde el finalizador. Sólo libera los recursos no adm.
            campoDisposedValue = True


            ' Si paramQuienMeLLama es True, se han liberado los mismos recursos que en el finalizador.
            If paramQuienMeLLama Then

                If campoSincronizadorDiccionario IsNot Nothing Then
                    ' After Dispose the lock object is Nothing, and SyncLock on Nothing throws
                    ' ArgumentNullException, so ZSumarUno can't be used after disposal.
                    campoSincronizadorDiccionario = Nothing
                End If
            End If


            ' Aquí Libera los recursos que ha creado la clase.

        End If


    End Sub

    ''' <summary>
    ''' Método Destructor que también libera memoria
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código.  Ponga el código de limpieza en Dispose(paramQuienMeLLama As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

End Namespace
