' Base class for Soap file commands driven by a file dialog. Its constructor sets dialog defaults
' through inherited members. A derived class finishes the command contract by supplying
' ExecuteTrabajo. CanExecute judges readiness from the object to serialize and the encoding, and
' it raises CanExecuteChanged only when its answer flips.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Text
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces
Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic

Namespace Util.IO.Soap
    Public MustInherit Class DialogSoapBase
        Inherits NombreDeFicheroFileDialogBASE2021
        Implements ICommandSencilla


#Region "Propertis publicas"
        Public Property Codificacion As Encoding = Encoding.UTF8
        Public Property ObjetoQueSeSerializa As Object
        Public Property ResultadoDialogo As Boolean?
#End Region


#Region "Metodos Constructores Estaticos y Singleton"
        ''' <summary>
        ''' Only derived classes can build it. ResultadoDialogo starts as False rather than Nothing,
        ''' and the filter is left empty for a subclass or caller to fill.
        ''' </summary>
        Protected Sub New()
            '--- Asignar valores por defecto

            Me.DefaultTituloVentanaFileDialog = "Obtener un nombre de fichero usando un dialogo [FileDialog]"

            '--- Valores por defecto de un fichero Soap
            Me.DefaultExtension = ".Soap"
            Me.FiltroFileDialog = String.Empty

            '--- Otros valores importantes.
            Me.ObjetoQueSeSerializa = Nothing
            Me.ResultadoDialogo = New Boolean?(False)
        End Sub

#End Region


#Region "Interface ICommand de conexion con la Vista."
        Public Event CanExecuteChanged As EventHandler

        Protected Friend Sub OnCanExecuteChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent CanExecuteChanged(sender, e)
        End Sub

        Protected Friend Sub OnCanExecuteChanged()
            RaiseEvent CanExecuteChanged(Me, New EventArgs())
        End Sub

        ''' <summary>
        ''' Starts True, so the first CanExecute call that finds a missing value raises the event
        ''' once.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' Returns False when ObjetoQueSeSerializa or Codificacion is Nothing; no file name is
        ''' checked here. Repeated calls with the same answer raise nothing.
        ''' </summary>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute

            Dim rtn As Boolean = True

            If (Me.ObjetoQueSeSerializa Is Nothing) OrElse
               (Me.Codificacion Is Nothing) Then
                rtn = False
            End If

            If Not (Object.Equals(campoCanExecuteAnterior, rtn)) Then
                campoCanExecuteAnterior = rtn            '--- Recordar valor para la próxima vez
                OnCanExecuteChanged()
            End If

            Return rtn
        End Function

        Public MustOverride Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
#End Region


#Region "Destructor del objeto"
        ''' <summary>
        ''' Managed references are cleared only when called with True. ResultadoDialogo is reset in
        ''' both cases before the base cleanup runs.
        ''' </summary>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            If Not (Me.IsDisposed) Then
                If (paramQuienMeLLama) Then
                    If (Me.ObjetoQueSeSerializa IsNot Nothing) Then Me.ObjetoQueSeSerializa = Nothing
                    If (Me.Codificacion IsNot Nothing) Then Me.Codificacion = Nothing
                End If
                Me.ResultadoDialogo = Nothing

                '--- Llamar al Dispose de la clase padre/base.
                MyBase.Dispose(True)
            End If
        End Sub
#End Region

    End Class
End Namespace
