' Outcomes a file or directory search validation can report: cancellation, counter categories,
' directory and file states, and kinds of exception, the last few named after .NET types.
Namespace Util.Ficheros.Busquedas
Public Enum TipoProblemaValidacionE
    None
    Cancelada
    ContadorTotalTratados
    ContadorTotalAceptados
    ContadorTotalRechazados
    DirectoryNotFoundException
    DirectoryEmpty
    DirectoryReadOnly
    DirectoryHidden
    DirectorySystem
    FileNotFoundException
    FileEmpty
    FileReadOnly
    FileHidden
    FileSystem

    ArgumentException
    ArgumentNullException
    UnauthorizedAccessException
    SecurityException
    PathTooLongException
    IOException
    NotSupportedException
    Exception
End Enum
End Namespace
