Imports System.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.IO.Varios

Namespace Util.IO
    ''' <summary>
    ''' Saving text, binary, xml, or any other general stream object to disk
    ''' </summary>
    ''' <remarks></remarks>
    Public Class FileSaveTxtCqs2021
        Inherits FileLoadSaveDatosBasicos

        Public Property TextoQueSeGrabaEnDisco As String
            Get
                Return Me.TextoQueSeGrabaLeeEnDisco
            End Get
            Set(value As String)
                Me.TextoQueSeGrabaLeeEnDisco = value
            End Set
        End Property

        Protected Sub New()
            '
        End Sub

        Public Sub New(ByVal paramNombreFicheroFileInfo As FileInfo)
            MyBase.New(paramNombreFicheroFileInfo)
        End Sub

        Public Overloads Shared Function CreateNew() As FileSaveTxtCqs2021
            Return New FileSaveTxtCqs2021
        End Function

        ''' <summary>
        ''' Same blocking pattern as the loader, so errors arrive as AggregateException wrapping
        ''' AggregateException wrapping FileSaveException. StreamWriter writes the encoding's
        ''' preamble, if it has one, at the start of the file.
        ''' </summary>
        Public Overrides Sub ExecuteTrabajo()
            Dim miTaskSave = New System.Threading.Tasks.Task(Sub()
                                          ExecuteSaveFileAsync(Me.NombreFicheroFileInfo, Me.TextoQueSeGrabaEnDisco, Me.Codificacion).Wait()
                                      End Sub)
            '
            ' Arrancamos la tarea
            ' Aprox 1-3 Milisegundos
            miTaskSave.Start()
            miTaskSave.Wait()
            ' 
            ' En tanto que es un Action
            ' No es necesario verificar el resultado de salida
            '
        End Sub

        ''' <summary>
        ''' After disposal the name, encoding and text are Nothing, so ExecuteTrabajo fails the
        ''' parameter check with FileSaveException.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            If Me.IsDisposed Then Return
            '
            If paramQuienMeLLama Then
                Me.TextoQueSeGrabaEnDisco = Nothing
                MyBase.Dispose(True)
            Else
                ' La llamada al método la hace el GARBAGE COLECTOR
                ' por tanto no debe liberarse nada.
            End If
        End Sub

        ''' <summary>
        ''' Descarga del texto en Disco mediante async
        ''' </summary>
        ''' <param name="paramTextoQueSeGrabaEnDisco">Texto a escribir en disco</param>
        ''' <remarks></remarks>
        Private Overloads Shared Async Function ExecuteSaveFileAsync(
                    paramNombreFicheroFileInfo As FileInfo,
                    paramTextoQueSeGrabaEnDisco As String,
                    paramCodificacion As Text.Encoding) As System.Threading.Tasks.Task
            '
            ' ('Throw' en algún punto de este código)
            If (Not paramNombreFicheroFileInfo Is Nothing AndAlso
                Not String.IsNullOrWhiteSpace(paramTextoQueSeGrabaEnDisco) AndAlso
                Not paramCodificacion Is Nothing) Then
            Else
                ' Empty or whitespace-only text is rejected too, so this class never writes an
                ' empty file.
                Throw New FileSaveException(
                    paramNombreFicheroFileInfo,
                    paramTextoQueSeGrabaEnDisco,
                    paramCodificacion,
                    "Los parámetros de entrada no pasan el control",
                    New ArgumentNullException(If(paramNombreFicheroFileInfo Is Nothing, NameOf(paramNombreFicheroFileInfo), If(paramCodificacion Is Nothing, NameOf(paramCodificacion), NameOf(paramTextoQueSeGrabaEnDisco))),
                                              "Los parámetros de entrada no pasan el control"))
            End If
            '
            Try
                ' Obtenemos el nombre del directorio que alberga al fichero que
                ' vamos a grabar, y si este NO existe entonces lo creamos nosotros
                ' para garantizas que no devuelva zám zám
                Dim microNombreDirectorio As String = paramNombreFicheroFileInfo.DirectoryName
                ' CreateDirectory builds every missing level of the path. A directory created here
                ' remains even if the write below fails.
                If System.IO.Directory.Exists(microNombreDirectorio) = False Then
                    System.IO.Directory.CreateDirectory(microNombreDirectorio)
                End If
                ' open a filestream to our FileSaveTxtCqs2021 path (overwrite any text existing)
                Using FileSaveTxtCqs2021Stream = New FileStream(paramNombreFicheroFileInfo.FullName, FileMode.Create)
                    'start a stream writer to the filestream
                    Using streamWriter_FileSave = New StreamWriter(FileSaveTxtCqs2021Stream, paramCodificacion)
                        ' immediately write saveText to our text file
                        Await streamWriter_FileSave.WriteAsync(paramTextoQueSeGrabaEnDisco) ' Para version con Async
                    End Using
                End Using
                ' En el trabajo de rescate sólamente poseemos el mensaje de error y
                ' el acceso al objeto recurrente para ver el error que se ha producido
            Catch e As Exception
                ' FileMode.Create truncates an existing file when it is opened, so a failure while
                ' writing leaves the file empty or partly written and the earlier content is lost.
                Throw New FileSaveException(
                        paramNombreFicheroFileInfo,
                        paramTextoQueSeGrabaEnDisco,
                        paramCodificacion,
                        e.Message, e)

            End Try

        End Function

    End Class

End Namespace
