' Keeps main commands, each with an ordered list of sub-command name/value pairs, and moves them
' between three forms: an XML file, an in-memory list and a compact "~"/"#" text string.
' ClassXMLOpr collects entries through Add, which uses GetCmdIndex to merge sub-commands under an
' existing main command. WriteToFile emits a root element with one child per main command and one
' grandchild per sub-command, and ReadFromFile parses that same shape into a fresh list.
' ClassXmlCmd and ClassXmlSubCmd hold the entries and convert them to and from the text form,
' where enums appear as their numbers. ClassXmlUtil separately wraps XmlSerializer for whole
' objects, using a file path and root name fixed at construction.
Imports System.Xml
''' <summary>
''' Xml命令中的主命令
''' </summary>
''' <remarks></remarks>
Public Enum EnumXMLCommand
    ''' <summary>
    ''' Main-command numbers matter in the text form, where ToString writes them as numbers: the
    ''' members after Vhl take 1 through 5, so Pho is 5, and SERIALINFO appears as 17.
    ''' </summary>
    SERIALINFO = 17     '远程系统上开启或关闭串口回显,将收到的命令转到已开启相应串口上
    DOWNLOADSERIAL = 18 '下载命令到指定的串口
    Vhl = 0
    Pos
    Grp
    Non
    pAlt
    Pho
End Enum

''' <summary>
''' Xml命令中主命令对应的子命令列表
''' </summary>
''' <remarks></remarks>
Public Enum EnumXMLSubCommand
    ''' <summary>
    ''' Numbers are shared across the two groups: DataContent through RspText reuse 0 to 3, the same
    ''' numbers as COMM1 to COMM4. In the numeric text form "0" stands for a single value that both
    ''' names denote, and Enum.GetName for such a value may return either name.
    ''' </summary>
    COMM1 = 0           '以下24个用于通信端口开关
    COMM2 = 1
    COMM3 = 2
    COMM4 = 3
    COMM5 = 4
    COMM6 = 5
    COMM7 = 6
    COMM8 = 7
    COMM9 = 8
    COMM10 = 9
    COMM11 = 10
    COMM12 = 11
    COMM13 = 12
    COMM14 = 13
    COMM15 = 14
    COMM16 = 15
    COMM17 = 16
    COMM18 = 17
    COMM19 = 18
    COMM20 = 19
    COMM21 = 20
    COMM22 = 21
    COMM23 = 22
    COMM24 = 23

    DataContent = 0     '需下发的二进制数
    DataType = 1        '需下发的二进制数的数据类型
    Flag = 2            '回复标志
    RspText = 3         '回复数据
End Enum

''' <summary>
''' 用于将命令对象序列化/反序列化到XML对象, 命令间的相互转换
''' </summary>
''' <remarks></remarks>
Public Class ClassXmlUtil
    ''' <summary>
    ''' SerializeToXml and the one-argument DeserializeFromXml read or write this path; the stream
    ''' and string overloads ignore it.
    ''' </summary>
    Private xmlFilePath As String               '序列化时会从FilePath文件得到序列化后的Xml对象
    ''' <summary>
    ''' An empty value makes SerializeToXml use the serializer's default root for the object's type,
    ''' while the one-argument DeserializeFromXml applies this value regardless.
    ''' </summary>
    Private xmlRootName As String               '用于生成XML文件根节点的名称

    ''' <summary>
    ''' 初始化Xml文件工具
    ''' </summary>
    ''' <param name="fp"></param>
    ''' <param name="rootName"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal fp As String, ByVal rootName As String)
        xmlFilePath = fp
        xmlRootName = rootName
    End Sub

    ''' <summary>
    ''' 将一个对象序列化到Xml文件中
    ''' </summary>
    ''' <param name="srcObject">需序列化的源对象</param>
    ''' <remarks></remarks>
    Public Sub SerializeToXml(ByVal srcObject As Object)
        ' All failures, including I/O and serialization errors, are logged as critical and
        ' swallowed, so the caller gets no signal.
        Try
            With My.Computer.FileSystem
                ' Creating an empty file first means the file exists afterwards even when
                ' srcObject is Nothing and nothing is serialized.
                If Not .FileExists(xmlFilePath) Then
                    .WriteAllText(xmlFilePath, "", False)
                End If
            End With
            If srcObject IsNot Nothing And Not String.IsNullOrEmpty(xmlFilePath) Then
                ' False truncates any earlier content, so each call replaces the whole file.
                Using objSr As New IO.StreamWriter(xmlFilePath, False)
                    Dim objXs As Xml.Serialization.XmlSerializer
                    If String.IsNullOrEmpty(xmlRootName) Then
                        objXs = New Xml.Serialization.XmlSerializer(srcObject.GetType)
                    Else
                        objXs = New Xml.Serialization.XmlSerializer(srcObject.GetType, New Xml.Serialization.XmlRootAttribute(xmlRootName))
                    End If
                    objXs.Serialize(objSr, srcObject)
                End Using

            End If

            ' After the serializer has closed the file, the text is read back and every "&#x0;"
            ' character reference is removed, so escaped null characters do not remain in the file
            ' for later readers.
            With My.Computer.FileSystem
                If .FileExists(xmlFilePath) Then
                    Dim str As String = .ReadAllText(xmlFilePath)
                    str = str.Replace("&#x0;", "")
                    .WriteAllText(xmlFilePath, str, False)
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SerializeToXml")
        End Try
    End Sub

    ''' <summary>
    ''' 从Xml文件中反序列化一个对象
    ''' </summary>
    ''' <returns>成功返回有效对象引用,失败返回null</returns>
    ''' <remarks></remarks>
    Public Function DeserializeFromXml(ByVal type As Type) As Object
        ' There is no Try here, so a malformed file or a type mismatch throws to the caller. Only
        ' a missing file yields Nothing.
        Dim objRet As Object = Nothing

        If IO.File.Exists(xmlFilePath) Then
            Using sr As New IO.StreamReader(xmlFilePath)
                Dim xmlSerializer As New System.Xml.Serialization.XmlSerializer(type, New Xml.Serialization.XmlRootAttribute(xmlRootName))
                objRet = xmlSerializer.Deserialize(sr)
            End Using
        End If

        Return objRet
    End Function

    ''' <summary>
    ''' 从Xml文件中反序列化一个对象
    ''' </summary>
    ''' <returns>成功返回有效对象引用,失败返回null</returns>
    ''' <remarks></remarks>
    Public Function DeserializeFromXml(ByVal type As Type, ByVal ioStream As IO.Stream, ByVal xmlRootName As String) As Object
        ' Disposing the StreamReader at the end of the Using also closes ioStream, so the caller
        ' cannot read from it afterwards. The xmlRootName parameter hides the field of the same
        ' name. Parse errors propagate.
        Dim objRet As Object = Nothing

        Using sr As New System.IO.StreamReader(ioStream)
            Dim xmlSerializer As New System.Xml.Serialization.XmlSerializer(type, New Xml.Serialization.XmlRootAttribute(xmlRootName))
            objRet = xmlSerializer.Deserialize(sr)
        End Using


        Return objRet
    End Function

    ''' <summary>
    ''' 从Xml文本中反序列化一个对象
    ''' </summary>
    ''' <returns>成功返回有效对象引用,失败返回null</returns>
    ''' <remarks></remarks>
    Public Function DeserializeFromXml(ByVal type As Type, ByVal xmlStr As String, ByVal xmlRootName As String) As Object
        ' Any exception, including a parse error or a root-name mismatch, is swallowed and turns
        ' into Nothing, unlike the file and stream overloads.
        Try
            ' The text is encoded as UTF-16 bytes and wrapped in a memory stream for the
            ' serializer to read.
            Dim bti As Byte() = System.Text.Encoding.Unicode.GetBytes(xmlStr)
            Using meminp As New IO.MemoryStream(bti)
                meminp.Read(bti, 0, bti.Length)
                meminp.Position = 0
                Dim xmlSerializer As New System.Xml.Serialization.XmlSerializer(type, New Xml.Serialization.XmlRootAttribute(xmlRootName))
                Return xmlSerializer.Deserialize(meminp)
            End Using
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
End Class

''' <summary>
''' Xml命令读取类
''' </summary>
''' <remarks></remarks>
Public Class ClassXMLOpr
    ''' <summary>
    ''' This working list is shared by Add, Init, GetXmlCmdListCount and WriteToFile. It holds at
    ''' most one entry per main command because Add merges by Cmd. ReadFromFile builds its own list
    ''' and leaves this one untouched.
    ''' </summary>
    Private xmlCmdList As List(Of ClassXmlCmd) = New List(Of ClassXmlCmd)

    ''' <summary>
    ''' 取Xml Command命令列表中主命令数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetXmlCmdListCount() As Integer
        ' Counts main commands, not sub-commands: three Add calls for Pho with different
        ' sub-commands yield 1.
        Return xmlCmdList.Count()
    End Function

    ''' <summary>
    ''' reset函数
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Init()
        Try
            ' Call this before starting a new batch, because Add only appends and merges into what
            ' is already there.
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
    Public Sub Add(ByVal cmd As EnumXMLCommand, ByVal subCmd As EnumXMLSubCommand, ByVal value As String)
        Try
            ' The new entry always carries exactly one sub-command, and the merge below takes that
            ' one as SubCmdList(0).
            Dim xcmd As New ClassXmlCmd(cmd, subCmd, value)

            'Xml命令列表中是否已存在命令[第几个主命令]用于后面决定是加入新命令还是覆盖旧命令
            Dim idx As Integer = GetCmdIndex(cmd, xmlCmdList)
            If idx = -1 Then            '不存在指定主命令
                xmlCmdList.Add(xcmd)
            Else                        '存在指定主命令
                ' Sub-commands are appended, not replaced. Adding COMM1 twice under SERIALINFO
                ' keeps both pairs, and WriteToFile then emits two COMM1 elements.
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
    Private Function GetCmdIndex(ByVal cmd As EnumXMLCommand, ByVal xcl As List(Of ClassXmlCmd)) As Integer
        Try
            Dim idx As Integer = 0
            ' A linear scan returns the position of the first entry whose Cmd matches, or -1 when
            ' none matches or the list is empty.
            For Each xc As ClassXmlCmd In xcl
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
    Public Function ReadFromFile(ByVal fn As String) As List(Of ClassXmlCmd)
        Try
            ' XmlReader.Create throws for a missing or unreadable file; the outer Catch handles
            ' that and the method returns Nothing.
            Using xr As XmlReader = XmlReader.Create(fn)
                ' Results go into a new list; xmlCmdList is neither read nor changed here.
                Dim xcl As New List(Of ClassXmlCmd)

                xr.MoveToElement()
                '读XML中的根参数
                While xr.Read()
                    If xr.NodeType = XmlNodeType.Element Then
                        ' ReadSubtree on the root element yields a reader in which depth 0 is the
                        ' root, depth 1 a main command and depth 2 a sub-command; the root's name
                        ' is never checked. Disposing it leaves the outer reader on the root's end
                        ' tag, so the outer loop finds no further elements.
                        Using xd As XmlReader = xr.ReadSubtree()
                            Dim xcmd As EnumXMLCommand
                            Dim onNext As Boolean = False
                            ' onNext skips one Read call. After ReadElementContentAsString the
                            ' reader already sits on the following node, and reading again would
                            ' step over a sub-command that follows directly.
                            While onNext OrElse xd.Read()
                                onNext = False
                                If xd.NodeType = XmlNodeType.Element Then
                                    Try
                                        Select Case xd.Depth
                                            Case 0

                                            Case 1
                                                ' Element names must match an EnumXMLCommand member
                                                ' exactly. An unknown name throws, the inner Catch
                                                ' logs it, and reading continues with the next node.
                                                xcmd = [Enum].Parse(GetType(EnumXMLCommand), xd.Name)
                                            Case 2
                                                Dim xsubcmd As EnumXMLSubCommand = [Enum].Parse(GetType(EnumXMLSubCommand), xd.Name)
                                                ' Returns the unescaped text content and moves the
                                                ' reader past this element's end tag, onto the next
                                                ' node.
                                                Dim val As String = xd.ReadElementContentAsString()
                                                onNext = True
                                                Dim xxcmd As New ClassXmlCmd(xcmd, xsubcmd, val)

                                                ' Merges as Add does: a main command that appears
                                                ' twice in the file becomes one entry holding both
                                                ' groups of sub-commands in file order.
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

                ' An empty root, or one with only depth-1 elements, yields an empty list rather
                ' than Nothing.
                Return xcl
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadFromFile")
        End Try
        Return Nothing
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
            ' With an empty list the method returns False before the file is created or touched.
            If xmlCmdList.Count = 0 Then
                Return False
            End If
            Dim settings As New XmlWriterSettings()
            settings.Indent = True
            settings.IndentChars = ("    ")

            Using wr As XmlWriter = XmlWriter.Create(fn, settings)
                ' ReadFromFile ignores the root's name, so this fixed name reads back without any
                ' matching.
                wr.WriteStartElement("root")

                For Each xc As ClassXmlCmd In xmlCmdList
                    ' Element names come from Enum.GetName, so the file reads back through
                    ' ReadFromFile's Enum.Parse. For example, Pho with COMM2 = "x" becomes
                    ' <root><Pho><COMM2>x</COMM2></Pho></root>.
                    wr.WriteStartElement([Enum].GetName(GetType(EnumXMLCommand), xc.Cmd))

                    WriteMainCmd(xc, wr)

                    wr.WriteEndElement()
                Next

                ' bRet becomes True only after the root is closed, the output is flushed and the
                ' writer is disposed without error.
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
    ''' Writes one child element per sub-command in list order. A failure is logged here and not
    ''' passed on, so WriteToFile still reports True.
    ''' </summary>
    Private Sub WriteMainCmd(ByVal xc As ClassXmlCmd, ByVal writer As XmlWriter)
        Try
            With xc
                For Each xs As ClassXmlSubCmd In xc.SubCmdList
                    ' WriteElementString escapes the value and ReadElementContentAsString
                    ' unescapes it, so values containing "<" or "&" survive a write followed by a
                    ' read.
                    writer.WriteElementString([Enum].GetName(GetType(EnumXMLSubCommand), xs.SubCmd), xs.CmdValue)
                Next
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteMainCmd")
        End Try
    End Sub

End Class

''' <summary>
''' Xml Command命令类
''' </summary>
''' <remarks></remarks>
Public Class ClassXmlCmd
    Private cmdValue As EnumXMLCommand
    ''' <summary>
    ''' The list starts empty, so the three-argument constructor can add to it at once.
    ''' </summary>
    Private subCmdListValue As List(Of ClassXmlSubCmd) = New List(Of ClassXmlSubCmd)
    Private cmdValueValue As String

    Public Sub New(ByVal mainCmd As EnumXMLCommand, ByVal subCmd As EnumXMLSubCommand, ByVal subCmdValue As String)
        Cmd = mainCmd
        Dim xs As New ClassXmlSubCmd(subCmd, subCmdValue)
        SubCmdList.Add(xs)
    End Sub

    ''' <summary>
    ''' In this value-only form the text goes to CmdValues and SubCmdList is set to Nothing, so any
    ''' code that iterates SubCmdList has to check for Nothing first, as ToString does.
    ''' </summary>
    Public Sub New(ByVal mainCmd As EnumXMLCommand, ByVal subCmdValue As String)
        Cmd = mainCmd
        CmdValues = subCmdValue
        SubCmdList = Nothing
    End Sub

    ''' <summary>
    ''' 主命令
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Cmd As EnumXMLCommand
        Get
            Return cmdValue
        End Get
        Set(ByVal value As EnumXMLCommand)
            cmdValue = value
        End Set
    End Property

    ''' <summary>
    ''' 子命令列表
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SubCmdList As List(Of ClassXmlSubCmd)
        Get
            Return subCmdListValue
        End Get
        Set(ByVal value As List(Of ClassXmlSubCmd))
            subCmdListValue = value
        End Set
    End Property

    ''' <summary>
    ''' 当只有主命令及多个子命令时，合并多个子命令成一个字符串
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CmdValues As String
        Get
            Return cmdValueValue
        End Get
        Set(ByVal value As String)
            cmdValueValue = value
        End Set
    End Property

    ''' <summary>
    ''' 用于将将子命令列表序列化输出
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        With Me
            Dim str As String = String.Empty
            ' Enums joined with & become their numbers, so SERIALINFO with COMM2 = "on" gives
            ' "17~1~on#", with "#" after every sub-command.
            str = Me.Cmd & "~"
            If Me.SubCmdList IsNot Nothing Then
                For Each xs As ClassXmlSubCmd In Me.SubCmdList
                    str += xs.ToString() & "#"
                Next
            End If
            Return str
        End With

    End Function

    ''' <summary>
    ''' 将字符串反序列化给子命令列表
    ''' </summary>
    ''' <param name="recStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FromStr(ByVal recStr As String) As Boolean
        Try
            ' The first "#" segment containing a "~" sets Cmd from the text before it; the rest of
            ' that segment and each later segment are sub-commands. Parsed sub-commands are added
            ' after the existing ones.
            Dim a() As String = recStr.Split("#")
            Dim gotCmd As Boolean = False
            For Each b As String In a
                If (b.Length > 0) Then
                    Dim c() As String = b.Split(New Char() {"~"c}, 2)
                    ' A segment without "~" is dropped without notice.
                    If (c.Length > 1) Then
                        Dim n As Integer = 0
                        If gotCmd Then
                            c = New String() {b}
                        Else
                            gotCmd = True
                            ' Visual Basic's implicit conversion turns this text into the enum, so
                            ' it must be the number ToString wrote. Any other text throws, and the
                            ' method returns False.
                            Me.Cmd = c(n) : n += 1
                        End If
                        While n < c.Length
                            If c(n).Length > 0 Then
                                Dim xxs As New ClassXmlSubCmd()
                                If xxs.FromStr(c(n)) Then
                                    Me.SubCmdList.Add(xxs)
                                End If
                            End If
                            n += 1
                        End While
                    End If
                End If
            Next
            ' Returns True even when nothing was parsed, for example for an empty string or for
            ' text with no "~".
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "XMLCmd_FromStr")
        End Try

        Return False
    End Function
End Class

''' <summary>
''' Xml SubCommand子命令类
''' </summary>
''' <remarks></remarks>
Public Class ClassXmlSubCmd
    Private CmdValueValue As String
    Private subCmdValue As EnumXMLSubCommand

    Public Sub New()
    End Sub

    Public Sub New(ByVal cmd As EnumXMLSubCommand, ByVal value As String)
        CmdValue = value
        SubCmd = cmd
    End Sub

    ''' <summary>
    ''' 子命令取值[节点值]
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CmdValue As String
        Get
            Return CmdValueValue
        End Get
        Set(ByVal value As String)
            CmdValueValue = value
        End Set
    End Property

    ''' <summary>
    ''' 子命令 [节点名称]
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SubCmd As EnumXMLSubCommand
        Get
            Return subCmdValue
        End Get
        Set(ByVal value As EnumXMLSubCommand)
            subCmdValue = value
        End Set
    End Property

    ''' <summary>
    ''' 用于将子命令序列化输出
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        ' Uses the same numeric form as the main command, so COMM2 with "on" gives "1~on". A value
        ' containing "~" or "#" does not come back intact through FromStr.
        Return Me.SubCmd & "~" & Me.CmdValue
    End Function

    ''' <summary>
    ''' 将字符串反序列化到变量
    ''' </summary>
    ''' <param name="recStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FromStr(ByVal recStr As String) As Boolean
        Try
            If Not recStr.Contains("~") Then
                Return False
            End If
            ' The split happens at every "~" and only the first two parts are kept, so "0~a~b"
            ' yields the value "a".
            Dim a() As String = recStr.Split("~")
            If a.Length() < 2 Then
                Return False
            End If

            ' The text is converted from a number as in ClassXmlCmd.FromStr. Non-numeric text
            ' throws, is logged, and the method returns False.
            Me.SubCmd = a(0)
            Me.CmdValue = a(1)

            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "XMLSubCmd_FromStr")
        End Try

        Return False
    End Function
End Class
