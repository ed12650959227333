#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' WPF 项目的 My 扩展：My.Application、My.Computer、My.Log 与 My.Windows
    ''' (My.Windows.MainWindow、My.Windows.login 各为一个默认实例)
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyWpfExtension
        ''' <summary>
        ''' ThreadSafeObjectProvider keeps one instance per thread, so Computer, Windows and Log are
        ''' separate objects on each thread that touches them.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        ''' <summary>
        ''' Because this provider is per thread, My.Windows on a background thread yields a
        ''' different MyWindows and so different default window instances.
        ''' </summary>
        Private s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
        Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)
        ''' <summary>
        ''' 当前运行的应用程序对象
        ''' </summary>
        <Global.System.Diagnostics.DebuggerHidden()> _
        Friend ReadOnly Property Application() As Application
            Get
                ' CType fails with InvalidCastException if Application.Current is another
                ' Application class, and gives Nothing when no WPF Application exists.
                Return CType(Global.System.Windows.Application.Current, Application)
            End Get
        End Property
        ''' <summary>
        ''' 本机信息：串口、文件系统等
        ''' </summary>
        <Global.System.Diagnostics.DebuggerHidden()> _
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                ' Created on the calling thread's first access and reused on that thread
                ' afterwards.
                Return s_Computer.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' 应用程序日志(写到 DefaultFileLogWriter)
        ''' </summary>
        <Global.System.Diagnostics.DebuggerHidden()> _
        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
            Get
                ' Same lazy per-thread creation as Computer.
                Return s_Log.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' 项目中每个窗口的默认实例
        ''' </summary>
        Friend ReadOnly Property Windows() As MyWindows
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' Every My.Windows.XXX access goes through this per-thread MyWindows instance.
                Return s_Windows.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' MyGroupCollection makes Visual Basic give this class one property per Window type in the
        ''' project; its getter calls Create__Instance__ and assigning Nothing calls
        ''' Dispose__Instance__.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
        <Global.Microsoft.VisualBasic.MyGroupCollection("System.Windows.Window", "Create__Instance__", "Dispose__Instance__", "My.MyWpfExtension.Windows")> _
        Friend NotInheritable Class MyWindows
            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window})(ByVal Instance As T) As T
                ' A default instance already held is returned as is; only a Nothing field leads to
                ' construction.
                If Instance Is Nothing Then
                    ' A type key still in the table means T's own constructor is reading
                    ' My.Windows.T, which would otherwise recurse without end.
                    If s_WindowBeingCreated IsNot Nothing Then
                        If s_WindowBeingCreated.ContainsKey(GetType(T)) = True Then
                            Throw New Global.System.InvalidOperationException("The window cannot be accessed via My.Windows from the Window constructor.")
                        End If
                    Else
                        ' Created lazily, once per thread, because the field is ThreadStatic.
                        s_WindowBeingCreated = New Global.System.Collections.Hashtable()
                    End If
                    ' The key marks T as under construction for the duration of New T().
                    s_WindowBeingCreated.Add(GetType(T), Nothing)
                    Dim w As New T()
                    ' Removal after construction lets later accesses and other window types
                    ' proceed normally.
                    s_WindowBeingCreated.Remove(GetType(T))
                    Return w
                Else
                    Return Instance
                End If
            End Function
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1822:MarkMembersAsStatic")> _
            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)(ByRef instance As T)
                ' Only drops the reference; an open window is not closed, and the next access
                ' builds a fresh instance.
                instance = Nothing
            End Sub
            <Global.System.Diagnostics.DebuggerHidden()> _
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Sub New()
                MyBase.New()
            End Sub
            ''' <summary>
            ''' ThreadStatic gives each thread its own table, starting as Nothing on every thread.
            ''' </summary>
            <Global.System.ThreadStatic()> Private Shared s_WindowBeingCreated As Global.System.Collections.Hashtable
            ''' <summary>
            ''' Overridden only to hide the member from IntelliSense; behaviour is the base
            ''' Object's.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public Overrides Function Equals(ByVal o As Object) As Boolean
                Return MyBase.Equals(o)
            End Function
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public Overrides Function GetHashCode() As Integer
                Return MyBase.GetHashCode
            End Function
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Friend Overloads Function [GetType]() As Global.System.Type
                Return GetType(MyWindows)
            End Function
            ''' <summary>
            ''' Hidden from IntelliSense; same text as Object.ToString.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public Overrides Function ToString() As String
                Return MyBase.ToString
            End Function
        End Class
    End Module
End Namespace
#End If
