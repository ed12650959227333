' Data classes that Json.NET fills from a reverse-geocoding reply by matching JSON keys to
' property names. InfoList holds one answer: province, city and district objects, optional arrays
' of roads, POIs and crossings, and an untyped near_districts field. Cross pairs two road objects
' with a position, direction and distance. InfoList.ToString and Poi.ToString build a compact
' address string from these parts.
Namespace Mapabc
Public Class InfoList
    ''' <summary>
    ''' city, district and province start as empty objects, so ToString's null checks fail only when
    ''' the JSON gives an explicit null.
    ''' </summary>
    Private cityValue As New city
    ''' <summary>
    ''' Typed as Object, so Json.NET stores whatever shape arrives, such as a JToken for an object
    ''' or array.
    ''' </summary>
    Private near_districtsValue As Object
    Private districtValue As New district
    Private typeValue As String
    ''' <summary>
    ''' The three arrays start as Nothing and stay so when the reply omits them, which ToString
    ''' checks for poilist.
    ''' </summary>
    Private roadlistValue() As road
    Private provinceValue As New province
    Private poilistValue() As Poi
    Private crosslistValue() As Cross
    ''' <summary>
    ''' Concatenates the names with no separator, then each POI followed by a space. Province "P1",
    ''' city "C1", district "D1" and one POI named "X" with direction "E" and distance 35 give
    ''' "P1C1D1XE35 "; a Nothing name adds nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim retStr As String = String.Empty
        If Me.province IsNot Nothing Then
            retStr += Me.province.name
        End If
        If Me.city IsNot Nothing Then
            retStr += Me.city.name
        End If
        If Me.district IsNot Nothing Then
            retStr += Me.district.name
        End If
        If Me.poilist IsNot Nothing Then
            For Each item As Poi In Me.poilist
                retStr = retStr + item.ToString & " "
            Next
        End If
        Return retStr
    End Function
    Public Property city() As city
        Get
            Return Me.cityValue
        End Get
        Set(value As city)
            Me.cityValue = value
        End Set
    End Property
    Public Property near_districts() As Object
        Get
            Return Me.near_districtsValue
        End Get
        Set(value As Object)
            Me.near_districtsValue = value
        End Set
    End Property
    Public Property district() As district
        Get
            Return Me.districtValue
        End Get
        Set(value As district)
            Me.districtValue = value
        End Set
    End Property
    Public Property type() As String
        Get
            Return Me.typeValue
        End Get
        Set(value As String)
            Me.typeValue = value
        End Set
    End Property
    Public Property roadlist() As road()
        Get
            Return Me.roadlistValue
        End Get
        Set(value As road())
            Me.roadlistValue = value
        End Set
    End Property
    Public Property province() As province
        Get
            Return Me.provinceValue
        End Get
        Set(value As province)
            Me.provinceValue = value
        End Set
    End Property
    Public Property poilist() As Poi()
        Get
            Return Me.poilistValue
        End Get
        Set(value As Poi())
            Me.poilistValue = value
        End Set
    End Property
    Public Property crosslist() As Cross()
        Get
            Return Me.crosslistValue
        End Get
        Set(value As Cross())
            Me.crosslistValue = value
        End Set
    End Property
End Class
''' <summary>
''' One crossing with the two roads that meet there; road1 and road2 start as empty road objects
''' rather than Nothing, so reading their names is safe from null when the JSON omits them.
''' </summary>
Public Class Cross
    Private yValue As Double
    Private xValue As Double
    Private road2Value As New road
    Private road1Value As New road
    Private directionValue As String
    Private distanceValue As Double
    Public Property y() As Double
        Get
            Return Me.yValue
        End Get
        Set(value As Double)
            Me.yValue = value
        End Set
    End Property
    Public Property x() As Double
        Get
            Return Me.xValue
        End Get
        Set(value As Double)
            Me.xValue = value
        End Set
    End Property
    Public Property road2() As road
        Get
            Return Me.road2Value
        End Get
        Set(value As road)
            Me.road2Value = value
        End Set
    End Property
    Public Property road1() As road
        Get
            Return Me.road1Value
        End Get
        Set(value As road)
            Me.road1Value = value
        End Set
    End Property
    Public Property direction() As String
        Get
            Return Me.directionValue
        End Get
        Set(value As String)
            Me.directionValue = value
        End Set
    End Property
    Public Property distance() As Double
        Get
            Return Me.distanceValue
        End Get
        Set(value As Double)
            Me.distanceValue = value
        End Set
    End Property
End Class
Public Class Poi
    ''' <summary>
    ''' Joins name, direction and distance with no separator; CStr formats distance with the current
    ''' culture, so 35.5 may appear as "35.5" or "35,5".
    ''' </summary>
    Public Overrides Function ToString() As String
        If Me IsNot Nothing Then
            Return Me.name & Me.direction & CStr(Me.distance)
        Else
            Return Nothing
        End If
    End Function
    Public Property type() As String
    Public Property tel() As String
    Public Property direction() As String
    Public Property address() As String
    Public Property pguid() As String
    Public Property typecode() As String
    Public Property distance() As Double
    Public Property y() As Double
    Public Property x() As Double
    Public Property name() As String
End Class
''' <summary>
''' province, district and city share code, ename and name; city adds tel and citycode.
''' </summary>
Public Class province
    Public Property code() As String
    Public Property ename() As String
    Public Property name() As String
End Class
''' <summary>
''' Used both for InfoList.roadlist entries and for the two roads of a Cross, so a change here
''' affects both.
''' </summary>
Public Class road
    Public Property y() As Double
    Public Property x() As Double
    Public Property ename() As String
    Public Property name() As String
    Public Property width() As Integer
    Public Property direction() As String
    Public Property level() As Double
    Public Property distance() As Double
    Public Property id() As String
End Class
Public Class district
    Public Property code() As String
    Public Property ename() As String
    Public Property name() As String
End Class
Public Class city
    Public Property code() As String
    Public Property ename() As String
    Public Property name() As String
    Public Property tel() As String
    Public Property citycode() As String
End Class
End Namespace
