''' <summary>
''' Holds one vehicle alert record and converts it to and from comma-separated text. ConvertToStr
''' and the four-argument FromStr share a layout whose field set depends on batch rights, with dates
''' and numbers formatted by the current culture. ToString and the one-argument FromStr share a
''' 13-field layout that stores times as UTC milliseconds and the batched flag as a byte. Both
''' FromStr overloads fill the current instance in place and return False instead of throwing when a
''' field is missing or fails to convert. ToSendMsg copies the identity, position and time fields
''' into a ClassSendMsg.
''' </summary>
Public Class ClassAlertMsg
    ''' <summary>
    ''' Backing store for Latitude. The value is kept as a Single, so any string set on Latitude
    ''' must parse as a number or CSng throws. Reading it back returns the reformatted number: in a
    ''' culture that uses "." as its decimal point, "31.50" comes back as "31.5".
    ''' </summary>
    Private latitudeValue As Single

    Public Property speed As Decimal
    Public Property Tid As String
    Public Property Vno As String
    Public Property MsgContent As String
    Public Property Longtitude As Single
    Public Property Latitude As String
        Get
            Return CStr(latitudeValue)
        End Get
        Set(value As String)
            latitudeValue = CSng(value)
        End Set
    End Property
    Public Property AlertTime As Date

    ''' <summary>
    ''' Gives every property a defined starting value, with Vsn and BatchCsn set to -1. The
    ''' assignment Latitude = 0 passes through the String setter, which converts 0 to "0" and then
    ''' back to a Single.
    ''' </summary>
    Sub New()
        With Me
            .AlertTime = Now
            .BatchDate = Now
            .AlertType = EnumAlertBit.紧急报警信息
            .BatchCsn = -1
            .BatchCsnName = ""
            .BatchDetails = ""
            .GroupName = ""
            .IsBatched = False
            .Latitude = 0
            .Longtitude = 0
            .MsgContent = ""
            .Owner = ""
            .speed = 0
            .Tid = ""
            .Vno = ""
            .Vsn = -1
            .WhoBatch = ""
            .WhyAlert = ""
        End With
    End Sub
    Public Property IsBatched As Boolean
    Public Property WhoBatch As String
    Public Property BatchDate As Date
    Public Property BatchDetails As String
    Public Property BatchCsn As Integer
    Public Property BatchCsnName As String
    Public Property WhyAlert As String
    Public Property Vsn As Integer
    Public Property AlertType As EnumAlertBit
    Public Property GroupName As String
    Public Property Owner As String

    ''' <summary>
    ''' With batch rights this writes 18 fields, and username goes in the slot that FromStr reads
    ''' back as BatchCsnName. Without rights it writes 6 fields, in the same order that FromStr
    ''' reads them when hasBatchRight is False. As in ToString, "," and ";" in the text fields are
    ''' written full-width so they cannot split the line, and the properties keep that text.
    ''' </summary>
    Public Function ConvertToStr(ByVal hasBatchRight As Boolean, Optional username As String = "") As String
        ReplaceStrWithCaps(WhyAlert)
        ReplaceStrWithCaps(MsgContent)
        If hasBatchRight Then
            ' username is passed ByVal, so the replacement changes only this call's copy, which
            ' becomes the fifth field. BatchCsnName is not written in this layout.
            ReplaceStrWithCaps(username)
            ReplaceStrWithCaps(BatchDetails)
            ReplaceStrWithCaps(WhoBatch)
            ReplaceStrWithCaps(GroupName)
            ReplaceStrWithCaps(Owner)
            With Me
                ' Dates and numbers are turned into text by implicit conversion, so they follow
                ' the current culture's format. The four-argument FromStr reads them back with
                ' CDate and CSng under that same culture.
                Return .Vsn & "," & .AlertTime & "," & .WhyAlert & "," & .IsBatched & "," &
                username & "," & .BatchDate & "," & .BatchDetails & "," &
                 .WhoBatch & "," &
                 .MsgContent & "," & .Longtitude & "," & .Latitude & "," & .speed & "," & .Tid & "," & ((.AlertType)) & "," &
                 CStr(.BatchCsn) & "," & .GroupName & "," & .Owner & "," & .Vno
            End With
        Else
            With Me
                Return .Vsn & "," & .AlertTime & "," &
                 .MsgContent & "," & .Longtitude & "," & .Latitude & "," & .WhyAlert
            End With
        End If
    End Function

    ''' <summary>
    ''' Parses the ConvertToStr layout starting at startIndex, so a record can follow other fields
    ''' in the same split array. Vno comes from the parameter, not from the text. In the batch
    ''' layout, fields after Latitude are not read. Any index or conversion error is caught and
    ''' returns False, and properties assigned before the failure keep their new values.
    ''' </summary>
    Public Function FromStr(ByVal myRecStr() As String, ByVal hasBatchRight As Boolean, ByVal vno As String, ByVal startIndex As Integer) As Boolean
        Try
            Dim myStartIndex As Integer = startIndex
            If hasBatchRight Then
                With Me
                    .Vsn = CInt(myRecStr(myStartIndex))
                    myStartIndex += 1
                    .AlertTime = CDate(myRecStr(myStartIndex))
                    myStartIndex += 1
                    .WhyAlert = myRecStr(myStartIndex)
                    myStartIndex += 1
                    .IsBatched = CBool(myRecStr(myStartIndex))
                    myStartIndex += 1
                    .BatchCsnName = myRecStr(myStartIndex)
                    myStartIndex += 1
                    .BatchDate = CDate(myRecStr(myStartIndex))
                    myStartIndex += 1
                    .BatchDetails = myRecStr(myStartIndex)
                    myStartIndex += 1
                    .WhoBatch = myRecStr(myStartIndex)
                    myStartIndex += 1
                    .MsgContent = myRecStr(myStartIndex)
                    If myStartIndex < myRecStr.Length Then
                        myStartIndex += 1
                        .Longtitude = CSng(myRecStr(myStartIndex))
                        myStartIndex += 1
                        .Latitude = myRecStr(myStartIndex)
                    End If
                    .Vno = vno
                End With
                Return True
            Else
                With Me
                    .Vsn = CInt(myRecStr(myStartIndex))
                    myStartIndex += 1
                    .AlertTime = CDate(myRecStr(myStartIndex))
                    myStartIndex += 1
                    .MsgContent = myRecStr(myStartIndex)
                    myStartIndex += 1
                    .Longtitude = CSng(myRecStr(myStartIndex))
                    myStartIndex += 1
                    .Latitude = myRecStr(myStartIndex)
                    myStartIndex += 1
                    .WhyAlert = myRecStr(myStartIndex)
                    .Vno = vno
                End With
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Parses the ToString layout from index 0. Fields 0 to 8 are required. Longtitude with
    ''' Latitude, and then speed with Tid, are each read as a pair only while more fields remain.
    ''' For example, 9 fields return True and leave the location unchanged, 13 fields fill every
    ''' property, and 10 fields fail when reading the missing Latitude.
    ''' </summary>
    Public Function FromStr(ByVal myRecStr() As String) As Boolean
        Try
            Dim myStartIndex As Integer = 0
            With Me
                .Vsn = CInt(myRecStr(myStartIndex))
                myStartIndex += 1
                .AlertTime = GetDateFromUtcMs(CLng(myRecStr(myStartIndex)))
                myStartIndex += 1
                .WhyAlert = myRecStr(myStartIndex)
                myStartIndex += 1
                .IsBatched = ConvertByteToBoolean(CByte(myRecStr(myStartIndex)))
                myStartIndex += 1
                .BatchCsnName = myRecStr(myStartIndex)
                myStartIndex += 1
                .BatchDate = GetDateFromUtcMs(CLng(myRecStr(myStartIndex)))
                myStartIndex += 1
                .BatchDetails = myRecStr(myStartIndex)
                myStartIndex += 1
                .WhoBatch = myRecStr(myStartIndex)
                myStartIndex += 1
                .MsgContent = myRecStr(myStartIndex)
                myStartIndex += 1
                If myStartIndex < myRecStr.Length Then
                    .Longtitude = CSng(myRecStr(myStartIndex))
                    myStartIndex += 1
                    .Latitude = myRecStr(myStartIndex)
                    myStartIndex += 1
                End If
                If myStartIndex < myRecStr.Length Then
                    .speed = CDec(myRecStr(myStartIndex))
                    myStartIndex += 1
                    .Tid = myRecStr(myStartIndex)
                    myStartIndex += 1
                End If
            End With
            Return True
        Catch ex As Exception
            ' The exception is logged at Critical level and reported as False instead of being
            ' rethrown.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AlertMsg_FromStr")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Produces the 13-field layout read by the one-argument FromStr. Unlike ConvertToStr, it
    ''' writes dates as UTC milliseconds and IsBatched as a byte. Calling it also rewrites four text
    ''' properties on the object itself.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            ' Each text property is copied to a local, converted, and assigned back, so the object
            ' keeps the full-width text. BatchCsnName and Tid are written unchanged.
            Dim s As String = .WhyAlert
            ReplaceStrWithCaps(s)
            .WhyAlert = s

            s = .BatchDetails
            ReplaceStrWithCaps(s)
            .BatchDetails = s

            s = .WhoBatch
            ReplaceStrWithCaps(s)
            .WhoBatch = s

            s = .MsgContent
            ReplaceStrWithCaps(s)
            .MsgContent = s

            Return .Vsn & "," & ConvertDateToUtcMs(.AlertTime) & "," & .WhyAlert & "," & ConvertBooleanToByte(.IsBatched) & "," &
               .BatchCsnName & "," & ConvertDateToUtcMs(.BatchDate) & "," & .BatchDetails & "," &
                .WhoBatch & "," &
                .MsgContent & "," &
                .Longtitude & "," &
                 .Latitude & "," & .speed & "," & .Tid
        End With
    End Function

    ''' <summary>
    ''' Builds a new ClassSendMsg from this alert's vehicle, speed, position, time and terminal
    ''' fields. MsgContent is placed in MyRemoteHostIP.
    ''' </summary>
    Public Function ToSendMsg() As ClassSendMsg
        Dim obj = New ClassSendMsg
        With obj
            .Vno = Me.Vno
            .VehicleSN = Me.Vsn
            .MyRecSpeed = Me.speed
            .MyRecLongtitude = Me.Longtitude
            .MyRecLatitude = Me.Latitude
            .MyRecDate = Me.AlertTime
            .MyRemoteHostIP = Me.MsgContent
            .MyTerminalID = Me.Tid
        End With
        Return obj
    End Function

End Class
