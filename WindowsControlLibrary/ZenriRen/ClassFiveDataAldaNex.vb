' Wraps a success flag, one header record and its detail rows, and keeps the header's detail list
' in step with the property.
Namespace ZenriRen
    Public Class ClassFiveDataAldaNex
        Public Property success As Boolean

        Public Property five_sheet As New ClassFiveData

        Private _five_sheets_details As New List(Of ClassFiveDetailData)

        Public Property five_sheets_details As List(Of ClassFiveDetailData)
            Set(value As List(Of ClassFiveDetailData))
                _five_sheets_details = value

                ' Assigning the list also hands it to five_sheet, so a deserialized detail list
                ' reaches the header; the getter still returns the backing field.
                Me.five_sheet.FiveDetailDataList = value
            End Set
            Get
                Return _five_sheets_details
            End Get
        End Property

    End Class
End Namespace
