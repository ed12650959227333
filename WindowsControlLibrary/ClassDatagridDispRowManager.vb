' Keeps a synchronized map from each tid string to a ClassDatagridDispRow holding that tid's row
' index, vno and online state, so a grid row can be found by tid without scanning. Sort walks a
' DataGridView or DataTable in order and hands each row to Add, which creates an entry or
' refreshes the row index of an existing one. UpdateOnline moves entries between 在线 and 离线,
' keeping onlineCount in step and raising onlineCountEvent, while Clear and the Remove overloads
' drop entries.
Imports System.Data.SqlClient

Public Class ClassDatagridDispRowManager

	''' <summary>
	''' Keyed by tid; the Synchronized wrapper covers single calls, but a ContainsKey check followed
	''' by an indexer read is still two separate calls.
	''' </summary>
	Private rowListTid As Hashtable = Hashtable.Synchronized(New Hashtable)

	Public Sub New()
		onlineCount = 0
	End Sub
	''' <summary>
	''' 在线数
	''' </summary>
	Private onlineCount As Integer


	''' <summary>
	''' Raised only from UpdateOnline, after onlineCount has been changed, so handlers get the new
	''' total along with the state the tid moved to.
	''' </summary>
	Public Event onlineCountEvent(ByVal sender As Object, ByVal onlineCount As Integer, ByVal isOnline As EnumIsVehicleOnline, ByVal tid As String)


	''' <summary>清空</summary>
	Public Sub Clear()
		rowListTid.Clear()
		onlineCount = 0
	End Sub

	Public Sub Remove(ByVal tid As String)
		Try

			If (rowListTid.ContainsKey(tid)) Then
				Dim cdr As ClassDatagridDispRow = rowListTid(tid)
				rowListTid.Remove(tid)
				' onlineCount counts only 在线 entries, so this keeps it equal to the number of such
				' entries left in the map.
				If cdr.isOnline = EnumIsVehicleOnline.在线 Then onlineCount -= 1

			End If

		Catch ex As Exception
			My.Application.Log.WriteException(ex, TraceEventType.Critical, "Remove")
		End Try
	End Sub

#Region "综合"
	''' <summary>排序</summary>
	''' <param name="o"></param>
	Public Sub Sort(ByVal o As DataGridView)
		Try
			Dim i As Integer = 0
			' Enumeration position becomes RowNum: tids A, B, C get 0, 1, 2; if the grid is
			' reordered to C, A, B and Sort runs again, the same entries become A=1, B=2, C=0.
			For Each row As DataGridViewRow In o.Rows
				Add(row, i)
				i += 1
			Next

		Catch ex As Exception
			My.Application.Log.WriteException(ex, TraceEventType.Critical, "Sort")
		End Try

	End Sub

	''' <summary>排序</summary>
	''' <param name="o"></param>
	Public Sub Sort(ByVal o As DataTable)
		Try
			Dim i As Integer = 0
			For Each row As DataRow In o.Rows
				Add(row, i)
				i += 1
			Next

		Catch ex As Exception
			My.Application.Log.WriteException(ex, TraceEventType.Critical, "Sort")
		End Try

	End Sub


#End Region


	''' <summary>删除</summary>
	''' <param name="row"></param>
	Public Sub Remove(ByVal row As DataGridViewRow)
		Try

			If Not row Is Nothing Then
				' The cell value is converted to String implicitly; a tid with no entry leaves the
				' map and count unchanged.
				Dim tid As String = row.Cells("ColumnTerminalID").Value
				If (rowListTid.ContainsKey(tid)) Then
					Dim cdr As ClassDatagridDispRow = rowListTid(tid)
					rowListTid.Remove(tid)
					If cdr.isOnline = EnumIsVehicleOnline.在线 Then onlineCount -= 1

					' Unlike Remove(tid), the row overloads also dispose the removed entry.
					cdr.Dispose()
					cdr = Nothing
				End If
			End If
		Catch ex As Exception
			My.Application.Log.WriteException(ex, TraceEventType.Critical, "Remove")
		End Try
	End Sub


	''' <summary>删除</summary>
	''' <param name="row"></param>
	Public Sub Remove(ByVal row As DataRow)
		Try

			If Not row Is Nothing Then
				Dim tid As String = row("ColumnTerminalID")
				If (rowListTid.ContainsKey(tid)) Then
					Dim cdr As ClassDatagridDispRow = rowListTid(tid)
					rowListTid.Remove(tid)
					If cdr.isOnline = EnumIsVehicleOnline.在线 Then onlineCount -= 1

					cdr.Dispose()
					cdr = Nothing
				End If
			End If
		Catch ex As Exception
			My.Application.Log.WriteException(ex, TraceEventType.Critical, "Remove")
		End Try
	End Sub

	''' <summary>更新 hashTable 里的vno</summary>
	''' <param name="tid">更新操作的键</param>
	''' <param name="vno">更新的值</param>
	Public Sub ChangeVno(ByVal tid As String, ByVal vno As String)
		Try
			If rowListTid.ContainsKey(tid) Then
				rowListTid(tid).Vno = vno
			End If
		Catch ex As Exception
			My.Application.Log.WriteException(ex, TraceEventType.Critical, "ChangeVno")
		End Try
	End Sub

	''' <summary>添加行映射</summary>
	''' <param name="row">键</param>
	''' <param name="index">值</param>
	Public Sub Add(ByVal row As DataRow, ByVal index As Integer)
		Try
			Dim tid As String = row("ColumnTerminalID")
			Dim vno As String = row("colVehicleName")
			' Rows missing either value are skipped, so their tid never gets an entry and
			' GetRowNum returns -1 for it.
			If Not tid Is Nothing And Not vno Is Nothing Then
				If Not rowListTid.ContainsKey(tid) Then
					Dim cdr As New ClassDatagridDispRow
					With cdr
						.RowNum = index
						.Tid = tid
						.Vno = vno
					End With
					rowListTid.Add(tid, cdr)
				Else
					' For a known tid only RowNum changes; the stored vno is kept, and ChangeVno
					' is the way to update it.
					rowListTid(tid).RowNum = index
				End If
			End If
		Catch ex As Exception
			My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDatagridDispRowManager_ADD")
		End Try
	End Sub

	''' <summary>添加行映射</summary>
	''' <param name="row">键</param>
	''' <param name="index">值</param>
	Public Sub Add(ByVal row As DataGridViewRow, ByVal index As Integer)
		Try
			Dim tid As String = row.Cells("ColumnTerminalID").Value
			Dim vno As String = row.Cells("colVehicleName").Value
			If Not tid Is Nothing And Not vno Is Nothing Then
				If Not rowListTid.ContainsKey(tid) Then
					Dim cdr As New ClassDatagridDispRow
					With cdr
						.RowNum = index
						.Tid = tid
						.Vno = vno
					End With
					rowListTid.Add(tid, cdr)
				Else
					rowListTid(tid).RowNum = index
				End If
			End If
		Catch ex As Exception
			My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDatagridDispRowManager_ADD")
		End Try
	End Sub

	''' <summary>获得行号</summary>
	''' <param name="tid">(键)终端号</param>
	''' <returns>行号</returns>
	''' <remarks>行号</remarks>
	Public Function GetRowNum(ByVal tid As String) As Integer

		Try
			If rowListTid.ContainsKey(tid) Then
				Return rowListTid(tid).RowNum
			End If
		Catch ex As Exception
			My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRowNum")
		End Try
		' Reached when the tid has no entry or the lookup throws, so callers must check for -1
		' before using the result as a row index.
		Return -1
	End Function

	''' <summary>改变点名状态</summary>
	''' <param name="tid"></param>
	''' <param name="onlineStr">在线状态</param>
	Public Sub UpdateOnline(ByVal tid As String, ByVal onlineStr As String)
		If tid Is Nothing Then Exit Sub
		If rowListTid.ContainsKey(tid) Then

			Dim cdr As ClassDatagridDispRow = rowListTid(tid)

			' Only a string equal to the 在线 member name counts as going online; any other value,
			' including Nothing, is handled as going offline.
			If onlineStr = System.Enum.GetName(GetType(EnumIsVehicleOnline), EnumIsVehicleOnline.在线) Then
				'上线

				If cdr.isOnline = EnumIsVehicleOnline.离线 Then
					cdr.isOnline = EnumIsVehicleOnline.在线
					onlineCount += 1
					' Changes happen only on a real transition: with onlineCount at 2, a 离线 entry
					' given the 在线 name raises the event with 3, and repeating the call does
					' nothing.
					RaiseEvent onlineCountEvent(Me, onlineCount, EnumIsVehicleOnline.在线, tid)
				End If
			Else
				If cdr.isOnline = EnumIsVehicleOnline.在线 Then
					cdr.isOnline = EnumIsVehicleOnline.离线
					onlineCount -= 1
					RaiseEvent onlineCountEvent(Me, onlineCount, EnumIsVehicleOnline.离线, tid)
				End If
			End If
		End If

	End Sub

End Class

''' <summary>
''' Per-tid record stored by ClassDatagridDispRowManager; the manager never reads or writes recNow.
''' </summary>
Public Class ClassDatagridDispRow
	Implements IDisposable

	Private recNowValue As Boolean
	Private isOnlineValue As EnumIsVehicleOnline
	Private vnoValue As String
	Private tidValue As String
	Private rowNumValue As Integer

	Public Property recNow As Boolean
		Get
			Return recNowValue
		End Get
		Set(ByVal value As Boolean)
			recNowValue = value
		End Set
	End Property

	Public Property isOnline As EnumIsVehicleOnline
		Get
			Return isOnlineValue
		End Get
		Set(ByVal value As EnumIsVehicleOnline)
			isOnlineValue = value
		End Set
	End Property

	Public Property Vno As String
		Get
			Return vnoValue
		End Get
		Set(ByVal value As String)
			vnoValue = value
		End Set
	End Property


	Public Property Tid As String
		Get
			Return tidValue
		End Get
		Set(ByVal value As String)
			tidValue = value
		End Set
	End Property

	Public Property RowNum As Integer
		Get
			Return rowNumValue
		End Get
		Set(ByVal value As Integer)
			rowNumValue = value
		End Set
	End Property


	Private disposedValue As Boolean
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
				' Resets the stored values so a disposed entry no longer carries a row index, tid
				' or vno.
				RowNum = 0
				Tid = Nothing
				Vno = Nothing

			End If

		End If
		' Set even when disposing is False, so any later Dispose call does nothing.
		Me.disposedValue = True
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub


End Class
