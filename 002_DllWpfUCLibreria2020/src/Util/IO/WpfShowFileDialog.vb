Imports System.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.IO.Soap
Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic

Namespace Util.IO
''' <summary>
''' Wraps the WPF open and save file dialogs from Microsoft.Win32 behind IShowFileDialog and returns
''' the chosen file as a FileInfo, or Nothing when cancelled. Each Show method forces
''' CheckFileExists for its mode and gets a dialog from GetOpenFileDialog or GetSaveFileDialog,
''' which supply a default title and delegate the shared setup to GetFileDialogHaceTrabajo. It then
''' applies the filters passed in and stores the selection in FicheroSalidaValorElegido. Settings
''' live in the instance properties, are changed by these calls and persist between them until Reset
''' restores the defaults. Exceptions without an inner exception are wrapped in LoadSaveException;
''' others are rethrown unchanged.
''' </summary>
<Serializable()> Public Class WpfShowFileDialog
    Implements IShowFileDialog
    Implements IDisposable

    ''' <summary>
    ''' These defaults are replaced by Reset, which the constructor calls; CheckFileExists is
    ''' overwritten by every Show method for its mode.
    ''' </summary>
    Property TituloCuadroDialogo As String = String.Empty
    Property FiltrosFicheros As WpfFiltros = Nothing
    Property FicheroSalidaValorPorDefecto As FileInfo = Nothing
    Property FicheroSalidaValorElegido As FileInfo = Nothing
    Property InitialDirectory As DirectoryInfo = Nothing
    Property RestoreDirectory As Boolean = True
    Property CheckFileExists As Boolean = True
    Property CheckPathExists As Boolean = True
    Property ValidateNames As Boolean = True
    Property AddExtension As Boolean = True
    ''' <summary>
    ''' When not empty, overrides the default extension taken from the first filter.
    ''' </summary>
    Property DefaultExt As String
        Get
            Return campoDefaultExt
        End Get
        Set(ByVal value As String)
            campoDefaultExt = value
        End Set
    End Property

    Private campoDefaultExt As String = String.Empty

    Const TITLE_OPEN As String = "Abrir archivo ..."
    Const TITLE_SAVE As String = "Guardar archivo ..."


    Public Sub New()
        Me.Reset()
    End Sub

    Public Shared Function CreateNew() As WpfShowFileDialog
        Dim resultado As WpfShowFileDialog = New WpfShowFileDialog()
        Return resultado
    End Function

    ''' <summary>
    ''' Filters become an empty WpfFiltros, so dialogs still show the catch-all entry, and the start
    ''' folder becomes the user's Personal folder.
    ''' </summary>
    Public Sub Reset()
        Me.TituloCuadroDialogo = String.Empty
        Me.FiltrosFicheros = New WpfFiltros
        Me.FicheroSalidaValorPorDefecto = Nothing
        Me.FicheroSalidaValorElegido = Nothing
        Me.InitialDirectory = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.Personal))
        Me.RestoreDirectory = True
        Me.CheckFileExists = True
        Me.CheckPathExists = True
        Me.ValidateNames = True
        Me.AddExtension = True
        Me.campoDefaultExt = String.Empty
    End Sub

    ''' <summary>
    ''' A missing filter set is replaced by an empty one before delegating, so the overload always
    ''' receives a non-null value.
    ''' </summary>
    Public Function ShowOpenFileDialog() As FileInfo Implements IShowFileDialog.ShowOpenFileDialog
        If Me.FiltrosFicheros Is Nothing Then
            Me.FiltrosFicheros = New WpfFiltros
        End If
        Return ShowOpenFileDialog(Me.FiltrosFicheros)
    End Function
    ''' <summary>
    ''' The filter text set during setup from FiltrosFicheros is replaced by paramFiltros when that
    ''' is not Nothing.
    ''' </summary>
    Public Function ShowOpenFileDialog(ByVal paramFiltros As WpfFiltros) As FileInfo Implements IShowFileDialog.ShowOpenFileDialog
        Dim unManejadorCuadroDialogoOpenFile As Microsoft.Win32.OpenFileDialog
        Try
            Me.CheckFileExists = True
            unManejadorCuadroDialogoOpenFile = GetOpenFileDialog()
            If paramFiltros IsNot Nothing Then
                unManejadorCuadroDialogoOpenFile.Filter = paramFiltros.ToFiltros()
            End If
            Dim resultadoShowDialog As Boolean? =
                    unManejadorCuadroDialogoOpenFile.ShowDialog()

            ' Cleared before the check so that a cancelled dialog returns Nothing rather than an
            ' earlier choice.
            Me.FicheroSalidaValorElegido = Nothing
            If resultadoShowDialog = True Then
                Me.FicheroSalidaValorElegido = New FileInfo(unManejadorCuadroDialogoOpenFile.FileName)
            End If
        Catch ex As Exception
            ' An exception with no inner exception is wrapped so callers see LoadSaveException;
            ' one that already has an inner exception propagates as is.
            If ex.InnerException Is Nothing Then
                Throw New LoadSaveException(ex)
            Else
                Throw
            End If
        Finally
            unManejadorCuadroDialogoOpenFile = Nothing
        End Try

        Return Me.FicheroSalidaValorElegido
    End Function

    Public Function ShowSaveFileDialog() As FileInfo Implements IShowFileDialog.ShowSaveFileDialog
        If Me.FiltrosFicheros Is Nothing Then
            Me.FiltrosFicheros = New WpfFiltros
        End If
        Return ShowSaveFileDialog(Me.FiltrosFicheros)
    End Function
    Public Function ShowSaveFileDialog(ByVal paramFiltros As WpfFiltros) As FileInfo Implements IShowFileDialog.ShowSaveFileDialog
        Dim manejadorCuadroDialogoSaveFile As Microsoft.Win32.SaveFileDialog
        Try
            ' Turned off so the user can type a name for a file that does not exist yet.
            Me.CheckFileExists = False
            manejadorCuadroDialogoSaveFile = GetSaveFileDialog()
            If paramFiltros IsNot Nothing Then
                manejadorCuadroDialogoSaveFile.Filter = paramFiltros.ToFiltros()
            End If
            Dim resultadoShowDialog As Boolean? =
                    manejadorCuadroDialogoSaveFile.ShowDialog()

            Me.FicheroSalidaValorElegido = Nothing
            If resultadoShowDialog = True Then
                Me.FicheroSalidaValorElegido = New FileInfo(manejadorCuadroDialogoSaveFile.FileName)
            End If
        Catch ex As Exception
            If ex.InnerException Is Nothing Then
                Throw New LoadSaveException(ex)
            Else
                Throw
            End If
        Finally
            manejadorCuadroDialogoSaveFile = Nothing
        End Try

        Return Me.FicheroSalidaValorElegido
    End Function


    ''' <summary>
    ''' The default title is written back into TituloCuadroDialogo, so it stays in place for later
    ''' calls until Reset.
    ''' </summary>
    Private Function GetOpenFileDialog() As Microsoft.Win32.OpenFileDialog
        Dim manejadorCuadroDialogoOpenFile As Microsoft.Win32.OpenFileDialog = Nothing

        Me.CheckFileExists = True
        If Me.TituloCuadroDialogo.Length < 1 Then
            Me.TituloCuadroDialogo = TITLE_OPEN
        End If
        manejadorCuadroDialogoOpenFile = New Microsoft.Win32.OpenFileDialog()
        manejadorCuadroDialogoOpenFile = GetFileDialogHaceTrabajo(manejadorCuadroDialogoOpenFile)
        Return manejadorCuadroDialogoOpenFile
    End Function
    Private Function GetSaveFileDialog() As Microsoft.Win32.SaveFileDialog
        Dim manejadorCuadroDialogoSaveFile As Microsoft.Win32.SaveFileDialog = Nothing
        Me.CheckFileExists = False
        If Me.TituloCuadroDialogo.Length < 1 Then
            Me.TituloCuadroDialogo = TITLE_SAVE
        End If
        manejadorCuadroDialogoSaveFile = New Microsoft.Win32.SaveFileDialog()
        manejadorCuadroDialogoSaveFile = GetFileDialogHaceTrabajo(manejadorCuadroDialogoSaveFile)
        Return manejadorCuadroDialogoSaveFile
    End Function
    ''' <summary>
    ''' Applies the instance settings to either dialog kind; the steps run in order because the
    ''' default file also sets InitialDirectory, which is read next.
    ''' </summary>
    Private Function GetFileDialogHaceTrabajo(pfileDialog As Microsoft.Win32.FileDialog) As Microsoft.Win32.FileDialog
        Try
            Me.FicheroSalidaValorElegido = Nothing

            If Me.FicheroSalidaValorPorDefecto IsNot Nothing Then
                ' Refresh reloads the file's data before its full path is used as the initial name
                ' and its folder as the start directory.
                Me.FicheroSalidaValorPorDefecto.Refresh()
                pfileDialog.FileName = Me.FicheroSalidaValorPorDefecto.FullName
                Me.InitialDirectory = Me.FicheroSalidaValorPorDefecto.Directory
            Else
                pfileDialog.FileName = String.Empty
            End If
            If Me.InitialDirectory Is Nothing Then
                pfileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Else
                pfileDialog.InitialDirectory = Me.InitialDirectory.FullName
            End If
            ' Without filters only the catch-all entry is shown; otherwise the first added
            ' extension becomes the default, e.g. "txt".
            If Me.FiltrosFicheros Is Nothing Then
                pfileDialog.Filter = WpfFiltros.GetFiltroGenerico()
                pfileDialog.AddExtension = False
            Else
                pfileDialog.Filter = Me.FiltrosFicheros.ToFiltros()
                pfileDialog.DefaultExt = Me.FiltrosFicheros.DefaultExt()
                If pfileDialog.DefaultExt.Length < 1 Then
                    pfileDialog.AddExtension = False
                Else
                    pfileDialog.AddExtension = True
                End If
            End If

            ' FilterIndex is 1-based, so the first entry is preselected: the first added filter,
            ' or the catch-all when none were added.
            pfileDialog.FilterIndex = 1
            pfileDialog.RestoreDirectory = Me.RestoreDirectory
            pfileDialog.CheckFileExists = Me.CheckFileExists
            pfileDialog.CheckPathExists = Me.CheckPathExists
            pfileDialog.ValidateNames = Me.ValidateNames
            ' Assigned after the filter branch, so the dialog's AddExtension ends up equal to this
            ' property.
            pfileDialog.AddExtension = Me.AddExtension
            ' An explicit DefaultExt takes precedence over the one derived from the filters.
            If Not String.IsNullOrEmpty(Me.DefaultExt) Then
                pfileDialog.DefaultExt = Me.DefaultExt
            End If
            pfileDialog.Title = Me.TituloCuadroDialogo
        Catch ex As Exception
            If ex.InnerException Is Nothing Then
                Throw New LoadSaveException(ex)
            Else
                Throw
            End If
        End Try
        Return pfileDialog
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
        ' Only marks the instance as disposed; it holds no resources of its own to release.
        If Not Me._disposedValue Then
            Me._disposedValue = True
            If quienMeLLama Then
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
