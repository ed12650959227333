''' <summary>
''' Holds one finished workflow-step record. FromTodo fills it by copying the matching fields of a
''' ClassCAR_BIZ_TODO item, so a pending task can be kept as done.
''' </summary>
Public Class ClassCAR_BIZ_DONE
    Property ID As Integer
    Property BIZ_ID As String '业务记录流水号
    Property APPLY_SUBJECT As String '申请单标题
    Property FLOW_NODE_ID As String '流程节点编号
    Property FLOW_NODE_NAME As String '流程节点名称
    Property USER_CODE As String '接收用户登录名
    Property USER_NAME As String '接收用户姓名
    Property ORG_CODE As String '接收用户所在组织代码
    Property ORG_NAME As String '接收用户所在组织名称
    Property RECEIVE_TIME As String '流程到达时间
    Property FINISH_TIME As String '流程处理时间
    Property [STATE] As EnumCAR_BIZ_DONEState '流程工作状态
    Property OPINION As String '审批意见
    Property NODE_LEVEL As Integer '流程节点层级

    ''' <summary>
    ''' Copies field by field into Me. FINISH_TIME is never set here, so it keeps its prior value,
    ''' which is Nothing on a fresh instance.
    ''' </summary>
    Sub FromTodo(todo As ClassCAR_BIZ_TODO)
        With Me
            .APPLY_SUBJECT = todo.APPLY_SUBJECT
            .BIZ_ID = todo.BIZ_ID
            .FLOW_NODE_ID = todo.FLOW_NODE_ID
            .FLOW_NODE_NAME = todo.FLOW_NODE_NAME
            .ID = todo.ID
            .NODE_LEVEL = todo.NODE_LEVEL
            .OPINION = todo.APPROVAL_OPINION
            .ORG_CODE = todo.ORG_CODE
            .ORG_NAME = todo.ORG_NAME
            .RECEIVE_TIME = todo.RECEIVE_TIME
            .STATE = todo.WORK_STATE
            .USER_CODE = todo.USER_CODE
            .USER_NAME = todo.USER_NAME
        End With

    End Sub

End Class
