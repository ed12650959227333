''' <summary>
''' Holds report data types: a start/end date pair, a per-contract summary of five-data items, and a
''' row type for per-state search results. In the summary, assigning FiveDataList recomputes the
''' four state counters from the items' currentState. The counters can also be set directly, and the
''' next list assignment overwrites those values. The search-result list is kept separately, and the
''' count logic never reads it.
''' </summary>
Public Class DateInMonth
    Private startDateValue As Date
    Private endDateValue As Date

    Public Property StartDate As Date
        Get
            Return startDateValue
        End Get
        Set(ByVal value As Date)
            startDateValue = value
        End Set
    End Property

    Public Property EndDate As Date
        Get
            Return endDateValue
        End Get
        Set(ByVal value As Date)
            endDateValue = value
        End Set
    End Property
End Class

Namespace ZenriRen
    '金风五元数据统计表
    Public Class ClassFiveDataCountReport
        '所属合同
        Private contractValue As New ClassZenriRenContract
        '项目名称
        Private projNameValue As String
        '所属五元物资信息列表
        Private fiveDataListValue As New List(Of ClassFiveData)
        '其他状态产品数
        Private otherCountValue As Integer
        '海上状态产品数
        Private onlineCountValue As Integer
        '到货状态产品数
        Private arriveCountValue As Integer
        '安装状态产品数
        Private loadCountValue As Integer
        '项目号
        Private projectNoValue As String
        ''' <summary>
        ''' Independent of FiveDataList: assigning either list does not change the other list or the
        ''' counters.
        ''' </summary>
        Private fiveDataSearchReportListValue As New List(Of ClassFiveDataSearchReport)
        '所属合同
        Public Property Contract As ClassZenriRenContract
            Get
                Return contractValue
            End Get
            Set(ByVal value As ClassZenriRenContract)
                contractValue = value
            End Set
        End Property
        '项目名称
        Public Property ProjName As String
            Get
                Return projNameValue
            End Get
            Set(ByVal value As String)
                projNameValue = value
            End Set
        End Property
        '所属五元物资信息列表
        Public Property FiveDataList As List(Of ClassFiveData)
            Get
                ' Returns the stored list itself, so items added or removed through it later do
                ' not change the counters; only assigning a new list recounts.
                Return fiveDataListValue
            End Get
            Set(ByVal value As List(Of ClassFiveData))
                fiveDataListValue = value
                ' Counters are zeroed before counting so that reassigning a list replaces the old
                ' totals instead of adding to them; assigning Nothing leaves all four at zero and
                ' the getter then returns Nothing.
                onlineCountValue = 0
                loadCountValue = 0
                arriveCountValue = 0
                otherCountValue = 0
                If value IsNot Nothing Then
                    For Each fiveData In value
                        ' Each item increments exactly one counter, so the four totals always add
                        ' up to the list's length. For example, five items with states Arrived,
                        ' Arrived, InSite, Installed and any other state give ArriveCount 2,
                        ' OnlineCount 1, LoadCount 1 and OtherCount 1.
                        Select Case fiveData.currentState
                            '到货状态
                            Case EnumFiveDataState.From_Stock_Arrived
                                arriveCountValue += 1
                                '在安装中状态
                            Case EnumFiveDataState.From_Infactory_InSite
                                onlineCountValue += 1
                                '已安装状态
                            Case EnumFiveDataState.From_Infactory_Installed
                                loadCountValue += 1
                            Case Else
                                otherCountValue += 1
                        End Select
                    Next
                End If

            End Set
        End Property

        '其他状态产品数
        Public Property OtherCount As Integer
            Get
                Return otherCountValue
            End Get
            Set(ByVal value As Integer)
                ' Overwrites the derived value without touching FiveDataList, so the counters and
                ' the list can disagree until the list is assigned again.
                otherCountValue = value
            End Set
        End Property

        '海上状态产品数
        Public Property OnlineCount As Integer
            Get
                Return onlineCountValue
            End Get
            Set(ByVal value As Integer)
                onlineCountValue = value
            End Set
        End Property

        '到货状态产品数
        Public Property ArriveCount As Integer
            Get
                Return arriveCountValue
            End Get
            Set(ByVal value As Integer)
                arriveCountValue = value
            End Set
        End Property

        '安装状态产品数
        Public Property LoadCount As Integer
            Get
                Return loadCountValue
            End Get
            Set(ByVal value As Integer)
                loadCountValue = value
            End Set
        End Property

        '项目号
        Public Property projectNo As String
            Get
                Return projectNoValue
            End Get
            Set(ByVal value As String)
                projectNoValue = value
            End Set
        End Property

        Public Property fiveDataSearchReportList As List(Of ClassFiveDataSearchReport)
            Get
                Return fiveDataSearchReportListValue
            End Get
            Set(ByVal value As List(Of ClassFiveDataSearchReport))
                fiveDataSearchReportListValue = value
            End Set
        End Property

    End Class
    '按状态查询五元表
    Public Class ClassFiveDataSearchReport
        ''' <summary>
        ''' A plain stored Double with no link to the summary's Integer LoadCount; nothing in this
        ''' class computes it from other fields.
        ''' </summary>
        Public Property loadCount As Double
        '查询状态
        Public Property currentState As EnumFiveDataState

        Public Property item_desc As String

        Public Property item_num As String

        Public Property project_no As String

        Public Property Rcv_Name As String

        Public Property categoryType As EnumZenriRenCategoryType
    End Class
End Namespace
