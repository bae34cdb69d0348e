Imports System.Globalization
Imports System.Windows.Controls
Imports System.IO

Namespace Util.FileDialog

    ''' <summary>
    ''' Accepts a string only if it names an existing file with at least one byte. On failure the
    ''' message lists the error; on success it gives the full path.
    ''' </summary>
    Public Class StringConvertToFileInfoValidationRule
        Inherits ValidationRule
        Implements IDisposable


        ''' <summary>
        ''' Se espera que [paramValue] contenga un objeto [string].
        ''' </summary>
        Public Overrides Function Validate(paramValue As Object, paramCultureInfo As System.Globalization.CultureInfo) As System.Windows.Controls.ValidationResult


            ' The culture is used only to build the message writers.
            If paramCultureInfo Is Nothing Then
                paramCultureInfo = CultureInfo.CurrentCulture
            End If

            If paramValue Is Nothing Then
                Using myStringWriter = New StringWriter(paramCultureInfo)
                    myStringWriter.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [system.string]")
                    myStringWriter.WriteLine("y en realidad contiene un valor [Nothing] ")
                    myStringWriter.Flush()
                    Return New ValidationResult(False, myStringWriter.ToString)
                End Using
            End If
            '
            Dim miRecuperadoString As String
            Try
                ' A boxed number or other primitive is converted to text and checked as a path;
                ' only types the conversion rejects reach the Catch.
                miRecuperadoString = CType(paramValue, String)
            Catch parEx As Exception
                Using myStringWriter = New StringWriter(paramCultureInfo)
                    myStringWriter.WriteLine("Problemas de conversión")
                    myStringWriter.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [ system.string]")
                    myStringWriter.WriteLine("Problema: {0}", parEx.Message)
                    myStringWriter.Flush()
                    Return New ValidationResult(False, myStringWriter.ToString)
                End Using
            End Try
            '
            Dim myListaErrores As New List(Of String)
            ' Each check runs only while all earlier ones passed, so the list holds at most one
            ' message.
            Dim myBolValidation As Boolean = True

            If CObj(miRecuperadoString) Is Nothing Then
                myListaErrores.Add("La cadena que contiene un Nombre fichero completo, tiene un valor NULL.")
                myBolValidation = False
            End If

            If myBolValidation Then
                If String.IsNullOrWhiteSpace(miRecuperadoString) Then
                    ' String.IsNullOrWhiteSpace Devuelve True si el parámetro value es una referencia de cadena de longitud cero
                    ' o solo contiene espacios en blanco. Devuelve False en caso de que value no sea null y contenga caracteres adicionales.
                    myListaErrores.Add("La cadena que contiene un Nombre fichero completo, Tiene un valor EMPTY o  WhiteSpace.")
                    myBolValidation = False
                End If
            End If

            Dim myFileInfo As FileInfo = Nothing
            If myBolValidation Then
                Try
                    ' Malformed paths, such as invalid characters or unsupported formats, make
                    ' FileInfo throw; that becomes a validation message instead of an exception.
                    ' Refresh reads the current state from disk.
                    myFileInfo = New FileInfo(miRecuperadoString)
                    myFileInfo.Refresh()
                Catch ex As Exception
                    myListaErrores.Add("La cadena que contiene un Nombre fichero completo, no ha podido ser convertida en un objeto FileInfo.")
                    myBolValidation = False
                End Try
            End If

            If myBolValidation Then
                If myFileInfo.Exists = False Then
                    myListaErrores.Add(String.Format("El Fichero No existe en el disco. [{0}]", myFileInfo.FullName))
                    myBolValidation = False
                End If
            End If

            If myBolValidation Then
                ' Length is read only after Exists is True, because FileInfo.Length throws for a
                ' missing file.
                If myFileInfo.Length = 0 Then
                    myListaErrores.Add(String.Format("El Fichero Esta VACIO. [{0}]", myFileInfo.FullName))
                    myBolValidation = False
                End If
            End If

            Dim miStringValidation As String

            If Not myBolValidation Then
                ' Every failing check adds a message, so the Else text is reached only if a check
                ' fails without adding one.
                If myListaErrores.Count > 0 Then
                    ' Hay un error, Devolvemos un listado de los errores
                    Using myStringWriter = New StringWriter(paramCultureInfo)

                        For Each miString As String In myListaErrores
                            myStringWriter.WriteLine(miString)
                        Next

                        myStringWriter.Flush()
                        miStringValidation = myStringWriter.ToString
                    End Using
                Else
                    ' El objeto ParamValue no es correcto, pero no hay ninguna partícula de mensaje de error
                    ' Esto es un problema de programación....
                    miStringValidation = "Hay un error, pero no hay un texto asociado - es un problema de programación"
                End If

            Else
                miStringValidation = String.Format("La cadena con el nombre completo de fichero es CORRECTA. [{0}].", myFileInfo.FullName)
            End If

            Return New System.Windows.Controls.ValidationResult(myBolValidation, miStringValidation)

        End Function
        '
        Private campoDisposedValue As Boolean
        '
        ReadOnly Property IsDisposed As Boolean
            Get
                ' Validate does not check this flag, so the rule keeps working after Dispose.
                Return Me.campoDisposedValue
            End Get
        End Property
        '
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

            ' Tomar en cuenta si ya se llamo este método
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama = True Then
                    ' Si se libera por que la naturaleza del objeto me lo llama ... 
                    ' Liberar todos los objetos donde Dispose hace referencia (Es solo una marca de trabajo)

                    ' Liberar recursos no administrados
                    Me.campoDisposedValue = True
                    ' 
                    Me.LiberarRecursosNoAdministrados()
                Else
                    ' Se ha llamado de manera directa, ejemplo desde una clase que realizada el Dispose
                    ' El hecho de llamar desde otra clase ... no garantiza que los recursos administrados ya estén liberados,
                    ' por lo tanto, no es conveniente liberar los recursos Administrados

                    ' Liberar recursos no administrados
                    Me.LiberarRecursosNoAdministrados()
                End If
            End If

        End Sub
        '
        Private Sub LiberarRecursosNoAdministrados()
            ' Codigo de liberación de recursos unmanaged
        End Sub
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambiar este código. Colocar el código de limpieza en Dispose(ByVal paramQuienMeLLama As Boolean).
            Me.Dispose(True)
            GC.SuppressFinalize(Me) ' Evita que el GC complete al objeto después de la llamada a dispose.
        End Sub


    End Class

End Namespace
