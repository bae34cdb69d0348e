Imports System.IO


Namespace Util.IO
''' <summary>
''' Both overload pairs share one contract, so a single check for Nothing covers filtered and
''' unfiltered calls alike. A file chosen in a save dialog may not exist yet, so FileInfo.Exists can
''' be False.
''' </summary>
Public Interface IShowFileDialog
    ''' <summary>
    ''' Muestra la clase de openfiledialog y devuelve el fichero seleccionado. En caso de no seleccionar nada, devuelve Nothing
    ''' </summary>
    Function ShowOpenFileDialog() As FileInfo
    ''' <summary>
    ''' Muestra la clase de openfiledialog con filtros y devuelve el fichero seleccionado. En caso de no seleccionar nada, devuelve Nothing
    ''' </summary>
    Function ShowOpenFileDialog(filtros As WpfFiltros) As FileInfo

    ''' <summary>
    ''' Muestra la clase de SaveFileDialog y devuelve el fichero seleccionado. En caso de no seleccionar nada, devuelve Nothing
    ''' </summary>
    Function ShowSaveFileDialog() As FileInfo
    ''' <summary>
    ''' Muestra la clase de SaveFileDialog con filtros y devuelve el fichero seleccionado. En caso de no seleccionar nada, devuelve Nothing
    ''' </summary>
    Function ShowSaveFileDialog(filtros As WpfFiltros) As FileInfo

End Interface
End Namespace
