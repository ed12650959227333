''' <summary>
''' Holds one listen port and two IP and port pairs, named tmTrans and trans.
''' </summary>
Public Structure StruGateConverterValue
    Dim listenPort As Int32
    Dim tmTransIP As String
    Dim tmTransPort As Int32
    Dim transIP As String
    Dim transPort As Int32
End Structure
