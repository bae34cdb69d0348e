' Gathers display text about the running program when constructed: a window title, the entry
' assembly's file name, a Major.Minor version string and a date string. The date defaults to the
' entry assembly file's creation time, labelled Instalada. It is replaced by the value of
' FechaCompilacionAttribute, labelled Compilada, when the entry assembly carries that attribute.
' The two Get properties join these strings into single lines. Dispose only sets the strings to
' Nothing.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Controls

Namespace Util.Menus

    <Serializable>
    Public Class GetVersionInfo
        Implements IDisposable

        Public ReadOnly Property TituloVentana As String = String.Empty
        Public ReadOnly Property NombreEnsamblado As String = String.Empty

        Public ReadOnly Property VersionDosCifras As String = String.Empty
        Public ReadOnly Property FechaCompilacion As String = String.Empty

        Public Sub New()
            CalculosNew(String.Empty)
        End Sub
        Public Sub New(tituloVentana As String)
            CalculosNew(tituloVentana)
        End Sub
        Private Sub CalculosNew(tituloVentana As String)
            ' The name, the file time and the compile attribute all come from the entry assembly.
            Dim assem As Assembly = Assembly.GetEntryAssembly
            Dim FileInfoActual As New FileInfo(assem.Location)

            _NombreEnsamblado = Path.GetFileNameWithoutExtension(FileInfoActual.Name)

            ' The version instead comes from the assembly that contains this class, which may
            ' differ from the entry assembly.
            Dim InfoVersion As Version = Assembly.GetExecutingAssembly.GetName().Version

            ' A null, empty or whitespace title falls back to the assembly name.
            If (String.IsNullOrWhiteSpace(tituloVentana)) Then
                _TituloVentana = NombreEnsamblado
            Else
                _TituloVentana = tituloVentana
            End If


            ' Now is used only when the file cannot be found; otherwise the UTC creation time
            ' replaces it.
            Dim TiempoFile As DateTime = DateTime.Now
            If File.Exists(FileInfoActual.FullName) Then
                TiempoFile = File.GetCreationTimeUtc(FileInfoActual.FullName)
            End If

            ' Fields are zero-padded, four digits for the year and two each for month, day, hour
            ' and minute, giving the shape "Instalada: yyyy/MM/dd T HH:mm ".
            _FechaCompilacion = String.Format("Instalada: {0:0000}/{1:00}/{2:00} T {3:00}:{4:00} ",
                                                        TiempoFile.Year, TiempoFile.Month, TiempoFile.Day, TiempoFile.Hour, TiempoFile.Minute)

            If System.Attribute.IsDefined(assem, GetType(FechaCompilacionAttribute)) Then
                Dim myattrib As Attribute = Attribute.GetCustomAttribute(assem, GetType(FechaCompilacionAttribute))

                If (myattrib IsNot Nothing) And (TypeOf myattrib Is FechaCompilacionAttribute) Then
                    Dim atrib As FechaCompilacionAttribute = DirectCast(myattrib, FechaCompilacionAttribute)
                    TiempoFile = atrib.FechaDeCompilacion
                    _FechaCompilacion = String.Format("Compilada: {0:0000}/{1:00}/{2:00} T {3:00}:{4:00} ",
                                                            TiempoFile.Year, TiempoFile.Month, TiempoFile.Day, TiempoFile.Hour, TiempoFile.Minute)
                End If
            End If

            ' For a version 3.2.x.x this yields "Versión: 3.2".
            _VersionDosCifras = String.Format("Versión: {0}.{1}",
                                                InfoVersion.Major, InfoVersion.Minor)
        End Sub

        Public ReadOnly Property GetNombreVersionFechaCompilacion As String
            Get
                Return $"{TituloVentana} - {VersionDosCifras} - {FechaCompilacion}"
            End Get
        End Property
        Public ReadOnly Property GetVersionFechaCompilacion As String
            Get
                Return $"{VersionDosCifras} - {FechaCompilacion}"
            End Get
        End Property

#Region "Properties IDisposable Support"
        ' Detectar llamadas redundantes
        Private _disposedValue As Boolean
#End Region

#Region " IDisposable Metodo constructor "


#End Region

#Region " IDisposable Support "
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return _disposedValue
            End Get
        End Property


        ' Elimina recursos administrados y no administrados
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' The body runs once. Afterwards the text properties return Nothing and IsDisposed is
            ' True.
            If Not _disposedValue Then

                _disposedValue = True
                If disposing Then
#Disable Warning IDE0051 ' Quitar miembros privados no utilizados

                End If

                ' Establece campos grandes en Nothing.

                _FechaCompilacion = Nothing
                _NombreEnsamblado = Nothing
                _TituloVentana = Nothing
                _VersionDosCifras = Nothing


            End If
        End Sub

        ' Código agregado por Visual Basic para implementar el patrón Disposable correctamente.
        ' No cambie este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean).
        Public Sub Dispose() Implements System.IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en el REEMPLAZABLE Dispose
            Dispose(disposing:=True)
            System.GC.SuppressFinalize(Me)
        End Sub
#End Region


    End Class
End Namespace
