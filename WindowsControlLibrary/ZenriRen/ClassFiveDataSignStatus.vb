' Shapes the sign-status reply. ClassRecFiveDataSignStatus is the outer JSON object, and its
' sign_result carries the validation result, sign-in time and user, and the line and header ids.
Namespace ZenriRen
    Public Class ClassFiveDataSignStatus
        Public Property success As Boolean
        
        Public Property Validate_Result As EnumFiveDataValidateResult
        Public Property SignIn_Date As New Date
        Public Property SignIn_User_Name As String
        Public Property Line_Id As String
        Public Property Header_Id As String
    End Class
    Public Class ClassRecFiveDataSignStatus
        Public Property sign_result As ClassFiveDataSignStatus = New ClassFiveDataSignStatus
    End Class
End Namespace
