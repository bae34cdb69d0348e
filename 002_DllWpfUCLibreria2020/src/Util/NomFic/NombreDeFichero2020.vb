Imports System.IO

Namespace Util.NomFic

    ''' <summary>
    ''' Nombre completo de un fichero (envuelve un FileInfo) y sus partes: ruta, nombre sin
    ''' extensión y extensión. Está vacío (IsEmpty) mientras no tiene FileInfo.
    ''' </summary>
    <Serializable()>
    Public Class NombreDeFichero2020
        Implements IDisposable

        Public Property NombreFicheroFileInfo As FileInfo

        ''' <summary>
        ''' Nombre completo; vacío si no hay fichero. Asignarle una cadena en blanco vacía el nombre.
        ''' </summary>
        Public Property NombreCompletoFicheroString As String
            Get
                If Me.IsEmpty Then Return String.Empty
                Return Me.NombreFicheroFileInfo.FullName
            End Get
            Set(value As String)
                Me.NombreFicheroFileInfo = If(String.IsNullOrWhiteSpace(value), Nothing, New FileInfo(value))
            End Set
        End Property

        Public Property FullName As String
            Get
                Return Me.NombreCompletoFicheroString
            End Get
            Set(value As String)
                Me.NombreCompletoFicheroString = value
            End Set
        End Property

#Region "Constructores"
        Protected Sub New()
        End Sub

        Public Shared Function CreateNew() As NombreDeFichero2020
            Return New NombreDeFichero2020()
        End Function

        Public Sub New(paramNombreFicheroFileInfo As FileInfo)
            Me.NombreFicheroFileInfo = paramNombreFicheroFileInfo
        End Sub

        Public Sub New(paramObjNombreFichero As NombreDeFichero2020)
            Me.NombreFicheroFileInfo = paramObjNombreFichero.NombreFicheroFileInfo
        End Sub

        ''' <summary>
        ''' Compone el nombre con una ruta, un nombre sin extensión y una extensión (con o sin punto).
        ''' </summary>
        Public Sub New(paramRuta As String, paramNombreSinExtension As String, paramExtension As String)
            Me.NombreFicheroFileInfo = New FileInfo(Path.Combine(paramRuta, paramNombreSinExtension & UtilExtension.ExtensionAñadirElPuntoInicial(paramExtension)))
        End Sub

        Public Function Clone() As NombreDeFichero2020
            Return New NombreDeFichero2020(Me)
        End Function
#End Region

#Region "Partes del nombre"
        Public Function IsEmpty() As Boolean
            Return Me.NombreFicheroFileInfo Is Nothing
        End Function

        ''' <summary>Nombre con extensión, sin la ruta.</summary>
        Public ReadOnly Property Name As String
            Get
                Return Me.NombreFicheroFileInfo.Name
            End Get
        End Property

        Public Function GetFileNameWithoutExtension() As String
            Return Path.GetFileNameWithoutExtension(Me.NombreFicheroFileInfo.Name)
        End Function

        ''' <summary>Extensión con su punto, p.ej. ".txt".</summary>
        Public ReadOnly Property Extension As String
            Get
                Return Me.NombreFicheroFileInfo.Extension
            End Get
        End Property

        Public ReadOnly Property ExtensionSinPunto As String
            Get
                Return UtilExtension.ExtensionQuitarElPuntoInicial(Me.Extension)
            End Get
        End Property

        ''' <summary>
        ''' Directorio del fichero acabado en el separador, p.ej. "C:\Fotos\", para poder añadirle
        ''' directamente un nombre.
        ''' </summary>
        Public ReadOnly Property Ruta As String
            Get
                Dim directorio As String = Me.NombreFicheroFileInfo.DirectoryName
                If directorio.EndsWith(Path.DirectorySeparatorChar) Then Return directorio
                Return directorio & Path.DirectorySeparatorChar
            End Get
        End Property

        Public ReadOnly Property Exists As Boolean
            Get
                Return File.Exists(Me.FullName)
            End Get
        End Property

        Public ReadOnly Property Length As Long
            Get
                Return New FileInfo(Me.FullName).Length
            End Get
        End Property

        ''' <summary>
        ''' Iguales si sus nombres completos coinciden sin distinguir mayúsculas de minúsculas.
        ''' </summary>
        Public Overloads Shared Function Equals(paramNombre1 As NombreDeFichero2020, paramNombre2 As NombreDeFichero2020) As Boolean
            Return String.Equals(paramNombre1.FullName.ToUpper, paramNombre2.FullName.ToUpper)
        End Function
#End Region

#Region "IDisposable Support"
        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Me.campoDisposedValue Then Return
            Me.campoDisposedValue = True
            If paramQuienMeLLama Then Me.NombreFicheroFileInfo = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
