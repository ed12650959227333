' Holds one map marker: its position, type, label number, name, line styling, visibility and
' display text, and serializes it to XML under a "point" element. The colour is kept as a Color,
' but XML reads and writes it through an integer ARGB property. ToString writes a comma-joined
' record, and FromStr reads the same field order back from an already split array. FromMML fills
' the marker from a line, using that line's first point.
Imports System.Drawing
Imports System.Xml.Serialization

Namespace Mapx
    ''' <summary>
    ''' 地图标记
    ''' </summary>
    <XmlRoot(ElementName:="point")> _
    Public Class MMapPoint
        ''' <summary>
        ''' 点类型
        ''' </summary>
        <XmlElement(ElementName:="type")> _
        Public Property PointType As Integer

        ''' <summary>
        ''' 标签序号
        ''' </summary>
        <XmlElement(ElementName:="csn")> _
        Public Property csn As Integer

        ''' <summary>
        ''' 点名称
        ''' </summary>
        <XmlElement(ElementName:="ptname")> _
        Public Property PtName As String

        ''' <summary>
        ''' X坐标
        ''' </summary>
        <XmlElement(ElementName:="x")> _
        Public Property X As Single

        ''' <summary>
        ''' 线宽
        ''' </summary>
        <XmlElement(ElementName:="width")> _
        Public Property LineWidth As Integer

        ''' <summary>
        ''' 线颜色
        ''' </summary>
        <XmlIgnore()> _
        Public Property LineColor As System.Drawing.Color

        ''' <summary>
        ''' ARGB 线颜色
        ''' </summary>
        <XmlElement(ElementName:="color")> _
        Public Property LineColorInt As Integer
            Get
                ' ToArgb packs alpha, red, green and blue into one Integer, so any colour with
                ' alpha above 127, including every opaque colour, serializes as a negative number.
                Return LineColor.ToArgb()
            End Get
            Set(ByVal value As Integer)
                ' FromArgb restores all four channels, but a named colour comes back as an unnamed
                ' colour with the same ARGB value.
                LineColor = Color.FromArgb(value)
            End Set
        End Property

        ''' <summary>
        ''' 顺序号
        ''' </summary>
        <XmlElement(ElementName:="sn")> _
        Public Property LineSn As Integer

        ''' <summary>
        ''' This property and DisplayContent have no XmlElement attribute, so XmlSerializer writes
        ''' them under their property names.
        ''' </summary>
        Public Property IsShowAll As Boolean

        Public Property DisplayContent As String

        ''' <summary>
        ''' 是否可见
        ''' </summary>
        <XmlElement(ElementName:="visible")> _
        Public Property IsVisible As Boolean

        ''' <summary>
        ''' y坐标
        ''' </summary>
        <XmlElement(ElementName:="y")> _
        Public Property Y As Single

        ''' <summary>
        ''' Tag is not part of ToString, ToSaveStr or FromStr, so a text round trip drops it.
        ''' </summary>
        Dim tagValue As Object
        Public Property Tag As Object
            Get
                Return tagValue
            End Get
            Set(ByVal value As Object)
                tagValue = value
            End Set
        End Property


        ''' <summary>
        ''' Longitude goes to X and latitude to Y, and every other field is left unchanged.
        ''' </summary>
        Sub MSet(ByVal lng As Single, ByVal lat As Single)
            X = lng
            Y = lat
        End Sub


        Sub New(ByVal lng As Single, ByVal lat As Single)
            X = lng
            Y = lat
        End Sub

        ''' <summary>
        ''' XmlSerializer needs this public parameterless constructor to create instances when it
        ''' reads XML.
        ''' </summary>
        Sub New()

        End Sub

        Public Overrides Function ToString() As String
            With Me
                ' The field order here matches the order FromStr reads. Coordinates get five
                ' decimals in the current culture, for example 116.4 becomes "116.40000", and
                ' Booleans are written as True or False.
                Return String.Concat(.PtName, ",", .X.ToString("f5"), ",", .Y.ToString("f5"), ",", .PointType, ",", .csn, ",", .IsVisible, ",", _
                LineColorInt, ",", _
                LineSn, ",", _
                LineWidth, ",", _
                .IsShowAll, ",", .DisplayContent)

            End With
        End Function

        Public Function ToSaveStr() As String
            ' Only the coordinates are written, joined by "//", for example "116.40000//39.90000".
            Return X.ToString("f5") & "//" & Y.ToString("f5")
        End Function

        Public Function FromStr(str() As String) As Boolean
            Try
                With Me
                    Dim i As Integer = 0
                    ' Name, X and Y are required. After them come optional groups of 2 fields
                    ' (type, csn), 4 fields (visible, colour, sn, width) and 2 fields (show-all,
                    ' content). A group starts when its first index exists. If it is cut short,
                    ' for example with 4 fields, the missing index throws after earlier fields
                    ' were already assigned.
                    If str.Length > 2 Then
                        .PtName = str(i)
                        i += 1
                        .X = CSng(str(i))
                        i += 1
                        .Y = CSng(str(i))
                        i += 1
                        If i < str.Length Then
                            .PointType = CInt(str(i))
                            i += 1
                            .csn = CInt(str(i))
                            i += 1
                        End If
                        If i < str.Length Then
                            .IsVisible = CBool(str(i))
                            i += 1
                            .LineColorInt = CInt(str(i))
                            i += 1
                            .LineSn = CInt(str(i))
                            i += 1
                            .LineWidth = CInt(str(i))
                            i += 1
                        End If

                        If i < str.Length Then
                            .IsShowAll = CBool(str(i))
                            i += 1
                            .DisplayContent = str(i)
                        End If

                    Else
                        Return False
                    End If

                    ' With two fields or fewer nothing is assigned and False is returned above. A
                    ' PtName still Nothing throws here and the result is also False.
                    If .PtName.Length = 0 Then Return False

                End With
                Return True

            Catch ex As Exception
                ' Any parse or index failure is logged as Critical, and the method then falls
                ' through to return False.
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "mmp_FromStr")
            End Try

            Return False
        End Function

        Public Function FromStr(str() As String, startIndex As Integer) As Boolean
            Try
                ' The copy keeps the elements from startIndex to the end. For example, 12 elements
                ' with startIndex 1 give an 11-element array.
                Dim tem As String() = New String(str.Length - startIndex - 1) {}
                Array.Copy(str, startIndex, tem, 0, tem.Length)
                Return FromStr(tem)

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "mmp_FromStr1")
            End Try
            Return False
        End Function

        Public Function FromMML(mml As MMLine) As Boolean
            With Me
                .PtName = mml.infoName
                ' Only the first point from GetPts is used, so the line must have at least one
                ' point. No exception is caught here.
                .X = mml.GetPts()(0).X
                .Y = mml.GetPts()(0).Y
                .PointType = mml.lineType
                .LineWidth = mml.lineWidth
                .LineColorInt = mml.LineColorInt
                .IsVisible = mml.isVisible
                .LineSn = mml.sn
                .IsShowAll = mml.IsShowAll
                .DisplayContent = mml.DisplayContent
            End With
            ' The result is True whenever no exception escapes, because nothing here is validated.
            Return True
        End Function

    End Class

End Namespace
