''' <summary>
''' Keeps a table of oil/sampling pairs for one vehicle type in two linked forms: a text form of
''' "oil*sampling" segments joined by "//", and a list of pairs keyed by sampling with oil as the
''' value. Setting OilOmStr rebuilds OilOmList, and setting OilOmList rebuilds OilOmStr; OilOmStr2
''' and OilOmList2 do the same for a second table. BatchFromTxt reads comma-separated rows, groups
''' them by their third column and builds one object per group. ToString and FromStr write and read
''' a comma record of Vsn, OilOmStr, VehicleType and the sensor type.
''' </summary>
Public Class ClassOilOm
    ''' <summary>
    ''' Returns one ClassOilOm per distinct flag, in the dictionary's enumeration order. Each row
    ''' that fails to parse is appended to unformatStr after a CRLF. On any exception the error is
    ''' logged and Nothing is returned, so callers must check the result before using it.
    ''' </summary>
    Public Function BatchFromTxt(sr As System.IO.StreamReader, ByRef unformatStr As String) As List(Of ClassOilOm)
        Try
            Dim myDic As New Dictionary(Of String, List(Of ClassOilSampling))
            Dim lineIndex As Integer = 0
            Do While sr.EndOfStream = False
                Dim r As String = sr.ReadLine
                ' The first line (lineIndex = 0) is never parsed or added to unformatStr.
                If lineIndex > 0 Then
                    Dim sgp As New ClassOilSampling
                    Select Case sgp.FromTxtLine(r)
                        Case True
                            ' Rows sharing a flag collect in file order; for example, rows "1,2,A"
                            ' and "3,4,A" end up in one list under key "A".
                            If myDic.ContainsKey(sgp.oilFlag) Then
                                Dim ol As List(Of ClassOilSampling) = myDic(sgp.oilFlag)
                                ol.Add(sgp)
                                myDic(sgp.oilFlag) = ol
                            Else
                                Dim ol As New List(Of ClassOilSampling)
                                ol.Add(sgp)
                                myDic.Add(sgp.oilFlag, ol)
                            End If
                        Case Else
                            unformatStr += vbCrLf & r
                    End Select
                End If
                lineIndex += 1
            Loop
            Dim sdfl As New List(Of ClassOilOm)
            For Each msg In myDic
                Dim ml As New ClassOilOm
                ml.VehicleType = msg.Key
                ' Going through the OilOmStr setter also fills OilOmList. For the two rows above,
                ' the string is "2*1//4*3" and the list holds (1,2) and (3,4).
                ml.OilOmStr = ConvertList2Str(msg.Value)
                sdfl.Add(ml)
            Next
            Return sdfl
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchFromTxt")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Writes each pair as oil*sampling, puts "//" before every segment, then strips the leading
    ''' one; an empty list yields an empty string.
    ''' </summary>
    Private Function ConvertList2Str(sl As List(Of ClassOilSampling)) As String
        Dim s As String = String.Empty
        For Each msg In sl
            s = s & "//" & msg.oil & "*" & msg.sampling
        Next

        If s.StartsWith("//") Then
            s = Right(s, s.Length - 2)
        End If
        Return s
    End Function
    Private Class ClassOilSampling
        Property oilFlag As String
        Property sampling As Double
        Property oil As Double
        Public Function FromTxtLine(vs As String) As Boolean
            ' Columns are read as sampling, oil, flag, and extra columns are ignored. Non-numeric
            ' text fails the implicit Double conversion and is caught, so the method returns
            ' False; sampling may already be set when that happens.
            Dim recList As String() = vs.Split(",")
            If recList.Length < 3 Then Return False
            Try
                Dim c As Integer = 0
                sampling = recList(c)
                c += 1
                oil = recList(c)

                c += 1
                oilFlag = recList(c)
                Return True
            Catch
                Return False
            End Try

        End Function
    End Class
    Property DBOprState As EnumDatabaseOprState
        Set(ByVal value As EnumDatabaseOprState)
            Me.dbOprStateValue = value
        End Set
        Get
            Return Me.dbOprStateValue
        End Get
    End Property
    Property Vsn As Integer
        Set(ByVal value As Integer)
            Me.vsnValue = value
        End Set
        Get
            Return Me.vsnValue
        End Get
    End Property
    Property OilOmStr2 As String
        Set(ByVal value As String)
            Me.oilOmStr2Value = value
            Try
                ' Splitting on a single "/" turns each "//" separator into an empty segment, which
                ' the length test skips. For "2*1//4*3" the segments are "2*1", "" and "4*3".
                Dim vcc() As String = value.Split("/")
                Dim vclist As New List(Of KeyValuePair(Of Single, Single))
                For Each msg In vcc

                    If Not msg.Length = 0 Then

                        Dim us() As String = msg.Split("*")
                        ' A segment without exactly one "*" is dropped. The second part becomes
                        ' the key and the first part the value. A part that cannot convert to
                        ' Single throws; the string field is then already updated while the list
                        ' keeps its old content.
                        If us.Length = 2 Then

                            vclist.Add(New KeyValuePair(Of Single, Single)(us(1), us(0)))

                        End If
                    End If
                Next
                Me.oilOmList2Value = vclist
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "SynOilOm2" & ex.Message)
            End Try
        End Set
        Get
            Return Me.oilOmStr2Value
        End Get
    End Property
    Property OilOmList2 As List(Of System.Collections.Generic.KeyValuePair(Of Single, Single))
        Set(ByVal value As List(Of System.Collections.Generic.KeyValuePair(Of Single, Single)))

            Me.oilOmList2Value = value
            Dim lstr As String = String.Empty
            ' Writes value*key, which is the reverse of the parsing in OilOmStr2, so a list
            ' round-trips through the string.
            For Each msg In value

                lstr = lstr & "//" & msg.Value & "*" & msg.Key
            Next
            If lstr.StartsWith("//") Then
                lstr = Right(lstr, lstr.Length - 2)
            End If
            Me.oilOmStr2Value = lstr
        End Set
        Get
            Return Me.oilOmList2Value
        End Get
    End Property
    Property OilOmStr As String
        Set(ByVal value As String)
            Me.OilOmStrValue = value
            Try
                ' Same parsing as OilOmStr2, but it fills the primary list used by OilOmList.
                Dim vcc() As String = value.Split("/")
                Dim vclist As New List(Of KeyValuePair(Of Single, Single))
                For Each msg In vcc

                    If Not msg.Length = 0 Then

                        Dim us() As String = msg.Split("*")
                        If us.Length = 2 Then

                            vclist.Add(New KeyValuePair(Of Single, Single)(us(1), us(0)))

                        End If
                    End If
                Next
                Me.oilOmListValue = vclist
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "SynOilOm1" & ex.Message)
            End Try
        End Set
        Get
            Return Me.OilOmStrValue
        End Get
    End Property
    ''' <summary>
    ''' Both lists start empty, so their getters return an empty list rather than Nothing until a
    ''' string or list is assigned.
    ''' </summary>
    Dim oilOmList2Value As New List(Of System.Collections.Generic.KeyValuePair(Of Single, Single))
    Dim oilOmListValue As New List(Of System.Collections.Generic.KeyValuePair(Of Single, Single))

    Dim OilOmStrValue As String
    ''' <summary>
    ''' Defaults to the time the object is created.
    ''' </summary>
    Dim createDateValue As Date = Now()
    Property createDate As DateTime
        Set(ByVal value As DateTime)
            Me.createDateValue = value
        End Set
        Get
            Return Me.createDateValue
        End Get
    End Property
    Dim sensorTypeValue As EnumSensorType
    Dim oilOmStr2Value As String
    Dim vsnValue As Integer
    Dim vehicleTypeValue As String
    Property sensorType As EnumSensorType
        Set(ByVal value As EnumSensorType)
            Me.sensorTypeValue = value
        End Set
        Get
            Return Me.sensorTypeValue
        End Get
    End Property
    Dim dbOprStateValue As EnumDatabaseOprState

    Property VehicleType As String
        Set(ByVal value As String)
            Me.vehicleTypeValue = value
        End Set
        Get
            Return Me.vehicleTypeValue

        End Get
    End Property
    Property OilOmList As List(Of System.Collections.Generic.KeyValuePair(Of Single, Single))
        Set(ByVal value As List(Of System.Collections.Generic.KeyValuePair(Of Single, Single)))

            Me.oilOmListValue = value
            Dim lstr As String = String.Empty
            For Each msg In value

                ' Rebuilds OilOmStr in the same oil*sampling form that BatchFromTxt produces.
                lstr = lstr & "//" & msg.Value & "*" & msg.Key
            Next
            If lstr.StartsWith("//") Then
                lstr = Right(lstr, lstr.Length - 2)
            End If
            Me.OilOmStrValue = lstr
        End Set
        Get
            Return Me.oilOmListValue
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' The enum is written as its numeric value narrowed to Byte.
        Dim d As Byte = Me.sensorType
        ' Fields are joined by commas; the pair string uses only "/" and "*", so FromStr can split
        ' the record back on commas.
        Return Vsn & "," & OilOmStr & "," & VehicleType & "," & d
    End Function
    Public Function FromStr(ByVal recStr As String) As Boolean
        Try
            Return FromStr(recStr.Split(","))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOIlOM_FromStr")
        End Try
        Return False
    End Function
    Public Function FromStr(ByVal myRecStr As String()) As Boolean
        Try
            ' This check needs only two fields, yet four are read. Because fields are assigned in
            ' order, a shorter record fails at the catch with Vsn and OilOmStr already set.
            If myRecStr.Length < 2 Then
                Return False
            End If
            Me.Vsn = myRecStr(0)
            ' Goes through the setter, so OilOmList is rebuilt from the text.
            Me.OilOmStr = myRecStr(1)
            Me.VehicleType = myRecStr(2)

            ' The numeric text converts implicitly to the enum, mirroring the Byte written by
            ' ToString.
            Me.sensorType = myRecStr(3)
            Return True

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOIlOM_FromStr")
        End Try
        Return False


    End Function

End Class
