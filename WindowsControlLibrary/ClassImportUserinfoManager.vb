''' <summary>
''' Turns comma-separated text lines into ClassImportUserinfo records for bulk user import. Both
''' readers walk their input line by line and give each line to a fresh ClassImportUserinfo through
''' FromTxtLine. A record is kept when parsing succeeds; otherwise the raw line is appended to the
''' caller's ByRef unformatStr. The file reader drops the first line as a header, while the stream
''' reader keeps it but trims lines and skips blank ones. ToUserinfo later maps a parsed record to a
''' ClassUserInfo with a fixed set of permission flags.
''' </summary>
Public Class ClassImportUserinfoManager

    ''' <summary>
    '''从文本流中，获取导入用户信息
    ''' </summary>
    ''' <param name="sr"></param>
    ''' <param name="unformatStr">null:未成功转化的字符串</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetUsersInfoFromStreamReader(sr As IO.StreamReader, ByRef unformatStr As String, ByVal isContainsTid As Boolean) As List(Of ClassImportUserinfo)
        ' Reads to the end of the caller's reader and leaves it open, so the caller keeps
        ' ownership of it. Returns the parsed list, which may be empty, or Nothing once an
        ' exception has been logged.
        Try
            Dim users As New List(Of ClassImportUserinfo)
            While Not sr.EndOfStream
                ' Lines are trimmed and blank ones are skipped without being reported. The first
                ' line is parsed like any other, so a header row is not dropped here as it is in
                ' GetUserinfoFromTxtFile.
                Dim vs As String = Trim(sr.ReadLine)
                Dim CIU As New ClassImportUserinfo
                If vs.Length > 0 Then
                    Dim isfine As Boolean = CIU.FromTxtLine(vs)
                    If isfine Then
                        users.Add(CIU)
                    Else
                        ' Each rejected line is added after a line break. Text collected into an
                        ' empty or Nothing unformatStr therefore starts with a newline, and any
                        ' text the caller passed in stays in front.
                        unformatStr = unformatStr & vbNewLine & vs
                    End If
                End If
            End While
            Return users
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUsersInfoFromStreamReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' '从txt文件中获取，导入信息
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <param name="unformatStr">未格式化好的文本</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUserinfoFromTxtFile(ByVal fileName As String, ByRef unformatStr As String) As List(Of ClassImportUserinfo)
        Try
            ' A missing file skips this block and falls through to Return Nothing, the same result
            ' an exception gives.
            If My.Computer.FileSystem.FileExists(fileName) Then
                Dim users As New List(Of ClassImportUserinfo)
                Using sr As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(fileName)
                    Dim i As Integer = 0
                    While Not sr.EndOfStream
                        Dim vs As String = sr.ReadLine

                        ' i counts every line read, blank ones included, so only the first
                        ' physical line is dropped. Lines here are not trimmed; a blank line
                        ' splits into a single field, fails FromTxtLine and is appended to
                        ' unformatStr.
                        If i > 0 Then '去除第一行（标题）
                            Dim CIU As New ClassImportUserinfo

                            Dim isfine As Boolean = CIU.FromTxtLine(vs)

                            If isfine Then
                                users.Add(CIU)
                            Else
                                unformatStr = unformatStr & vbNewLine & vs
                            End If
                        End If
                        i += 1
                    End While
                End Using
                Return users
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoFromTxtFile")
        End Try
        Return Nothing
    End Function
End Class

''' <summary>
''' One import row, filled by FromTxtLine in the order account, user name, contact, upper-level
''' account, then group levels 1 to 3.
''' </summary>
Public Class ClassImportUserinfo

    Public Property GroupNameL1 As String

    Public Property GroupNameL3 As String

    Public Property GroupNameL2 As String


    Public Property UpLevelAccountName As String

    Public Property ContractInfo As String

    Public Property Username As String

    Public Property AccountName As String

    ''' <summary>
    ''' Only AccountName, Username and ContractInfo are carried over; UpLevelAccountName and the
    ''' group names are not used here. Every flag set below is True except DelVehicle, and
    ''' CreateDate and UpdateDate both take the current time.
    ''' </summary>
    Public Function ToUserinfo() As ClassUserInfo
        Dim ui As New ClassUserInfo
        With ui
            .AddUser = True
            .AddVehicle = True
            .AllowCut = True
            .AllowListen = True
            .ArrVehicle = True
            .AutoTakePhoto = True
            .BatchAlert = True
            .BatchGpsLiXian = True
            .ContactUser = Me.Username
            .CreateDate = Now
            .dailyReport = True
            .DeleteUser = True
            .DelVehicle = False
            .EnableState = True
            ' EndDate is the same clock time one calendar year after the conversion.
            .EndDate = DateAdd(DateInterval.Year, 1, Now)
            .ExtendReport = True
            .ManualTakePhoto = True
            .ModifyEndServerDate = True
            .ModifyEndVehicleServerDate = True
            .ModifyUser = True
            .ModifyVehicle = True
            .MultiReport = True
            .NormalReport = True
            .OilReport = True
            .Phone = Me.ContractInfo
            .ptLineRegionSet = True
            .SealAlert = True
            .SetDistanceTip = True
            .SetInterval = True
            .SetOilOM = True
            .TerminalDistanceReport = True
            .UpdateDate = Now
            .UserName = Me.AccountName
            .UserPwd = Me.AccountName
            .VehicleInfoManage = True
        End With
        Return ui

    End Function
    ''' <summary>
    ''' Needs at least four comma-separated fields; with fewer, such as "a,b,c", it returns False
    ''' before setting any property. Fields past the seventh are ignored, and a comma cannot appear
    ''' inside a field.
    ''' </summary>
    Public Function FromTxtLine(ByVal vs As String) As Boolean
        'accountname,username,phone,superName[,groupL1,groupL2,groupL3]
        Try
            Dim arr() As String = vs.Split(","c)
            If arr.Length < 4 Then
                Return False
            End If
            With Me
                Dim idx As Integer = 0
                .AccountName = Trim(arr(idx)) : idx += 1
                .Username = Trim(arr(idx)) : idx += 1
                .ContractInfo = Trim(arr(idx)) : idx += 1
                .UpLevelAccountName = Trim(arr(idx)) : idx += 1

                ' idx is 4 here, so each optional group is read only if the line has that many
                ' fields. For example, "a,b,c,d,g1" sets GroupNameL1 alone and leaves GroupNameL2
                ' and GroupNameL3 unchanged.
                If arr.Length > idx Then
                    .GroupNameL1 = Trim(arr(idx)) : idx += 1
                End If
                If arr.Length > idx Then
                    .GroupNameL2 = Trim(arr(idx)) : idx += 1
                End If
                If arr.Length > idx Then
                    .GroupNameL3 = Trim(arr(idx))
                End If
            End With

            Return True
        Catch ex As Exception
        End Try
        Return False
    End Function
End Class
