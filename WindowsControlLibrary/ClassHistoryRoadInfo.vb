' Holds one recorded road trip: route, vehicle, goods and pricing fields, plus a packed list of
' map points. The points live in roadPoints as eight bytes per point, x then y. myString converts
' that buffer to and from text shaped like x//y*x//y*, so the points can travel as a string where
' the byte array is excluded from serialization. duration is derived from startDate and endDate.
' ToString flattens every field into one comma-separated line.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Imports System.Web.Script.Serialization
Imports System.Text

Public Class ClassHistoryRoadInfo
  Public Property Carrier_Name As String
  Public Property osDistance As Double

  Public Property category_type As Integer
  Public Property details As String
  Public Property goods_description As String
  Public Property goods_name As String

  Public Property sn As Integer
  Public Property roadName As String
  Public Property departure As String
  Public Property destination As String
  Public Property vehicleno As String
  Public Property startDate As Date = New Date()
  Public Property endDate As Date = New Date()

  Private durationValue As Integer
  Public Property duration As Integer
    Get
      ' Whole seconds from startDate to endDate: a start of 10:00:00 and an end of 10:05:30 give
      ' 330, and an end before the start gives a negative count.
      Return CInt(DateDiff(DateInterval.Second, startDate, endDate))
    End Get
    Set(value As Integer)
      durationValue = value
    End Set
  End Property

  Public Property distance As Double
  Public Property createDate As Date = New Date()
  ''' <summary>
  ''' Excluded from XML and data-contract serialization, so these points reach those serializers
  ''' only through myString.
  ''' </summary>
  <XmlIgnore()>
  <IgnoreDataMember()>
  Public Property roadPoints As Byte()

  Private myStringValue As String
  Public Property myString As String
    Get
      Try
        ' A Nothing roadPoints throws here, the catch logs it, and the getter returns an empty
        ' string, as it also does for an empty buffer.
        If roadPoints.Length > 0 Then
          Dim i As Integer = 0
          Dim netSb As New Text.StringBuilder
          While i < roadPoints.Length
            Dim aryBuff(7) As Byte
            ' A trailing run shorter than eight bytes is dropped rather than read past the end of
            ' the array.
            If i + 8 <= roadPoints.Length Then
              Array.Copy(roadPoints, i, aryBuff, 0, aryBuff.Length)
              Dim x As Single = GetSingleFromArray(aryBuff, 0)
              Dim y As Single = GetSingleFromArray(aryBuff, 4)
              ' The R format round-trips each Single, so the point (1.5, 2) becomes "1.5//2*" and
              ' the setter parses it back to the same values.
              netSb.Append(String.Format("{0:R}//{1:R}*", x, y))
              i += 8
            Else
              Exit While
            End If
          End While
          Return netSb.ToString()

        End If
      Catch ex As Exception
        My.Application.Log.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassHistoryRoadInfo_ToMyString")
      End Try

      Return ""
    End Get
    Set(value As String)
      myStringValue = value
      Try
        If value Is Nothing Then Exit Property
        ' Text with no "//" anywhere leaves roadPoints as it was.
        If value.Contains("//") = False Then Exit Property

        Dim arys1() As String = value.Split(New Char() {"*"c})
        Dim split2 As Char() = New Char() {"/"c}
        Dim ptsList(-1) As Byte

        For Each pointStr As String In arys1
          Try
            ' Splitting on single slashes with empty entries removed turns "1.5//2" into two
            ' parts. The empty piece after the final "*" yields no parts and is skipped.
            Dim s1 As String() = pointStr.Split(split2, StringSplitOptions.RemoveEmptyEntries)
            If s1.Length >= 2 Then
              Dim x, y As Single
              ' A segment whose first two parts do not both parse is skipped, and the loop carries
              ' on with the next one.
              If Single.TryParse(s1(0), x) And Single.TryParse(s1(1), y) Then
                x = CSng(s1(0))
                y = CSng(s1(1))
                Dim oldLen As Integer = ptsList.Length
                ' Grows the buffer by one eight-byte point for each accepted pair, writing x at
                ' oldLen and y four bytes later.
                Array.Resize(ptsList, ptsList.Length + 8)
                Dim aryBuff() As Byte = ConvertSingleToArray(x)
                Array.Copy(aryBuff, 0, ptsList, oldLen, aryBuff.Length)
                oldLen += 4
                aryBuff = ConvertSingleToArray(y)
                Array.Copy(aryBuff, 0, ptsList, oldLen, aryBuff.Length)
              End If
            End If
          Catch ex As Exception
            My.Application.Log.WriteException(ex, Diagnostics.TraceEventType.Critical, "ConvertRoadPointsToPTSArray1")
          End Try
        Next
        ' Replaces the whole buffer, so assigning myString discards any earlier points.
        RoadPoints = ptsList
      Catch ex As Exception
        My.Application.Log.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassHistoryRoadInfo_FromMyString")
      End Try
    End Set
  End Property

  Public Property terminalid As String
  Public Property isBest As Byte
  Public Property send_Company As String
  Public Property distanceInPrice As Double
  Public Property set_Price As Double
  Public Overrides Function ToString() As String
    With Me
      ' Commas in goods_description and details become full-width commas so those free-text fields
      ' do not add columns. The points are written as dash-separated hex byte pairs.
      Return "" & .createDate & "," &
      .departure & "," &
      .destination & "," &
      .distance & "," &
      .duration & "," &
      .endDate & "," &
      .roadName & "," &
      System.BitConverter.ToString(.roadPoints) & "," &
      .sn & "," &
      .startDate & "," &
      .terminalid & "," &
      .vehicleno & "," &
  .goods_name & "," &
      .goods_description.Replace(",", "，") & "," &
      .details.Replace(",", "，") & "," &
      .category_type & "," &
      .isBest & "," &
      .send_Company & "," &
      .distanceInPrice & "," &
      .set_Price

    End With

  End Function
  ''' <summary>
  ''' Gives every string field an empty value, which the Replace calls in ToString need, and sets sn
  ''' to -1. The three Now calls run one after another, so duration starts at or near zero.
  ''' </summary>
  Public Sub New()
    With Me
      .createDate = Now
      .departure = ""
      .destination = ""
      .distance = 0
      .duration = 0
      .endDate = Now
      .roadName = ""
      .roadPoints = New Byte() {}
      .sn = -1
      .startDate = Now
      .terminalid = ""
      .vehicleno = ""
      .goods_name = ""
      .goods_description = ""
      .details = ""
      .category_type = 0
      .isBest = 0
      .send_Company = ""
      .distanceInPrice = 0
      .set_Price = 0
      .Carrier_Name = ""
    End With


  End Sub

End Class
