' Builds and parses a terminal-control command body: one command byte followed by a GBK-encoded
' list of text fields, each ending in a semicolon. Every property setter stores its value and also
' appends a text form of it to cmdParameterList, so the order in which properties are set is the
' order the fields go out in. ToBytes writes that list behind the command byte.
' GetTerminalControlCmd reads the byte back, splits the text on semicolons and assigns fields by
' position through the same setters, which refills the list. Numeric fields travel as hexadecimal
' text.
Option Explicit On
Imports System.Text


Namespace GBPlatform

Public Class ClassGBTerminalControl
    ''' <summary>
    ''' Carried as the first field of the connect-to-server command; parsing converts the field text
    ''' straight to this type, so "0" and "1" map to the two members.
    ''' </summary>
    Public Enum 连接控制Enum As Byte
        切换到指定监控平台服务器 = &H0
        切换到原缺省平台服务器 = &H1
    End Enum


    ''' <summary>
    ''' Because fields are positional, callers must set the properties in the order
    ''' GetTerminalControlCmd reads them for this command.
    ''' </summary>
    Public Function ToBytes(ByVal cmd As EnumGBTerminalControlCmd) As Byte()
        Try
            With Me
                Dim list = Me.cmdParameterList
                Dim s = String.Empty
                ' A Nothing entry still produces its own ";" so later fields keep their positions;
                ' entries {"a", Nothing, "1F90"} become "a;;1F90;".
                For Each item In list
                    If item IsNot Nothing Then
                        ' Both non-empty branches do the same thing: each item's Encoding.Default
                        ' bytes are reread as GBK text before the whole string is GBK-encoded.
                        If IsNumeric(item) Then
                            If item.Length Then

                                s &= System.Text.Encoding.GetEncoding("GBK").GetString(Encoding.Default.GetBytes(item)) & ";"
                            Else
                                s &= String.Empty & ";"
                            End If
                        Else
                            s &= System.Text.Encoding.GetEncoding("GBK").GetString(Encoding.Default.GetBytes(item)) & ";"
                        End If
                    Else
                        s &= String.Empty & ";"
                    End If
                Next

                Dim b() = System.Text.Encoding.GetEncoding("GBK").GetBytes(s)


                ' Upper bound b.Length gives b.Length + 1 bytes, which leaves index 0 for the
                ' command byte; "1F90;" (5 bytes) yields 6 bytes.
                Dim tmp(b.Length) As Byte
                Dim index As Integer = 0
                tmp(index) = cmd
                index += 1
                Array.Copy(b, 0, tmp, index, b.Length)
                Return tmp
            End With
        Catch ex As Exception
            ' Any exception is logged and the method falls through to return Nothing, so callers
            ' must check for Nothing.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCmdArray")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 转换从ASCII字符串格式为命令格式
    ''' </summary>
    ''' <param name="body">要转换的ASCII字符串数组</param>
    ''' <param name="terminalControlCmd">有效的命令ASCII数组</param>
    ''' <returns>成功或错误</returns>
    ''' <remarks></remarks>
    Public Function GetTerminalControlCmd(ByVal body As Byte(), ByRef terminalControlCmd As EnumGBTerminalControlCmd) As Boolean
        ' Fields are assigned in a fixed order for each command. An empty body, a missing field or
        ' a non-hex numeric field throws, is logged and gives False. Fields assigned before the
        ' failure keep their new values and have already been appended to cmdParameterList.
        Try
            Dim i As Integer = 0

            terminalControlCmd = body(i)
            i += 1
            ' Decodes from offset 1 for body.Length - 1 bytes, which is everything after the
            ' command byte; the trailing ";" written by ToBytes leaves an extra empty element that
            ' is never read.
            Dim tmpStr = System.Text.Encoding.GetEncoding("GBK").GetString(body, i, body.Length - 1)
            Dim cmdList() = tmpStr.Split(";"c)
            i = 0

            ' Any other command value parses no fields and still returns True.
            Select Case terminalControlCmd
                Case EnumGBTerminalControlCmd.无线升级
                    With Me
                        ' Positions 0 to 12 must match the order ToBytes was fed; positions 5, 6
                        ' and 10 hold hex text.
                        .URL地址 = cmdList(i)
                        i += 1
                        .拨号点名称 = cmdList(i)
                        i += 1
                        .拨号用户名 = cmdList(i)
                        i += 1
                        .拨号密码 = cmdList(i)
                        i += 1
                        .地址 = cmdList(i)
                        i += 1
                        ' Port text is hexadecimal, as written by the TCP端口 setter: "1F90" parses
                        ' to 8080.
                        .TCP端口 = Convert.ToUInt16(cmdList(i), 16)
                        i += 1
                        .UDP端口 = Convert.ToUInt16(cmdList(i), 16)
                        i += 1
                        .制造商ID = cmdList(i)
                        i += 1
                        .硬件版本 = cmdList(i)
                        i += 1
                        .固件版本 = cmdList(i)
                        i += 1
                        .连接到指定服务器时限 = Convert.ToUInt16(cmdList(i), 16)
                        i += 1
                        '增加ftp用户名密码
                        .FtpUserName = cmdList(i)
                        i += 1
                        .FtpPass = cmdList(i)
                    End With
                Case EnumGBTerminalControlCmd.控制终端连接指定服务器
                    With Me
                        ' The text is converted implicitly to 连接控制Enum, so "1" selects
                        ' 切换到原缺省平台服务器.
                        .连接控制 = cmdList(i)
                        i += 1
                        .监控平台鉴权码 = cmdList(i)
                        i += 1
                        .拨号点名称 = cmdList(i)
                        i += 1
                        .拨号用户名 = cmdList(i)
                        i += 1
                        .拨号密码 = cmdList(i)
                        i += 1
                        .地址 = cmdList(i)
                        i += 1
                        .TCP端口 = Convert.ToUInt16(cmdList(i), 16)
                        i += 1
                        .UDP端口 = Convert.ToUInt16(cmdList(i), 16)
                        i += 1
                        .连接到指定服务器时限 = Convert.ToUInt16(cmdList(i), 16)
                    End With
            End Select
       
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTerminalControlCmd")
        End Try
        Return False
    End Function


    ''' <summary>
    ''' 命令参数列表
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property cmdParameterList As List(Of String)
        Get
            Return cmdParameterListValue
        End Get
        Set(ByVal value As List(Of String))
            cmdParameterListValue = value
        End Set
    End Property
    ''' <summary>
    ''' The list starts empty and is never cleared here, so a second parse or repeated setter calls
    ''' on the same instance add entries behind the earlier ones.
    ''' </summary>
    Private cmdParameterListValue As New List(Of String)

    ''' <summary>
    ''' Each setter below appends on every assignment, including repeated ones; reading a property
    ''' leaves the list alone.
    ''' </summary>
    Property 连接控制 As 连接控制Enum
        Get
            Return 连接控制Value
        End Get
        Set(ByVal value As 连接控制Enum)
            连接控制Value = value

            ' The list holds strings, so the enum goes in as text converted from it.
            cmdParameterList.Add(value)
        End Set
    End Property
    Dim 连接控制Value As 连接控制Enum


    Property 拨号点名称 As String
        Get
            Return 拨号点名称Value
        End Get
        Set(ByVal value As String)
            拨号点名称Value = value

            cmdParameterList.Add(value)
        End Set
    End Property
    Private 拨号点名称Value As String


    Property 拨号用户名 As String
        Get
            Return 拨号用户名Value
        End Get
        Set(ByVal value As String)
            拨号用户名Value = value

            cmdParameterList.Add(value)
        End Set
    End Property
    Private 拨号用户名Value As String


    Property 拨号密码 As String
        Get
            Return 拨号密码Value
        End Get
        Set(ByVal value As String)
            拨号密码Value = value

            cmdParameterList.Add(value)
        End Set
    End Property
    Private 拨号密码Value As String


    Property 地址 As String
        Get
            Return 地址Value
        End Get
        Set(ByVal value As String)
            地址Value = value

            cmdParameterList.Add(value)
        End Set
    End Property
    Private 地址Value As String


    Property TCP端口 As UInt16
        Get
            Return TCP端口Value
        End Get
        Set(ByVal value As UInt16)
            TCP端口Value = value

            ' Hex gives uppercase digits with no prefix; 8080 becomes "1F90", which
            ' GetTerminalControlCmd reads back with base 16.
            cmdParameterList.Add(Hex(value))
        End Set
    End Property
    Private TCP端口Value As UInt16


    Property UDP端口 As UInt16
        Get
            Return UDP端口Value
        End Get
        Set(ByVal value As UInt16)
            UDP端口Value = value

            cmdParameterList.Add(Hex(value))
        End Set
    End Property
    Private UDP端口Value As UInt16


    Property 制造商ID As String
        Get
            Return 制造商IDValue
        End Get
        Set(ByVal value As String)
            制造商IDValue = value

            cmdParameterList.Add(value)
        End Set
    End Property
    Private 制造商IDValue As String


    Property 监控平台鉴权码 As String
        Get
            Return 监控平台鉴权码Value
        End Get
        Set(ByVal value As String)
            监控平台鉴权码Value = value

            cmdParameterList.Add(value)
        End Set
    End Property
    Private 监控平台鉴权码Value As String


    Property 硬件版本 As String
        Get
            Return 硬件版本Value
        End Get
        Set(ByVal value As String)
            硬件版本Value = value

            cmdParameterList.Add(value)
        End Set
    End Property
    Private 硬件版本Value As String


    Property 固件版本 As String
        Get
            Return 固件版本Value
        End Get
        Set(ByVal value As String)
            固件版本Value = value

            cmdParameterList.Add(value)
        End Set
    End Property
    Private 固件版本Value As String


    Property URL地址 As String
        Get
            Return URL地址Value
        End Get
        Set(ByVal value As String)
            URL地址Value = value

            cmdParameterList.Add(value)
        End Set
    End Property
    Private URL地址Value As String

    ''' <summary>
    ''' 	连接到指定服务器时限 HEX
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property 连接到指定服务器时限 As UInt16
        Get
            Return 连接到指定服务器时限Value
        End Get
        Set(ByVal value As UInt16)
            连接到指定服务器时限Value = value

            ' Uses the same hex text as the ports; a limit of 300 is sent as "12C".
            cmdParameterList.Add(Hex(value))
        End Set
    End Property
    Private 连接到指定服务器时限Value As UInt16

    Property 连接到指定服务器结束时间 As Int64
        Get
            Return 连接到指定服务器结束时间Value
        End Get
        Set(ByVal value As Int64)
            连接到指定服务器结束时间Value = value
            ' A negative Int64 gives its 16-digit two's-complement hex form. GetTerminalControlCmd
            ' does not read this field back.
            cmdParameterList.Add(Hex(value))
        End Set
    End Property
    Private 连接到指定服务器结束时间Value As Int64
    Property FtpPass As String
        Get
            Return ftpPassValue
        End Get
        Set(value As String)
            ftpPassValue = value
            cmdParameterList.Add(value)
        End Set
    End Property
    Private ftpPassValue As String
    Property FtpUserName As String
        Get
            Return ftpUsernameValue
        End Get
        Set(value As String)
            ftpUsernameValue = value
            cmdParameterList.Add(value)
        End Set
    End Property
    Private ftpUsernameValue As String
End Class
End Namespace
