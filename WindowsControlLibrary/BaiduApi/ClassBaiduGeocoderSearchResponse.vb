' Classes that XmlSerializer fills from the XML reverse-geocoding reply; the XmlType names tie
' them to the elements GeocoderSearchResponse and result, and ClassBaiduLocation is also used by
' the JSON place results.
Imports System.Xml.Serialization
Namespace BaiduApi
''' <summary>
''' 百度地址反解析结果
''' 纯xml提取
''' </summary>
<XmlTypeAttribute("GeocoderSearchResponse")>
Public Class ClassBaiduGeocoderSearchResponse
    Public Property result As ClassBaiduAddrResult
    Public Property status As String
End Class

Public Class ClassBaiduLocation
    Public Property lng As String
    Public Property lat As String
End Class

<XmlTypeAttribute("result")>
Public Class ClassBaiduAddrResult
    ''' <summary>
    ''' The initializer creates an empty instance, so addressComponent is not Nothing even when the
    ''' reply has no such element.
    ''' </summary>
    Public Property addressComponent As New ClassBaiduAddressComponent
    Public Property business As String
    Public Property location As ClassBaiduLocation
    Public Property formatted_address As String
End Class

Public Class ClassBaiduAddressComponent
    Public Property province As String
    Public Property city As String
    Public Property district As String
    Public Property street As String
    Public Property streetNumber As String
End Class
End Namespace
