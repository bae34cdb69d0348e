' Builds the strings an application shows as its window title and about text: a title, the
' executable's name without extension, a two-part version and a build or install timestamp. Both
' constructors pass through CalculosNew, which fills the read-only backing fields once at
' construction. The two Get properties only join those cached strings and never recompute them.
' Dispose clears every field, so reading the strings afterwards yields Nothing.
Imports System.IO
Imports System.Reflection
Imports Dll_Wpf_UC_Libreria_2020


Namespace Util.Menus

    <Serializable>
    Public Class GetVersionInfo
        Implements IDisposable


#Region "Campos para montar los textos de retorno"

        ''' <summary>
        ''' Holds the title passed to the constructor or, when that is blank, the entry executable's
        ''' file name.
        ''' </summary>
        Public ReadOnly Property TituloVentana As String = String.Empty

        Public ReadOnly Property NombreEnsamblado As String = String.Empty

        Public ReadOnly Property VersionDosCifras As String = String.Empty

        Public ReadOnly Property FechaCompilacion As String = String.Empty

#End Region

#Region "Constructores"


        Public Sub New()
            CalculosNew(String.Empty)
        End Sub

        Public Sub New(tituloVentana As String)
            CalculosNew(tituloVentana)
        End Sub
#End Region

        Private Sub CalculosNew(tituloVentana As String)

            Dim ensamblado As Assembly = System.Reflection.Assembly.GetEntryAssembly()
            Dim FileInfoEjecutable = New FileInfo(ensamblado.Location)

            Me._NombreEnsamblado = IO.Path.GetFileNameWithoutExtension(FileInfoEjecutable.Name)

            Dim VersionAmbos As Version = Assembly.GetExecutingAssembly().GetName().Version

            ' A blank or whitespace-only title falls back to the assembly name.
            If String.IsNullOrWhiteSpace(tituloVentana) Then
                Me._TituloVentana = NombreEnsamblado
            Else
                Me._TituloVentana = tituloVentana
            End If

            ' hay tres posibilidades:
            ' 1) Que no encuentre el metodo [GetCreationTimeUtc]
            ' 2) Que para el ensamblado no exista el AtributeFechaCompilacion
            ' 3) Que los datos de compilacion esten en el ensamblado

            Dim hora As DateTime = DateTime.Now

            ' The timestamp starts as the current local time. It is replaced by the executable's
            ' UTC creation time on disk when the file exists, which is why this text is labelled
            ' "Instalada".
            If File.Exists(FileInfoEjecutable.FullName) Then
                hora = File.GetCreationTimeUtc(FileInfoEjecutable.FullName)
            End If
            ' Fixed-width fields pad each part, so hour 9 and minute 5 print as "09:05". The
            ' trailing space is part of the stored string.
            Me._FechaCompilacion = String.Format("Instalada: {0:0000}/{1:00}/{2:00} T {3:00}:{4:00} ", hora.Year, hora.Month, hora.Day, hora.Hour, hora.Minute)

            '***********************************************************************************************
            '
            If (Attribute.IsDefined(ensamblado, GetType(FechaCompilacionAttribute))) Then

                ' When the entry assembly carries the compile-date attribute, its value replaces
                ' the file date and the label switches to "Compilada". The attribute therefore
                ' takes priority over the file timestamp.
                Dim auxAtributo As Attribute
                Dim atributoDeCompilacion As FechaCompilacionAttribute
                auxAtributo = System.Attribute.GetCustomAttribute(ensamblado, GetType(FechaCompilacionAttribute))
                ' Together with IsDefined above, this guarantees the DirectCast on the next line
                ' cannot fail.
                If ((auxAtributo IsNot Nothing) And (TypeOf auxAtributo Is FechaCompilacionAttribute)) Then
                    atributoDeCompilacion = DirectCast(auxAtributo, FechaCompilacionAttribute)
                    hora = atributoDeCompilacion.FechaDeCompilacion
                    Me._FechaCompilacion = String.Format("Compilada: {0:0000}/{1:00}/{2:00} T {3:00}:{4:00} ", hora.Year, hora.Month, hora.Day, hora.Hour, hora.Minute)
                End If
            End If

            '***********************************************************************************************

            Me._VersionDosCifras = String.Format("Versión: {0}.{1}", VersionAmbos.Major, VersionAmbos.Minor)

        End Sub 'New

        ''' <summary>
        ''' Sobrecarga que incluye el Titulo de la Ventana (el Texto del Titulo de la ventana)
        ''' </summary>
        ''' <returns>Un string con </returns>
        Public ReadOnly Property GetNombreVersionFechaCompilacion As String
            Get

                Dim devuelve As String

                ' For example, title "Editor" with version 1.2 gives "Editor - Versión: 1.2 -
                ' Compilada: " followed by the formatted timestamp.
                devuelve = String.Format("{0} - {1} - {2}", Me.TituloVentana, Me.VersionDosCifras, Me.FechaCompilacion)

                Return devuelve

            End Get
        End Property

        ''' <summary>
        ''' Otra sobrecarga que NO incluye el Titulo de la Ventana
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property GetVersionFechaCompilacion As String
            Get
                Dim devuelve As String

                ' Same layout as GetNombreVersionFechaCompilacion but without the title, for
                ' callers that already show the title elsewhere.
                devuelve = String.Format("{0} - {1}", Me.VersionDosCifras, Me.FechaCompilacion)

                Return devuelve
            End Get
        End Property

#Region "Miembros de IDisposable "

        Private _disposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return _disposedValue
            End Get
        End Property

        ''' <summary>
        ''' Only the first call does any work, because later calls find _disposedValue already set.
        ''' The fields are cleared whatever the argument is, so after disposal the four string
        ''' properties return Nothing and the joined properties format them as empty text.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not _disposedValue Then
                _disposedValue = True
                If disposing Then
                End If
                _FechaCompilacion = Nothing
                _NombreEnsamblado = Nothing
                _TituloVentana = Nothing
                _VersionDosCifras = Nothing
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código; coloque el código de limpieza en el método "Dispose(disposing As Boolean)".
            Dispose(disposing:=True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
