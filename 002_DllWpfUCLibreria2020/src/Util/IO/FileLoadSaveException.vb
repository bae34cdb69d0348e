Imports System.IO
Imports System.Text

Namespace Util.IO

    ''' <summary>
    ''' Error al grabar un texto en disco (FileSaveTxtCqs2021).
    ''' </summary>
    <Serializable()>
    Public Class FileSaveException
        Inherits LoadSaveException

        ''' <summary>
        ''' The file, text and encoding arguments may each be Nothing; the message then writes
        ''' "Tiene un valor NULL" for that value instead of failing.
        ''' </summary>
        Public Sub New(paramNombreFicheroFileInfo As FileInfo, paramTexto As String, paramCodificacion As Encoding, paramMessageDeError As String, paramExcepcion As Exception)
            MyBase.New(ComponerMensajeERROR("ERROR al grabar (save) un fichero en el disco.", paramNombreFicheroFileInfo, paramTexto, paramCodificacion, paramMessageDeError), paramExcepcion)
        End Sub

        ''' <summary>
        ''' This is the standard serialization constructor; the class adds no fields, so all
        ''' restoring is left to the base class.
        ''' </summary>
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Mensaje con los valores de trabajo; la excepción original va como InnerException.
        ''' </summary>
        Friend Shared Function ComponerMensajeERROR(paramTitulo As String, paramNombreFicheroFileInfo As FileInfo, paramTexto As String, paramCodificacion As Encoding, paramMessageDeError As String) As String
            ' The writer takes the current culture, so the composite formatting of each WriteLine
            ' follows it.
            Using sw As New StringWriter(Globalization.CultureInfo.CurrentCulture)
                ' The block always starts with a "----" line and ends with "/ Eof", each followed
                ' by the writer's newline.
                sw.WriteLine("----")
                sw.WriteLine(paramTitulo)
                sw.WriteLine("Nombre de fichero [{0}]", If(paramNombreFicheroFileInfo Is Nothing, "Tiene un valor NULL", paramNombreFicheroFileInfo.FullName))
                sw.WriteLine("Codificación      [{0}]", If(paramCodificacion Is Nothing, "Tiene un valor NULL", paramCodificacion.EncodingName))
                ' Only the length of the text goes into the message, never its content: a text of
                ' 12000 characters prints "Longitud texto    [12000]".
                sw.WriteLine("Longitud texto    [{0}]", If(paramTexto Is Nothing, "Tiene un valor NULL", paramTexto.Length.ToString))
                sw.WriteLine("Mensaje de error:")
                ' A Nothing error message just writes an empty line.
                sw.WriteLine(paramMessageDeError)
                sw.WriteLine("/ Eof")
                ' Returning inside Using still disposes the writer once ToString has produced the
                ' text.
                Return sw.ToString
            End Using
        End Function

    End Class

    ''' <summary>
    ''' Error al leer un texto del disco (FileLoadTxtCqs2021).
    ''' </summary>
    <Serializable()>
    Public Class FileLoadException
        Inherits LoadSaveException

        ''' <summary>
        ''' The shared helper of FileSaveException builds this message, so load and save errors have
        ''' the same layout and differ only in the title line.
        ''' </summary>
        Public Sub New(paramNombreFicheroFileInfo As FileInfo, paramTexto As String, paramCodificacion As Encoding, paramMessageDeError As String, paramExcepcion As Exception)
            MyBase.New(FileSaveException.ComponerMensajeERROR("ERROR al leer (load) un fichero del disco.", paramNombreFicheroFileInfo, paramTexto, paramCodificacion, paramMessageDeError), paramExcepcion)
        End Sub

        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

End Namespace
