Imports System.Xml.Serialization

Namespace Mapx

    ''' <summary>
    ''' Holds a line or region as a set of distinct points plus the straight segments between
    ''' consecutive ones. The points setter and AddPt build both step by step, the geometry queries
    ''' read them, and ToStringRoadPointsForTrans and FromStrForTrans turn the object into and out
    ''' of a comma-separated string.
    ''' </summary>
    Public Class MMLine

        Public Property centerY() As Decimal
        Public Property centerX() As Decimal

        Public Property DbOprState As EnumDatabaseOprState
        ''' <summary>
        ''' The constructor overwrites this initial value with the current time.
        ''' </summary>
        Public Property createDate As DateTime = Nothing

        Public Property infoType As EnumMapxObjectType

        Public Property csn As Integer
        Private pointsValue As String

        ''' <summary>
        ''' The raw string is always stored, but only a string that contains "//" is parsed. Points
        ''' are separated by "*" and each is written "x//y", so "1.5//2*3//4*" yields (1.5, 2) and
        ''' (3, 4), and the empty last piece is skipped.
        ''' </summary>
        Public Property points As String
            Get
                Return pointsValue
            End Get
            Set(value As String)
                pointsValue = value
                Try
                    ' For Nothing, or for a string without "//", the earlier points and segments
                    ' are left as they were.
                    If value Is Nothing Then Exit Property
                    If Not value.Contains("//") Then Exit Property
                    Dim ptStrs() As Char = {"*"c}
                    Dim oneptStrs() As String = value.Split(ptStrs)
                    Dim ptSplit() As Char = {"/"c}
                    Dim pt As String
                    Dim ptary() As String
                    Dim tx As Single
                    Dim ty As Single
                    ' Clearing first makes each parsed assignment replace the previous geometry
                    ' rather than add to it.
                    pts.Clear()
                    MMSubLineListValue.Clear()
                    For Each pt In oneptStrs
                        Try
                            ptary = pt.Split(ptSplit, StringSplitOptions.RemoveEmptyEntries)
                            If ptary.Length >= 2 Then
                                ' Both coordinates must parse, and a piece with a bad coordinate
                                ' is skipped without affecting the others.
                                If Single.TryParse(ptary(0), tx) And Single.TryParse(ptary(1), ty) Then
                                    Dim mtx As New MMapPoint(CSng(ptary(0)), CSng(ptary(1)))
                                    Dim myPair As New KeyValuePair(Of Single, Single)(mtx.X, mtx.Y)
                                    ' A repeated coordinate pair is ignored and prePt does not
                                    ' move, so points A, B, A, C give segments A-B and B-C.
                                    If Not pts.ContainsKey(myPair) Then
                                        pts.Add(myPair, mtx)
                                        '在添加点的过程中， 如果点数大于等于2， 则添加一条段
                                        If pts.Count > 1 Then
                                            Dim ln As New MMSubLine
                                            ln.P1 = prePt
                                            ln.P2 = mtx
                                            ' Segment numbers are the count before adding, so they
                                            ' run 0, 1, 2 in point order.
                                            ln.LnSN = MMSubLineListValue.Count
                                            MMSubLineListValue.Add(ln.LnSN, ln)
                                        End If
                                        prePt = mtx

                                    End If
                                End If

                            End If
                        Catch ex As Exception
                            ' A failing piece is logged, and the loop goes on with the next one.
                            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertRoadPointsToPTSArray1")
                        End Try

                    Next


                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertRoadPointsToPTSArray")
                End Try
            End Set
        End Property

        Public Property sn() As Integer

        ''' <summary>
        ''' 1-->主路  2-->街道  3-->居民地点  4-->大楼 5--> 边界-->10
        ''' </summary>
        <XmlElement(ElementName:="type")> _
        Public Property lineType() As Integer

        ''' <summary>
        ''' 地址名称
        ''' </summary>
        <XmlElement(ElementName:="name")> _
        Public Property infoName() As String

        ''' <summary>
        ''' 线的宽度
        ''' </summary>
        <XmlElement(ElementName:="width")> _
        Public Property lineWidth() As Integer

        ''' <summary>
        ''' 颜色
        ''' </summary>
        <XmlIgnore()>
        Public Property lineColor() As System.Drawing.Color

        ''' <summary>
        ''' XML carries the colour as this ARGB integer under "color" because the serializer ignores
        ''' lineColor, and setting this value rebuilds lineColor.
        ''' </summary>
        <XmlElement(ElementName:="color")> _
        Public Property LineColorInt() As Integer
            Get
                Return lineColor.ToArgb
            End Get
            Set(value As Integer)
                lineColor = System.Drawing.Color.FromArgb(value)
            End Set
        End Property


        ''' <summary>
        ''' 是否可见
        ''' </summary>
        <XmlElement(ElementName:="visible")> _
        Public Property isVisible() As Boolean

        Private displayContentValue As String
        Public Property DisplayContent As String
            Get
                Return displayContentValue
            End Get
            Set(value As String)
                ' ASCII semicolons and commas become full-width ones, so the content cannot add
                ' fields to the comma-separated transfer string.
                value = value.Replace(";", "；")
                value = value.Replace(",", "，")

                displayContentValue = value
            End Set
        End Property
        Public Property IsShowAll As Boolean

        ''' <summary>
        ''' Reads only the first two "/"-separated entries of the raw string as X and Y, which fits
        ''' a single point such as "1.5//2". Fewer than two entries returns Nothing.
        ''' </summary>
        Public Function GetPointFromPointstr() As MMapPoint
            Dim pt As New MMapPoint()
            Dim ptstr As String = Me.points
            Dim ptsigle() As Char = {"/"c}
            Dim ptary() As String = ptstr.Split(ptsigle, StringSplitOptions.RemoveEmptyEntries)
            If ptary.Length >= 2 Then
                pt.X = CType(ptary(0), Single)
                pt.Y = CType(ptary(1), Single)
                Return pt
            Else
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Segments are keyed by their number and kept in ascending order for the distance and
        ''' containment checks.
        ''' </summary>
        Private MMSubLineListValue As New SortedDictionary(Of Integer, MMSubLine)

        ''' <summary>
        ''' GetLnStr joins these pieces in ascending key order.
        ''' </summary>
        Private recLineDic As New SortedDictionary(Of Integer, String) '每段的位置信息

        '实际上一条线路由N条连续的直线组成,现用N+1个点描述这条线路
        '为了提高运行速度,采用在加入每个点的时候就计算当前点与上一个点组成
        '的子线段,并将坐标插入集合MMSubLineListValue的方法,这样可以避免在添加每个点
        '之后都要从头到尾循环所有点组成的线段的做法，将O（N2）转化为O（N）

        Private pts As New Dictionary(Of KeyValuePair(Of Single, Single), MMapPoint) '所有的点

        ''' <summary>
        ''' This is the last accepted point. It is read only once a second point exists, so its
        ''' initial empty value never becomes a segment end.
        ''' </summary>
        Private prePt As New MMapPoint() '前一个点

        ''' <summary>
        ''' The returned array is a copy, and callers treat its order as the path order.
        ''' </summary>
        Public Function GetPts() As MMapPoint()
            If pts.Count = 0 Then
                Return {}
            Else
                Dim tarr(pts.Count - 1) As MMapPoint
                pts.Values.CopyTo(tarr, 0)
                Return tarr
            End If
        End Function

        ''' <summary>
        ''' Follows the same rule as the points setter: a new coordinate pair is stored and, from
        ''' the second point on, joined to the previous one by a segment. A duplicate changes
        ''' nothing.
        ''' </summary>
        Public Sub AddPt(ByVal pt As MMapPoint)
            Dim myPair As New KeyValuePair(Of Single, Single)(pt.X, pt.Y)
            If Not pts.ContainsKey(myPair) Then
                pts.Add(myPair, pt)
                '在添加点的过程中， 如果点数大于等于2， 则添加一条段
                If pts.Count > 1 Then
                    Dim ln As New MMSubLine
                    ln.P1 = prePt
                    ln.P2 = pt
                    ln.LnSN = MMSubLineListValue.Count
                    MMSubLineListValue.Add(ln.LnSN, ln)
                End If
                prePt = pt
            End If
        End Sub


        ''' <summary>
        ''' Leaves recLineDic untouched, and the next added point starts a new path without a
        ''' segment.
        ''' </summary>
        Public Sub ClearPts()
            pts.Clear()
            MMSubLineListValue.Clear()
        End Sub
        ''' <summary>
        ''' The first string stored for a number wins, and later ones with the same number are
        ''' dropped.
        ''' </summary>
        Public Sub AddRecLineStr(ByVal recLnSN As Integer, ByVal recLnStr As String)
            With recLineDic
                If Not .ContainsKey(recLnSN) Then
                    .Add(recLnSN, recLnStr)
                End If
            End With
        End Sub
        ''' <summary>
        ''' Rebuilds points from the joined pieces. Each "*"-separated piece must split on "/" into
        ''' exactly three parts, as "x//y" does, giving X from the first part and Y from the third.
        ''' Only pts is filled, so no segments are added, and a conversion error stops the rest and
        ''' is logged.
        ''' </summary>
        Public Sub FinishAddRecLineStr()
            Try
                Dim lnstr = GetLnStr()
                Dim speStr() As Char = {"*"c}
                Dim onePts() As String = lnstr.Split(speStr)
                Dim pt As String
                For Each pt In onePts
                    Dim ptSpeStr() As Char = {"/"c}
                    Dim ptlist() As String = pt.Split(ptSpeStr)
                    If ptlist.Length = 3 Then
                        Dim mtx As New MMapPoint
                        mtx.MSet(CSng(ptlist(0)), CSng(ptlist(2)))
                        Dim myPair As New KeyValuePair(Of Single, Single)(mtx.X, mtx.Y)
                        If Not pts.ContainsKey(myPair) Then
                            pts.Add(myPair, mtx)
                        End If
                    End If
                Next
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "FinishAddRecLineStr")
            End Try
        End Sub

        Public Sub ClearRec()
            recLineDic.Clear()
        End Sub

        Public Sub ClearSubLines()
            MMSubLineListValue.Clear()
            pts.Clear()
        End Sub

        Private Class MMSubLine

            Public Property LnSN() As Integer

            Public Property P1() As MMapPoint

            Public Property P2() As MMapPoint

        End Class
        ''' <summary>
        ''' The collections are already empty when created, so the clears change nothing, and only
        ''' the creation time is set.
        ''' </summary>
        Public Sub New()
            MMSubLineListValue.Clear()
            recLineDic.Clear()
            pts.Clear()
            Me.createDate = DateAndTime.Now
        End Sub


        ''' <summary>
        ''' 获取线的点位图 pt*pt*pt
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetLnStr() As String
            ' No separator is added between pieces, so each piece must end with its own "*" for
            ' FinishAddRecLineStr to split them.
            Try
                Dim strbuf As New System.Text.StringBuilder
                For Each tstr In recLineDic.Values
                    strbuf.Append(tstr)
                Next
                Return strbuf.ToString
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLnStr")
            End Try
            Return String.Empty
        End Function


        ''' <summary>
        ''' 判断点是否在区域内
        ''' </summary>
        ''' <param name="p">测试点</param>
        ''' <returns>是否包含</returns>
        ''' <remarks></remarks>
        Public Function IsPointInPolyGon(ByVal p As MMapPoint) As Boolean
            ' Casts a ray upward from p and counts the edges it crosses, including the closing
            ' edge from the last point to the first through the Mod. An odd count means inside,
            ' and no points means no crossings and False.
            Try
                Dim cross As Integer = 0 '交点数
                Dim i As Integer = 0
                Dim allPts() As MMapPoint = GetPts()
                While i < allPts.Length
                    Dim pre As MMapPoint = allPts(i)
                    Dim [next] As MMapPoint = allPts((i + 1) Mod allPts.Length)

                    ' Vertical edges are skipped, which also keeps the division below from having
                    ' a zero denominator.
                    If pre.X = [next].X Then
                        i = i + 1
                        Continue While
                    End If

                    If p.X < Math.Min(pre.X, [next].X) Then
                        i = i + 1
                        Continue While
                    End If
                    ' p.X must lie in [min, max), so a ray through a shared vertex is counted once
                    ' when the path passes through it, and zero or two times when the path turns
                    ' back there.
                    If p.X >= Math.Max(pre.X, [next].X) Then
                        i = i + 1
                        Continue While
                    End If
                    ' For example, take the square (0,0), (2,0), (2,2), (0,2) and p = (1,1). The
                    ' bottom edge gives y = 0, the top edge gives y = 2 > 1 and both sides are
                    ' vertical, so cross = 1 and the point is inside.
                    Dim y As Double = (p.X - pre.X) * ([next].Y - pre.Y) / ([next].X - pre.X) + pre.Y
                    If y > CType(p.Y, Double) Then
                        cross = cross + 1
                    End If
                    i = i + 1
                End While
                Return CBool(IIf((cross Mod 2 = 1), True, False))
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsPointInPolyGon")
            End Try
            Return False

        End Function
        '返回一条线的Distance
        Public Function Distance() As Double
            ' Sums GetDistance over consecutive points in GetPts order, with no closing edge, and
            ' any error yields 0.
            Try
                Dim dis As Double = 0
                Dim allpts() As MMapPoint = GetPts()
                If allpts.Length = 0 Then
                    Return 0
                End If
                Dim preP As MMapPoint = allpts(0)
                For i As Integer = 1 To allpts.Length - 1
                    dis = dis + GetDistance(preP, allpts(i))
                    preP = allpts(i)
                Next
                Return dis
            Catch ex As Exception
            End Try
            Return 0
        End Function


        ''' <summary>
        ''' 判断点是否在直线上
        ''' </summary>
        ''' <param name="p">测试点</param>
        ''' <returns>是否在直线上</returns>
        ''' <remarks></remarks>
        Public Function IsContainsPoint(ByVal p As MMapPoint, ByVal distance As Single) As Boolean
            ' Returns True at the first segment that contains p or lies within the given distance.
            ' With no segments the result is False.
            For Each line In MMSubLineListValue.Values
                If IsPointInLine(p, line) Then Return True
                Dim myDistance As Double = GetPointToLineDistance(p, line)
                If myDistance <= distance Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' 获取点到线所在区域的距离，如果点在区域内，返回0，否则返回最近的线之间的距离
        ''' </summary>
        ''' <param name="p">测试点</param>
        ''' <returns>距离</returns>
        ''' <remarks></remarks>
        Public Function GetPointToRegionDistance(ByVal p As MMapPoint) As Double
            '将首尾点连接以闭合区域，区域内的点返回0
            Dim allpts() As MMapPoint = GetPts()
            If IsPointInPolyGon(p) Then
                Return 0
            End If
            Dim regionLines As New List(Of MMSubLine)(MMSubLineListValue.Values)
            ' Region edges are the stored segments plus a closing edge from the last point to the
            ' first when there are more than two points. Two points give only their one segment.
            If allpts.Length > 2 Then
                Dim closeLn As New MMSubLine
                closeLn.P1 = allpts(allpts.Length - 1)
                closeLn.P2 = allpts(0)
                closeLn.LnSN = regionLines.Count
                regionLines.Add(closeLn)
            End If
            If regionLines.Count = 0 Then
                ' -1 signals that there is no edge to measure against.
                Return -1
            End If
            Dim dbList As New List(Of Double)()
            For Each line In regionLines
                If IsPointInLine(p, line) Then
                    Return 0
                End If
                Dim myDistance As Double = GetPointToLineDistance(p, line)
                dbList.Add(myDistance)
            Next
            dbList.Sort()
            Return dbList.Item(0)
        End Function

        ''' <summary>
        ''' 获取点到直线的距离，如果点在直线上，则返回0
        ''' </summary>
        ''' <param name="p">测试点</param>
        ''' <returns>距离</returns>
        ''' <remarks></remarks>
        Public Function GetPointToLineDistance(ByVal p As MMapPoint) As Double
            ' Unlike the region version, no closing edge is added, and -1 means there are no
            ' segments.
            If MMSubLineListValue.Count = 0 Then
                Return -1
            End If
            Dim dbList As New List(Of Double)()
            For Each line In MMSubLineListValue.Values
                If IsPointInLine(p, line) Then
                    Return 0
                End If
                Dim myDistance As Double = GetPointToLineDistance(p, line)
                dbList.Add(myDistance)
            Next
            dbList.Sort()
            Return dbList.Item(0)
        End Function

        ''' <summary>
        ''' 获取点到段的距离，如果点在线上，按照原理讲返回0
        ''' </summary>
        ''' <param name="p">测试点</param>
        ''' <param name="line">测试段</param>
        ''' <returns>距离</returns>
        ''' <remarks></remarks>
        Private Function GetPointToLineDistance(ByVal p As MMapPoint, ByVal line As MMSubLine) As Double
            If IsPointInLine(p, line) Then
                Return 0
            End If
            '获取点到直线的垂点
            '如果垂点在线上，返回垂线的距离
            Dim preP As MMapPoint = GetPToLinePoint(p, line)
            Dim myDistance As Double = GetDistance(preP, p)
            '如果垂点不在线上，返回测试点到两端点中的最近距离
            If (preP.X - line.P1.X) * (line.P2.X - preP.X) >= 0 And (preP.Y - line.P1.Y) * (line.P2.Y - preP.Y) >= 0 Then
                Return myDistance
            Else
                Dim myDistance1 As Double = GetDistance(line.P1, p)
                Dim myDistance2 As Double = GetDistance(line.P2, p)
                Return CDbl(IIf((myDistance1 > myDistance2), myDistance2, myDistance1))
            End If
        End Function

        ''' <summary>
        ''' 获取点到直线的垂点
        ''' </summary>
        ''' <param name="p">测试点</param>
        ''' <param name="line">测试线</param>
        ''' <returns>垂点坐标</returns>
        ''' <remarks></remarks>
        Private Function GetPToLinePoint(ByVal p As MMapPoint, ByVal line As MMSubLine) As MMapPoint
            ' The segment's line is y = kx + b and the perpendicular through p is x + ky = c, and
            ' solving both gives x = (c - kb)/(k^2 + 1). For example, k = 1, b = 0 and p = (2,0)
            ' give c = 2, x = 1 and foot (1,1).
            Dim k As Single = GetK(line.P1, line.P2)
            Dim b As Single = line.P1.Y - k * line.P1.X
            Dim c As Single = p.X + k * p.Y
            Dim x As Single = CSng((c - k * b) / (Math.Pow(k, 2) + 1))
            Dim preP As New MMapPoint()
            With preP
                .MSet(x, k * x + b)
            End With
            Return preP
        End Function

        ''' <summary>
        ''' 判断点是否在线段上
        ''' </summary>
        ''' <param name="p">测试点</param>
        ''' <param name="line">测试线段</param>
        ''' <returns>是否在线上</returns>
        ''' <remarks></remarks>
        Private Function IsPointInLine(ByVal p As MMapPoint, ByVal line As MMSubLine) As Boolean
            '如果线段平行于y轴
            If line.P1.X = line.P2.X And line.P1.X = p.X Then
                ' Both orders of the endpoints are tested, so P1 may lie above or below P2.
                If p.Y >= line.P1.Y And p.Y <= line.P2.Y Then
                    Return True
                End If
                If p.Y <= line.P1.Y And p.Y >= line.P2.Y Then
                    Return True
                End If
            ElseIf line.P1.Y = line.P2.Y And line.P1.Y = p.Y Then
                If p.X >= line.P1.X And p.X <= line.P2.X Then
                    Return True
                End If
                If p.X <= line.P1.X And p.X >= line.P2.X Then
                    Return True
                End If
            End If
            ' The general case is also reached when the axis-parallel tests fail. The slopes P1-p
            ' and p-P2 must be exactly equal as Single values and p must lie in the segment's
            ' bounding box, and near misses return False so callers fall back to a distance.
            Dim k1 As Single = GetK(line.P1, p)
            Dim k2 As Single = GetK(p, line.P2)
            If k1 = k2 AndAlso p.X >= Math.Min(line.P1.X, line.P2.X) AndAlso p.X <= Math.Max(line.P1.X, line.P2.X) AndAlso p.Y >= Math.Min(line.P1.Y, line.P2.Y) AndAlso p.Y <= Math.Max(line.P1.Y, line.P2.Y) Then
                Return True
            End If
            Return False
        End Function


        ''' <summary>
        ''' 转换为只包含道路信息的传输类型字符串
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ToStringRoadPointsForTrans() As String
            Try
                Dim roadpoints As String = String.Empty
                Dim mapxpoints() As MMapPoint = Me.GetPts
                For Each onepoint In mapxpoints
                    ' Each point becomes "x//y*" with five decimals, so (1.5, 2) gives
                    ' "1.50000//2.00000*", the same form the points setter parses.
                    roadpoints = roadpoints & onepoint.X.ToString("f5") & "//" & onepoint.Y.ToString("f5") & "*"
                Next
                roadpoints = RemoveSamePoints(roadpoints)

                ' The field order is name, points, csn, visible as 0/1, ARGB colour, sn, type,
                ' width, infoType, show-all as 0/1 and display content, which matches what
                ' FromStrForTrans reads. With no parsed points, the raw points string is sent
                ' instead.
                Return Me.infoName & "," & If(mapxpoints.Length > 0, roadpoints, Me.points) & "," & Me.csn & "," & _
                    ConvertBooleanToByte(Me.isVisible) & "," & Me.lineColor.ToArgb & "," & Me.sn & "," & Me.lineType & "," & Me.lineWidth & "," & _
                    CInt(Me.infoType) & "," & ConvertBooleanToByte(Me.IsShowAll) & "," & Me.DisplayContent
            Catch ex As Exception
            End Try
            ' Any error gives an empty string.
            Return String.Empty
        End Function


        ''' <summary>
        ''' 解析传输类型
        ''' </summary>
        ''' <param name="myRecStr">字符串</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FromStrForTrans(ByVal myRecStr As String) As Boolean

            ' Fields are positional and the string is split on every comma, so the name and points
            ' must contain no comma.
            Dim strary() As String = myRecStr.Split(","c)
            Return FromStrForTrans(strary)

        End Function
        Public Function FromStrForTrans(mystr() As String, ByVal startIndex As Integer) As Boolean
            ' Takes the fields from startIndex to the end, so 12 fields with startIndex 1 give 11.
            Dim newArray(mystr.Length - startIndex - 1) As String
            Array.Copy(mystr, startIndex, newArray, 0, newArray.Length)
            Return FromStrForTrans(newArray)
        End Function

        Public Function FromStrForTrans(mystr() As String) As Boolean
            Try
                Dim strloc As Integer = 0
                ' Fewer than two fields returns False with nothing changed.
                If mystr.Length < 2 Then
                    Return False
                End If
                With Me
                    .infoName = mystr(strloc)
                    strloc = strloc + 1
                    ' This assignment runs the points setter, which parses the string into points
                    ' and segments.
                    .points = mystr(strloc)
                    strloc = strloc + 1

                    ' The six fields csn through lineWidth are read only when there are at least
                    ' four fields, and the three fields after them are each read only if present.
                    If mystr.Length > strloc + 1 Then
                        .csn = CInt(mystr(strloc))
                        strloc = strloc + 1

                        .isVisible = ConvertByteToBoolean(CByte(mystr(strloc)))
                        strloc = strloc + 1

                        .lineColor = System.Drawing.Color.FromArgb(CInt(mystr(strloc)))
                        strloc = strloc + 1


                        .sn = CInt(mystr(strloc))
                        strloc = strloc + 1
                        .lineType = CInt(mystr(strloc))
                        strloc = strloc + 1
                        .lineWidth = CInt(mystr(strloc))
                        strloc = strloc + 1

                    End If
                    If (mystr.Length > strloc) Then
                        .infoType = CType(CInt(mystr(strloc)), EnumMapxObjectType)
                        strloc = strloc + 1
                    End If
                    If (mystr.Length > strloc) Then
                        .IsShowAll = ConvertByteToBoolean(CByte(mystr(strloc)))
                        strloc = strloc + 1
                    End If
                    If (mystr.Length > strloc) Then
                        .DisplayContent = mystr(strloc)
                    End If

                End With
                Return True
            Catch ex As Exception
                ' A conversion failure is logged and gives False, but fields assigned before it
                ' keep their new values.
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "FromStrForTrans")
            End Try
            Return False
        End Function
    End Class

End Namespace
