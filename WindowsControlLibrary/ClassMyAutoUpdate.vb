Imports System.Net
Imports System.IO

Public Class ClassMyAutoUpdate
    ''' <summary>
    ''' 升级文件所在的FTP目录，可改到别的服务（例如本机的替身）
    ''' </summary>
    Public Shared Property FtpBase As String = "ftp://updates.example/"
    ''' <summary>
    ''' Copied from FtpBase when the instance is created, so changing FtpBase afterwards affects
    ''' only instances created later.
    ''' </summary>
    Private myFtpBase As String = FtpBase
    ''' <summary>
    ''' Until CreateLog supplies a visible box, log text goes into this unattached RichTextBox and
    ''' is not shown.
    ''' </summary>
    Private logRef As New RichTextBox

    ''' <summary>
    ''' Appends the value plus a line break and scrolls to the caret, so the newest line stays
    ''' visible.
    ''' </summary>
    Public Sub WriteLog(ByVal s As Object)
        With logRef
            .AppendText(s & vbCrLf)
            .ScrollToCaret()
        End With
    End Sub

    Public Sub CreateLog(log As RichTextBox)
        Try
            logRef = log
        Catch ex As Exception
        End Try
    End Sub

    Public Function GetFtpIniFile(userName As String, pass As String, iniName As String) As Boolean
        Try
            ' Adds the .ini extension, so an iniName of "config" requests the file config.ini
            ' under the base directory.
            Dim ftpPath As String = myFtpBase & iniName & ".ini"
            Return GetFtpFile(userName, pass, ftpPath)

        Catch ex As Exception
            WriteLog(ex.Message)
            Return False
        End Try

    End Function

    Public Function GetFtpSingleFile(userName As String, pass As String, fileName As String) As Boolean
        Try
            Dim ftpPath As String = myFtpBase & fileName
            Return GetFtpFile(userName, pass, ftpPath)

        Catch ex As Exception
            WriteLog(ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the trimmed names from an FTP directory listing of the base directory, one name per
    ''' line. Returns Nothing when the request or the reading fails, so callers must check for
    ''' Nothing.
    ''' </summary>
    Public Function GetFtpFileList(userName As String, pass As String) As List(Of String)
        Try
            Dim webRequest As FtpWebRequest
            webRequest = FtpWebRequest.Create(myFtpBase)
            With webRequest
                .Method = WebRequestMethods.Ftp.ListDirectory
                .Credentials = New NetworkCredential(userName, pass)
            End With
            Try
                Using webResponse As FtpWebResponse = webRequest.GetResponse()
                    ' The banner, URI and status are logged before the listing is read.
                    WriteLog(webResponse.BannerMessage)
                    WriteLog(webResponse.ResponseUri.ToString)
                    WriteLog(webResponse.StatusDescription)
                    Dim StreamResponse As Stream = webResponse.GetResponseStream
                    Dim StreamRead As New StreamReader(StreamResponse)
                    Dim strline As String
                    Dim lst As New List(Of String)
                    While Not StreamRead.EndOfStream
                        strline = StreamRead.ReadLine
                        strline = strline.Trim()
                        lst.Add(strline)
                    End While
                    Return lst
                End Using
            Catch ex As Exception
                WriteLog(ex.Message)
            End Try
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
        Return Nothing
    End Function

    Private Function GetFtpFile(userName As String, pass As String, webRequestUriStr As String) As Boolean
        Try
            ' The local name is the last path segment, so a path ending in /dir/a.zip is saved as
            ' a.zip in the user's temp directory.
            Dim ftpFileName = webRequestUriStr.Split("/")(webRequestUriStr.Split("/").Length - 1)
            Dim savePath As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & ftpFileName
            Try
                ' Shows the progress UI, waits up to 60000 ms and overwrites an existing file.
                ' Each failure type below gets its own log message and a False result.
                My.Computer.Network.DownloadFile(webRequestUriStr, savePath, userName, pass, True, 60000, True, FileIO.UICancelOption.DoNothing)
            Catch ex1 As System.ArgumentException
                WriteLog("驱动器名称无效或下载文件目标名称错误")
                Return False
            Catch ex2 As System.IO.IOException
                WriteLog("目标文件已存在")
                Return False
            Catch ex3 As System.TimeoutException
                WriteLog("服务器没有在指定的时间内响应")
                Return False
            Catch ex4 As System.Security.SecurityException
                WriteLog("用户身份验证失败或用户缺少必要的权限，无法执行网络操作")
                Return False
            Catch ex5 As System.Net.WebException
                WriteLog("请求被目标 Web 服务器拒绝。")
                Return False
            Catch ex As Exception
                WriteLog(ex.Message)
                Return False
            End Try
        Catch ex As Exception
            ' Failures outside the download, such as building the save path, go to the application
            ' log as critical under the source CreateFtpLink instead of to the RichTextBox.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CreateFtpLink")
            Return False
        End Try
        ' True only means that the download call returned without an exception.
        Return True
    End Function
End Class
