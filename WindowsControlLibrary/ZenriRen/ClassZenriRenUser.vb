' Holds one account with its regions, flags and rights. createDate keeps a Date internally but
' exposes text, and rights is recomputed whenever rightsStr is set.
Imports Newtonsoft.Json
Namespace ZenriRen
Public Class ClassZenriRenUser
    Public Property isDelete As Boolean



	Public Property Regions As New List(Of ClassZenriRenRegion)

    ''' <summary>
    ''' Reads as 24-hour yyyy-MM-dd HH:mm:ss; writing converts the string implicitly, so text that
    ''' is not a date throws.
    ''' </summary>
    Public Property createDate As String
        Get
            Return _createDate.ToString("yyyy-MM-dd HH:mm:ss")
        End Get
        Set(value As String)
            _createDate = value
        End Set
    End Property


    Public Property enabled As Boolean
    Public Property dept_name As String
    Public Property full_name As String
    Public Property account_name As String
    Public Property rights As Int64
	
	
    ''' <summary>
    ''' Setting rights directly leaves rightsStr unchanged, so the two can disagree.
    ''' </summary>
    Public Property rightsStr As String
        Get
            Return _rightsStr
        End Get
        Set(value As String)
            _rightsStr = value
            rights = ConvertBinaryStrToInt64(value)
        End Set
    End Property	
    Public Property isUserRole As EnumsIsUserRole
    Public Property sn As Integer


    Private _createDate As Date = Now
    Private _rightsStr As String
    Public Overrides Function ToString() As String
        Return account_name & "," & createDate & "," & dept_name & "," & enabled & "," & full_name & "," & sn
    End Function

    
	
End Class
End Namespace
