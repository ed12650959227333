' Builds a GPS99 XML message for one vehicle position from a ClassSendMsg through ClassXFXMLOpr.
' It comes in two variants that differ in how the heading is transformed and how the status code
' is chosen. Both pad the phone number to 11 digits, use it as the plate when vno is empty, add
' longitude, latitude, heading and speed, and take the CLZT status code from GetStatusString.
' ConvertForGaldaRexBytes wraps the first variant as UTF-8 bytes. Any exception is logged and
' gives an empty string.
Namespace XFGPSConvert
Public Class ClassXFGPSConvert
    ''' <summary>
    ''' Members are numbered from 0 in declaration order. They are used only as input to
    ''' GetStatusString; the number itself is never sent.
    ''' </summary>
    Private Enum EnumStatus As Byte
        通知 = 0
        待命
        出动
        途中
        [到场]
        出水
        停水
        返队
        执勤
        驻防
        训练
        加油
        试车
        验收
        公务
        故障
        修理
        保养
        报废
        其他
    End Enum
    Public Function ConvertForGaldaRex(ByVal sm As ClassSendMsg, vno As String, sjh As String) As String
        Try

            Dim X As Short

            Dim m_statusStr As String
            Dim xmlOpr As New ClassXFXMLOpr
            xmlOpr.Add(EnumXFXMLCommand.MsgType, "GPS99")
            xmlOpr.Add(EnumXFXMLCommand.MsgSendTime, Now)
            ' Left-pads with zeros: "12345" becomes "00000012345". Longer values are kept as they
            ' are. A Nothing sjh throws here and the method returns an empty string.
            If sjh.Length < 11 Then
                sjh = Strings.StrDup(11 - sjh.Length, "0") + sjh
            End If
            xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.SJHM, sjh)
            ' Runs after padding, so an empty plate takes the padded number.
            If vno.Length = 0 Then vno = sjh
            xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.CPH, vno)

            xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.X, sm.MyRecLongtitude)
            xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.Y, sm.MyRecLatitude)
            X = sm.MyRecAngel
            ' Mirrors and shifts the angle: 0 gives 90, 90 gives 0, 180 gives 270, 270 gives 180,
            ' and 360 gives 90 like 0. Inputs from 0 to 359 give 0 to 359.
            X = (360 - X + 90) Mod 360
            xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.FX, X)
            xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.SD, sm.MyRecSpeed)
            m_statusStr = ""
            ' Load state 正转 sends the code for 到场, 反转 the code for 出水, and 停转 the code for 返队.
            Select Case sm.IsLoadOn
                Case EnumLoadOnState.正转
                    m_statusStr = Me.GetStatusString(EnumStatus.[到场])
                    xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.CLZT, m_statusStr)
                Case EnumLoadOnState.反转
                    m_statusStr = Me.GetStatusString(EnumStatus.出水)
                    xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.CLZT, m_statusStr)

                Case EnumLoadOnState.停转
                    m_statusStr = Me.GetStatusString(EnumStatus.返队)
                    xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.CLZT, m_statusStr)
                Case Else
                    ' Any other load state still adds a CLZT element, with an empty value.
                    xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.CLZT, m_statusStr) '状态
            End Select


            Return xmlOpr.GetString
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassXFGPSConvert")
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Logs the XML only when writeFile is True. A failed conversion still returns bytes, encoded
    ''' from an empty string, so the result is an empty array.
    ''' </summary>
    Public Function ConvertForGaldaRexBytes(ByVal sm As ClassSendMsg, vno As String, sjh As String, writeFile As Boolean) As Byte()
        Dim str As String = ConvertForGaldaRex(sm, vno, sjh)
        If writeFile Then My.Application.Log.WriteEntry(str)

        Return System.Text.Encoding.UTF8.GetBytes(str)
    End Function

    Public Function Convert(ByVal sm As ClassSendMsg, vno As String, sjh As String) As String
        Try

            Dim X As Short

            Dim m_statusStr As String
            Dim xmlOpr As New ClassXFXMLOpr
            xmlOpr.Add(EnumXFXMLCommand.MsgType, "GPS99")
            xmlOpr.Add(EnumXFXMLCommand.MsgSendTime, Now)
            If sjh.Length < 11 Then
                sjh = Strings.StrDup(11 - sjh.Length, "0") + sjh
            End If
            xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.SJHM, sjh)
            If vno.Length = 0 Then vno = sjh
            xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.CPH, vno)

            xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.X, sm.MyRecLongtitude)
            xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.Y, sm.MyRecLatitude)
            X = sm.MyRecAngel
            ' This rotates back by 90 without mirroring, unlike ConvertForGaldaRex: 0 gives 270,
            ' 91 gives 1, 180 gives 90, and 90 gives 360. The range is therefore 1 to 360.
            If X > 90 Then
                X -= 90
            Else
                X += 270
            End If
            xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.FX, X)
            xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.SD, sm.MyRecSpeed)
            m_statusStr = ""
            ' The load state takes priority: 正转 sends 到场 even when the power state is 点火. 点火 is
            ' checked only otherwise. When neither applies, no CLZT element is added, unlike
            ' ConvertForGaldaRex, which adds an empty one.
            If sm.IsLoadOn = EnumLoadOnState.正转 Then
                m_statusStr = Me.GetStatusString(EnumStatus.[到场])
                xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.CLZT, m_statusStr)
            ElseIf sm.IsPowerOn = EnumIsPowerOn.点火 Then
                m_statusStr = Me.GetStatusString(EnumStatus.出水)
                xmlOpr.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.CLZT, m_statusStr)

            Else
                m_statusStr = ""
            End If

            Return xmlOpr.GetString
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassXFGPSConvert")
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Maps a status to the two- or four-digit code string sent in CLZT. Each of the twenty enum
    ''' members has a case, so the empty default is returned only for a value outside the members.
    ''' </summary>
    Private Function GetStatusString(ByVal status As EnumStatus) As String
        Dim str As String = String.Empty

        Select Case status
            Case EnumStatus.保养
                str = "0902"
            Case EnumStatus.报废
                str = "10"
            Case EnumStatus.出动
                str = "03"
            Case EnumStatus.出水
                str = "0303"
            Case EnumStatus.待命
                str = "02"
            Case EnumStatus.[到场]
                str = "0302"
            Case EnumStatus.返队
                str = "0305"
            Case EnumStatus.公务
                str = "08"
            Case EnumStatus.故障
                str = "09"
            Case EnumStatus.加油
                str = "05"
            Case EnumStatus.其他
                str = "99"
            Case EnumStatus.试车
                str = "06"
            Case EnumStatus.停水
                str = "0304"
            Case EnumStatus.通知
                str = "01"
            Case EnumStatus.途中
                str = "0301"
            Case EnumStatus.修理
                str = "0901"
            Case EnumStatus.训练
                str = "04"
            Case EnumStatus.验收
                str = "07"
            Case EnumStatus.执勤
                str = "0306"
            Case EnumStatus.驻防
                str = "0307"
        End Select


        Return str
    End Function
End Class
End Namespace
