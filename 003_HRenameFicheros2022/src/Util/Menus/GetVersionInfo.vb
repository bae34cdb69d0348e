Imports System.IO

Namespace Util.Menus
''' <summary>
''' Clase con varios datos sobre la información del ensamblado principal en ejecución
''' </summary>
''' <remarks></remarks>
<Serializable> Public Class GetVersionInfo
    Implements IDisposable

    Public ReadOnly Property TituloVentana As String = String.Empty
    Public ReadOnly Property NombreEnsamblado As String = String.Empty
    Public ReadOnly Property VersionDosCifras As String = String.Empty
    Public ReadOnly Property FechaCompilacion As String = String.Empty

#Region "Constructores"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
        CalculosNew(String.Empty)
    End Sub

    ''' <summary>
    ''' Crea la información del ensamblado principal
    ''' </summary>
    ''' <param name="tituloVentana"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal tituloVentana As String)
        MyBase.New()
        CalculosNew(tituloVentana)
    End Sub
#End Region

    ''' <summary>
    ''' The name and the version both come from the entry assembly, also when this class is built
    ''' into a library.
    ''' GetEntryAssembly returns Nothing when there is no managed entry point, so this needs one.
    ''' </summary>
    Private Sub CalculosNew(ByVal tituloVentana As String)
        Dim ensambladoActual As System.Reflection.Assembly = Reflection.Assembly.GetEntryAssembly
        Dim miInfoActual As New IO.FileInfo(ensambladoActual.Location)
        _NombreEnsamblado = System.IO.Path.GetFileNameWithoutExtension(miInfoActual.Name)

        Dim versionActual As System.Version = ensambladoActual.GetName().Version

        ' A Nothing, empty or whitespace title falls back to the assembly name.
        If String.IsNullOrWhiteSpace(tituloVentana) Then
            _TituloVentana = NombreEnsamblado
        Else
            _TituloVentana = tituloVentana
        End If

        ' Without the file the local clock is used. With it, the file's creation time in UTC is
        ' used, labelled "Instalada". The year is padded to four digits and the rest to two, so
        ' hour 8 minute 5 gives "T 08:05". The string ends in a space.
        Dim fechaCreate As DateTime = DateTime.Now
        If IO.File.Exists(miInfoActual.FullName) Then
            fechaCreate = IO.File.GetCreationTimeUtc((miInfoActual.FullName))
        End If
        _FechaCompilacion = String.Format("Instalada: {0:0000}/{1:00}/{2:00} T {3:00}:{4:00} ", fechaCreate.Year, fechaCreate.Month, fechaCreate.Day, fechaCreate.Hour, fechaCreate.Minute)

        ' When the entry assembly carries FechaCompilacionAttribute, its date replaces the file
        ' time and the label becomes "Compilada".
        If Attribute.IsDefined(ensambladoActual, GetType(FechaCompilacionAttribute)) Then
            Dim miAux As Attribute = Attribute.GetCustomAttribute(ensambladoActual, GetType(FechaCompilacionAttribute))
            If miAux IsNot Nothing And TypeOf (miAux) Is FechaCompilacionAttribute Then
                Dim compilationAttribute As FechaCompilacionAttribute = miAux

                fechaCreate = compilationAttribute.FechaDeCompilacion
                _FechaCompilacion = String.Format("Compilada: {0:0000}/{1:00}/{2:00} T {3:00}:{4:00} ", fechaCreate.Year, fechaCreate.Month, fechaCreate.Day, fechaCreate.Hour, fechaCreate.Minute)
            End If
        End If

        _VersionDosCifras = String.Format("Versión: {0}.{1}", versionActual.Major, versionActual.Minor)

    End Sub

    ''' <summary>
    ''' Joins the three parts with " - ", for example "Title - Versión: 2.3 - Compilada: ...".
    ''' </summary>
    Public ReadOnly Property GetNombreVersionFechaCompilacion As String
        Get
            Return String.Format("{0} - {1} - {2}", TituloVentana, VersionDosCifras, FechaCompilacion)
        End Get
    End Property

    Public ReadOnly Property GetVersionFechaCompilacion As String
        Get
            Return String.Format("{0} - {1}", Me.VersionDosCifras, Me.FechaCompilacion)
        End Get
    End Property

#Region "IDisposable Support"

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return disposedValue
        End Get
    End Property

    Private disposedValue As Boolean ' Para detectar llamadas redundantes

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' After disposal every text property returns Nothing.
        If Not Me.disposedValue Then
            Me.disposedValue = True
            If disposing Then
            End If

            _FechaCompilacion = Nothing
            _NombreEnsamblado = Nothing
            _TituloVentana = Nothing
            _VersionDosCifras = Nothing
        End If
    End Sub

    ' Visual Basic agregó este código para implementar correctamente el modelo desechable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Ponga el código de limpieza en Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

End Namespace
