' Logging contract with overloads for plain text, composite format strings, entry type plus
' location and text, and whole LineaLog2020 lines, each with an asynchronous variant for some
' forms. ZClienteQueEjecutaEsteLog names the client writing entries.
Imports System.Runtime.CompilerServices
Imports Dll_Wpf_UC_Libreria_2020.Util.Log


Namespace Util.Log
Public Interface ILogSencillo2020
    Property ZClienteQueEjecutaEsteLog As String
    Sub WriteEntry(ByVal paramTextoDelEvento As String)
    Sub WriteEntry(ByVal paramEntryType As MyEventLogEntryType, ByVal paramFormato As String, ByVal ParamArray paramArgs As Object())
    Sub WriteEntry(ByVal paramFormato As String, ByVal ParamArray ParamArgs As Object())
    Sub WriteEntry(ByVal paramEntryType As MyEventLogEntryType, ByVal paramLocalizacionDelEvento As String, ByVal paramTextoDelEvento As String)
    Sub WriteEntryAsyncrono(ByVal paramEntryType As MyEventLogEntryType, ByVal paramLocalizacionDelEvento As String, ByVal paramTextoDelEvento As String)
    ''' <summary>
    ''' With CallerFilePath, omitting the last argument makes the compiler pass the caller's source
    ''' file path.
    ''' </summary>
    Sub WriteEntryInfo(ByVal paramTextoDelEvento As String, <CallerFilePath> Optional ByVal paramRutaCompletaClaseLlamadora As String = Nothing)
    Sub WriteEntryError(ByVal paramTextoDelEvento As String, <CallerFilePath> Optional ByVal paramRutaCompletaClaseLlamadora As String = Nothing)
    Sub WriteEntryWarning(ByVal paramTextoDelEvento As String, <CallerFilePath> Optional ByVal paramRutaCompletaClaseLlamadora As String = Nothing)
    Sub WriteEntry(ByVal paramLineaLog As LineaLog2020)
    Sub WriteEntryAsyncrono(ByVal paramLineaLog As LineaLog2020)
    Sub Close()
    ''' <summary>
    ''' Declared as a plain member; the interface does not inherit IDisposable, so Using cannot take
    ''' an ILogSencillo2020 reference.
    ''' </summary>
    Sub Dispose()
End Interface
End Namespace
