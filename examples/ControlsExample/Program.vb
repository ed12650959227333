''' <summary>
''' WindowsControlLibrary 控件示例程序：每个控件一个选项卡，控件发出的事件写在窗口下方的日志里。
''' 运行：xvfb-run -a mono examples/ControlsExample/bin/Debug/net48/ControlsExample.exe [选项卡序号]
''' </summary>
Module Program
    <STAThread>
    Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        Dim f As New MainForm
        ' 可选参数：启动时直接打开第几个选项卡（从 0 开始）。
        Dim tabIndex As Integer
        If args.Length > 0 AndAlso Integer.TryParse(args(0), tabIndex) Then f.SelectTab(tabIndex)
        Application.Run(f)
    End Sub
End Module
