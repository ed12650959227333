' Holds one to-do entry of a car business flow: which node and which user and organisation must
' act, when it arrived, the days left and its work state, plus a linked business-info object.
' FromExchange and FromCourse fill it from a flow exchange record or a course record, and each
' overwrites only the fields it copies.
Imports System.Data.SqlClient
Public Class ClassCAR_BIZ_TODO
    ''' <summary>
    ''' Each new entry gets its own empty business-info object, so it is not Nothing unless a caller
    ''' sets it to Nothing.
    ''' </summary>
    Public Property CarBizInfo As New ClassCAR_BUSINESS_INFO
    Public Property ID As Integer
    Public Property BIZ_ID As String
    Public Property APPLY_SUBJECT As String
    Public Property FLOW_NODE_ID As String
    Public Property FLOW_NODE_NAME As String
    Public Property USER_CODE As String
    Public Property USER_NAME As String
    Public Property ORG_CODE As String
    Public Property ORG_NAME As String
    Public Property RECEIVE_TIME As String
    Public Property DEADLINE As String
    Public Property SURPLUS_DAYS As Integer
    Public Property WORK_STATE As EnumCarBizTodoState
    Public Property APPROVAL_OPINION As String
    Public Property NODE_LEVEL As Integer
    ''' <summary>
    ''' Copies only the node and assignee fields. BIZ_ID, RECEIVE_TIME, SURPLUS_DAYS and WORK_STATE
    ''' keep whatever they held before, so set them separately.
    ''' </summary>
    Public Sub FromExchange(ByVal e As ClassCAR_FLOW_EXCHANGE)
        With Me
            .FLOW_NODE_ID = e.FLOW_NODE_ID
            .FLOW_NODE_NAME = e.FLOW_NODE_NAME
            .USER_CODE = e.USER_CODE
            .USER_NAME = e.USER_NAME
            .ORG_CODE = e.ORG_CODE
            .ORG_NAME = e.ORG_NAME
            .NODE_LEVEL = e.NODE_LEVEL
        End With
    End Sub
    ''' <summary>
    ''' Also copies BIZ_ID, the receive time, the days left and the course STATE into WORK_STATE.
    ''' APPLY_SUBJECT, DEADLINE, APPROVAL_OPINION and ID are left as they were.
    ''' </summary>
    Public Sub FromCourse(ByVal course As ClassCAR_BIZ_COURSE)
        With Me
            .BIZ_ID = course.BIZ_ID
            .FLOW_NODE_ID = course.FLOW_NODE_ID
            .FLOW_NODE_NAME = course.FLOW_NODE_NAME
            .USER_NAME = course.USER_NAME
            .USER_CODE = course.USER_CODE
            .ORG_CODE = course.ORG_CODE
            .ORG_NAME = course.ORG_NAME
            .RECEIVE_TIME = course.RECEIVE_TIME
            .SURPLUS_DAYS = course.SURPLUS_DAYS
            .WORK_STATE = course.STATE
            .NODE_LEVEL = course.NODE_LEVEL
        End With
    End Sub
End Class
