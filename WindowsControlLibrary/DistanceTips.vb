''' <summary>
''' Holds one distance tip and converts it to and from a single comma-separated line of 13 fields.
''' ToString writes the fields in a fixed order, with dates as UTC milliseconds and enums and the
''' boolean as byte values. FromStr reads that same order from an already split array, starting at a
''' caller-given offset. The two field orders must stay identical, or values load into the wrong
''' properties.
''' </summary>
Public Class DistanceTips
    Public Property displayCount As Integer
    Public Property basicTerminalDistance As Double
    ''' <summary>
    ''' Derived and never serialized. Example: basicTerminalDistance 105.5 and basicDistance 100
    ''' give 5.5.
    ''' </summary>
    Public ReadOnly Property distanceCorrect As Double
        Get
            Return basicTerminalDistance - basicDistance
        End Get
    End Property
    Public Property VehicleNo As String
    Public Property oprState As WindowsControlLibrary.EnumDatabaseOprState
    Public Property batchType As WindowsControlLibrary.EnumDistanceTipsType
    Public Property intervalTime As Double
    Public Property basicDate As New Date
    Public Property isPhoneTips As Boolean
    Public Property batchTime As DateTime = Now
    Public Property sn As Integer
    Public Property displayInfo As String
    Public Property batched As WindowsControlLibrary.EnumIsBatched
    Public Property intervalDistance As Double
    Public Property basicDistance As Double
    Public Property terminalID As String

    Public Overrides Function ToString() As String
        With Me
            ' The enums are narrowed to Byte, so their numeric values are written rather than
            ' their names. A value above 255 would throw on conversion.
            Dim batchedByte As Byte = .batched
            Dim batchTypeByte As Byte = .batchType
            Dim oprStateByte As Byte = .oprState
            ' displayInfo and terminalID are written as they are. A comma inside either shifts
            ' every later field when the line is split and read back.
            Return (ConvertDateToUtcMs(.basicDate) & "," & _
                    .basicDistance & "," & _
                    batchedByte & "," & _
                    ConvertDateToUtcMs(.batchTime) & "," & _
                    batchTypeByte & "," & _
                    .displayInfo & "," & _
                    .intervalDistance & "," & _
                    .intervalTime & "," & _
                    ConvertBooleanToByte(.isPhoneTips) & "," & _
                    oprStateByte & "," & _
                    .sn & "," & _
                    .terminalID & "," & _
                    .basicTerminalDistance)
        End With

    End Function
    Public Function FromStr(myStr() As String, ByVal i As Integer) As Boolean
        Try
            ' i is the index of the first field. For example, i = 2 needs Length of at least 15
            ' and reads myStr(2) through myStr(14). Because i is ByVal, the caller's index does
            ' not advance.
            If myStr.Length >= 13 + i Then
                With Me

                    .basicDate = GetDateFromUtcMs(CLng(myStr(i)))
                    i = i + 1
                    ' This is an implicit string-to-Double conversion. Non-numeric text throws and
                    ' lands in the Catch.
                    .basicDistance = myStr(i)
                    i = i + 1
                    .batched = CType(CByte(myStr(i)), EnumIsBatched)
                    i = i + 1
                    .batchTime = GetDateFromUtcMs(CLng(myStr(i)))
                    i = i + 1
                    .batchType = CType(CByte(myStr(i)), EnumDistanceTipsType)
                    i = i + 1
                    .displayInfo = myStr(i)
                    i = i + 1
                    .intervalDistance = myStr(i)
                    i = i + 1
                    .intervalTime = myStr(i)
                    i = i + 1
                    .isPhoneTips = ConvertByteToBoolean(CByte(myStr(i)))
                    i = i + 1
                    .oprState = CType(CByte(myStr(i)), EnumDatabaseOprState)
                    i = i + 1
                    .sn = CInt(myStr(i))
                    i = i + 1
                    .terminalID = myStr(i)
                    i = i + 1
                    .basicTerminalDistance = myStr(i)
                End With
                ' Properties are assigned one at a time. A conversion failure partway through
                ' returns False with the earlier properties already overwritten.
                Return True
            End If
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DistanceTips_FromStr")
            Return False
        End Try
        ' A too-short array returns False and leaves every property unchanged.
        Return False
    End Function

End Class
