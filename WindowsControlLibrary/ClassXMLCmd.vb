''' <summary>
''' Turns a command code plus a list of subcommand code/value pairs into a "~" and "#" delimited
''' string and parses such a string back. ClassXmlCmd.ToString writes the command's integer code and
''' "~", then each ClassXmlSubCmd.ToString followed by "#". FromStr reverses this, taking the
''' command code from the first non-empty piece and building subcommands from the rest through
''' ClassXmlSubCmd.FromStr. Parsed subcommands are appended to whatever SubCmdList already holds.
''' </summary>
Public Class ClassXmlCmd
    Public Sub New(mainCmd As EnumXMLCommand, subCmd As EnumXMLSubCommand, subCmdValue As String)
        Cmd = mainCmd
        Dim tempSubCmd As New ClassXmlSubCmd(subCmd, subCmdValue)
        SubCmdList.Add(tempSubCmd)
    End Sub
    Public Property Cmd As EnumXMLCommand
    Public Property SubCmdList As New List(Of ClassXmlSubCmd)
    Public Overrides Function ToString() As String
        Dim tempReturn As String = String.Empty
        ' For Cmd 5 with one subcommand (3, "abc") the result is "5~3~abc#".
        tempReturn = CInt(Cmd) & "~"
        For Each isubCmd In SubCmdList
            tempReturn &= isubCmd.ToString & "#"
        Next
        Return tempReturn
    End Function
    Public Function FromStr(recStr As String) As Boolean
        Try
            Dim tempStrArray = recStr.Split({CChar("#")})
            Dim isFirstItem = True
            For Each itemStr In tempStrArray
                If itemStr.Length > 0 AndAlso Not isFirstItem Then
                    Dim tempSubCmd As New ClassXmlSubCmd
                    If tempSubCmd.FromStr(itemStr) Then
                        SubCmdList.Add(tempSubCmd)
                    End If
                ElseIf itemStr.Length > 0 Then
                    isFirstItem = False
                    ' The limit of two parts keeps the first subcommand intact, so "5~3~abc"
                    ' splits into "5" and "3~abc".
                    Dim temp2Str = itemStr.Split({CChar("~")}, 2)
                    If temp2Str.Length > 1 Then
                        Dim tempIndex = 0
                        ' Non-numeric text makes CInt throw, which is logged and returns False,
                        ' leaving Cmd and any entries added so far in place.
                        Cmd = CInt(temp2Str(tempIndex))
                        tempIndex += 1
                        While tempIndex < temp2Str.Length
                            If temp2Str(tempIndex).Length > 0 Then
                                Dim tempXmlCmd As New ClassXmlSubCmd
                                ' Subcommands that fail to parse are skipped, and the method still
                                ' returns True.
                                If tempXmlCmd.FromStr(temp2Str(tempIndex)) Then
                                    SubCmdList.Add(tempXmlCmd)
                                End If
                            End If
                            tempIndex += 1
                        End While
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, diagnostics.TraceEventType.Critical, "XMLCmd_FromStr")
        End Try
        Return False
    End Function
End Class

Public Class ClassXmlSubCmd
    Public Sub New()
    End Sub
    Public Sub New(cmd As EnumXMLSubCommand, value As String)
        CmdValue = value
        SubCmd = cmd
    End Sub
    Public Property CmdValue As String

    Public Property SubCmd As EnumXMLSubCommand

    Public Overrides Function ToString() As String
        Return CInt(SubCmd) & "~" & CmdValue
    End Function
    Public Function FromStr(recStr As String) As Boolean
        Try
            If Not recStr.Contains("~") Then
                Return False
            End If

            Dim tempCmdStr = recStr.Split({CChar("~")})

            If tempCmdStr.Length < 2 Then
                Return False
            End If

            ' Only the first two parts are used, so for "3~abc" SubCmd becomes 3 and CmdValue
            ' becomes "abc".
            SubCmd = CInt(tempCmdStr(0))
            CmdValue = tempCmdStr(1)

            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, diagnostics.TraceEventType.Critical, "XMLSubCmd_FromStr")
        End Try
        Return False
    End Function
End Class
