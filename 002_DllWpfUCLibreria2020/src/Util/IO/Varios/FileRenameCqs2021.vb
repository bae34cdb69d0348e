Imports System.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces
Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic

Namespace Util.IO.Varios

    ''' <summary>
    ''' Cambia el nombre de un fichero del disco: NombreFicheroOriginal pasa a llamarse
    ''' NuevoNombreDeFichero, en el mismo directorio. El resultado queda en ResultadoValidacion.
    ''' </summary>
    Public Class FileRenameCqs2021
        Implements IDisposable, ICommandSencilla

        ''' <summary>
        ''' Fichero que existe en el disco y al que se le cambia el nombre
        ''' </summary>
        Public Property NombreFicheroOriginal As NombreDeFichero2020
        ''' <summary>
        ''' Nombre nuevo, en el mismo directorio que el original; no debe existir en el disco
        ''' </summary>
        Public Property NuevoNombreDeFichero As NombreDeFichero2020

        Private campoIsValid As Boolean = True
        Private campoMensajeError As String = String.Empty

        ''' <summary>
        ''' Resultado del último CanExecute/ExecuteTrabajo. Se guarda como valor y texto y se
        ''' construye al leerlo, para que la clase se cargue sin WPF.
        ''' </summary>
        Public ReadOnly Property ResultadoValidacion As ValidationResult
            Get
                If campoIsValid Then Return ValidationResult.ValidResult
                Return New ValidationResult(False, campoMensajeError)
            End Get
        End Property

        ''' <summary>
        ''' Sin nombres: CanExecute da False hasta que se asignan los dos
        ''' </summary>
        Protected Sub New()
        End Sub

        Public Shared Function CreateNew() As FileRenameCqs2021
            Return New FileRenameCqs2021()
        End Function

#Region " ICommandSencilla "

        ''' <summary>
        ''' El original debe existir, el nuevo nombre no, y los dos deben estar en el mismo directorio
        ''' </summary>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            campoMensajeError = String.Empty
            If Me.NombreFicheroOriginal Is Nothing OrElse Me.NuevoNombreDeFichero Is Nothing Then
                campoMensajeError = "Falta el nombre del fichero original o el nuevo nombre (valor NULL)"
            ElseIf Not File.Exists(Me.NombreFicheroOriginal.FullName) Then
                campoMensajeError = $"No existe el fichero original [{Me.NombreFicheroOriginal.FullName}]"
            ElseIf File.Exists(Me.NuevoNombreDeFichero.FullName) Then
                campoMensajeError = $"Ya existe un fichero con el nuevo nombre [{Me.NuevoNombreDeFichero.FullName}]"
            ElseIf Not String.Equals(System.IO.Path.GetDirectoryName(Me.NombreFicheroOriginal.FullName),
                                     System.IO.Path.GetDirectoryName(Me.NuevoNombreDeFichero.FullName),
                                     StringComparison.OrdinalIgnoreCase) Then
                campoMensajeError = $"Los directorios del nombre original y del nuevo deben ser iguales [{Me.NuevoNombreDeFichero.FullName}]"
            End If
            campoIsValid = String.IsNullOrEmpty(campoMensajeError)
            Return campoIsValid
        End Function

        ''' <summary>
        ''' Cambia el nombre en el disco; un error no se lanza, queda en ResultadoValidacion
        ''' </summary>
        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
            If Not Me.CanExecute() Then Return
            Try
                File.Move(Me.NombreFicheroOriginal.FullName, Me.NuevoNombreDeFichero.FullName)
            Catch ex As Exception
                campoIsValid = False
                campoMensajeError = $"ERROR al cambiar el nombre de [{Me.NombreFicheroOriginal.FullName}]: {ex.Message}"
            End Try
        End Sub

#End Region

#Region "Dispose"
        Private campoDisposedValue As Boolean

        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                Me.campoDisposedValue = True
                If paramQuienMeLLama Then
                    Me.NombreFicheroOriginal = Nothing
                    Me.NuevoNombreDeFichero = Nothing
                End If
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
