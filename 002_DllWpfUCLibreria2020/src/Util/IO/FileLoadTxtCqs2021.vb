Imports System.IO
Imports System.Text

Namespace Util.IO

    Public Class FileLoadTxtCqs2021
        Inherits FileLoadSaveDatosBasicos

        Public Property TextoLeidoDelDisco As String
            Get
                Return Me.TextoQueSeGrabaLeeEnDisco
            End Get
            Set(value As String)
                Me.TextoQueSeGrabaLeeEnDisco = value
            End Set
        End Property

        ''' <summary>
        ''' Used by CreateNew. The name must be set through NombreFicheroFileInfo or
        ''' NombreCompletoFicheroString before ExecuteTrabajo.
        ''' </summary>
        Protected Sub New()
            '
        End Sub

        ''' <summary>
        ''' Crear el objeto 
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal paramNombreFicheroFileInfo As FileInfo)
            MyBase.New(paramNombreFicheroFileInfo)
        End Sub

        Public Overloads Shared Function CreateNew() As FileLoadTxtCqs2021
            Return New FileLoadTxtCqs2021
        End Function

        ''' <summary>
        ''' Blocks the caller until the file is read. The read runs in a started task, normally on
        ''' the thread pool, so its awaits resume there rather than on a blocked UI thread, which
        ''' would deadlock. Failures arrive as AggregateException wrapping AggregateException
        ''' wrapping FileLoadException, one layer from Result and one from Wait.
        ''' </summary>
        Public Overrides Sub ExecuteTrabajo()
            Dim miTaskLoad = New System.Threading.Tasks.Task(Of String)(Function()
                                                     '
                                                     Dim taskINTERNO_loadTxtFile As System.Threading.Tasks.Task(Of String) =
                                                                 ExecuteLoadFileAsync(Me.NombreFicheroFileInfo, Me.Codificacion)
                                                     '
                                                     Return taskINTERNO_loadTxtFile.Result
                                                 End Function)
            '
            ' Arrancamos la tarea
            ' Aprox 1-3 Milisegundos
            miTaskLoad.Start()
            ' Esperamos 
            miTaskLoad.Wait()
            ' En tanto que es una función 
            ' verificamos que se ha ejecutado correctamente
            Me.TextoLeidoDelDisco = miTaskLoad.Result
        End Sub

        ''' <summary>
        ''' Aunque la propiedad de Structura interna está
        ''' bajo un TRY...CATCH no interceptamos la salida de
        ''' error para que sea tratada en la clase Principal.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Async Function ExecuteLoadFileAsync(paramNombreFicheroFileInfo As FileInfo, paramCodificacion As Encoding) As System.Threading.Tasks.Task(Of String)
            ' Comprobar que lo que nos llega no tiene errores
            ' Preparamos el flujo de errores
            If Not paramNombreFicheroFileInfo Is Nothing AndAlso
                Not paramCodificacion Is Nothing Then ' Esto podria modificarse en el futuro
            Else
                ' Thrown inside the async method, so it faults the returned task instead of
                ' throwing at the call, and the Catch below does not wrap it again.
                Throw New FileLoadException(paramNombreFicheroFileInfo, Nothing, paramCodificacion,
                                        "Los parámetros de entrada no pasan el control",
                                        New ArgumentNullException())
            End If
            '
            Dim resultado As String = String.Empty
            Try
                ' FileMode.Open fails when the file is missing, and FileShare.Read fails while
                ' another process holds the file open for writing.
                Using iostream_asyncRead As New FileStream(
                    paramNombreFicheroFileInfo.FullName, FileMode.Open,
                            FileAccess.Read, FileShare.Read)

                    ' A byte order mark in the file overrides Codificacion, which applies only to
                    ' files without one.
                    Using sr As New StreamReader(iostream_asyncRead, paramCodificacion, True)
                        resultado = Await sr.ReadToEndAsync()
                    End Using
                End Using
            Catch ex As Exception
                Throw New FileLoadException(paramNombreFicheroFileInfo, Nothing, paramCodificacion, ex.Message, ex)
            End Try
            '
            Return resultado
        End Function

    End Class
End Namespace
