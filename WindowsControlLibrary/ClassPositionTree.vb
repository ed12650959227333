''' <summary>
''' Holds three independent values, Vsn as a 32-bit integer and Vno and Tid as strings, each a
''' read-write property over a private field that returns exactly what was last assigned.
''' </summary>
Public Class ClassPositionTree
    Private vsnValue As Int32
    Private vnoValue As String
    Private tidValue As String
    Property Vsn As Int32
        Get
            Return Me.vsnValue
        End Get
        Set(ByVal Value As Int32)
            Me.vsnValue = Value
        End Set
    End Property
    Property Vno As String
        Get
            Return Me.vnoValue
        End Get
        Set(ByVal Value As String)
            Me.vnoValue = Value
        End Set
    End Property
    Property Tid As String
        Get
            Return Me.tidValue
        End Get
        Set(ByVal Value As String)
            Me.tidValue = Value
        End Set
    End Property
End Class
