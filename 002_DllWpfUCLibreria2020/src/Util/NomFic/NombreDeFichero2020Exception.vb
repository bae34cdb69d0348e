' Builds exceptions whose Message is a multi-line diagnostic report about the file name that
' failed in NombreDeFichero2020. Each public constructor sends its file argument, an optional user
' message and an optional system exception to one of three ComponerMensajeERROR overloads, chosen
' by the argument's type. It then passes the report, together with that same exception as
' InnerException, to the base Exception constructor. Every report follows one layout: a header
' with class name and local time, the file values, the user message, the inner exception's type
' and message, and a closing "/ Eof" line.
Option Explicit On
Option Infer Off

Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic

Imports System.Globalization
Imports System.Reflection
Namespace Util.NomFic
    ''' <summary>
    ''' Serializable, together with the protected constructor that takes SerializationInfo, lets
    ''' instances be serialized and deserialized like the base Exception.
    ''' </summary>
    <Serializable>
    Public Class NombreDeFichero2020Exception
        Inherits Exception

        ''' <summary>
        ''' Report for a NombreDeFichero2020 argument. It tells apart three cases: a null object, an
        ''' object whose IsEmpty is True, and a usable object. Only the last case gets the block of
        ''' calculated values, because those properties are read from the object itself.
        ''' </summary>
        Private Shared Function ComponerMensajeERROR(ByVal paramNombreFicheroOriginal As NombreDeFichero2020, ByVal paramMessageDeError As String, ByVal paramExcepcion As Exception) As String
            ' The writer collects every line in memory. The Using block disposes it only after
            ' ToString has produced the result, so the returned text is complete.
            Using mensajeNA As New System.IO.StringWriter(CultureInfo.CurrentCulture) 'Segun la documentación StringWriter usa la culture actual)
                mensajeNA.WriteLine("----")
                ' GetCurrentMethod.DeclaringType is the class that declares this method, so the
                ' header shows the exception class name, not the name of whichever code threw it.
                mensajeNA.WriteLine("Error [{0}]", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                ' "{0,-16}" left-aligns the label in 16 characters. "F" is the culture's full date
                ' and long time pattern, so the text depends on the machine's regional settings.
                mensajeNA.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                mensajeNA.WriteLine("ERROR en la clase [NombreDeFichero2020]")
                mensajeNA.WriteLine("----")
                mensajeNA.WriteLine("Valores de trabajo de la clase")

                ' Despite its name this is a flag, not a count. It becomes True only in the branch
                ' where FullName can be read, and it guards the block of calculated values below.
                Dim contadorValoresImprimir As Boolean = False
                '==
                If paramNombreFicheroOriginal Is Nothing Then
                    mensajeNA.WriteLine("Nombre original  [{0}]", "Nombre original tiene un valor NULL")
                Else
                    mensajeNA.WriteLine("Nombre original  [{0}]", "Nombre original esta declarado")
                    ' An object that is not null can still be empty. In that case its file
                    ' properties are not read, and the flag stays False.
                    If paramNombreFicheroOriginal.IsEmpty Then
                        '----
                        mensajeNA.WriteLine("Nombre original  [{0}]", "Nombre original esta declarado, pero la variable interna FileInfo tiene un valor NULL")
                    Else
                        '----
                        mensajeNA.WriteLine("Nombre original  [{0}]", paramNombreFicheroOriginal.FullName)
                        contadorValoresImprimir = True
                    End If
                End If
                ' For a usable object, every derived value is printed as a labelled "[value]" line
                ' padded to 20 characters. Exists and Length are read separately afterwards,
                ' because they touch the disk.
                If contadorValoresImprimir Then
                    '----'
                    mensajeNA.WriteLine("----")
                    mensajeNA.WriteLine("Valores calculados (a modo de información) ")
                    mensajeNA.WriteLine("{0,-20} [{1}] ", " FullName", paramNombreFicheroOriginal.FullName)
                    mensajeNA.WriteLine("{0,-20} [{1}] ", " Name", paramNombreFicheroOriginal.Name)
                    mensajeNA.WriteLine("{0,-20} [{1}] ", " Name sin extensión", paramNombreFicheroOriginal.GetFileNameWithoutExtension)
                    mensajeNA.WriteLine("{0,-20} [{1}] ", " Extensión ", paramNombreFicheroOriginal.Extension)
                    mensajeNA.WriteLine("{0,-20} [{1}] ", " Extensión sin punto", paramNombreFicheroOriginal.ExtensionSinPunto)
                    mensajeNA.WriteLine("{0,-20} [{1}] ", " Ruta ", paramNombreFicheroOriginal.Ruta)
                    mensajeNA.WriteLine("----")
                    ' Each disk query has its own Try. If one fails, its message is written
                    ' between "Problema" and "/Eof Problema" markers and the report still goes on
                    ' to the Length line and the message sections.
                    Try
                        mensajeNA.WriteLine("{0,-20} [{1}] ", " Existe en disco", paramNombreFicheroOriginal.Exists)
                    Catch ex As Exception
                        mensajeNA.WriteLine("Problema - Se dispara un error al usar la función FileInfo.Exists ")
                        mensajeNA.WriteLine(ex.Message)
                        mensajeNA.WriteLine("/Eof Problema")
                    End Try
                    '----'
                    Try
                        mensajeNA.WriteLine("{0,-20} [{1}] ", " Length ", paramNombreFicheroOriginal.Length)
                    Catch ex As Exception
                        mensajeNA.WriteLine("Problema - Se dispara un error al usar la función FileInfo.Length ")
                        mensajeNA.WriteLine(ex.Message)
                        mensajeNA.WriteLine("/Eof Problema")
                    End Try
                    '----'
                End If

                mensajeNA.WriteLine("----")
                ' Null, empty and whitespace-only user messages all give the same "Sin mensaje"
                ' line, so callers may pass Nothing.
                If String.IsNullOrWhiteSpace(paramMessageDeError) Then
                    mensajeNA.WriteLine("Sin mensaje de error del usuario")
                Else
                    mensajeNA.WriteLine("Mensaje de error:")
                    mensajeNA.WriteLine(paramMessageDeError)
                End If
                mensajeNA.WriteLine("----")
                ' This part shows the type name and Message of the exception that is also stored
                ' as InnerException. A caller reading only Message still sees the original cause.
                If paramExcepcion IsNot Nothing Then
                    mensajeNA.WriteLine("Mensaje de error del sistema (InnerException):")
                    If paramExcepcion.GetType Is Nothing Then
                        mensajeNA.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        mensajeNA.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    End If
                    mensajeNA.WriteLine("Message del sistema:")
                    mensajeNA.WriteLine("{0}", paramExcepcion.Message)
                Else
                    mensajeNA.WriteLine("Sin mensaje de error del sistema (InnerException)")
                End If
                mensajeNA.WriteLine("/ Eof")
                ' Flush is called before ToString, so nothing buffered is left out of the returned
                ' text.
                mensajeNA.Flush()
                Return mensajeNA.ToString
            End Using
        End Function

        ''' <summary>
        ''' Report for a raw FileInfo. It has the same layout as the NombreDeFichero2020 version,
        ''' but it prints only the values FileInfo offers itself: FullName, Name, Extension and
        ''' DirectoryName as the path. There are no lines for the name without extension or the
        ''' extension without the dot.
        ''' </summary>
        Private Shared Function ComponerMensajeERROR(ByVal paramNombreFicheroOriginalFileInfo As System.IO.FileInfo, ByVal paramMessageDeError As String, ByVal paramExcepcion As Exception) As String
            Using mensajeNA As New System.IO.StringWriter(CultureInfo.CurrentCulture) 'Segun la documentación StringWriter usa la culture actual)
                mensajeNA.WriteLine("----")
                mensajeNA.WriteLine("Error [{0}]", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                mensajeNA.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                mensajeNA.WriteLine("ERROR en la clase [NombreDeFichero2020]")
                mensajeNA.WriteLine("----")
                mensajeNA.WriteLine("Valores de trabajo de la clase")
                Dim contadorValoresImprimir As Boolean = False
                '==
                If paramNombreFicheroOriginalFileInfo Is Nothing Then
                    mensajeNA.WriteLine("Nombre original FileInfo  [{0}]", "Tiene un valor NULL")
                Else
                    mensajeNA.WriteLine("Nombre original FileInfo [{0}]", "Esta declarado")
                    mensajeNA.WriteLine("Nombre original FileInfo [{0}]", paramNombreFicheroOriginalFileInfo.FullName)
                    contadorValoresImprimir = True
                End If
                ' FileInfo caches file attributes. Refresh rereads them from disk so that Exists
                ' and Length reflect the file as it is now. Any failure is recorded in the report
                ' instead of escaping the constructor.
                Try
                    paramNombreFicheroOriginalFileInfo.Refresh()
                Catch ex As Exception
                    mensajeNA.WriteLine("Problema - Se dispara un error al usar la función FileInfo.Refresh ")
                    mensajeNA.WriteLine(ex.Message)
                    mensajeNA.WriteLine("/Eof Problema")
                End Try

                If contadorValoresImprimir Then
                    mensajeNA.WriteLine("----")
                    mensajeNA.WriteLine("Valores calculados (a modo de información) ")
                    mensajeNA.WriteLine("{0,-20} [{1}] ", " FullName", paramNombreFicheroOriginalFileInfo.FullName)
                    mensajeNA.WriteLine("{0,-20} [{1}] ", " Name", paramNombreFicheroOriginalFileInfo.Name)
                    mensajeNA.WriteLine("{0,-20} [{1}] ", " Extensión ", paramNombreFicheroOriginalFileInfo.Extension)
                    mensajeNA.WriteLine("{0,-20} [{1}] ", " Ruta ", paramNombreFicheroOriginalFileInfo.DirectoryName)
                    mensajeNA.WriteLine("----")
                    '----------
                    Try
                        mensajeNA.WriteLine("{0,-20} [{1}] ", " Existe en disco", paramNombreFicheroOriginalFileInfo.Exists)
                    Catch ex As Exception
                        mensajeNA.WriteLine("Problema - Se dispara un error al usar la función FileInfo.Exists ")
                        mensajeNA.WriteLine(ex.Message)
                        mensajeNA.WriteLine("/Eof Problema")
                    End Try
                    '----'
                    Try
                        ' FileInfo.Length throws FileNotFoundException when the file does not
                        ' exist. The Catch then writes that message into the report instead of a
                        ' length.
                        mensajeNA.WriteLine("{0,-20} [{1}] ", " Length ", paramNombreFicheroOriginalFileInfo.Length)
                    Catch ex As Exception
                        mensajeNA.WriteLine("Problema - Se dispara un error al usar la función FileInfo.Length ")
                        mensajeNA.WriteLine(ex.Message)
                        mensajeNA.WriteLine("/Eof Problema")
                    End Try
                End If

                mensajeNA.WriteLine("----")
                If String.IsNullOrWhiteSpace(paramMessageDeError) Then
                    mensajeNA.WriteLine("Sin mensaje de error del usuario")
                Else
                    mensajeNA.WriteLine("Mensaje de error:")
                    mensajeNA.WriteLine(paramMessageDeError)
                End If
                mensajeNA.WriteLine("----")
                If paramExcepcion IsNot Nothing Then
                    mensajeNA.WriteLine("Mensaje de error del sistema (InnerException):")
                    If paramExcepcion.GetType Is Nothing Then
                        mensajeNA.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        mensajeNA.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    End If
                    mensajeNA.WriteLine("Message del sistema:")
                    mensajeNA.WriteLine("{0}", paramExcepcion.Message)
                Else
                    mensajeNA.WriteLine("Sin mensaje de error del sistema (InnerException)")
                End If
                mensajeNA.WriteLine("/ Eof")
                mensajeNA.Flush()
                Return mensajeNA.ToString
            End Using
        End Function

        ''' <summary>
        ''' Report for a raw string. No file properties are read, only the text itself, after three
        ''' checks in this order: Nothing, then zero length, then whitespace only. For example, "
        ''' " has Length 3 but Trim.Length 0, so it prints the WhiteSpace line.
        ''' </summary>
        Private Shared Function ComponerMensajeERROR(ByVal paramNombreFicheroOriginalString As String, ByVal paramMessageDeError As String, ByVal paramExcepcion As Exception) As String
            Using mensajeNA As New System.IO.StringWriter(CultureInfo.CurrentCulture) 'Segun la documentación StringWriter usa la culture actual)
                mensajeNA.WriteLine("----")
                mensajeNA.WriteLine("Error [{0}]", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                mensajeNA.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                mensajeNA.WriteLine("ERROR en la clase [NombreDeFichero2020]")
                mensajeNA.WriteLine("----")
                mensajeNA.WriteLine("Valores de trabajo de la clase")
                '==
                mensajeNA.WriteLine("ATENCION - el valor recibido en este error es una cadena")
                If paramNombreFicheroOriginalString Is Nothing Then
                    mensajeNA.WriteLine("String con el nombre original   [{0}]", "Tiene un valor NULL. No permitido")
                Else
                    If paramNombreFicheroOriginalString.Length = 0 Then
                        mensajeNA.WriteLine("String con el nombre original   [{0}]", "Tiene un valor Empty. No permitido")
                    Else
                        If paramNombreFicheroOriginalString.Trim.Length = 0 Then
                            mensajeNA.WriteLine("String con el nombre original   [{0}]", "Tiene un valor WhiteSpace. No permitido")
                        Else
                            mensajeNA.WriteLine("String con el nombre original   [{0}]", paramNombreFicheroOriginalString)
                        End If
                    End If
                End If

                mensajeNA.WriteLine("----")
                If String.IsNullOrWhiteSpace(paramMessageDeError) Then
                    mensajeNA.WriteLine("Sin mensaje de error del usuario")
                Else
                    mensajeNA.WriteLine("Mensaje de error:")
                    mensajeNA.WriteLine(paramMessageDeError)
                End If
                mensajeNA.WriteLine("----")
                If paramExcepcion IsNot Nothing Then
                    mensajeNA.WriteLine("Mensaje de error del sistema (InnerException):")
                    If paramExcepcion.GetType Is Nothing Then
                        mensajeNA.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        mensajeNA.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    End If
                    mensajeNA.WriteLine("Message del sistema:")
                    mensajeNA.WriteLine("{0}", paramExcepcion.Message)
                Else
                    mensajeNA.WriteLine("Sin mensaje de error del sistema (InnerException)")
                End If
                mensajeNA.WriteLine("/ Eof")
                mensajeNA.Flush()
                Return mensajeNA.ToString
            End Using
        End Function

        '===========
        ' Constructores
        '===========

        Protected Sub New()
            ' Fixed generic message with no inner exception and no file details. It is protected,
            ' so only derived classes can use it.
            MyBase.New("Se ha producido un error en la clase [NombreDeFichero2020]")
        End Sub

        ''' <summary>
        ''' The exception given here goes into the report and also becomes InnerException. Passing
        ''' Nothing gives the "Sin mensaje de error del sistema" line and no InnerException.
        ''' </summary>
        Public Sub New(ByVal paramNombreFicheroOriginal As NombreDeFichero2020, ByVal paramMessageDeError As String, ByVal paramExcepcion As Exception)
            MyBase.New(ComponerMensajeERROR(paramNombreFicheroOriginal, paramMessageDeError, paramExcepcion), paramExcepcion)
        End Sub

        ''' <summary>
        ''' Used when only the file name text is known. The string overload describes null, empty
        ''' and whitespace values instead of rejecting them.
        ''' </summary>
        Public Sub New(ByVal paramNombreFicheroOriginalString As String, ByVal paramMessageDeError As String, ByVal paramExcepcion As Exception)
            MyBase.New(ComponerMensajeERROR(paramNombreFicheroOriginalString, paramMessageDeError, paramExcepcion), paramExcepcion)
        End Sub

        ''' <summary>
        ''' String.Empty selects the string overload, so the report shows "Tiene un valor Empty. No
        ''' permitido" for the name. Nothing as the user message gives the "Sin mensaje de error del
        ''' usuario" line.
        ''' </summary>
        Public Sub New(ByVal paramInnerException As Exception)
            MyBase.New(ComponerMensajeERROR(String.Empty, Nothing, paramInnerException), paramInnerException)
        End Sub

        ''' <summary>
        ''' The class adds no fields of its own, so restoring the base Exception state (message,
        ''' inner exception and the rest) is all that deserialization needs.
        ''' </summary>
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            'Interesante para serializar correctamente cuando se disparen o se capturen excepciones de este tipo
        End Sub

    End Class
End Namespace
