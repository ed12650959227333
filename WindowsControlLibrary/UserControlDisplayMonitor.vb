''' <summary>
''' Exposes seventeen Boolean properties, each reading and writing the Checked state of one
''' checkbox, so the checkbox is the only place the value is stored and a host can save or restore
''' the whole panel by copying these properties. Each checkbox's CheckedChanged handler writes its
''' own value back through the matching property. A WinForms CheckBox raises CheckedChanged only
''' when Checked actually changes, so that write-back sets an equal value and raises no further
''' event. Setting a property from code therefore raises the event once and then stops, and the
''' properties can be set in any order.
''' </summary>
Public Class UserControlDisplayMonitor

    ''' <summary>
    ''' Runs both when the user clicks the box and when a property setter changes Checked from code.
    ''' In both cases it assigns the value the box already holds, so the state stays the same.
    ''' </summary>
    Private Sub CheckBoxcolLongtitude_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxcolLongtitude.CheckedChanged
        appcolLongtitudeShow = CheckBoxcolLongtitude.Checked
    End Sub

    ''' <summary>
    ''' There is no backing field. The getter reads the control, so before a host sets anything it
    ''' returns whatever checked state the checkbox was given when the control was built.
    ''' </summary>
    Public Property appcolLongtitudeShow() As Boolean
        Get
            Return CheckBoxcolLongtitude.Checked
        End Get
        Set(ByVal value As Boolean)
            ' Worked case: the box is unchecked and the host sets True. Checked changes,
            ' CheckedChanged fires, and the handler sets the property to True. This setter then
            ' assigns True to a box that is already checked, so no event is raised and the round
            ' ends after one pass.
            CheckBoxcolLongtitude.Checked = value
        End Set
    End Property

    Private Sub CheckBoxcolLatitude_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxcolLatitude.CheckedChanged
        appcolLatitudeShow = CheckBoxcolLatitude.Checked
    End Sub

    Public Property appcolLatitudeShow() As Boolean
        Get
            Return CheckBoxcolLatitude.Checked
        End Get
        Set(ByVal value As Boolean)
            ' Both assignments write the same value. Only the first can change Checked, so
            ' CheckedChanged fires at most once per set.
            CheckBoxcolLatitude.Checked = value
            CheckBoxcolLatitude.Checked = value
        End Set
    End Property

    Private Sub CheckBoxcolAngle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxcolAngle.CheckedChanged
        appcolAngleShow = CheckBoxcolAngle.Checked
    End Sub

    Public Property appcolAngleShow() As Boolean
        Get
            Return CheckBoxcolAngle.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxcolAngle.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' The checkbox names use mixed prefixes (Col, col, Column). Each handler is still tied by its
    ''' Handles clause to exactly one checkbox and writes only that checkbox's property, so renaming
    ''' a checkbox means updating both its handler and its property body.
    ''' </summary>
    Private Sub CheckBoxColAreaName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxColAreaName.CheckedChanged
        appColAreaNameShow = CheckBoxColAreaName.Checked
    End Sub

    Public Property appColAreaNameShow() As Boolean
        Get
            Return CheckBoxColAreaName.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColAreaName.Checked = value
        End Set
    End Property

    Private Sub CheckBoxcolInterval_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxcolInterval.CheckedChanged
        appcolIntervalShow = CheckBoxcolInterval.Checked
    End Sub

    Public Property appcolIntervalShow() As Boolean
        Get
            Return CheckBoxcolInterval.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxcolInterval.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Reading this property always reflects the live checkbox. Code that caches the value
    ''' elsewhere will drift if the user toggles the box afterwards.
    ''' </summary>
    Private Sub CheckBoxcolIsValide_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxcolIsValide.CheckedChanged
        appcolIsValideShow = CheckBoxcolIsValide.Checked
    End Sub

    Public Property appcolIsValideShow() As Boolean
        Get
            Return CheckBoxcolIsValide.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxcolIsValide.Checked = value
        End Set
    End Property

    Private Sub CheckBoxcolIsOnline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxcolIsOnline.CheckedChanged
        appcolIsOnlineShow = CheckBoxcolIsOnline.Checked
    End Sub

    Public Property appcolIsOnlineShow() As Boolean
        Get
            Return CheckBoxcolIsOnline.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxcolIsOnline.Checked = value
        End Set
    End Property

    Private Sub CheckBoxColumnIsLoadOn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxColumnIsLoadOn.CheckedChanged
        appColumnIsLoadOnShow = CheckBoxColumnIsLoadOn.Checked
    End Sub

    Public Property appColumnIsLoadOnShow() As Boolean
        Get
            Return CheckBoxColumnIsLoadOn.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColumnIsLoadOn.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' The host gets no separate change notification from this control. It must read the properties
    ''' when it needs them, or subscribe to the checkbox events itself.
    ''' </summary>
    Private Sub CheckBoxColumnTerminalID_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxColumnTerminalID.CheckedChanged
        appColumnTerminalIDShow = CheckBoxColumnTerminalID.Checked
    End Sub

    Public Property appColumnTerminalIDShow() As Boolean
        Get
            Return CheckBoxColumnTerminalID.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColumnTerminalID.Checked = value
        End Set
    End Property

    Private Sub CheckBoxColumnMemo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxColumnMemo.CheckedChanged
        appColumnMemoShow = CheckBoxColumnMemo.Checked
    End Sub

    Public Property appColumnMemoShow() As Boolean
        Get
            Return CheckBoxColumnMemo.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColumnMemo.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' From here on, the property names no longer mirror the checkbox names: CheckBoxColOil feeds
    ''' appColumnOilShow. When searching for the control behind a property, follow the getter body
    ''' rather than the name.
    ''' </summary>
    Private Sub CheckBoxColOil_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxColOil.CheckedChanged
        appColumnOilShow = CheckBoxColOil.Checked
    End Sub

    ''' <summary>
    ''' Like the others, the setter raises the checkbox's CheckedChanged only when the new value
    ''' differs from the current one.
    ''' </summary>
    Public Property appColumnOilShow() As Boolean
        Get
            Return CheckBoxColOil.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColOil.Checked = value
        End Set
    End Property

    Private Sub CheckBoxColDistance_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxColDistance.CheckedChanged
        appColumnDistanceShow = CheckBoxColDistance.Checked
    End Sub

    Public Property appColumnDistanceShow() As Boolean
        Get
            Return CheckBoxColDistance.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColDistance.Checked = value
        End Set
    End Property

    Private Sub CheckBoxColTemp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxColTemp.CheckedChanged
        appColumnTempShow = CheckBoxColTemp.Checked
    End Sub

    Public Property appColumnTempShow() As Boolean
        Get
            Return CheckBoxColTemp.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColTemp.Checked = value
        End Set
    End Property

    Private Sub CheckBoxColAltitude_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxColAltitude.CheckedChanged
        appColumnAltitudeShow = CheckBoxColAltitude.Checked
    End Sub

    Public Property appColumnAltitudeShow() As Boolean
        Get
            Return CheckBoxColAltitude.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColAltitude.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' CheckBoxColVol is paired with appColumnVolShow. The handler and the property reference the
    ''' same checkbox, so the loop closes on the one control.
    ''' </summary>
    Private Sub CheckBoxColVol_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxColVol.CheckedChanged
        appColumnVolShow = CheckBoxColVol.Checked
    End Sub

    Public Property appColumnVolShow() As Boolean
        Get
            Return CheckBoxColVol.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColVol.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' CheckBoxPresure has no Col prefix, yet it is paired with appColumnPresureShow. The property
    ''' keeps the column-style name even though the control name differs.
    ''' </summary>
    Private Sub CheckBoxPresure_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxPresure.CheckedChanged
        appColumnPresureShow = CheckBoxPresure.Checked
    End Sub

    Public Property appColumnPresureShow() As Boolean
        Get
            Return CheckBoxPresure.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxPresure.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' This is the last pair, and it follows the same loop as all the others. Adding a new flag
    ''' means adding a checkbox, a handler that writes to the property, and a property whose getter
    ''' and setter both touch only that checkbox.
    ''' </summary>
    Private Sub CheckBoxWeight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxWeight.CheckedChanged
        appColumnWeightShow = CheckBoxWeight.Checked
    End Sub

    ''' <summary>
    ''' Setting this property before the control's handle exists still updates Checked, because the
    ''' value lives on the checkbox object rather than in any window state this class reads.
    ''' </summary>
    Public Property appColumnWeightShow() As Boolean
        Get
            Return CheckBoxWeight.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxWeight.Checked = value
        End Set
    End Property
End Class
