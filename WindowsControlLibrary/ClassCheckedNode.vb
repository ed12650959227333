' Holds a node's display text, name and tooltip text as three plain string properties over private
' fields, with no validation or change notification. Option Strict On makes implicit narrowing
' conversions a compile error in this file.
Option Strict On
Public Class ClassCheckedNode
    Private nodeTextValue As String
    Private nodeNameValue As String
    Private toolTipTextValue As String
    Public Property NodeText() As String
        Get
            Return Me.nodeTextValue
        End Get
        Set(ByVal Value As String)
            Me.nodeTextValue = Value
        End Set
    End Property
    Public Property NodeName() As String
        Get
            Return Me.nodeNameValue
        End Get
        Set(ByVal Value As String)
            Me.nodeNameValue = Value
        End Set
    End Property
    Public Property ToolTipText() As String
        Get
            Return Me.toolTipTextValue
        End Get
        Set(ByVal Value As String)
            Me.toolTipTextValue = Value
        End Set
    End Property
End Class
