Option Explicit On
Option Strict On

Imports System.IO
Imports System.Security.Cryptography

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>

''' <summary>
''' Valores y funciones comunes a los procesos de partir y unir archivos.
''' Las partes se llaman [Nombre][SeparadorExtension][Extensión][Número con PatronCeros][ExtensionMultipart],
''' por ejemplo datos.bin da datos~bin0000.multipart, datos~bin0001.multipart ...
''' </summary>
Public NotInheritable Class ParteArchivosFuncionesComunes

    ''' <summary>
    ''' Tamaño en bytes del buffer de lectura / escritura
    ''' </summary>
    Public Const TamañoBuffer As Integer = 4096

    ''' <summary>
    ''' Formato del número de orden de cada parte
    ''' </summary>
    Public Const PatronCeros As String = "0000"

    ''' <summary>
    ''' Sustituye al punto de la extensión del fichero original en el nombre de cada parte
    ''' </summary>
    Public Const SeparadorExtension As String = "~"

    ''' <summary>
    ''' Extensión de cada una de las partes
    ''' </summary>
    Public Const ExtensionMultipart As String = ".multipart"

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Calcula el valor Hash Md5 del fichero (en hexadecimal) en otro hilo
    ''' </summary>
    Public Shared Function CalculoHasAsync(paramFicheroFI As FileInfo) As Task(Of String)
        Return Task.Run(Function()
                            Using Md5Hash As MD5 = MD5.Create(), Lector As FileStream = File.OpenRead(paramFicheroFI.FullName)
                                Return BitConverter.ToString(Md5Hash.ComputeHash(Lector)).Replace("-", String.Empty)
                            End Using
                        End Function)
    End Function

    ''' <summary>
    ''' Nombre de la parte número [paramNumeroParte] del fichero original, en el directorio de las partes
    ''' </summary>
    Public Shared Function GenerarNombreFicheroDeUnaParteMultipart(paramDirectorioDI As DirectoryInfo, paramFicheroOriginalFI As FileInfo, paramNumeroParte As Integer) As FileInfo
        Dim Nombre As String = Path.GetFileNameWithoutExtension(paramFicheroOriginalFI.Name) & SeparadorExtension & paramFicheroOriginalFI.Extension.TrimStart("."c) &
                               paramNumeroParte.ToString(PatronCeros, Globalization.CultureInfo.InvariantCulture) & ExtensionMultipart
        Return New FileInfo(Path.Combine(paramDirectorioDI.FullName, Nombre))
    End Function

    ''' <summary>
    ''' Nombre de un informe (readme, lotes, ini) del fichero original, en el directorio de las partes.
    ''' Solo usa el nombre del fichero original, no su carpeta
    ''' </summary>
    Public Shared Function GenerarNombreFicheroParaInformes(paramDirectorioDI As DirectoryInfo, paramFicheroOriginalFI As FileInfo, paramSufijo As String, paramExtension As String) As FileInfo
        Return New FileInfo(Path.Combine(paramDirectorioDI.FullName, paramFicheroOriginalFI.Name & "_" & paramSufijo & paramExtension))
    End Function

End Class
