Namespace Mapx
    ''' <summary>
    ''' 坐标计算：地图坐标纠偏（WGS-84 / GCJ-02 / BD-09）、两点距离、外接范围、斜率
    ''' </summary>
    Public Module ModuleMapx
        ''' <summary>
        ''' 地球半径（公里）
        ''' </summary>
        Private Const EarthRadius As Double = 6378.137
        ''' <summary>
        ''' GCJ-02 使用的克拉索夫斯基椭球
        ''' </summary>
        Private Const GcjA As Double = 6378245.0
        ''' <summary>
        ''' Used as the squared eccentricity of this ellipsoid: it appears as 1 - GcjEE·sin²(lat) in
        ''' WgsToGcj, the usual form for the radii of curvature.
        ''' </summary>
        Private Const GcjEE As Double = 0.00669342162296594
        ''' <summary>
        ''' Multiplies a coordinate in degrees inside the small sine and cosine terms of the BD
        ''' conversion; it equals 3000·π/180.
        ''' </summary>
        Private Const BdXPi As Double = Math.PI * 3000.0 / 180.0

#Region "纠偏"
        ''' <summary>
        ''' GPS 坐标（WGS-84）转为地图坐标：notGoogleSate（Google 街道图）为 GCJ-02，isBaiduSate 为 BD-09，其余不变
        ''' </summary>
        Public Sub CorrectLngLat(ByVal mapType As EnumIsGoogleMap, ByRef lng As Double, ByRef lat As Double)
            ' Map types not listed fall through with lng and lat untouched.
            Select Case mapType
                Case EnumIsGoogleMap.notGoogleSate
                    WgsToGcj(lng, lat)
                Case EnumIsGoogleMap.isBaiduSate
                    WgsToGcj(lng, lat)
                    ' Order matters: BD-09 is built on GCJ-02, so the point is first shifted to
                    ' GCJ and only then offset to BD.
                    GcjToBd(lng, lat)
            End Select
        End Sub
        ''' <summary>
        ''' CorrectLngLat 的逆运算：地图坐标转回 GPS 坐标
        ''' </summary>
        Public Sub DeCorrectLngLat(ByVal mapType As EnumIsGoogleMap, ByRef lng As Double, ByRef lat As Double)
            Select Case mapType
                Case EnumIsGoogleMap.notGoogleSate
                    GcjToWgs(lng, lat)
                Case EnumIsGoogleMap.isBaiduSate
                    ' Undoes CorrectLngLat in the opposite order, BD back to GCJ first and then
                    ' GCJ back to WGS; both inverses are approximate, so the result is close to
                    ' the original point but not exact.
                    BdToGcj(lng, lat)
                    GcjToWgs(lng, lat)
            End Select
        End Sub

        Private Function OutOfChina(ByVal lng As Double, ByVal lat As Double) As Boolean
            ' The comparisons are strict, so points on the box edges count as inside and get
            ' shifted.
            Return lng < 72.004 OrElse lng > 137.8347 OrElse lat < 0.8293 OrElse lat > 55.8271
        End Function
        Private Sub WgsToGcj(ByRef lng As Double, ByRef lat As Double)
            ' Outside the box the point stays WGS-84, and GcjToWgs then leaves it unchanged too.
            If OutOfChina(lng, lat) Then Return
            ' The transforms take offsets from the reference point (105, 35), and their results
            ' are treated as lengths in the same unit as GcjA.
            Dim dLat As Double = TransformLat(lng - 105.0, lat - 35.0)
            Dim dLng As Double = TransformLng(lng - 105.0, lat - 35.0)
            Dim radLat As Double = lat / 180.0 * Math.PI
            Dim magic As Double = Math.Sin(radLat)
            magic = 1 - GcjEE * magic * magic
            Dim sqrtMagic As Double = Math.Sqrt(magic)
            ' Converts the latitude length to degrees by dividing by the meridian radius of
            ' curvature a(1-e²)/(1-e²sin²φ)^1.5, which magic·sqrtMagic supplies.
            dLat = (dLat * 180.0) / ((GcjA * (1 - GcjEE)) / (magic * sqrtMagic) * Math.PI)
            ' Longitude uses the prime-vertical radius a/√(1-e²sin²φ) times cos φ, the radius of
            ' the parallel at this latitude.
            dLng = (dLng * 180.0) / (GcjA / sqrtMagic * Math.Cos(radLat) * Math.PI)
            lat += dLat
            lng += dLng
        End Sub
        ''' <summary>
        ''' 近似逆运算：减去在该点求得的偏移
        ''' </summary>
        Private Sub GcjToWgs(ByRef lng As Double, ByRef lat As Double)
            ' Copies are needed because WgsToGcj overwrites its ByRef arguments.
            Dim gLng As Double = lng, gLat As Double = lat
            WgsToGcj(gLng, gLat)
            ' Treats the GCJ point as if it were WGS, takes the offset found there (gLng - lng)
            ' and subtracts it; the leftover error is the difference between the offsets at two
            ' nearby points.
            lng -= gLng - lng
            lat -= gLat - lat
        End Sub
        Private Sub GcjToBd(ByRef lng As Double, ByRef lat As Double)
            ' Works in polar form: z is the radius and theta the angle seen from (0,0), each
            ' nudged by a small term driven by the other coordinate.
            Dim z As Double = Math.Sqrt(lng * lng + lat * lat) + 0.00002 * Math.Sin(lat * BdXPi)
            Dim theta As Double = Math.Atan2(lat, lng) + 0.000003 * Math.Cos(lng * BdXPi)
            ' The fixed shift is added after returning to Cartesian form; BdToGcj removes it
            ' first.
            lng = z * Math.Cos(theta) + 0.0065
            lat = z * Math.Sin(theta) + 0.006
        End Sub
        Private Sub BdToGcj(ByRef lng As Double, ByRef lat As Double)
            ' The perturbations have flipped signs but are evaluated at the shifted BD point
            ' rather than the original GCJ point, so a GCJ→BD→GCJ round trip is close, not exact.
            Dim x As Double = lng - 0.0065, y As Double = lat - 0.006
            Dim z As Double = Math.Sqrt(x * x + y * y) - 0.00002 * Math.Sin(y * BdXPi)
            Dim theta As Double = Math.Atan2(y, x) - 0.000003 * Math.Cos(x * BdXPi)
            lng = z * Math.Cos(theta)
            lat = z * Math.Sin(theta)
        End Sub
        Private Function TransformLat(ByVal x As Double, ByVal y As Double) As Double
            ' Math.Abs keeps the square root defined west of 105, where x is negative.
            Dim r As Double = -100.0 + 2.0 * x + 3.0 * y + 0.2 * y * y + 0.1 * x * y + 0.2 * Math.Sqrt(Math.Abs(x))
            r += (20.0 * Math.Sin(6.0 * x * Math.PI) + 20.0 * Math.Sin(2.0 * x * Math.PI)) * 2.0 / 3.0
            r += (20.0 * Math.Sin(y * Math.PI) + 40.0 * Math.Sin(y / 3.0 * Math.PI)) * 2.0 / 3.0
            r += (160.0 * Math.Sin(y / 12.0 * Math.PI) + 320.0 * Math.Sin(y * Math.PI / 30.0)) * 2.0 / 3.0
            Return r
        End Function
        Private Function TransformLng(ByVal x As Double, ByVal y As Double) As Double
            Dim r As Double = 300.0 + x + 2.0 * y + 0.1 * x * x + 0.1 * x * y + 0.1 * Math.Sqrt(Math.Abs(x))
            r += (20.0 * Math.Sin(6.0 * x * Math.PI) + 20.0 * Math.Sin(2.0 * x * Math.PI)) * 2.0 / 3.0
            r += (20.0 * Math.Sin(x * Math.PI) + 40.0 * Math.Sin(x / 3.0 * Math.PI)) * 2.0 / 3.0
            r += (150.0 * Math.Sin(x / 12.0 * Math.PI) + 300.0 * Math.Sin(x / 30.0 * Math.PI)) * 2.0 / 3.0
            Return r
        End Function
#End Region

#Region "距离与范围"
        ''' <summary>
        ''' 两点间的球面距离（公里）
        ''' </summary>
        Public Function GetDistance(ByVal lng1 As Double, ByVal lat1 As Double, ByVal lng2 As Double, ByVal lat2 As Double) As Double
            ' Haversine formula on a sphere of radius EarthRadius. Example: (0,0) to (1,0) gives s
            ' = π/180, and 6378.137·0.017453 ≈ 111.32 km.
            Dim radLat1 As Double = lat1 * Math.PI / 180.0
            Dim radLat2 As Double = lat2 * Math.PI / 180.0
            Dim a As Double = radLat1 - radLat2
            Dim b As Double = (lng1 - lng2) * Math.PI / 180.0
            Dim s As Double = 2 * Math.Asin(Math.Sqrt(Math.Pow(Math.Sin(a / 2), 2) + Math.Cos(radLat1) * Math.Cos(radLat2) * Math.Pow(Math.Sin(b / 2), 2)))
            Return s * EarthRadius
        End Function
        Public Function GetDistance(ByVal p1 As MMapPoint, ByVal p2 As MMapPoint) As Double
            Return GetDistance(p1.X, p1.Y, p2.X, p2.Y)
        End Function

        ''' <summary>
        ''' 以 (lng,lat) 为中心、外切于半径 distance 公里之圆的正 count 边形的顶点，从西北方向起顺时针排列；
        ''' count 为 4 时依次为西北、东北、东南、西南四角
        ''' </summary>
        Public Function GetDegreeCoordinates(ByVal lng As Double, ByVal lat As Double, ByVal distance As Double, ByVal count As Integer) As MMapPoint()
            ' Upper bound count - 1 gives count points; count 0 gives an empty array and the loop
            ' never runs.
            Dim pts(count - 1) As MMapPoint
            ' The circle is inscribed, so vertices lie at distance / cos(π/count); for count 4
            ' that is distance·√2, which puts each corner distance km off the centre both
            ' north-south and east-west.
            Dim r As Double = distance / Math.Cos(Math.PI / count)
            ' About 0.008983° of latitude per km; degrees of longitude per km grow by 1/cos(lat)
            ' as meridians converge.
            Dim degPerKmLat As Double = 180.0 / (Math.PI * EarthRadius)
            Dim degPerKmLng As Double = degPerKmLat / Math.Cos(lat * Math.PI / 180.0)
            For i As Integer = 0 To count - 1
                ' Bearing runs clockwise from north, starting at 315°. For count 4, i=0 gives sin
                ' -0.707 and cos 0.707, i.e. west and north; i=1 gives 405° ≡ 45°, north-east.
                Dim bearing As Double = (315.0 + 360.0 * i / count) * Math.PI / 180.0
                pts(i) = New MMapPoint(CSng(lng + r * Math.Sin(bearing) * degPerKmLng), CSng(lat + r * Math.Cos(bearing) * degPerKmLat))
            Next
            Return pts
        End Function

        ''' <summary>
        ''' 过两点直线的斜率（两点 X 相同时为无穷大）
        ''' </summary>
        Public Function GetK(ByVal p1 As MMapPoint, ByVal p2 As MMapPoint) As Double
            ' CDbl makes the arithmetic run in Double; equal X gives ±Infinity, and two identical
            ' points give NaN (0/0).
            Return (CDbl(p2.Y) - p1.Y) / (CDbl(p2.X) - p1.X)
        End Function

        ''' <summary>
        ''' p 是否在以 p1、p2 为对角的矩形内（含边界）
        ''' </summary>
        Public Function IsPointInRect(ByVal p1 As MMapPoint, ByVal p2 As MMapPoint, ByVal p As MMapPoint) As Boolean
            Return p.X >= Math.Min(p1.X, p2.X) AndAlso p.X <= Math.Max(p1.X, p2.X) AndAlso
                   p.Y >= Math.Min(p1.Y, p2.Y) AndAlso p.Y <= Math.Max(p1.Y, p2.Y)
        End Function

        ''' <summary>
        ''' 点串 "x//y*x//y*"：去掉与前一点相同的点
        ''' </summary>
        Public Function RemoveSamePoints(ByVal points As String) As String
            Dim sb As New System.Text.StringBuilder
            Dim last As String = Nothing
            ' points must not be Nothing. Only consecutive repeats go, and empty segments,
            ' including the one after the final "*", are skipped: "1//2*1//2*3//4*" →
            ' "1//2*3//4*", while "1//2*3//4*1//2*" is kept whole.
            For Each p As String In points.Split("*"c)
                If p.Length = 0 OrElse p = last Then Continue For
                ' Each kept point is followed by "*", so non-empty output ends with "*".
                sb.Append(p).Append("*")
                last = p
            Next
            Return sb.ToString
        End Function
#End Region
    End Module
End Namespace
