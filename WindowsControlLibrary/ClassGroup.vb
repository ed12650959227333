Public Class ClassGroup
    Property SubGroupList As List(Of ClassGroup) = New List(Of ClassGroup) '子分组
    Property SubVehicleList As List(Of ClassVehicleInfo) = New List(Of ClassVehicleInfo)
    Property Centersn As Integer
    ''' <summary>
    ''' 分组ID
    ''' </summary>
    Property groupID As Integer
    ''' <summary>
    ''' 分组名称
    ''' </summary>
    Property GroupName As String
    ''' <summary>
    ''' 分组责任人
    ''' </summary>
    Property GroupManager As String
    ''' <summary>
    ''' 分组地址
    ''' </summary>
    Property GroupAddress As String
    ''' <summary>
    ''' 分组电话
    ''' </summary>
    Property GroupPhone As String
    ''' <summary>
    ''' 当组属于某部门
    ''' </summary>
    Property belongto As Integer
    Property IsShare As Boolean
    Property CreateDate As String = Now
    Public Sub New()
        Me.GroupAddress = 1
        Me.GroupName = 1
        Me.GroupManager = 1
        Me.GroupPhone = 1
        Me.belongto = -1
        Me.IsShare = False
        Me.CreateDate = Now
    End Sub
    ''' <summary>
    ''' Field order must match FromStr. A comma inside any text field shifts every later field when
    ''' read back. CreateDate must parse with CDate or this throws.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.groupID & "," & Trim(Me.GroupName) & ", " & Trim(Me.GroupManager) & ", " & Trim(Me.GroupAddress) & _
         ", " & Trim(Me.GroupPhone) & "," & Me.belongto & "," & Me.Centersn & "," & ConvertBooleanToByte(Me.IsShare) & "," & _
         ConvertDateToUtc(CDate(Me.CreateDate))
    End Function
    ''' <summary>
    ''' Any exception, including a Nothing record, yields False.
    ''' </summary>
    Public Overloads Function FromStr(ByVal myRecStr As String) As Boolean
        Dim strArray() As String
        Try
            strArray = myRecStr.Split(","c)
            Return FromStr(strArray, 0)
        Catch ex As Exception
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Needs at least seven fields: ID, name, manager, address, phone, belongto, Centersn. IsShare
    ''' is read only when an eighth field exists, and CreateDate only when a ninth does. On failure
    ''' it returns False, and fields already assigned keep their new values.
    ''' </summary>
    Public Overloads Function FromStr(ByVal myStr() As String, ByVal i As Integer) As Boolean
        Try
            If myStr.Length < 7 Then Return False
            'ID
            With Me
                .groupID = CInt(myStr(i))
                i += 1
                .GroupName = Trim(myStr(i))
                i += 1
                .GroupManager = Trim(myStr(i))
                i += 1
                .GroupAddress = Trim(myStr(i))
                i += 1
                .GroupPhone = Trim(myStr(i))
                i += 1
                .belongto = CInt(myStr(i))
                i += 1
                .Centersn = CInt(myStr(i))
                i += 1
                If i < myStr.Length Then
                    .IsShare = ConvertByteToBoolean(CByte(myStr(i)))
                    i += 1
                    If i < myStr.Length Then .CreateDate = CStr(GetDateFromUtc(CLng(myStr(i))))
                End If
            End With

            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "groupinfo_FromStr")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Shallow copy: the clone shares SubGroupList and SubVehicleList with the original.
    ''' </summary>
    Public Function Clone() As ClassGroup
        Return CType(Me.MemberwiseClone, ClassGroup)
    End Function
End Class
