''' <summary>
''' Carries two ClassSendMsg lists, accList and planetDataList. Both start empty, and either setter
''' replaces the list object, so references held elsewhere keep the old list.
''' </summary>
Public Class ClassTrackPlanetDataWithReport
    Private accListValue As New List(Of ClassSendMsg)
    Public Property accList() As List(Of ClassSendMsg)
        Get
            Return accListValue
        End Get
        Set(ByVal value As List(Of ClassSendMsg))
            accListValue = value
        End Set
    End Property

    Private planetDataListValue As New List(Of ClassSendMsg)
    Public Property planetDataList() As List(Of ClassSendMsg)
        Get
            Return planetDataListValue
        End Get
        Set(ByVal value As List(Of ClassSendMsg))
            planetDataListValue = value
        End Set
    End Property
End Class
