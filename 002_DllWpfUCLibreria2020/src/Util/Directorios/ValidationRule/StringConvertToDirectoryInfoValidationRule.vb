Option Strict On

Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Windows.Controls

Namespace Util.Directorios.ValidationRule

    ''' <summary>
    ''' Es una rule que sirve para comprobar
    ''' </summary>
    Public Class StringConvertToDirectoryInfoValidationRule
        Inherits System.Windows.Controls.ValidationRule
        Implements IDisposable

        ''' <summary>
        ''' Only Dispose(True) sets this flag. Dispose(False) leaves it False.
        ''' </summary>
        Private campoDisposedValue As Boolean

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' The checks run in order (Nothing, blank, DirectoryInfo construction, existence on disk)
        ''' and each runs only if the earlier ones passed. A valid result also carries a message
        ''' with the full path.
        ''' </summary>
        Public Overrides Function Validate(paramValue As Object,
                                           paramCultureInfo As CultureInfo) As ValidationResult

            ' The culture is used only to format the message text.
            If paramCultureInfo Is Nothing Then
                paramCultureInfo = CultureInfo.CurrentCulture
            End If

            If paramValue Is Nothing Then
                Using sw As New StringWriter(paramCultureInfo)
                    sw.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [System.string]")
                    sw.WriteLine("y en realidad contiene un valor [Nothing] ")
                    sw.Flush()
                    Return New ValidationResult(False, sw.ToString())
                End Using
            End If


            Dim tmpCadena As String

            Try

                ' CStr converts values such as numbers, so 5 becomes "5" and is then checked as a
                ' path. A type with no conversion throws, and that gives an invalid result.
                tmpCadena = CStr(paramValue)

            Catch exConversion As Exception

                Using sw As New StringWriter(paramCultureInfo)
                    sw.WriteLine($"Problemas de conversión")
                    sw.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [System.string]")
                    sw.WriteLine("Problema: {0}", exConversion.Message)
                    sw.Flush()
                    Return New ValidationResult(False, sw.ToString())
                End Using

            End Try


            Dim errores As New List(Of String)
            Dim mensaje As String

            'Comprobacion (1)... valor pasado restrictivamente
            Dim correcto As Boolean = True

            If tmpCadena Is Nothing Then
                errores.Add("La cadena que contiene un Nombre de directorio completo, tiene un valor NULL.")
                correcto = False
            End If

            'Comprobacion (2)... valor empty o whitespace
            If correcto = True Then
                If String.IsNullOrWhiteSpace(tmpCadena) Then
                    errores.Add($"La cadena que contiene un Nombre de directorio completo, Tiene un valor EMPTY o  WhiteSpace.")
                    correcto = False
                End If
            End If

            'Comprobacion (3)... conversión pasado restrictivamente
            Dim directorioInfo As DirectoryInfo = Nothing
            If correcto = True Then
                Try
                    ' The DirectoryInfo constructor throws on illegal path characters. Refresh
                    ' reads the disk now, so Exists reflects the current state.
                    directorioInfo = New DirectoryInfo(tmpCadena)
                    directorioInfo.Refresh()
                Catch exConversion As Exception
                    errores.Add("La cadena que contiene un Nombre de directorio completo, no ha podido ser convertida en un objeto FileInfo.")
                    correcto = False
                End Try
            End If

            'Comprobacion (4)... existencia en disco del directorio
            If correcto = True Then
                ' Exists is also False when the path names a file or cannot be read.
                If Not directorioInfo.Exists Then
                    errores.Add($"El directorio No existe en el disco. [{directorioInfo.FullName}]")
                    correcto = False
                End If
            End If

            If Not correcto Then
                If errores.Count > 0 Then
                    Using sw As New StringWriter(paramCultureInfo)
                        For Each elemTexto As String In errores
                            sw.WriteLine(elemTexto)
                        Next
                        sw.Flush()
                        mensaje = sw.ToString
                    End Using
                Else
                    mensaje = "Hay un error, pero no hay un texto asociado - es un problema de programación"
                End If
            Else
                mensaje = $"La cadena con el directorio completo es CORRECTA. [{directorioInfo.FullName}]."
            End If

            Return New ValidationResult(correcto, mensaje)

        End Function

#Region "Implementar Idisposable"

        ''' <summary>
        ''' Primera parte. 
        ''' Determina si este objeto ha sido liberado.
        ''' </summary>
        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Tercera parte. 
        ''' Liberar los recursos no administrados y opcionalmente los  recursos administrados
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

            If Not campoDisposedValue Then

                If paramQuienMeLLama Then
                    ' La clase que me llama es la programada
                    ' porque por ejemplo dispone de un objeto
                    ' Miembro y hay que liberarlo.
                    campoDisposedValue = True

                    ' Pedirle que libere sus objetos miembro

                    Me.LiberarRecursosNoAdministrados()
                Else
                    ' La clase que invoke no es la programada
                    'Ejecuta el GC.
                    'la llamada la hace el sistema
                    ' y en la finalización...
                    Me.LiberarRecursosNoAdministrados()
                End If


            End If

        End Sub

        ''' <summary>
        ''' Liberar los recursos. 
        ''' </summary>
        Private Sub LiberarRecursosNoAdministrados()
            'No se dispone de recursos no administrados
        End Sub


        ''' <summary>
        ''' Segunda parte. 
        ''' Liberar los recurso. Cualquiera de ellos..
        ''' </summary>
        ''' <remarks>
        ''' Sub que se tiene que lanzar en el momento decidido
        ''' </remarks> 
        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(paramQuienMeLLama:=True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region


    End Class

End Namespace
