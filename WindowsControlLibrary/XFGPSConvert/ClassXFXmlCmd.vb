Namespace XFGPSConvert
    ''' <summary>
    ''' 象棋机30命令类
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClassXFXmlCmd
        ''' <summary>
        ''' Holds one main command. With the three-argument constructor, its sub-commands are kept
        ''' in SubCmdList. With the two-argument constructor, only CmdValues is set and SubCmdList
        ''' is Nothing.
        ''' </summary>
        Private cmdValue As EnumXFXMLCommand
        Private subCmdListValue As List(Of ClassXFXmlSubCmd) = New List(Of ClassXFXmlSubCmd)
        Private cmdValueValue As String

        Public Sub New(ByVal mainCmd As EnumXFXMLCommand, ByVal subCmd As EnumXFXMLSubCommand, ByVal subCmdValue As String)
            Cmd = mainCmd
            Dim xs As New ClassXFXmlSubCmd(subCmd, subCmdValue)
            SubCmdList.Add(xs)
        End Sub

        ''' <summary>
        ''' This is the value-only form. SubCmdList becomes Nothing, so code that loops over
        ''' SubCmdList or adds to it has to check for Nothing first.
        ''' </summary>
        Public Sub New(ByVal mainCmd As EnumXFXMLCommand, ByVal subCmdValue As String)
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
        Public Property Cmd As EnumXFXMLCommand
            Get
                Return cmdValue
            End Get
            Set(ByVal value As EnumXFXMLCommand)
                cmdValue = value
            End Set
        End Property

        ''' <summary>
        ''' 子命令列表
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SubCmdList As List(Of ClassXFXmlSubCmd)
            Get
                Return subCmdListValue
            End Get
            Set(ByVal value As List(Of ClassXFXmlSubCmd))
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
                ' Enums join a string as their numbers. IMGDATA with IMGDECODERAW and value "abc"
                ' gives "23~7~abc#", and every sub-command ends with "#".
                str = Me.Cmd & "~"
                If Me.SubCmdList IsNot Nothing Then
                    For Each xs As ClassXFXmlSubCmd In Me.SubCmdList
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
                ' The first "#" segment that contains a "~" sets Cmd from the text before it; the
                ' rest of that segment and each later segment are sub-commands. Sub-commands
                ' already in the list are kept, and parsed ones are added after them.
                Dim a() As String = recStr.Split("#")
                Dim gotCmd As Boolean = False
                For Each b As String In a
                    If (b.Length > 0) Then
                        Dim c() As String = b.Split(New Char() {"~"c}, 2)
                        If (c.Length > 1) Then
                            Dim n As Integer = 0
                            If gotCmd Then
                                c = New String() {b}
                            Else
                                gotCmd = True
                                ' The text becomes the enum through implicit numeric conversion. A
                                ' non-numeric field throws, is logged and makes the result False.
                                ' Entries added before that point stay in the list.
                                Me.Cmd = c(n) : n += 1
                            End If
                            While n < c.Length
                                ' Empty fields, such as the one between "~~", are skipped.
                                If c(n).Length > 0 Then
                                    Dim xxs As New ClassXFXmlSubCmd()
                                    Dim bb As Boolean = xxs.FromStr(c(n))
                                    If bb Then
                                        Me.SubCmdList.Add(xxs)
                                    End If
                                End If
                                n += 1
                            End While
                        End If
                    End If
                Next
                Return True
            Catch ex As Exception
                ' A Nothing recStr also ends here and returns False.
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "XMLCmd_FromStr")
            End Try

            Return False
        End Function
    End Class

    ''' <summary>
    ''' 象棋机30子命令类
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClassXFXmlSubCmd
        Private CmdValueValue As String
        Private subCmdValue As EnumXFXMLSubCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmd As EnumXFXMLSubCommand, ByVal value As String)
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
        Public Property SubCmd As EnumXFXMLSubCommand
            Get
                Return subCmdValue
            End Get
            Set(ByVal value As EnumXFXMLSubCommand)
                subCmdValue = value
            End Set
        End Property

        ''' <summary>
        ''' 用于将子命令序列化输出
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function ToString() As String
            ' This uses the same numeric form as the main command, so IMGDECODERAW with "abc"
            ' gives "7~abc". FromStr splits on "~" and "#", so a value containing either does not
            ' come back intact.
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
                ' Only the first two fields are used. "0~a~b" yields the value "a", and the rest
                ' is dropped.
                Dim a() As String = recStr.Split("~")
                If a.Length() < 2 Then
                    Return False
                End If

                ' Implicit numeric conversion. A non-numeric first field throws, is logged, and
                ' the result is False.
                Me.SubCmd = a(0)
                Me.CmdValue = a(1)

                Return True
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "XMLSubCmd_FromStr")
            End Try

            Return False
        End Function
    End Class
End Namespace
