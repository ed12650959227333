' Generic SQL Server data-access contract for an entity type T. Nearly every operation has two
' overloads, one taking an existing SqlConnection and one taking a connection string. Reads map
' rows through GetClassFromReader, and Insert, Update, Delete and DeleteByFlag return an Integer.
Imports System.Data.SqlClient

Public Interface InterfaceSqlCommon(Of T)

    ''' <summary>
    ''' Builds one T from the reader's current row.
    ''' </summary>
    Function GetClassFromReader(r As SqlDataReader) As T
    Function Insert(ByVal sqlConn As SqlConnection, ByVal t As T) As Integer
    Function Insert(ByVal dbStr As String, ByVal t As T) As Integer
    Function Update(ByVal sqlConn As SqlConnection, ByVal t As T) As Integer
    Function Delete(ByVal sqlConn As SqlConnection, ByVal t As T) As Integer

    Function Update(ByVal dbStr As String, ByVal t As T) As Integer
    Function Delete(ByVal dbStr As String, ByVal t As T) As Integer

    ''' <summary>
    ''' The meaning of flag, that is which column it filters on, is left to each implementation.
    ''' </summary>
    Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer
    Function DeleteByFlag(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As Integer

    Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of T)
    Function GetListByFlag(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As List(Of T)

    ''' <summary>
    ''' String overloads sit beside the Integer ones; the argument's static type decides which
    ''' overload runs, for example 5 versus "5".
    ''' </summary>
    Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As List(Of T)
    Function GetListByFlag(ByVal sqlConn As SqlConnection, ByVal flag As String) As List(Of T)

    ''' <summary>
    ''' Returns a single T where GetListByFlag returns every match.
    ''' </summary>
    Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As T
    Function GetClassByFlag(ByVal sqlConn As SqlConnection, ByVal flag As String) As T

    Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As T
    Function GetClassByFlag(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As T


End Interface
