' Collects command entries from the XFGPSConvert command classes and writes them as indented XML,
' either to a file under a root named "root" or to a string under a root named "MainMsg", and
' reads the file shape back. Add uses GetCmdIndex to merge each sub-command under an existing main
' command. A second Add overload stores a main command with one text value instead of
' sub-commands. WriteToFile and GetString both rely on WriteMainCmd to emit each entry's children,
' while ReadFromFile builds a separate list and leaves the working list alone.
Imports System.Xml

Namespace XFGPSConvert
    ''' <summary>
    ''' 象棋机30 Xml命令读取类
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClassXFXMLOpr
        ''' <summary>
        ''' Shared by both Add overloads, Init, GetXmlCmdListCount, GetString and WriteToFile. It
        ''' holds at most one entry per main command, because Add merges by Cmd.
        ''' </summary>
        Private xmlCmdList As List(Of ClassXFXmlCmd) = New List(Of ClassXFXmlCmd)

        ''' <summary>
        ''' 取Xml Command命令列表中主命令数
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetXmlCmdListCount() As Integer
            Return xmlCmdList.Count()
        End Function

        ''' <summary>
        ''' reset函数
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Init()
            Try
                xmlCmdList.Clear()
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "Init")
            End Try
        End Sub

        ''' <summary>
        ''' 加入新Xml命令
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <param name="subCmd"></param>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Public Sub Add(ByVal cmd As EnumXFXMLCommand, ByVal subCmd As EnumXFXMLSubCommand, ByVal value As String)
            Try
                ' The entry carries one sub-command, which is taken below as SubCmdList(0) when an
                ' entry for cmd already exists. Duplicates are appended, not replaced.
                Dim xcmd As New ClassXFXmlCmd(cmd, subCmd, value)

                'Xml命令列表中是否已存在命令[第几个主命令]用于后面决定是加入新命令还是覆盖旧命令
                Dim idx As Integer = GetCmdIndex(cmd, xmlCmdList)
                If idx = -1 Then            '不存在指定主命令
                    xmlCmdList.Add(xcmd)
                Else                        '存在指定主命令
                    xmlCmdList(idx).SubCmdList.Add(xcmd.SubCmdList(0))
                End If
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "Add")
            End Try
        End Sub

        ''' <summary>
        ''' 加入只有主命令及取值的Xml命令
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Public Sub Add(ByVal cmd As EnumXFXMLCommand, ByVal value As String)
            Try
                ' When cmd is new, the entry is stored with CmdValues set and no sub-command list,
                ' and WriteMainCmd later writes that value as the main element's text.
                Dim xcmd As New ClassXFXmlCmd(cmd, value)

                Dim idx As Integer = GetCmdIndex(cmd, xmlCmdList)
                If idx = -1 Then            '不存在指定主命令
                    xmlCmdList.Add(xcmd)
                Else                        '存在指定主命令
                    xmlCmdList(idx).SubCmdList.Add(xcmd.SubCmdList(0))
                End If
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "Add")
            End Try
        End Sub

        ''' <summary>
        ''' 获取指定命令字的索引号
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <param name="xcl"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetCmdIndex(ByVal cmd As EnumXFXMLCommand, ByVal xcl As List(Of ClassXFXmlCmd)) As Integer
            Try
                Dim idx As Integer = 0
                ' The first match wins; -1 means the command is absent or the list is empty.
                For Each xc As ClassXFXmlCmd In xcl
                    If xc.Cmd = cmd Then
                        Return idx
                    Else
                        idx += 1
                    End If
                Next
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCmdIndex")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' 从指定文件得到XML命令列表
        ''' </summary>
        ''' <param name="fn">待读取的XML命令列表文件</param>
        ''' <remarks></remarks>
        Public Function ReadFromFile(ByVal fn As String) As List(Of ClassXFXmlCmd)
            Try
                Using xr As XmlReader = XmlReader.Create(fn)
                    Dim xcl As New List(Of ClassXFXmlCmd)

                    xr.MoveToElement()
                    '读XML中的根参数
                    While xr.Read()
                        If xr.NodeType = XmlNodeType.Element Then
                            ' Depth 0 is the root, whose name is not checked, so files rooted in
                            ' "root" and in "MainMsg" read alike. Depth 1 names the main command
                            ' and depth 2 a sub-command.
                            Using xd As XmlReader = xr.ReadSubtree()
                                Dim xcmd As EnumXFXMLCommand
                                Dim onNext As Boolean = False
                                ' onNext avoids an extra Read, since ReadElementContentAsString
                                ' has already left the reader on the next node and a second Read
                                ' would skip an adjacent sub-command.
                                While onNext OrElse xd.Read()
                                    onNext = False
                                    If xd.NodeType = XmlNodeType.Element Then
                                        Try
                                            Select Case xd.Depth
                                                Case 0

                                                Case 1
                                                    ' Entries are created only for depth-2 children, so
                                                    ' a value-only main element holding just text
                                                    ' produces no entry on reading.
                                                    xcmd = [Enum].Parse(GetType(EnumXFXMLCommand), xd.Name)
                                                Case 2
                                                    Dim xsubcmd As EnumXFXMLSubCommand = [Enum].Parse(GetType(EnumXFXMLSubCommand), xd.Name)
                                                    ' Returns the unescaped text content and moves the
                                                    ' reader past this element's end tag, onto the next
                                                    ' node.
                                                    Dim val As String = xd.ReadElementContentAsString()
                                                    onNext = True
                                                    Dim xxcmd As New ClassXFXmlCmd(xcmd, xsubcmd, val)

                                                    Dim idx As Integer = GetCmdIndex(xcmd, xcl)
                                                    If idx = -1 Then
                                                        xcl.Add(xxcmd)
                                                    Else
                                                        xcl(idx).SubCmdList().Add(xxcmd.SubCmdList(0))
                                                    End If
                                            End Select

                                        Catch ex As Exception
                                            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadFromFile1")
                                        End Try

                                    End If
                                End While
                            End Using
                        End If
                    End While

                    ' Empty when no depth-2 element was parsed; a failure to open or read the file
                    ' returns Nothing below.
                    Return xcl
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadFromFile")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' 将XML命令列表输出为字符串
        ''' </summary>
        ''' <returns>成功返回XML字符串,失败返回空字符串</returns>
        ''' <remarks></remarks>
        Public Function GetString() As String
            Try
                ' An empty list returns String.Empty, the same result as a failure.
                If xmlCmdList.Count = 0 Then
                    Return String.Empty
                End If
                Dim settings As New XmlWriterSettings()
                ' UTF8Encoding(False) writes no byte-order mark, so the decoded string does not
                ' begin with a BOM character.
                settings.Encoding = New System.Text.UTF8Encoding(False)
                settings.Indent = True
                settings.IndentChars = ("    ")

                Using ms As New IO.MemoryStream()
                    ' The writer is disposed before ms.ToArray is called, so all buffered output
                    ' has reached the stream.
                    Using wr As XmlWriter = XmlWriter.Create(ms, settings)
                        wr.WriteStartElement("MainMsg")

                        For Each xc As ClassXFXmlCmd In xmlCmdList
                            wr.WriteStartElement([Enum].GetName(GetType(EnumXFXMLCommand), xc.Cmd))

                            WriteMainCmd(xc, wr)

                            wr.WriteEndElement()
                        Next

                        wr.WriteEndElement()
                        wr.Flush()
                    End Using

                    Return System.Text.Encoding.UTF8.GetString(ms.ToArray())
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteToFile")
            End Try

            Return String.Empty
        End Function

        ''' <summary>
        ''' 将XML命令列表写入指定文件
        ''' </summary>
        ''' <param name="fn">待写入的XML命令列表文件名</param>
        ''' <returns>写入成功返回true,失败返回false</returns>
        ''' <remarks></remarks>
        Public Function WriteToFile(ByVal fn As String) As Boolean
            Dim bRet As Boolean = False
            Try
                ' Returns False without touching the file when nothing has been added.
                If xmlCmdList.Count = 0 Then
                    Return False
                End If
                Dim settings As New XmlWriterSettings()
                settings.Indent = True
                settings.IndentChars = ("    ")

                Using wr As XmlWriter = XmlWriter.Create(fn, settings)
                    wr.WriteStartElement("root")

                    For Each xc As ClassXFXmlCmd In xmlCmdList
                        wr.WriteStartElement([Enum].GetName(GetType(EnumXFXMLCommand), xc.Cmd))

                        WriteMainCmd(xc, wr)

                        wr.WriteEndElement()
                    Next

                    wr.WriteEndElement()
                    wr.Flush()
                End Using

                bRet = True
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteToFile")
                bRet = False
            End Try

            Return bRet
        End Function


        ''' <summary>
        ''' A failure is logged here and not rethrown, so the calling loop carries on with the next
        ''' entry.
        ''' </summary>
        Private Sub WriteMainCmd(ByVal xc As ClassXFXmlCmd, ByVal writer As XmlWriter)
            Try
                With xc
                    ' Nothing marks a value-only entry from the two-argument Add; its CmdValues is
                    ' written as escaped text directly inside the main element.
                    If xc.SubCmdList IsNot Nothing Then
                        For Each xs As ClassXFXmlSubCmd In xc.SubCmdList
                            writer.WriteElementString([Enum].GetName(GetType(EnumXFXMLSubCommand), xs.SubCmd), xs.CmdValue)
                        Next
                    Else
                        writer.WriteString(xc.CmdValues)
                    End If
                End With

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteMainCmd")
            End Try
        End Sub

    End Class
End Namespace
