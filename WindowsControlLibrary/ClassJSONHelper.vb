Imports Newtonsoft.Json
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Text

Public Class ClassJSONHelper

#Region "JSON Serializer"

    ''' <summary>
    ''' Serialize a object to JSON string.

    ''' </summary>
    ''' <typeparam name="T">Serializing object type.</typeparam>
    ''' <param name="t1">Serializing object.</param>
    ''' <returns>Serialized JSON string.</returns>
    Public Function JsonSerializerZip(Of T)(ByVal t1 As T) As String

        ' Any exception in serializing or zipping is caught here and the method returns
        ' String.Empty.
        Try
            Dim dataContractJsonSerializer As New Runtime.Serialization.Json.DataContractJsonSerializer(GetType(T))
            Using memoryStream As New MemoryStream

                dataContractJsonSerializer.WriteObject(memoryStream, t1)
                Dim strReturn As New StringBuilder
                ' The JSON is wrapped in square brackets, so the packed text is a one-element JSON
                ' array, unlike JsonSerializerZipNoUrl.
                strReturn.Append("[" + Encoding.UTF8.GetString(memoryStream.ToArray()) + "]")
                ' Base64FormattingOptions.None keeps the Base64 text on one line. UrlEncode then
                ' escapes '+', '/' and '=' so the result can travel in a URL.
                Return System.Web.HttpUtility.UrlEncode(ModuleZip.ZipNs(strReturn.ToString, Base64FormattingOptions.None))
            End Using
        Catch ex As Exception


        End Try


        Return String.Empty
    End Function

    ''' <summary>
    ''' 解压+URLCODE Deserialize JSON string to a object of specific type
    ''' </summary>
    ''' <typeparam name="T">Serialized object type</typeparam>
    ''' <param name="jsonStr">Serilized json string.</param>
    ''' <param name="t1">Container object, which is just a empty instance.</param>
    ''' <returns>Deserialized object</returns>


    Public Function JsonDeserializerUzip(Of T)(ByVal jsonStr As String, ByVal t1 As T) As T

        Try
           
            ' URL decoding must come before unzipping, the reverse of the order used in
            ' JsonSerializerZip.
            jsonStr = System.Web.HttpUtility.UrlDecode(jsonStr)
            Dim unused As Boolean
            ' The flag returned by UnZipNs is not checked.
            jsonStr = UnZipNs(jsonStr, unused)
            Dim dataContractJsonSerializer As New Runtime.Serialization.Json.DataContractJsonSerializer(GetType(T))
            Using memoryStream As New MemoryStream(Encoding.UTF8.GetBytes(jsonStr))
                Return CType(dataContractJsonSerializer.ReadObject(memoryStream), T)
            End Using
        Catch ex As Exception

        End Try

        ' Reached on any failure, so the caller gets the default value of T.
        Return Nothing
    End Function

    ''' <summary>
    ''' Serialize a object to JSON string.

    ''' </summary>
    ''' <typeparam name="T">Serializing object type.</typeparam>
    ''' <param name="t1">Serializing object.</param>
    ''' <returns>Serialized JSON string.</returns>
    Public Function JsonSerializer(Of T)(ByVal t1 As T) As String

        Try
            Dim dataContractJsonSerializer As New Runtime.Serialization.Json.DataContractJsonSerializer(GetType(T))
            Using memoryStream As New MemoryStream
                dataContractJsonSerializer.WriteObject(memoryStream, t1)
                ' The output is the plain DataContract JSON, with no brackets, zip or URL
                ' encoding.
                Return Encoding.UTF8.GetString(memoryStream.ToArray())
            End Using
        Catch ex As Exception


        End Try
       
       
        Return String.Empty
    End Function

    ''' <summary>
    ''' Deserialize JSON string to a object of specific type
    ''' </summary>
    ''' <typeparam name="T">Serialized object type</typeparam>
    ''' <param name="jsonStr">Serilized json string.</param>
    ''' <param name="t1">Container object, which is just a empty instance.</param>
    ''' <returns>Deserialized object</returns>
    Public Function JsonDeserializer(Of T)(ByVal jsonStr As String, ByVal t1 As T) As T

        Try
            Dim dataContractJsonSerializer As New Runtime.Serialization.Json.DataContractJsonSerializer(GetType(T))
            Using memoryStream As New MemoryStream(Encoding.UTF8.GetBytes(jsonStr))
                Return CType(dataContractJsonSerializer.ReadObject(memoryStream), T)
            End Using
        Catch ex As Exception

        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Serialize a object to JSON string.

    ''' </summary>
    ''' <typeparam name="T">Serializing object type.</typeparam>
    ''' <param name="t1">Serializing object.</param>
    ''' <returns>Serialized JSON string.</returns>
    Public Function JsonSerializerZipNoUrl(Of T)(ByVal t1 As T) As String

        Try
            Dim dataContractJsonSerializer As New Runtime.Serialization.Json.DataContractJsonSerializer(GetType(T))
            Using memoryStream As New MemoryStream

                dataContractJsonSerializer.WriteObject(memoryStream, t1)
                Dim strReturn As String = Encoding.UTF8.GetString(memoryStream.ToArray())
                ' Same as JsonSerializerZip, but with no added brackets and no URL encoding.
                Return ModuleZip.ZipNs(strReturn, Base64FormattingOptions.None)
            End Using
        Catch ex As Exception


        End Try


        Return String.Empty
    End Function

    ''' <summary>
    ''' Deserialize JSON string to a object of specific type
    ''' </summary>
    ''' <typeparam name="T">Serialized object type</typeparam>
    ''' <param name="jsonStr">Serilized json string.</param>
    ''' <param name="t1">Container object, which is just a empty instance.</param>
    ''' <returns>Deserialized object</returns>
    Public Function JsonDeserializerUzipNoUrl(Of T)(ByVal jsonStr As String, ByVal t1 As T) As T

        Try
            Dim unused As Boolean
            jsonStr = UnZipNs(jsonStr, unused)
            Dim dataContractJsonSerializer As New Runtime.Serialization.Json.DataContractJsonSerializer(GetType(T))
            Using memoryStream As New MemoryStream(Encoding.UTF8.GetBytes(jsonStr))
                Return CType(dataContractJsonSerializer.ReadObject(memoryStream), T)
            End Using
        Catch ex As Exception

        End Try

        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' Group 1 must hold whole milliseconds since 1970-01-01 UTC. ToLocalTime treats this
    ''' Unspecified date as UTC. For example, 86400000 gives 1970-01-02 00:00:00 UTC, shown in local
    ''' time.
    ''' </summary>
    Public Function ConvertJsonDateToDateString(ByVal m As System.Text.RegularExpressions.Match) As String
        Dim dt As Date = New DateTime(1970, 1, 1)
        dt = dt.AddMilliseconds(Long.Parse(m.Groups(1).Value))
        dt = dt.ToLocalTime
        Return dt.ToString("yyyy-MM-dd HH:mm:ss")
    End Function

    Public Function ConvertDateStringToJsonDate(ByVal m As Match) As String
        ' The whole match is parsed as a date. Its Kind is Unspecified, so ToUniversalTime treats
        ' it as local time.
        Dim dt As DateTime = DateTime.Parse(m.Groups(0).Value)
        dt = dt.ToUniversalTime
        ' The epoch also parses as Unspecified, so this counts milliseconds from 1970-01-01 UTC.
        ' At UTC+0, 1970-01-02 00:00:00 gives 86400000.
        Dim ts As TimeSpan = dt - DateTime.Parse("1970-01-01")
        Return String.Format("\/Date({0})\/", ts.TotalMilliseconds)
    End Function
End Class
