Imports System.Media
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces
Imports Dll_Wpf_UC_Libreria_2020.Util.Log
Namespace LayerAccesoDatos
''' <summary>
''' Created on 27 de Julio de 2020
''' </summary>
''' <remarks>
''' Reproduce el sonido de Help.
''' </remarks>
Public Class ReproducirSonidoHelp
    Implements ICommandSencilla, IDisposable

    Public Event CanExecuteChanged As EventHandler


    ''' <summary>
    ''' Always True, and CanExecuteChanged is never raised here, so the command is always available.
    ''' </summary>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
        CanExecute = True

    End Function


    Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
        Try
            ' SoundPlayer.Play returns at once and plays on another thread, so only errors raised
            ' while loading or starting the sound reach the Catch.
            Using sonido As IO.Stream = My.Resources.Help_BeatlesTruncada
                campoPlayer?.Dispose()
                campoPlayer = New SoundPlayer(sonido)
                campoPlayer.Play()
            End Using
        Catch ex As Exception
            ' Failures are only logged under the module name, never rethrown, so the caller never
            ' sees an exception from playing the tune.
            Using miLog As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                miLog.WriteEntryError($"Ha habido algún problema al tocar la música Help - {ex.Message}")
            End Using

        End Try
    End Sub


#Region "soporte al patrón Dispose"
#Region "Patrón Dispose /Version 2020.002"
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    Private campoDisposedValue As Boolean = False
    Private campoPlayer As SoundPlayer
    ''' <summary>
    ''' Releases the last sound player; overriding classes call this base so that IsDisposed turns
    ''' True.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ParamQuienMeLLama As Boolean)
        'Nota: Recuerda llamar siempre en una versión sobrecargada: MyBase.Dispose(paramQuienMeLLama)
        If ParamQuienMeLLama Then campoPlayer?.Dispose()
        campoDisposedValue = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Llamar al método Dispose de esta clase (la de arriba "Overloads Sub Dispose"). No cambiar el "True". Siempre tiene que ser TRUE
        Dispose(True)

        ' Instruir al recolector de basura para que no llame al método Finalize.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    Public Sub New()

    End Sub

#End Region

End Class

End Namespace
