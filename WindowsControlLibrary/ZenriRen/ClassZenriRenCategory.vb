' Holds one category record together with its goods fields, and converts it to and from a
' comma-separated line. The constructor gives most properties an empty or neutral starting value.
' Setting category_description also derives blade_model and machine_model from it. ToString writes
' ten fields in a fixed order and FromStr reads them back in that same order, so the two must
' change together.
Imports Newtonsoft.Json
Imports System.Data.SqlClient

Namespace ZenriRen
Public Class ClassZenriRenCategory
    Public Property category_name As String
    Public Property id As Integer

    Sub New()
        With Me
            .blade_model = ""
            .category_code = ""
            .category_description = ""
            .createDate = Now
            .machine_model = ""
            .isEnable = False
            .goods_code = ""
            .goods_description = ""
            .goods_id = ""
            .deleted = False
            .id = -1
            .category_name = ""
        End With
    End Sub
    Public Property deleted As Boolean
    Public Property goods_description As String
    Public Property goods_code As String
    Public Property goods_id As String
    Public Property isEnable As Boolean
    Public Property category_Type As Integer
    Public Property category_code As String
    Public Property createDate As DateTime
    Private category_descriptionValue As String
    Public Property category_description As String
        Get
            Return category_descriptionValue
        End Get
        Set(value As String)
            ' The raw text is stored before any parsing, so it is kept even when the parsing below
            ' fails.
            category_descriptionValue = value
            Try
                Dim dotpos = value.IndexOf(".")
                Dim gangpos = value.IndexOf("/")
                ' Unless the text contains both a '.' and a '/', the two model properties keep
                ' their previous values.
                If dotpos <> -1 And gangpos <> -1 Then
                    ' The text between the first '.' and the first '/' becomes blade_model, and
                    ' everything after the '/' becomes machine_model. Mid is 1-based, hence the
                    ' +2. For "AB.X12/M5", dotpos is 2 and gangpos is 6, giving Mid(value, 4, 3) =
                    ' "X12" and Mid(value, 8, 4) = "M5"; Mid stops at the end of the string.
                    blade_model = Mid(value, dotpos + 2, gangpos - dotpos - 1)
                    machine_model = Mid(value, gangpos + 2, value.Length - gangpos + 1)
                End If
            Catch ex As Exception
                ' If '/' comes before '.', the length passed to Mid is negative and Mid throws; a
                ' Nothing value fails at IndexOf. Both cases are only logged, and the models keep
                ' their earlier values.
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategory_category_description")
            End Try

        End Set
    End Property
    Private category_idValue As String
    Public Property category_id As String
        Get
            Return category_idValue
        End Get
        Set(value As String)
            ' An empty id is stored as "0", because the Integer 0 converts to text. A Nothing
            ' value throws at value.Length, and this setter has no Catch.
            If value.Length = 0 Then
                value = 0
            End If
            category_idValue = value
        End Set
    End Property

    Public Property blade_model As String
    Public Property machine_model As String
    Public Overrides Function ToString() As String
        With Me
            ' category_name and the goods fields are not written. A comma inside any field becomes
            ' an extra element when FromStr(String) splits the line, which shifts every later
            ' field.
            Return .category_code & "," & .category_description & "," & .category_id & "," & .category_Type & "," & ConvertDateToUtcMs(.createDate) & "," & .blade_model & "," & .machine_model & "," & .isEnable & "," & .deleted & "," & .id
        End With
    End Function
    Public Function FromStr(myRecStr As String) As Boolean
        FromStr = FromStr(myRecStr.Split(","))

    End Function
    ''' <summary>
    ''' Fields are assigned one at a time, so when an index or conversion fails midway the earlier
    ''' fields stay changed, the error is logged and False is returned.
    ''' </summary>
    Public Function FromStr(myStr As String()) As Boolean
        Try
            Dim posStr As Integer = 0
            With Me
                .category_code = myStr(posStr)
                posStr += 1
                .category_description = myStr(posStr)
                posStr += 1
                .category_id = myStr(posStr)
                posStr += 1
                ' category_Type, isEnable, deleted and id rely on implicit text conversion; for
                ' example, isEnable accepts the "True" or "False" that ToString writes.
                .category_Type = myStr(posStr)
                posStr += 1

                .createDate = GetDateFromUtcMs(myStr(posStr))
                posStr += 1

                ' These are assigned after category_description, so the explicit fields replace
                ' whatever its setter derived.
                .blade_model = myStr(posStr)
                posStr += 1
                .machine_model = myStr(posStr)
                posStr += 1
                .isEnable = myStr(posStr)
                posStr += 1
                .deleted = myStr(posStr)
                posStr += 1
                .id = myStr(posStr)
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategory_FromStr")
        End Try
        Return False

    End Function


End Class
End Namespace
