''' <summary>
''' 标识本地的某个UserID,CallID 接下来的操作可以直接依靠对象来操作，而不是去读数据库
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class ClassTaxiUserIDCallID
    Private callIDValue As UInt16
    Private userIDValue As String
    ''' <summary>
    ''' Sets both values through the properties; with no parameterless constructor, every instance
    ''' is built from a user ID and a call ID.
    ''' </summary>
    Sub New(ByVal uid As String, ByVal cID As UInt16)
        Me.UserID = uid
        Me.CallID = cID
    End Sub
    ''' <summary>
    ''' Stores any UInt16 from 0 to 65535 without a check.
    ''' </summary>
    Public Property CallID As UInt16
        Get
            Return callIDValue
        End Get
        Set(ByVal value As UInt16)
            callIDValue = value
        End Set
    End Property
    Public Property UserID As String
        Get
            Return userIDValue
        End Get
        Set(ByVal value As String)
            userIDValue = value
        End Set
    End Property
End Class
