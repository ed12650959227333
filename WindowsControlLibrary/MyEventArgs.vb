''' <summary>
''' Event arguments that carry a start and an end time, each a plain get/set over its own field;
''' UserControlDateTimePicker fills both before raising MyValueChange.
''' </summary>
Public Class MyEventArgs
    Inherits EventArgs
    Private startTimeValue As DateTime
    Private endTimeValue As DateTime
    Public Property StartTime() As Date
        Get
            Return startTimeValue
        End Get
        Set(ByVal value As Date)
            Me.startTimeValue = value
        End Set
    End Property
    Public Property EndTime() As Date
        Get
            Return endTimeValue
        End Get
        Set(ByVal value As Date)
            Me.endTimeValue = value
        End Set
    End Property
End Class
