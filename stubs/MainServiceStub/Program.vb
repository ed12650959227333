''' <summary>
''' 替身(stand-in)：平台 Web 服务 MainService 的本机替身程序。
''' 用法：MainServiceStub.exe 端口 [数据文件]，数据文件缺省为程序旁的 MainServiceData.json。
''' 在 http://127.0.0.1:端口/MainService.asmx 上答 SOAP 请求，Ctrl+C 结束。
''' </summary>
Module Program
    Function Main(ByVal args As String()) As Integer
        If args.Length < 1 Then
            Console.WriteLine("用法: MainServiceStub 端口 [数据文件]")
            Return 1
        End If
        Dim port As Integer = CInt(args(0))
        Dim dataFile As String = If(args.Length > 1, args(1), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MainServiceData.json"))
        Dim server As New MainServiceStubServer(port, StubData.Load(dataFile))
        server.Start()
        Console.WriteLine("MainServiceStub: " & server.Url)
        Dim stopEvent As New Threading.ManualResetEvent(False)
        AddHandler Console.CancelKeyPress, Sub(sender, e)
                                               e.Cancel = True
                                               stopEvent.Set()
                                           End Sub
        stopEvent.WaitOne()
        server.Stop()
        Return 0
    End Function
End Module
