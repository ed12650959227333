''' <summary>
''' Node of the group and vehicle tree built by GetBindTree; currentType is 0 for groups and 1 for
''' vehicles, and children starts empty.
''' </summary>
Public Class ClassTreeBind
    Public Property Icon As String
    Public Property EditIcon As String
    Public Property DisplayName As String
    Public Property Name As String
    Public Property id As Integer
    Public Property ParentID As Integer
    Public Property IsExpanded As Boolean
    Public Property currentType As Byte
    Public Property children As New List(Of ClassTreeBind)
End Class
