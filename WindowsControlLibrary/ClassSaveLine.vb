' Sends a map line out as compressed text packets and reassembles lines received the same way. On
' the sending side, BatchSaveSingleLine thins the line's points and passes each kept point to
' SaveLine, which converts it through the GetParse event. It then zips the text and raises
' SaveLineBegin, one SaveLineProcess per 512-character packet, and SaveLineEnd. On the receiving
' side, BatchRecSaveLine keeps one lnSaveList entry per line name from "begin" to "end", collects
' "list" chunks into it, then unzips them and raises recLineEnd. Errors are logged rather than
' thrown.
Imports WindowsControlLibrary.Mapx
Public Class ClassSaveLine
    ''' <summary>
    ''' Lines being received, at most one entry per infoName; an entry is removed when its "end"
    ''' message arrives.
    ''' </summary>
    Dim lnSaveList As New List(Of MMLine)
    Event SaveLineBegin(ByVal o As Object, ByVal para As String)
    Event SaveLineProcess(ByVal o As Object, ByVal para As String)
    Event SaveLineEnd(ByVal o As Object, ByVal para As String, ByVal ml As MMLine)

    ''' <summary>
    ''' Handlers must write x1 and y1 for the given point; with no handler both stay 0, and SaveLine
    ''' then outputs twice the input coordinates.
    ''' </summary>
    Event GetParse(ByVal o As Object, ByVal x As Double, ByVal y As Double, ByRef x1 As Double, ByRef y1 As Double)

    ''' <summary>
    ''' Nothing is raised when infoName is empty or when no point survives the thinning.
    ''' </summary>
    Public Sub BatchSaveSingleLine(ByVal mml As MMLine)
        Try
            If mml.infoName.Length > 0 Then
                Dim latLngString As String = String.Empty
                Dim i As Integer = 1
                Dim tmpPts As New MMLine
                Dim pts As MMapPoint() = mml.GetPts

                ' The loop starts at index 1, and that point is always kept; later interior points
                ' are kept only where the path turns, and the last point is always kept.
                While i < pts.Length
                    ' A failing point is logged and skipped, and the loop goes on to the next one.
                    Try
                        Select Case i
                            Case 1
                                SaveLine(pts(i), latLngString, tmpPts)
                            Case Else
                                Dim p0 As MMapPoint = pts(i - 1)
                                Dim p2 As MMapPoint = pts(i)
                                Dim p3 As MMapPoint = If(i < pts.Length - 1, pts(i + 1), pts(i))
                                ' For an interior point whose X differs from its predecessor's: on
                                ' a sloped segment it is kept when the GetK values of the incoming
                                ' and outgoing segments differ, and on a horizontal segment it is
                                ' kept when the next point leaves that Y.
                                If p2.X <> p0.X And i < pts.Length - 1 Then
                                    'x方向
                                    If p2.Y <> p0.Y Then
                                        Dim k1 As Double = GetK(p0, p2)
                                        Dim k2 As Double = GetK(p2, p3)
                                        If k1 <> k2 Then
                                            SaveLine(p2, latLngString, tmpPts)
                                        End If
                                    Else
                                        If p3.Y <> p2.Y Then
                                            SaveLine(p2, latLngString, tmpPts)
                                        End If
                                    End If
                                Else
                                    ' Same X as the predecessor, or the last point: for
                                    ' (5,0),(5,1),(5,2),(5,3) only (5,1) and (5,3) are kept.
                                    If i < pts.Length - 1 Then
                                        If p3.X <> p2.X Then
                                            SaveLine(p2, latLngString, tmpPts)
                                        End If
                                    Else
                                        SaveLine(p2, latLngString, tmpPts)
                                    End If
                                End If
                        End Select
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "保存线ToolStripMenuItem_Click1")
                    End Try
                    i = i + 1
                End While

                If latLngString <> String.Empty Then
                    tmpPts.infoName = mml.infoName
                    tmpPts.lineWidth = mml.lineWidth
                    tmpPts.lineColor = mml.lineColor
                    tmpPts.isVisible = mml.isVisible
                    tmpPts.lineType = mml.lineType
                    tmpPts.points = latLngString
                    tmpPts.DisplayContent = mml.DisplayContent
                    tmpPts.IsShowAll = mml.IsShowAll

                    ' Packets are 512 characters, rounding up, so 1100 zipped characters give 3
                    ' packets of 512, 512 and 76.
                    Dim zt As String = ModuleZip.Zip(latLngString)
                    Dim iPacketCount As Integer = zt.Length \ 512
                    If zt.Length Mod 512 <> 0 Then
                        iPacketCount = iPacketCount + 1
                    End If
                    RaiseEvent SaveLineBegin(tmpPts, tmpPts.infoName & "," & iPacketCount)

                    i = 0
                    Dim j As Integer = 1
                    ' j is the 1-based Mid position of the next unsent character, and the last
                    ' packet takes whatever remains.
                    While i < iPacketCount
                        Dim packet As String = String.Empty
                        If i = iPacketCount - 1 Then
                            Dim restLen As Integer = zt.Length - j + 1
                            If restLen <> 0 Then
                                packet = Mid(zt, j, restLen)
                            End If
                        Else
                            packet = Mid(zt, j, 512)
                        End If

                        RaiseEvent SaveLineProcess(tmpPts, tmpPts.infoName & "," & i & "," & packet)

                        j = j + packet.Length
                        i = i + 1
                    End While
                    RaiseEvent SaveLineEnd(tmpPts, tmpPts.infoName & "," & iPacketCount & "," & tmpPts.ToStringRoadPointsForTrans, tmpPts)

                    latLngString = String.Empty
                    tmpPts.ClearPts()
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "保存线ToolStripMenuItem_Click2")
        End Try

    End Sub
    ''' <summary>
    ''' Appends the converted point to latLngString as "x//y*" with five decimals and adds it to
    ''' tmpPts. The result mirrors the GetParse output around the input: X=100 with x1=100.3 gives
    ''' 99.7.
    ''' </summary>
    Public Sub SaveLine(ByVal p1 As MMapPoint, ByRef latLngString As String, ByRef tmpPts As MMLine)
        Try
            Dim x As Double
            Dim y As Double
            Dim x1 As Double
            Dim y1 As Double
            RaiseEvent GetParse(p1, p1.X, p1.Y, x1, y1)
            x = 2.0F * p1.X - x1
            y = 2.0F * p1.Y - y1
            latLngString = latLngString & x.ToString("f5") & "//" & y.ToString("f5") & "*"
            tmpPts.AddPt(New MMapPoint(x, y))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "保存线ToolStripMenuItem_Click1")
        End Try
    End Sub
    Public Event recLineEnd(ByVal o As Object, ByVal csn As Integer, ByVal lnName As String, ByVal tmp As String, ByVal mml As MMLine, ByVal itcp As TITCP)
    ''' <summary>
    ''' myStr(1) gives the message kind, myStr(2) a number converted to Integer (a non-numeric value
    ''' throws and is logged), and myStr(3) the line name.
    ''' </summary>
    Public Sub BatchRecSaveLine(ByVal myStr() As String, ByVal itcp As TITCP)
        Try
            Dim type As String = myStr(1)
            Dim csn As Integer = myStr(2)
            Select Case type
                ' A new "begin" replaces any unfinished entry of the same name, discarding its
                ' chunks.
                Case "begin"
                    Dim lnName As String = myStr(3)
                    Dim mml As New MMLine
                    With mml
                        .infoName = lnName
                    End With
                    Dim lnIndex As Integer = GetLnIndex(lnName)
                    If lnIndex = -1 Then
                        lnSaveList.Add(mml)
                    Else
                        lnSaveList.Item(lnIndex) = mml
                    End If

                Case "list"
                    Dim lnName As String = myStr(3)
                    Dim i As Integer = myStr(4)
                    Dim st As String = myStr(5)
                    Dim lnIndex As Integer = GetLnIndex(lnName)
                    ' Chunks for a name with no open entry are ignored.
                    If lnIndex <> -1 Then
                        lnSaveList.Item(lnIndex).AddRecLineStr(i, st)
                    End If

                Case "end"
                    Dim lnName As String = myStr(3)
                    Dim tmpll As New MMLine
                    ' The line's attributes are read from message fields starting at index 5.
                    tmpll.FromStrForTrans(myStr, 5)
                    Dim index As Integer = GetLnIndex(lnName)
                    ' If no entry has this name, Item(-1) throws and the Catch logs and drops the
                    ' message.
                    Dim s As String = lnSaveList.Item(index).GetLnStr()
                    Dim zipFlag As Boolean
                    Dim tmp As String = ModuleZip.UnZip(s, zipFlag)
                    ' recLineEnd fires only when UnZip leaves zipFlag False. The entry is looked
                    ' up again after the handlers have run and is removed either way.
                    If zipFlag = False Then
                        RaiseEvent recLineEnd(myStr, csn, lnName, tmp, tmpll, itcp)
                    End If
                    index = GetLnIndex(lnName)
                    lnSaveList.RemoveAt(index)
            End Select

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRecSaveLine")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the index of the first non-Nothing entry whose infoName equals lnName, or -1 when
    ''' there is none.
    ''' </summary>
    Private Function GetLnIndex(ByVal lnName As String) As Integer
        Try
            Dim lnIndex As Integer = 0
            While lnIndex < lnSaveList.Count
                If Not lnSaveList(lnIndex) Is Nothing Then
                    If lnSaveList(lnIndex).infoName = lnName Then
                        Return lnIndex
                    End If
                End If
                lnIndex += 1
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLnIndex")
        End Try
        Return -1
    End Function
End Class
