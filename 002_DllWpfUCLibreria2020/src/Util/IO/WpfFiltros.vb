Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices

Namespace Util.IO
<Serializable()> Public Class WpfFiltros
    Implements IDisposable

    ''' <summary>
    ''' Keeps insertion order, which fixes both the order of filter entries and which extension
    ''' DefaultExt returns.
    ''' </summary>
    Private _listaFiltros As List(Of ParejasFiltrosExtensionDescripcionStructure) = Nothing

    ''' <summary>
    ''' One filter entry: Clave holds the extension without a leading dot, Valor a description that
    ''' may be empty.
    ''' </summary>
    Private Structure ParejasFiltrosExtensionDescripcionStructure
        Public _clave As String
        Public _valor As String
        Public ReadOnly Property Clave As String
            Get
                Return _clave
            End Get
        End Property
        Public ReadOnly Property Valor As String
            Get
                Return _valor
            End Get
        End Property
        Public Sub New(pclave As String)
            Me.New(pclave, String.Empty)
        End Sub
        Public Sub New(ByVal pclave As String, ByVal pvalor As String)
            ' Trim throws on a null extension; blank input is then rejected.
            pclave = pclave.Trim
            If String.IsNullOrWhiteSpace(pclave) Then
                Throw New ArgumentException("La extension no puede ser una cadena vacía")
            End If
            ' Catch-all forms are refused because ToFiltros always appends its own generic entry;
            ' ".*" becomes "*" after the dot is stripped and is refused below.
            If pclave = "*.*" Then
                Throw New ArgumentException("La extension [*.*], se añade automáticamente y no debe introducirse por código")
            End If

            If pvalor Is Nothing Then
                pvalor = String.Empty
            End If
            If pvalor = "*.*" Then
                Throw New ArgumentException("El valor [*.*], se añade automáticamente y no debe introducirse por código")
            End If

            ' A leading dot is dropped, so ".txt" and "txt" both store "txt".
            If pclave.StartsWith(".") Then
                pclave = pclave.Substring(1, pclave.Length - 1)
            End If
            If pclave = "*" OrElse pclave = "*.*" Then
                Throw New ArgumentException("La extension [*], se añade automáticamente y no debe introducirse por código")
            End If

            ' Blank or "*" descriptions become empty, which makes ToFiltro use the short form.
            If String.IsNullOrWhiteSpace(pvalor) Then
                pvalor = String.Empty
            End If
            If pvalor = "*" Then
                pvalor = String.Empty
            End If

            Me._clave = pclave
            Me._valor = pvalor
        End Sub
        ''' <summary>
        ''' With Valor "Texto" and Clave "txt" this yields " Texto(*.txt)|*.txt"; with an empty
        ''' Valor, " (*.txt)|*.txt". Each starts with a space.
        ''' </summary>
        Public Function ToFiltro() As String
            Using unStringWriterFiltro As New StringWriter(CultureInfo.CurrentCulture)
                If Me.Valor.Length > 0 Then
                    unStringWriterFiltro.Write(" {0}(*.{1})|*.{1}", Me.Valor, Me.Clave)
                Else
                    unStringWriterFiltro.Write(" (*.{0})|*.{0}", Me.Clave)
                End If
                unStringWriterFiltro.Flush()
                Return unStringWriterFiltro.ToString
            End Using
        End Function
    End Structure

    Public Sub New()
        _listaFiltros = New List(Of ParejasFiltrosExtensionDescripcionStructure)
    End Sub
    Public Shared Function CreateNew() As WpfFiltros
        Dim resultado As WpfFiltros = New WpfFiltros()
        Return resultado
    End Function

    ''' <summary>
    ''' The copy gets the same list object, so later Add or Clear calls on either instance affect
    ''' both.
    ''' </summary>
    Public Function ToWpfFiltros() As WpfFiltros
        Dim unWpfFiltros As New WpfFiltros With {
            ._listaFiltros = Me._listaFiltros
        }
        Return unWpfFiltros
    End Function
    ''' <summary>
    ''' Takes over the other instance's list by reference; a Nothing argument throws
    ''' NullReferenceException.
    ''' </summary>
    Public Sub FromWpfFiltros(unObjetoFiltros As WpfFiltros)
        Me._listaFiltros = unObjetoFiltros._listaFiltros
    End Sub

    Public Sub Add(ByVal [extension] As String)
        Dim unFiltros As ParejasFiltrosExtensionDescripcionStructure = New ParejasFiltrosExtensionDescripcionStructure([extension])
        Me._listaFiltros.Add(unFiltros)
    End Sub
    Public Sub Add(ByVal [extension] As String, ByVal descripcion As String)
        Dim unFiltros As ParejasFiltrosExtensionDescripcionStructure = New ParejasFiltrosExtensionDescripcionStructure([extension], descripcion)
        Me._listaFiltros.Add(unFiltros)
    End Sub
    Public Function ToFiltros() As String
        Dim resultado As String = String.Empty

        If Me._listaFiltros.Count > 0 Then
            Using unStringWriterFiltros As New StringWriter(CultureInfo.CurrentCulture)
                For Each unParFiltroExtension As ParejasFiltrosExtensionDescripcionStructure In Me._listaFiltros
                    unStringWriterFiltros.Write(unParFiltroExtension.ToFiltro)
                    unStringWriterFiltros.Write("|")
                Next
                unStringWriterFiltros.Flush()
                resultado = unStringWriterFiltros.ToString
            End Using
        End If
        resultado = resultado & GetFiltroGenerico()
        Return resultado
    End Function

    ''' <summary>
    ''' Shared so dialogs without a WpfFiltros instance can still get the catch-all filter.
    ''' </summary>
    Public Shared Function GetFiltroGenerico() As String
        Dim resultado As String
        resultado = "Todos los archivos (*.*)|*.*"
        Return resultado
    End Function

    Public Sub Clear()
        Me._listaFiltros.Clear()
    End Sub
    Public Function Count() As Integer
        Return Me._listaFiltros.Count
    End Function
    ''' <summary>
    ''' Returns the first extension without its dot, e.g. "txt", or an empty string when the list is
    ''' empty.
    ''' </summary>
    Public Function DefaultExt() As String
        Dim resultado As String = String.Empty
        If Me._listaFiltros.Count > 0 Then
            resultado = Me._listaFiltros(0).Clave
        End If
        Return resultado
    End Function


#Region "IDisposable Support"
    Private _disposedValue As Boolean ' Detectar llamadas redundantes

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return _disposedValue
        End Get
    End Property

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal quienMeLLama As Boolean)
        ' The flag is set first, so repeated calls do nothing; the list is released only on
        ' explicit disposal.
        If Not Me._disposedValue Then
            Me._disposedValue = True
            If quienMeLLama Then
                If _listaFiltros IsNot Nothing Then
                    _listaFiltros = Nothing
                End If
            End If
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Ponga el código de limpieza en el método Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
End Namespace
