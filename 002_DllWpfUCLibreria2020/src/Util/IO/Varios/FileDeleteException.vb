' FileDeleteException is an exception for a failed file deletion whose message is a multi-line
' report. The report has a header with the class name and the local time, the original file name
' or a note when it is missing, the caller's message, and the inner exception's type and message.
' The public constructors build this report through the shared ComponerMensajeERROR and keep the
' inner exception. The protected constructors give a fixed message, or restore the exception from
' serialized data.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic

Namespace Util.IO.Varios

    ''' <summary>
    ''' Debe aplicarse al proyecto 
    ''' [IMPORTANTE]
    ''' 
    ''' </summary>
    <Serializable()>
    Public Class FileDeleteException
        Inherits Exception


        ''' <summary>
        ''' Componer Mensaje de Error
        ''' </summary>
        ''' <param name="paramNombreFicheroOriginal"></param>
        ''' <param name="paramMessageDeError"></param>
        ''' <param name="paramExcepcion"></param>
        ''' <returns>STRING</returns>
        ''' <remarks></remarks>
        Private Shared Function ComponerMensajeERROR(ByVal paramNombreFicheroOriginal As NombreDeFichero2020, ByVal paramMessageDeError As String, ByVal paramExcepcion As Exception) As String
            ' The writer uses the current culture, so the formatted date in the report follows the
            ' user's locale; the text is read with ToString before the writer is disposed.
            Using objStringWriter As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                objStringWriter.WriteLine("----")
                ' The declaring type of this shared function is this class, so the header always
                ' names FileDeleteException.
                objStringWriter.WriteLine("Error [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
                ' The format "{0,-16}" pads the label to 16 characters on the left side, and "F"
                ' is the full date and long time pattern.
                objStringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                objStringWriter.WriteLine("ERROR al BORRAR un fichero del disco.")
                objStringWriter.WriteLine("----")
                ' ----
                objStringWriter.WriteLine("Valores de trabajo de la clase")
                ' The Nothing and IsEmpty checks come first, so FullName is read only from an
                ' object that reports itself as not empty.
                If paramNombreFicheroOriginal Is Nothing Then
                    objStringWriter.WriteLine("Nombre original [{0}]", "Nombre original tiene un valor NULL")
                Else
                    If paramNombreFicheroOriginal.IsEmpty() Then
                        objStringWriter.WriteLine("Nombre original [{0}]", "Esta declarado pero su variable interna FileInfo tiene un valor NULL")
                    Else
                        objStringWriter.WriteLine("Nombre original [{0}]", paramNombreFicheroOriginal.FullName)
                    End If
                End If
                ' ----
                objStringWriter.WriteLine("----")
                ' A message that is only whitespace counts as absent.
                If Not String.IsNullOrWhiteSpace(paramMessageDeError) Then
                    objStringWriter.WriteLine("Mensaje de error:")
                    objStringWriter.WriteLine(paramMessageDeError)
                Else
                    objStringWriter.WriteLine("Sin mensaje de error del usuario")
                End If
                ' ----
                objStringWriter.WriteLine("----")
                If paramExcepcion IsNot Nothing Then
                    objStringWriter.WriteLine("Mensaje de error del sistema (InnerException):")
                    If paramExcepcion.GetType Is Nothing Then
                        objStringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        objStringWriter.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    End If
                    objStringWriter.WriteLine("Message del sistema:")
                    objStringWriter.WriteLine("{0}", paramExcepcion.Message)
                Else
                    objStringWriter.WriteLine("Sin mensaje de error del sistema (InnerException)")
                End If
                ' ----
                objStringWriter.WriteLine("/ Eof")
                objStringWriter.Flush()
                Return objStringWriter.ToString
            End Using
        End Function


        ''' <summary>
        ''' This constructor gives a fixed message with no inner exception and no file details.
        ''' </summary>
        Protected Sub New()
            MyBase.New("Se ha producido un error al borrar un fichero del disco")
        End Sub

        Public Sub New(ByVal paramNombreFicheroOriginal As NombreDeFichero2020, ByVal paramMessageDeError As String, ByVal paramExcepcion As Exception)
            MyBase.New(ComponerMensajeERROR(paramNombreFicheroOriginal, paramMessageDeError, paramExcepcion), paramExcepcion)
        End Sub


        ''' <summary>
        ''' paramInnerException must not be Nothing, because its Message is read. The report then
        ''' shows the null file-name line and repeats the inner message in both the user section and
        ''' the system section.
        ''' </summary>
        Public Sub New(ByVal paramInnerException As Exception)
            '
            MyBase.New(ComponerMensajeERROR(Nothing, paramInnerException.Message, paramInnerException), paramInnerException)
        End Sub


        ''' <summary>
        ''' A serializable exception needs this constructor so it can be rebuilt when it is
        ''' deserialized.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

End Namespace
