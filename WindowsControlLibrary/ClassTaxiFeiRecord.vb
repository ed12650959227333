''' <summary>
''' Extends a TaxiFei row with callID, fei, feiType and addr. FromTaxiFei seeds an instance from a
''' ClassTaxiFei before the extra values are set, and ToString appends fei and feiType to the base
''' text.
''' </summary>
Public Class ClassTaxiFeiRecord
    Inherits ClassTaxiFei
   
    ''' <summary>
    ''' Copies the base fields except vno and ackCount. Sets addr to an empty string and callID to
    ''' -1, and leaves fei and feiType with whatever values they already held.
    ''' </summary>
    Public Sub FromTaxiFei(ByVal tf As ClassTaxiFei)
        With Me
            .companyId = tf.companyId
            .operateUser = tf.operateUser
            .oprDate = tf.oprDate
            .oprIp = tf.oprIp
            .tid = tf.tid
            .yuE = tf.yuE
            .addr = ""
            .callID = -1
        End With
    End Sub
  
    Private callIDValue As Integer
    Public Property callID() As Integer
        Get
            Return callIDValue
        End Get
        Set(ByVal value As Integer)
            callIDValue = value
        End Set
    End Property
    Private feiValue As Double
    Public Property fei() As Double
        Get
            Return feiValue
        End Get
        Set(ByVal value As Double)
            feiValue = value
        End Set
    End Property
    Private feiTypeValue As EnumTaxiFeiType
    Public Property feiType() As EnumTaxiFeiType
        Get
            Return feiTypeValue
        End Get
        Set(ByVal value As EnumTaxiFeiType)
            feiTypeValue = value
        End Set
    End Property
    Private addrValue As String
    Public Property addr() As String
        Get
            Return addrValue
        End Get
        Set(ByVal value As String)
            addrValue = value
        End Set
    End Property
     
    Public Overrides Function ToString() As String
        With Me
            Return MyBase.ToString & "," & .fei & "," & .feiType
        End With


    End Function
End Class
