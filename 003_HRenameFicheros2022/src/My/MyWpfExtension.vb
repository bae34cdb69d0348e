Namespace My
    ''' <summary>
    ''' HideModuleName lets callers write My.Computer, My.User, My.Log and My.Windows without naming
    ''' the module.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Module MyWpfExtension
        ''' <summary>
        ''' ThreadSafeObjectProvider keeps one instance per thread, so each thread gets its own
        ''' Computer, User, Windows and Log.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        Private s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.User)
        Private s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
        Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)

        ''' <summary>
        ''' CType throws InvalidCastException if the running WPF Application is not this project's
        ''' Application class.
        ''' </summary>
        Friend ReadOnly Property Application() As Application
            Get
                ' Nothing when no WPF Application has been started in this AppDomain.
                Return CType(Global.System.Windows.Application.Current, Application)
            End Get
        End Property

        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                ' GetInstance builds the object on the first call from a thread and returns that
                ' same object on later calls from that thread.
                Return s_Computer.GetInstance()
            End Get
        End Property

        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.User
            Get
                Return s_User.GetInstance()
            End Get
        End Property

        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
            Get
                Return s_Log.GetInstance()
            End Get
        End Property

        Friend ReadOnly Property Windows() As MyWindows
            <Global.System.Diagnostics.DebuggerHidden()>
            Get
                ' Because the provider is per thread, each thread gets its own MyWindows, along
                ' with any window it holds.
                Return s_Windows.GetInstance()
            End Get
        End Property

        ''' <summary>
        ''' Visual Basic generates one My.Windows property per Window subclass, backed by
        ''' Create__Instance__ and Dispose__Instance__.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
        <Global.Microsoft.VisualBasic.MyGroupCollection("System.Windows.Window", "Create__Instance__", "Dispose__Instance__", "My.MyWpfExtenstionModule.Windows")>
        Friend NotInheritable Class MyWindows

            ''' <summary>
            ''' Per thread, because each thread builds its own windows.
            ''' </summary>
            <Global.System.ThreadStatic()>
            Private Shared s_WindowBeingCreated As Global.System.Collections.Hashtable

            ''' <summary>
            ''' Instance is the caller's current window reference; for example, a first access
            ''' passes Nothing and gets a new T, while a later access passes that window back and
            ''' gets it unchanged.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()>
            Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window})(ByVal Instance As T) As T
                ' The type is marked while its constructor runs; a constructor that reaches
                ' My.Windows for its own type throws instead of recursing without end.
                If Instance Is Nothing Then
                    ' The hashtable is created here rather than where it is declared, because a
                    ' ThreadStatic field starts as Nothing on every thread except possibly the
                    ' first.
                    If s_WindowBeingCreated IsNot Nothing Then
                        ' For example, if a window's constructor reads its own My.Windows
                        ' property, the field is still Nothing, so execution re-enters here while
                        ' GetType(T) is still marked.
                        If s_WindowBeingCreated.ContainsKey(GetType(T)) Then
                            Throw New Global.System.InvalidOperationException("The window cannot be accessed via My.Windows from the Window constructor.")
                        End If
                    Else
                        s_WindowBeingCreated = New Global.System.Collections.Hashtable()
                    End If
                    s_WindowBeingCreated.Add(GetType(T), Nothing)
                    Dim nuevaVentana As New T()
                    ' Unmarking the type lets a later call build a fresh T, for example after
                    ' Dispose__Instance__ has cleared the reference.
                    s_WindowBeingCreated.Remove(GetType(T))
                    Return nuevaVentana
                Else
                    ' Repeated access yields the same window until its reference is cleared.
                    Return Instance
                End If
            End Function

            ''' <summary>
            ''' Only clears the reference; the window itself is not closed.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()>
            Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)(ByRef instance As T)
                ' ByRef clears the caller's own field, so the next access goes through
                ' Create__Instance__ and builds a new window.
                instance = Nothing
            End Sub

            <Global.System.Diagnostics.DebuggerHidden()>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
            Public Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' EditorBrowsable Never hides these members from IntelliSense; each override returns
            ''' the base Object result.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
            Public Overrides Function Equals(ByVal o As Object) As Boolean
                Return MyBase.Equals(o)
            End Function

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
            Public Overrides Function GetHashCode() As Integer
                Return MyBase.GetHashCode()
            End Function

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
            Friend Overloads Function [GetType]() As Global.System.Type
                Return GetType(MyWindows)
            End Function

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
            Public Overrides Function ToString() As String
                Return MyBase.ToString()
            End Function
        End Class
    End Module
End Namespace
