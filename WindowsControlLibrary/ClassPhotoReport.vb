''' <summary>
''' Pairs a serial number with a photo count and converts the pair to and from text of the form
''' vsn*count, for example 12*3.
''' </summary>
Public Class ClassPhotoReport
    Private vsnValue As Int32
    ''' <summary>
    ''' 流水号，一个照片可能需要多次传输，每次传输记录一个流水号
    ''' 原则上，流水号可以循环利用
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Vsn() As Int32
        Get
            Return vsnValue
        End Get
        Set(ByVal value As Int32)
            vsnValue = value
        End Set
    End Property

    Private photoCountValue As Int32
    ''' <summary>
    ''' 照片总数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PhotoCount() As Int32
        Get
            Return photoCountValue
        End Get
        Set(ByVal value As Int32)
            photoCountValue = value
        End Set
    End Property

    ''' <summary>
    ''' -1 marks both values as unset; ClassPhotoReportManager.Add rejects a report whose Vsn is
    ''' still -1.
    ''' </summary>
    Public Sub New()
        Me.Vsn = -1
        Me.PhotoCount = -1
    End Sub

    Public Overrides Function ToString() As String
        Return Vsn & "*" & PhotoCount
    End Function

    ''' <summary>
    ''' Fewer than two pieces leaves the -1 defaults in place, and extra pieces are ignored. A
    ''' non-numeric piece fails the implicit conversion and throws to the caller.
    ''' </summary>
    Public Sub FromStr(ByVal s As String)
        If s Is Nothing Then
            Exit Sub
        End If
        Dim mArr() As String = s.Split("*")
        If mArr.Length < 2 Then
            Exit Sub '验证记录完整性
        End If

        Me.Vsn = mArr(0)
        Me.PhotoCount = mArr(1)

    End Sub

End Class
