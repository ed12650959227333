' Reads and writes rows of the ZenrirenPrice SQL Server table, turning each row into a
' ClassZenrirenPrice with one property per column. Each query and write comes as a pair: the
' connection-string form opens a connection, calls the SqlConnection form with it, and disposes it
' when that call returns. All SQL is built by string concatenation, with single quotes doubled in
' text values and floating-point values formatted in the invariant culture. Every reader row
' passes through GetClassFromReader. Single-row lookups return the first matching row or Nothing,
' GetList returns a List, and writes return the result of SqlExecuteNonQuery, with Nothing or -1
' standing for a logged exception.
Imports System.Data.SqlClient

Namespace ZenriRen

    ''' <summary>
    ''' Data access for the ZenrirenPrice table. Each operation has a connection-string overload
    ''' that opens and disposes its own connection, and an overload that runs on a connection the
    ''' caller has already opened. Errors are logged and not rethrown.
    ''' </summary>
    Public Class ClassZenrirenPriceManager
        Implements InterfaceSqlCommon(Of ClassZenrirenPrice)
        Public Function Delete(ByVal dbStr As String, ByVal t As ClassZenrirenPrice) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenPrice).Delete

        End Function

        Public Function Delete(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As ClassZenrirenPrice) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenPrice).Delete

        End Function

        Public Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenPrice).DeleteByFlag

        End Function

        Public Function DeleteByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenPrice).DeleteByFlag

        End Function

        ''' <summary>
        ''' Looks up one row by its ID column, with flag holding the ID value. The Return inside
        ''' Using disposes the connection before the value reaches the caller. The catch here mainly
        ''' sees connection and Open failures, because the SqlConnection overload catches its own
        ''' query errors.
        ''' </summary>
        Public Function GetClassById(ByVal dbStr As String, ByVal flag As Integer) As ClassZenrirenPrice
            Try
                Using sqlConn As New Data.SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetClassById(sqlConn, flag)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenPrice_GetClassById")
            End Try
            ' Reached only after an exception, so Nothing here means the connection could not be
            ' opened or used. The inner overload also returns Nothing when no row matches, so
            ' callers cannot tell a missing row from a failure.
            Return Nothing
        End Function

        ''' <summary>
        ''' This private member satisfies the interface's Integer overload of GetClassByFlag. It is
        ''' reachable only through an InterfaceSqlCommon reference, and a call made that way runs a
        ''' lookup by ID.
        ''' </summary>
        Private Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassZenrirenPrice Implements InterfaceSqlCommon(Of ClassZenrirenPrice).GetClassByFlag
            Return GetClassById(dbStr, flag)
        End Function

        Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As ClassZenrirenPrice Implements InterfaceSqlCommon(Of ClassZenrirenPrice).GetClassByFlag

        End Function

        ''' <summary>
        ''' The caller must pass a connection that is already open. The connection stays open after
        ''' this method returns.
        ''' </summary>
        Public Function GetClassById(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal flag As Integer) As ClassZenrirenPrice
            Try
                ' flag is an Integer, so it goes into the SQL without quotes. For example, flag 7
                ' gives "SELECT * FROM ZenrirenPrice WHERE (id = 7)".
                Dim sqlStr As String = "SELECT * FROM ZenrirenPrice WHERE (id = " & flag & ")"
                Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlStr, "ClassZenrirenPrice_GetClassById1")
                    ' The loop returns on its first pass, so at most one row is mapped. If the
                    ' reader has no rows, control falls through to Return Nothing.
                    While r.Read
                        Return GetClassFromReader(r)
                    End While
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenPrice_GetClassById")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Private interface implementation for the open-connection form. Like the
        ''' connection-string form, it forwards to GetClassById, so a flag lookup is an ID lookup.
        ''' </summary>
        Private Function GetClassByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal flag As Integer) As ClassZenrirenPrice Implements InterfaceSqlCommon(Of ClassZenrirenPrice).GetClassByFlag
            Return GetClassById(sqlConn, flag)
        End Function

        Public Function GetClassByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal flag As String) As ClassZenrirenPrice Implements InterfaceSqlCommon(Of ClassZenrirenPrice).GetClassByFlag

        End Function

        ''' <summary>
        ''' Maps the reader's current row, so the caller must already have called Read. Columns are
        ''' read by name, so their order in the SELECT does not matter, but every column listed here
        ''' must be present in the result. Any failed read or conversion is caught and turns the
        ''' whole row into Nothing.
        ''' </summary>
        Public Function GetClassFromReader(ByVal r As System.Data.SqlClient.SqlDataReader) As ClassZenrirenPrice Implements InterfaceSqlCommon(Of ClassZenrirenPrice).GetClassFromReader

            Try
                Dim t As New ClassZenrirenPrice
                With t

                    ' The Object values from the reader are converted implicitly to each
                    ' property's type. Text columns go through Trim, so surrounding spaces stored
                    ' in the table never reach the object.
                    .ALLOWANCE = (r("ALLOWANCE"))
                    .CARRIER_ID = (r("CARRIER_ID"))
                    .CARRIER_NAME = Trim(r("CARRIER_NAME"))
                    .GOODS_CATEGORY_NAME = Trim(r("GOODS_CATEGORY_NAME"))
                    .GOODS_ID = (r("GOODS_ID"))
                    .GOODS_NAME = Trim(r("GOODS_NAME"))
                    .ID = (r("ID"))
                    .MILES = (r("MILES"))
                    .PRICE_LETTER_ID = (r("PRICE_LETTER_ID"))
                    .PROJECT_ID = (r("PROJECT_ID"))
                    .PROJECT_NAME = Trim(r("PROJECT_NAME"))
                    .QUANTITY = (r("QUANTITY"))
                    .SEND_COMPANY = Trim(r("SEND_COMPANY"))
                    .SEND_SITE_NAME = Trim(r("SEND_SITE_NAME"))
                    .SET_PRICE = (r("SET_PRICE"))
                    .UNIT_PRICE = (r("UNIT_PRICE"))
                    ' Assigning UPDATED_At also sets UpdateDate through that property's setter. A
                    ' text value that cannot be converted to a Date makes this row come back as
                    ' Nothing.
                    .UPDATED_At = (r("UPDATED_At"))
                    .WEIGHT = Trim(r("WEIGHT"))


                End With
                Return t


            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenPrice_GetClassFromReader")
            End Try
            Return Nothing

        End Function

        Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassZenrirenPrice) Implements InterfaceSqlCommon(Of ClassZenrirenPrice).GetListByFlag

        End Function

        Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As System.Collections.Generic.List(Of ClassZenrirenPrice) Implements InterfaceSqlCommon(Of ClassZenrirenPrice).GetListByFlag

        End Function

        Public Function GetListByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassZenrirenPrice) Implements InterfaceSqlCommon(Of ClassZenrirenPrice).GetListByFlag

        End Function

        Public Function GetListByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal flag As String) As System.Collections.Generic.List(Of ClassZenrirenPrice) Implements InterfaceSqlCommon(Of ClassZenrirenPrice).GetListByFlag

        End Function

        ''' <summary>
        ''' Connection-string form of the five-column price match. A failure to open the connection
        ''' is logged under the same tag as query failures in the inner overload.
        ''' </summary>
        Public Function GetPrice(ByVal dbStr As String, ByVal hri As ClassHistoryRoadInfo) As ClassZenrirenPrice
            Try
                Using sqlConn As New Data.SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetPrice(sqlConn, hri)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenPrice_GetPrice")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Finds the price row whose five text columns equal the route fields of hri: departure to
        ''' SEND_SITE_NAME, goods_name to GOODS_NAME, goods_description to GOODS_CATEGORY_NAME,
        ''' destination to PROJECT_NAME and send_Company to SEND_COMPANY. Unlike GetList and
        ''' GetPriceByDocNumber, these inputs are not trimmed before they are compared.
        ''' </summary>
        Public Function GetPrice(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal hri As ClassHistoryRoadInfo) As ClassZenrirenPrice
            Try
                With hri
                    Dim sqlStr As String = _
" SELECT     ZenrirenPrice.* " & _
" FROM  ZenrirenPrice where  ZenrirenPrice.SEND_SITE_NAME = '" & Replace(hri.departure, "'", "''") & "'  " & _
" AND  ZenrirenPrice.GOODS_NAME = '" & Replace(hri.goods_name, "'", "''") & "'" & _
" AND ZenrirenPrice.GOODS_CATEGORY_NAME = '" & Replace(hri.goods_description, "'", "''") & "' " & _
" AND ZenrirenPrice.PROJECT_NAME = '" & Replace(hri.destination, "'", "''") & "' " & _
" AND ZenrirenPrice.SEND_COMPANY = '" & Replace(hri.send_Company, "'", "''") & "'"


                    ' The query has no ORDER BY. If several rows match all five columns, whichever
                    ' row the server returns first is used.
                    Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlStr, "ClassZenrirenPrice_GetPrice")
                        While r.Read
                            Return GetClassFromReader(r)
                        End While
                    End Using
                End With
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenPrice_GetPrice")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns Nothing only when an exception occurs. A query that matches nothing returns an
        ''' empty list from the inner overload.
        ''' </summary>
        Public Function GetList(ByVal dbStr As String, ByVal projectName As String, ByVal fdSendName As String) As System.Collections.Generic.List(Of ClassZenrirenPrice)
            Try
                Using sqlConn As New Data.SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetList(sqlConn, projectName, fdSendName)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenPrice_GetList")
            End Try
            Return Nothing

        End Function

        ''' <summary>
        ''' projectName must equal PROJECT_NAME, and fdSendName must equal SEND_COMPANY and
        ''' SEND_SITE_NAME joined by "|". For example, "North|Depot 3" matches a row with
        ''' SEND_COMPANY "North" and SEND_SITE_NAME "Depot 3". Both inputs are trimmed before they
        ''' are compared.
        ''' </summary>
        Public Function GetList(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal projectName As String, ByVal fdSendName As String) As System.Collections.Generic.List(Of ClassZenrirenPrice)
            Try
                ' The join condition tests only ZenrirenPrice columns, so each matching price row
                ' pairs with every FiveData row. DISTINCT folds those copies back into one row
                ' each. If FiveData is empty, the query returns no rows at all.
                Dim sqlStr As String = "SELECT DISTINCT ZenrirenPrice.*  " & _
"FROM ZenrirenPrice INNER JOIN  FiveData " & _
"ON ZenrirenPrice.PROJECT_NAME = '" & Replace(Trim(projectName), "'", "''") & "' AND '" & Replace(Trim(fdSendName), "'", "''") & "'=ZenrirenPrice.SEND_COMPANY +'|' + ZenrirenPrice .SEND_SITE_NAME"
                ' The list is created before the reader opens, so a query with no matches returns
                ' an empty list rather than Nothing.
                Dim lists As New System.Collections.Generic.List(Of ClassZenrirenPrice)
                Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlStr, "ClassZenrirenPrice_GetList")
                    While r.Read
                        Dim t = GetClassFromReader(r)
                        ' GetClassFromReader returns Nothing for a row it cannot map. Such rows
                        ' are skipped here and the remaining rows are still collected.
                        If Not (t Is Nothing) Then
                            lists.Add(t)
                        End If
                    End While
                End Using
                Return lists
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenPrice_GetList")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns -1 when opening the connection fails. Otherwise it returns whatever the
        ''' open-connection overload returns.
        ''' </summary>
        Public Function Insert(ByVal dbStr As String, ByVal t As ClassZenrirenPrice) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenPrice).Insert
            Try
                Using sqlConn As New Data.SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return Insert(sqlConn, t)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenPrice_Insert")
            End Try
            Return -1

        End Function

        ''' <summary>
        ''' ID is taken from the object and written explicitly, so the caller chooses the key.
        ''' Integer fields are concatenated as they are, and text fields are trimmed and have their
        ''' single quotes doubled.
        ''' </summary>
        Public Function Insert(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As ClassZenrirenPrice) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenPrice).Insert


            Try
                With t
                    ' Double fields use InvariantCulture so the decimal separator is always a dot.
                    ' For example, 12.5 is written as 12.5, not as 12,5, which SQL would read as
                    ' two separate values. The UPDATED_At column receives UpdateDate, not the
                    ' UPDATED_At string property.
                    Dim sqlStr As String = _
                             "INSERT INTO ZenrirenPrice " & _
                             " (ID, PROJECT_ID, PROJECT_NAME, CARRIER_ID, CARRIER_NAME, PRICE_LETTER_ID, GOODS_ID, " & _
                             "GOODS_NAME, GOODS_CATEGORY_NAME, SEND_COMPANY,   " & _
                             " SEND_SITE_NAME, WEIGHT, QUANTITY, MILES, UNIT_PRICE, ALLOWANCE, SET_PRICE, UPDATED_At)  " & _
                             " VALUES (" & .ID & "," & .PROJECT_ID & ",'" & Replace(Trim(.PROJECT_NAME), "'", "''") & "'," & .CARRIER_ID & ",'" & Replace(Trim(.CARRIER_NAME), "'", "''") & _
                             "'," & .PRICE_LETTER_ID & "," & .GOODS_ID & ",'" & _
                             Replace(Trim(.GOODS_NAME), "'", "''") & "','" & Replace(Trim(.GOODS_CATEGORY_NAME), "'", "''") & "','" & Replace(Trim(.SEND_COMPANY), "'", "''") & "','" & Replace(Trim(.SEND_SITE_NAME), "'", "''") & _
                             "','" & Replace(Trim(.WEIGHT), "'", "''") & "'," & .QUANTITY & "," & .MILES.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & .UNIT_PRICE.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & .ALLOWANCE.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & .SET_PRICE.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",'" & (.UpdateDate) & "')"
                    Return SqlExecuteNonQuery(sqlConn, sqlStr)
                End With
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenPrice_Insert")
            End Try
            Return -1

        End Function

        ''' <summary>
        ''' Returns -1 on connection failure, the same value the inner overload returns on any
        ''' exception.
        ''' </summary>
        Public Function Update(ByVal dbStr As String, ByVal t As ClassZenrirenPrice) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenPrice).Update
            Try
                Using sqlConn As New Data.SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return Update(sqlConn, t)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenPrice_Update")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Rewrites every column except ID on the row whose id equals t.ID. The object's UpdateDate
        ''' and UPDATED_At are ignored.
        ''' </summary>
        Public Function Update(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As ClassZenrirenPrice) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenPrice).Update

            Try
                With t
                    ' UPDATED_At is stamped with the local clock, formatted by ToSqlDateText.
                    ' Numeric and text fields follow the same formatting rules as Insert, so a row
                    ' written by either method reads back the same way.
                    Dim sqlStr As String = "UPDATE    ZenrirenPrice  SET PROJECT_ID =" & .PROJECT_ID & _
                    ", PROJECT_NAME ='" & Replace(Trim(.PROJECT_NAME), "'", "''") & "', CARRIER_ID =" & .CARRIER_ID & _
                    ", CARRIER_NAME ='" & Replace(Trim(.CARRIER_NAME), "'", "''") & "', PRICE_LETTER_ID =" & .PRICE_LETTER_ID & ", GOODS_ID =" & .GOODS_ID & _
                    ", GOODS_NAME ='" & Replace(Trim(.GOODS_NAME), "'", "''") & "', GOODS_CATEGORY_NAME ='" & Replace(Trim(.GOODS_CATEGORY_NAME), "'", "''") & "',   SEND_COMPANY ='" & Replace(Trim(.SEND_COMPANY), "'", "''") & "', SEND_SITE_NAME ='" & Replace(Trim(.SEND_SITE_NAME), "'", "''") & _
                    "', WEIGHT ='" & Replace(Trim(.WEIGHT), "'", "''") & "', QUANTITY =" & .QUANTITY & ", MILES =" & .MILES.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", UNIT_PRICE =" & .UNIT_PRICE.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", ALLOWANCE =" & .ALLOWANCE.ToString(System.Globalization.CultureInfo.InvariantCulture) & _
                    ", SET_PRICE =" & .SET_PRICE.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", UPDATED_At = '" & ToSqlDateText(Now()) & "' where id=" & .ID
                    Return SqlExecuteNonQuery(sqlConn, sqlStr)
                End With
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenPrice_Update")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Connection-string form of the lookup by document number. Errors are logged under the tag
        ''' "GetPriceByDocNumber" rather than the ClassZenrirenPrice_ prefix the other methods use.
        ''' </summary>
        Public Function GetPriceByDocNumber(ByVal dbStr As String, ByVal docNumber As String) As ClassZenrirenPrice
            Try
                Using sqlConn As New Data.SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetPriceByDocNumber(sqlConn, docNumber)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPriceByDocNumber")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Finds the price for a document by linking its header and detail rows. FiveDetailData
        ''' joins FiveData on Header_Id. ZenrirenPrice then must match the header's Rcv_Name and
        ''' Send_Site_Name and the detail's CATEGORY_DESCRIPTION and item_desc. SEND_COMPANY takes
        ''' no part in this match, unlike GetPrice.
        ''' </summary>
        Public Function GetPriceByDocNumber(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal docNumber As String) As ClassZenrirenPrice
            Try
                Dim sqlStr As String = " SELECT     ZenrirenPrice.* " & _
" FROM         FiveDetailData INNER JOIN  " & _
" FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id INNER JOIN  " & _
" ZenrirenPrice ON FiveData.Rcv_Name = ZenrirenPrice.PROJECT_NAME AND FiveData.Send_Site_Name = ZenrirenPrice.SEND_SITE_NAME AND  " & _
" FiveDetailData.CATEGORY_DESCRIPTION = ZenrirenPrice.GOODS_CATEGORY_NAME AND FiveDetailData.item_desc = ZenrirenPrice.GOODS_NAME " & _
" WHERE     (FiveData.Doc_Number = '" & Replace(Trim(docNumber), "'", "''") & "')"
                Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetPriceByDocNumber")
                    ' A document with several detail lines can match several price rows. Only the
                    ' first row the server returns is mapped, because the loop returns on its
                    ' first pass.
                    While r.Read
                        Return GetClassFromReader(r)
                    End While
                End Using

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPriceByDocNumber")
            End Try
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Holds one ZenrirenPrice row. Text fields are trimmed when read and when written by the
    ''' manager.
    ''' </summary>
    Public Class ClassZenrirenPrice
        ''' <summary>
        ''' Backing field for ID. ID is the key that Update and GetClassById filter on.
        ''' </summary>
        Private IDValue As Int32
        Public Property ID() As Int32
            Get
                Return IDValue
            End Get
            Set(ByVal value As Int32)
                IDValue = value
            End Set
        End Property

        Private PROJECT_IDValue As Int32
        Public Property PROJECT_ID() As Int32
            Get
                Return PROJECT_IDValue
            End Get
            Set(ByVal value As Int32)
                PROJECT_IDValue = value
            End Set
        End Property

        Private PROJECT_NAMEValue As String
        Public Property PROJECT_NAME() As String
            Get
                Return PROJECT_NAMEValue
            End Get
            Set(ByVal value As String)
                PROJECT_NAMEValue = value
            End Set
        End Property

        Private CARRIER_IDValue As Int32
        Public Property CARRIER_ID() As Int32
            Get
                Return CARRIER_IDValue
            End Get
            Set(ByVal value As Int32)
                CARRIER_IDValue = value
            End Set
        End Property

        Private CARRIER_NAMEValue As String
        Public Property CARRIER_NAME() As String
            Get
                Return CARRIER_NAMEValue
            End Get
            Set(ByVal value As String)
                CARRIER_NAMEValue = value
            End Set
        End Property

        Private PRICE_LETTER_IDValue As Int32
        Public Property PRICE_LETTER_ID() As Int32
            Get
                Return PRICE_LETTER_IDValue
            End Get
            Set(ByVal value As Int32)
                PRICE_LETTER_IDValue = value
            End Set
        End Property

        Private GOODS_IDValue As Int32
        Public Property GOODS_ID() As Int32
            Get
                Return GOODS_IDValue
            End Get
            Set(ByVal value As Int32)
                GOODS_IDValue = value
            End Set
        End Property

        Private GOODS_NAMEValue As String
        Public Property GOODS_NAME() As String
            Get
                Return GOODS_NAMEValue
            End Get
            Set(ByVal value As String)
                GOODS_NAMEValue = value
            End Set
        End Property

        Private GOODS_CATEGORY_NAMEValue As String
        Public Property GOODS_CATEGORY_NAME() As String
            Get
                Return GOODS_CATEGORY_NAMEValue
            End Get
            Set(ByVal value As String)
                GOODS_CATEGORY_NAMEValue = value
            End Set
        End Property

        Private SEND_COMPANYValue As String
        Public Property SEND_COMPANY() As String
            Get
                Return SEND_COMPANYValue
            End Get
            Set(ByVal value As String)
                SEND_COMPANYValue = value
            End Set
        End Property

        Private SEND_SITE_NAMEValue As String
        Public Property SEND_SITE_NAME() As String
            Get
                Return SEND_SITE_NAMEValue
            End Get
            Set(ByVal value As String)
                SEND_SITE_NAMEValue = value
            End Set
        End Property

        Private WEIGHTValue As String
        Public Property WEIGHT() As String
            Get
                Return WEIGHTValue
            End Get
            Set(ByVal value As String)
                WEIGHTValue = value
            End Set
        End Property

        Private QUANTITYValue As Int32
        Public Property QUANTITY() As Int32
            Get
                Return QUANTITYValue
            End Get
            Set(ByVal value As Int32)
                QUANTITYValue = value
            End Set
        End Property

        ''' <summary>
        ''' MILES, UNIT_PRICE, ALLOWANCE and SET_PRICE are Doubles. Insert and Update format them
        ''' with InvariantCulture.
        ''' </summary>
        Private MILESValue As Double
        Public Property MILES() As Double
            Get
                Return MILESValue
            End Get
            Set(ByVal value As Double)
                MILESValue = value
            End Set
        End Property

        Private UNIT_PRICEValue As Double
        Public Property UNIT_PRICE() As Double
            Get
                Return UNIT_PRICEValue
            End Get
            Set(ByVal value As Double)
                UNIT_PRICEValue = value
            End Set
        End Property

        Private ALLOWANCEValue As Double
        Public Property ALLOWANCE() As Double
            Get
                Return ALLOWANCEValue
            End Get
            Set(ByVal value As Double)
                ALLOWANCEValue = value
            End Set
        End Property

        Private SET_PRICEValue As Double
        Public Property SET_PRICE() As Double
            Get
                Return SET_PRICEValue
            End Get
            Set(ByVal value As Double)
                SET_PRICEValue = value
            End Set
        End Property
        '确认日期+时间
        Private updateDateValue As Date = Nothing
        ''' <summary>
        ''' Holds the Date that Insert writes to the UPDATED_At column. It is set directly or
        ''' through the UPDATED_At setter. If it is never set, it keeps the Date default of
        ''' midnight, 1 January of year 1.
        ''' </summary>
        Public Property UpdateDate() As Date
            Get
                Return updateDateValue
            End Get
            Set(ByVal value As Date)
                updateDateValue = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the UPDATED_At column as text, exactly as GetClassFromReader received it.
        ''' </summary>
        Private UPDATED_AtValue As String
        Public Property UPDATED_At() As String
            Get
                Return UPDATED_AtValue
            End Get
            Set(ByVal value As String)
                UPDATED_AtValue = value
                ' Converts the text implicitly to a Date using the current culture, so both
                ' properties describe the same moment. Text that cannot be parsed raises
                ' InvalidCastException here, after the string field has already been stored.
                UpdateDate = value
            End Set
        End Property

    End Class
End Namespace
