' Holds one location's week of weather alerts, with the raw JSON day list kept in weather and the
' parsed days in dailyWeather. ConvertResult must run after weather is set and before the
' formatting methods, unless dailyWeather is assigned directly. Every text builder and the filter
' walks the same dailyWeather list, and each one delegates per-day text or filtering to the day
' objects. ToSmsStr builds a short summary grouped by alert type. ToStringByYuJingLevel and
' ToString build message bodies, and GetYujingWeekByYuJingLevelConf returns a filtered copy of the
' week.
Imports Newtonsoft.Json

Namespace ZenriRen

	''' <summary>
	''' 天气预警-周
	''' </summary>
	Public Class ClassZenrirenWeatherYuJingWeek
		Private snValue As Integer
		Public Property sn As Integer
			Get
				Return snValue
			End Get
			Set(value As Integer)
				snValue = value
			End Set
		End Property

		Private infoNameValue As String
		Public Property infoName As String
			Get
				Return infoNameValue
			End Get
			Set(value As String)
				infoNameValue = value
			End Set
		End Property

		Private centerXValue As Decimal
		Public Property centerX As Decimal
			Get
				Return centerXValue
			End Get
			Set(value As Decimal)
				centerXValue = value
			End Set
		End Property

		Private centerYValue As Decimal
		Public Property centerY As Decimal
			Get
				Return centerYValue
			End Get
			Set(value As Decimal)
				centerYValue = value
			End Set
		End Property

		Private weatherValue As String
		''' <summary>
		''' Marked so that serializers which honour IgnoreDataMember skip the raw JSON text.
		''' </summary>
		<Runtime.Serialization.IgnoreDataMember()> _
		Public Property weather As String
			Get
				Return weatherValue
			End Get
			Set(value As String)
				weatherValue = value
			End Set
		End Property

		''' <summary>
		''' Defaults to the moment the instance is created.
		''' </summary>
		Private createDateValue As DateTime = Now
		Public Property createDate As DateTime
			Get
				Return createDateValue
			End Get
			Set(value As DateTime)
				createDateValue = value
			End Set
		End Property


		Private successValue As Boolean
		Public Property success As Boolean
			Get
				Return successValue
			End Get
			Set(value As Boolean)
				successValue = value
			End Set
		End Property

		''' <summary>
		''' Starts as an empty list, but the setter and ConvertResult can replace it with Nothing,
		''' which is why the formatters check for Nothing.
		''' </summary>
		Private dailyWeatherValue As New List(Of ClassZenrirenWeatherYuJingDay)
		Public Property dailyWeather As List(Of ClassZenrirenWeatherYuJingDay)
			Get
				Return dailyWeatherValue
			End Get
			Set(value As List(Of ClassZenrirenWeatherYuJingDay))
				dailyWeatherValue = value
			End Set
		End Property

		''' <summary>
		''' 将字符串weather转化为json序列化
		''' </summary>
		Public Sub ConvertResult()
			Try

				' An empty string leaves the current day list unchanged.
				If weather.Length > 0 Then
					Dim oSetting As New JsonSerializerSettings
					oSetting.NullValueHandling = NullValueHandling.Ignore
					' Replaces the whole list. JSON nulls are ignored, so those members of each
					' day keep their constructed defaults.
					dailyWeatherValue = JsonConvert.DeserializeObject(Of List(Of ClassZenrirenWeatherYuJingDay))(weather, oSetting)


					' Runs initYuJingType on each parsed day. If it throws, the remaining days are
					' skipped, but the list already holds every parsed day.
					For Each d As ClassZenrirenWeatherYuJingDay In dailyWeather
						d.initYuJingType()
					Next
				End If
			Catch ex As Exception
				' The error is logged with the raw JSON and not rethrown, so callers only see a
				' list that is unchanged or partly initialised.
				My.Application.Log.WriteException(ex, TraceEventType.Critical, String.Format("ConvertResult,stack:{0},weather:{1}", ex.StackTrace, weather))
			End Try
		End Sub

		''' <summary>
		''' 短信用字符串
		''' </summary>
		Public Function ToSmsStr(yuJingLevel As EnumWeatherYuJingLevel) As String

			Dim sb As New Text.StringBuilder()
			sb.Append(infoName & vbCrLf)

			' Flattens the alert entries of every day into one list, which is then sorted by
			' alertDate.
			Dim yjbs As List(Of ClassZenriRenWeatherYuJingBasic) = (From yjd As ClassZenrirenWeatherYuJingDay In dailyWeather _
														 From yjb As ClassZenriRenWeatherYuJingBasic In yjd.GetAlertBasics() _
														 Select yjb).ToList()

			yjbs.Sort(Function(a As ClassZenriRenWeatherYuJingBasic, b As ClassZenriRenWeatherYuJingBasic) a.alertDate.CompareTo(b.alertDate))
			Dim alertsOfType As New List(Of ClassZenriRenWeatherYuJingBasic)
			' For the all-alerts level, any entry whose level is not the no-signal level counts.
			' Otherwise only entries whose level exactly equals the requested level count.
			If yuJingLevel = EnumWeatherYuJingLevel.所有预警 Then
				' Types are visited in enum declaration order, so the SMS lists alert types in
				' that order rather than by date.
				For Each yjType As String In System.Enum.GetNames(GetType(EnumWeatherYuJingType))
					alertsOfType = (From yjb As ClassZenriRenWeatherYuJingBasic In yjbs _
										 Where yjb.yuJingType = System.Enum.Parse(GetType(EnumWeatherYuJingType), yjType) And yjb.level <> EnumWeatherYuJingLevel.无预警信号).ToList()
					Dim times As String = ""
					For Each yjb In alertsOfType
						times &= "," & yjb.alertDate.ToString("dd")
					Next
					If times.Length > 0 Then
						' Strips the leading comma. For example, alerts on the 3rd and 5th give
						' ",03,05", which becomes "03,05" and is followed by the type name and a
						' semicolon.
						times = Microsoft.VisualBasic.Right(times, times.Length - 1)
						sb.Append(times)
						sb.Append(yjType & ";")
					End If
				Next
			Else
				For Each yjType As String In System.Enum.GetNames(GetType(EnumWeatherYuJingType))
					alertsOfType = (From yjb As ClassZenriRenWeatherYuJingBasic In yjbs _
										   Where yjb.yuJingType = System.Enum.Parse(GetType(EnumWeatherYuJingType), yjType) And yjb.level = yuJingLevel).ToList()
					Dim times As String = ""
					For Each yjb In alertsOfType
						times &= "," & yjb.alertDate.ToString("dd")
					Next
					If times.Length > 0 Then
						times = Microsoft.VisualBasic.Right(times, times.Length - 1)
						sb.Append(times)
						sb.Append(yjType & ";")
					End If
				Next
			End If

			Return sb.ToString()
		End Function

		''' <summary>
		''' 按照预警条件生成字符串
		''' </summary>
		Public Function ToStringByYuJingLevel(yjLevelConf As ClassZenriRenWeatherYujingLevelConf) As String
			If dailyWeather Is Nothing Then
				Return ""
			End If

			Dim sb As New Text.StringBuilder()
			sb.Append("提醒：尊敬的用户，")
			sb.Append(infoName)
			sb.Append("附近有天气异常状况，请各位物流服务商做好防护措施，确保安全运营：" & vbCrLf)

			Dim alertText As String = ""
			For Each d As ClassZenrirenWeatherYuJingDay In dailyWeather
				' Days with an empty times string are skipped.
				If d.times.Length > 0 Then
					Try
						' The date text is converted with the current culture. A failed conversion
						' is logged, and only that day is skipped.
						Dim oneDate As Date = CType(d.times, Date)
						' DateDiff counts calendar-day boundaries, so 0 means today and 1 means
						' tomorrow, whatever the time of day.
						If DateDiff(DateInterval.Day, Now, oneDate) >= 0 And _
						   DateDiff(DateInterval.Day, Now, oneDate) <= 1 Then
							'只排预测今天到第二天的
							Dim yjStr As String = d.GetAlertString(yjLevelConf)
							If yjStr.Length > 0 Then
								alertText &= yjStr
							End If
						End If
					Catch ex As Exception
						My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToStringByYuJingLevel" & ex.StackTrace & d.times)
					End Try

				End If
			Next

			' Returns an empty string when no day produced text, so the greeting header is never
			' returned on its own.
			If alertText.Length = 0 Then
				Return ""
			End If

			Return sb.ToString() & alertText
		End Function

		''' <summary>
		''' 按照预警条件生成一个预警子集
		''' </summary>
		Public Function GetYujingWeekByYuJingLevelConf(yjLevelConf As ClassZenriRenWeatherYujingLevelConf) As ClassZenrirenWeatherYuJingWeek
			If dailyWeather Is Nothing Then
				Return Nothing
			End If

			' The copy's header fields are filled only if at least one day passes the filter.
			' Otherwise the method returns Nothing.
			Dim yujingWeek As New ClassZenrirenWeatherYuJingWeek()
			For Each d As ClassZenrirenWeatherYuJingDay In dailyWeather
				If d.times.Length > 0 Then
					Dim dayyujing = d.GetYujingDayByYujingLevelConf(yjLevelConf)
					If Not dayyujing Is Nothing Then
						yujingWeek.dailyWeather.Add(dayyujing)
					End If
				End If
			Next

			With yujingWeek
				If .dailyWeather.Count > 0 Then
					.centerX = Me.centerX
					.centerY = Me.centerY
					.createDate = Me.createDate
					.infoName = Me.infoName
					.sn = Me.sn
					.success = Me.success
					' The raw JSON is copied unfiltered, so running ConvertResult on the copy
					' would bring back every day.
					.weather = Me.weather
				Else
					Return Nothing
				End If

			End With


			Return yujingWeek
		End Function



		Public Overrides Function ToString() As String

			If dailyWeather Is Nothing Then
				Return ""
			End If

			Dim sb As New Text.StringBuilder()
			sb.Append("尊敬的用户,")
			sb.Append(infoName)
			sb.Append("天气情况如下:" & vbCrLf)

			Dim daysText As String = ""
			For Each d As ClassZenrirenWeatherYuJingDay In dailyWeather
				If d.times.Length > 0 Then
					' Keeps past days, today and tomorrow. A day dated tomorrow gives -1 and is
					' kept, while a day two days ahead gives -2 and is dropped.
					If DateDiff(DateInterval.Day, CType(d.times, Date), Now) > -2 Then
						Dim yj As String = d.ToString()
						If yj.Length > 0 Then
							daysText &= d.ToString()
						End If
					End If
				End If

			Next

			If daysText.Length = 0 Then
				Return ""
			End If

			Return sb.ToString() & daysText
		End Function

	End Class

End Namespace
