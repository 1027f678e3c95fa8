' A user control that dials and hangs up calls through AxetLine1 and passes incoming-call events
' on to its host. On Load it opens the line device and sets the dial button's Tag to "CALL" or
' "ERROR". The Enter key, the context menu and CallNumber all go through pbDialHangUp_Click.
' Incoming calls pass through OnOffering, OnConnectedID and OnCallEnd, which share _offeringHandle
' and _connectedHandle, and a call connected in OnConnectedID starts CallTimer for
' MinTimeExceeded. AxetLine1 holds one current CallHandle, so each handler sets it before reading
' call properties.
Imports System.Text.RegularExpressions
Imports etTT37
Public Class ctiCallControl

    ''' <summary>
    ''' Handle of the call dialled from this control, stored only when CallDial succeeds; OnCallEnd
    ''' compares ending handles against it to reset the button without logging.
    ''' </summary>
    Private _OutCallHandle As Integer
    ''' <summary>
    ''' Load copies this into AxetLine1.DeviceID, so it must be set by the constructor or property
    ''' before Load; later changes do not reach the line.
    ''' </summary>
    Private _DeviceID As Integer = 0

    ''' <summary>
    ''' Filled from AxetLine1 only when Load succeeds in opening the device; otherwise it keeps
    ''' whatever the property set.
    ''' </summary>
    Private _DeviceName As String

    Public Property DeviceID() As Integer
        Get
            Return _DeviceID
        End Get
        Set(ByVal value As Integer)
            _DeviceID = value
        End Set
    End Property

    Public Property DeviceName() As String
        Get
            Return _DeviceName
        End Get
        Set(ByVal value As String)
            _DeviceName = value
        End Set
    End Property

    ''' <summary>
    ''' CleanNumber prepends this to every input whose length is not three.
    ''' </summary>
    Private _Amtskennziffer As String = "0"

    Public Property Amtskennziffer() As String
        Get
            Return _Amtskennziffer
        End Get
        Set(ByVal value As String)
            _Amtskennziffer = value
        End Set
    End Property

#Region "TIMER"

    ''' <summary>
    ''' Started in OnConnectedID and stopped on its first Tick or when the connected call ends, so
    ''' it ticks at most once per connected call.
    ''' </summary>
    Dim WithEvents CallTimer As New Timer
    ''' <summary>
    ''' In milliseconds; copied into CallTimer.Interval each time the timer starts, so a change
    ''' applies from the next connected call.
    ''' </summary>
    Private _TimerInterval As Integer = 5000

    Public Property TimerInterval() As Integer
        Get
            Return _TimerInterval
        End Get
        Set(ByVal value As Integer)
            _TimerInterval = value
        End Set
    End Property
#End Region

    Const sPattern = "[^0-9+]"

    ''' <summary>
    ''' Three-character input is dialled as typed. Anything else gets the outside-line prefix first.
    ''' Then every character except digits and "+" is stripped, so with the prefix "0", "030 12345"
    ''' becomes "003012345". Input without a digit or "+" gives an empty number.
    ''' </summary>
    Private Function CleanNumber(ByVal sNumber As String) As String
        If Regex.Replace(sNumber, sPattern, [String].Empty) = "" Then Return [String].Empty
        ' Length is measured before stripping, so "1 2" is dialled as "12" without prefix, while
        ' "1 12" gets the prefix and becomes "0112".
        If sNumber.Length = 3 Then
            Return Regex.Replace(sNumber, sPattern, [String].Empty)
        Else
            Return Regex.Replace(_Amtskennziffer & sNumber, sPattern, [String].Empty)
        End If


    End Function

#Region "CONSTRUCTORS"
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' These fields are only read at Load, so assigning them before InitializeComponent is enough.
    ''' </summary>
    Public Sub New(ByVal DeviceID As Integer, ByVal TimerMS As Integer)
        _DeviceID = DeviceID
        _TimerInterval = TimerMS
        InitializeComponent()
    End Sub
#End Region

#Region "AXETLINE"

    Private Sub ctiCallControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AxetLine1.Enabled = True
        AxetLine1.DeviceID = _DeviceID
        AxetLine1.PrivilegeMonitor = True
        AxetLine1.PrivilegeOwner = True
        ' Setting DeviceActive and reading it back is how success is detected; if the device was
        ' already active, neither the Tag nor _DeviceName is set here.
        If Not AxetLine1.DeviceActive Then
            AxetLine1.DeviceActive = True
            If AxetLine1.DeviceActive Then
                Me.pbDialHangUp.Image = My.Resources.PhoneGreen32
                Me.pbDialHangUp.Tag = "CALL"
                _DeviceName = AxetLine1.DeviceName
            Else
                Me.pbDialHangUp.Image = My.Resources.PhoneGrey32
                Me.pbDialHangUp.Tag = "ERROR"
                Me.AddStatus(AxetLine1.ErrorText, "")
            End If


        End If
    End Sub
#End Region

#Region "HANDLEMAKECALL"
    ''' <summary>
    ''' Sender and e are not read by the click handler, so passing the text box and Nothing is
    ''' enough to dial or hang up.
    ''' </summary>
    Private Sub TextPhoneNumber_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextPhoneNumber.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.pbDialHangUp_Click(Me.TextPhoneNumber, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' The button's Tag is the dial state: "CALL" dials, "HANGUP" ends the call dialled here, and
    ''' "ERROR" means the line failed to open. Every path that clicks the button depends on these
    ''' exact strings.
    ''' </summary>
    Private Sub pbDialHangUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbDialHangUp.Click

        ' A Tag holding none of these strings matches no case, and the click does nothing.
        Select Case Me.pbDialHangUp.Tag
            Case "CALL"
                Dim sNumber As String
                sNumber = Me.CleanNumber(Me.TextPhoneNumber.Text)
                ' An empty cleaned number leaves the button state unchanged.
                If sNumber = "" Then Exit Sub

                AxetLine1.CallPhoneNumber = sNumber
                If AxetLine1.CallDial = True Then
                    Me.pbDialHangUp.Image = My.Resources.PhoneRed32
                    Me.pbDialHangUp.Tag = "HANGUP"
                    _OutCallHandle = AxetLine1.CallHandle
                Else
                    ' On a failed dial, silence monitoring is switched off and the current handle
                    ' is hung up, and the button returns to green.
                    AxetLine1.CallMonitorSilenceActive = False
                    AxetLine1.CallHangup()
                    Me.pbDialHangUp.Image = My.Resources.PhoneGreen32
                    Me.pbDialHangUp.Tag = "CALL"
                End If
            Case "HANGUP"

                ' Incoming-call handlers may have switched CallHandle since dialling, so the
                ' stored outgoing handle is selected again first.
                AxetLine1.CallHandle = _OutCallHandle
                AxetLine1.CallMonitorSilenceActive = False
                ' If hangup fails, the Tag stays "HANGUP" and a later click tries again; OnCallEnd
                ' for this handle also resets the button.
                If AxetLine1.CallHangup = True Then
                    Me.pbDialHangUp.Image = My.Resources.PhoneGreen32
                    Me.pbDialHangUp.Tag = "CALL"

                End If
            Case "ERROR"
                MessageBox.Show("Leitung ist inaktiv", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Hover images exist only for the call and hangup states, so the grey "ERROR" image stays as
    ''' is.
    ''' </summary>
    Private Sub pbDialHangUp_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbDialHangUp.MouseEnter
        Select Case Me.pbDialHangUp.Tag
            Case "CALL"
                Me.pbDialHangUp.Image = My.Resources.PhoneGreen32Over
            Case "HANGUP"
                Me.pbDialHangUp.Image = My.Resources.PhoneRed32Over
        End Select

    End Sub
    Private Sub pbDialHangUp_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbDialHangUp.MouseLeave
        Select Case Me.pbDialHangUp.Tag
            Case "CALL"
                Me.pbDialHangUp.Image = My.Resources.PhoneGreen32
            Case "HANGUP"
                Me.pbDialHangUp.Image = My.Resources.PhoneRed32
        End Select
    End Sub
#End Region

#Region "STATUSCONTROL"
    Private Sub lbStatus_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbStatus.MouseDown
        ' Selects the entry under the pointer so the context menu acts on it; a point below the
        ' last entry gives -1 and clears the selection.
        Me.lbStatus.SelectedIndex = Me.lbStatus.IndexFromPoint(New System.Drawing.Point(e.X, e.Y))
    End Sub


    ''' <summary>
    ''' Runs only while lbStatus is owner-drawn; each entry is painted from its GetItemText text.
    ''' </summary>
    Private Sub lbStatus_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbStatus.DrawItem

        '' Don't try to paint a null index.
        If (e.Index = -1) Then Return

        '' First draw the background. 
        e.DrawBackground()

        ' Selected entries get a fixed light green fill over the default background, and text is
        ' always black.
        If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
            '--- Draw background for selected item.
            Using _selectedBrush As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(157, 235, 124))
                e.Graphics.FillRectangle(_selectedBrush, e.Bounds)
            End Using
        End If

        Using _brush As New System.Drawing.SolidBrush(Drawing.Color.Black)
            e.Graphics.DrawString( _
                lbStatus.GetItemText(lbStatus.Items.Item(e.Index)), _
                e.Font, _
                _brush, _
                e.Bounds)
        End Using

        e.DrawFocusRectangle()
    End Sub

    Private Sub lbStatus_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lbStatus.KeyDown
        ' Delete removes only the selected entry; with no selection nothing happens.
        If lbStatus.SelectedIndex <> -1 And e.KeyCode = Keys.Delete Then
            lbStatus.Items.RemoveAt(lbStatus.SelectedIndex)
        End If
    End Sub

#Region "CONTEXTMENU"
    ''' <summary>
    ''' The number goes through CleanNumber like typed input, and it is only dialled when the Tag is
    ''' "CALL"; with "HANGUP" the click ends the current outgoing call instead.
    ''' </summary>
    Private Sub tsmCall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmCall.Click
        If IsNothing(lbStatus.SelectedItem) Then Exit Sub
        Dim oItem As ListBoxCallItem = lbStatus.SelectedItem
        If oItem.PhoneNumber = "" Then Exit Sub
        TextPhoneNumber.Text = oItem.PhoneNumber
        Me.pbDialHangUp_Click(Me.tsmCall, Nothing)
    End Sub

    ''' <summary>
    ''' Raised with the raw stored number of the selected entry, never with an empty one.
    ''' </summary>
    Public Event OnSearchByTelNumber(ByVal PhoneNumber As String)

    Private Sub tsmSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmSearch.Click
        If IsNothing(lbStatus.SelectedItem) Then Exit Sub
        Dim oItem As ListBoxCallItem = lbStatus.SelectedItem
        If oItem.PhoneNumber = "" Then Exit Sub
        RaiseEvent OnSearchByTelNumber(oItem.PhoneNumber)


    End Sub
    Private Sub tsmDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmDelete.Click
        If IsNothing(lbStatus.SelectedItem) Then Exit Sub
        lbStatus.Items.RemoveAt(lbStatus.SelectedIndex)
    End Sub
#End Region

    ''' <summary>
    ''' Entries with an empty or blank phone number are not added; the text is the current time in
    ''' the current culture's format, a bar, then the status text.
    ''' </summary>
    Private Sub AddStatus(ByVal StatusText As String, ByVal PhoneNumber As String)
        If PhoneNumber.Trim = String.Empty Then Exit Sub
        Dim oNeuerEintrag As New ListBoxCallItem
        oNeuerEintrag.Text = String.Format("{0} | {1}", Now.ToString, StatusText)
        oNeuerEintrag.PhoneNumber = PhoneNumber

        lbStatus.Items.Add(oNeuerEintrag)
        ' The newest entry becomes selected, so Delete or the context menu acts on it by default.
        lbStatus.SelectedIndex = lbStatus.Items.Count - 1

    End Sub
#End Region

    Public Sub FocusTextPhoneNumber()
        Me.TextPhoneNumber.Focus()
    End Sub
    ''' <summary>
    ''' Behaves like typing the number and pressing Enter, so whether it dials depends on the
    ''' button's Tag.
    ''' </summary>
    Public Sub CallNumber(ByVal sNumber As String)
        Me.TextPhoneNumber.Text = sNumber
        Me.pbDialHangUp_Click(Me.TextPhoneNumber, Nothing)
    End Sub

#Region "OnCallHandler"
    Public Event MinTimeExceeded(ByVal PhoneNumber As String)

    ''' <summary>
    ''' Stopping first makes the event fire once; the number is read from the connected call's
    ''' handle, and "0" is sent when no connected ID is available.
    ''' </summary>
    Private Sub CallTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CallTimer.Tick
        CallTimer.Stop()
        AxetLine1.CallHandle = _connectedHandle
        If Not IsNothing(AxetLine1.CallConnectedIDNumber) Then
            RaiseEvent MinTimeExceeded(AxetLine1.CallConnectedIDNumber)
        Else
            RaiseEvent MinTimeExceeded("0")
        End If


    End Sub


    Public Event OnIncomingCall(ByVal PhoneNumber As String)
    Public Event OnCallConnected(ByVal PhoneNumber As String)
    Public Event OnCallEnd(ByVal PhoneNumber As String)

    ''' <summary>
    ''' The offered handle is saved. OnConnectedID raises OnCallConnected and starts the timer only
    ''' when that call is connected, and keeps its handle for OnCallEnd and the timer.
    ''' </summary>
    Private Sub AxetLine1_OnOffering(ByVal sender As Object, ByVal e As AxetTT37.IetLineEvents_OnOfferingEvent) Handles AxetLine1.OnOffering

        ' Only the latest offered handle is kept; a second offering before connection replaces it,
        ' and the first call then never reaches OnCallConnected.
        _offeringHandle = e.callHandle

        AxetLine1.CallHandle = e.callHandle
        RaiseEvent OnIncomingCall(AxetLine1.CallCallerIDNumber().Trim)

    End Sub
    Private _connectedHandle As Integer
    Private _offeringHandle As Integer

    Private Sub AxetLine1_OnConnected(ByVal Sender As System.Object, ByVal e As AxetTT37.IetLineEvents_OnConnectedEvent) Handles AxetLine1.OnConnected
        ' Silence monitoring is switched on only for inbound calls, on one of the three listed
        ' AboutLevel values, when the PlayWave capability bit is set; Not applies to the whole
        ' comparison, so the test means the bit is non-zero.
        If (AxetLine1.AboutLevel = "Standard" Or AxetLine1.AboutLevel = "Professional" Or AxetLine1.AboutLevel = "Enterprise") AndAlso (AxetLine1.CallOrigin = ietCallOrigin.ietCallOriginInbound And Not (AxetLine1.AddressCapabilitiesCallFeatures And ietAddressCapabilitiesCallFeatures.ietAddressCapsCallFeature_PlayWave) = 0) Then
            AxetLine1.CallMonitorSilenceDuration = 1500
            AxetLine1.CallMonitorSilenceActive = True
            If Not AxetLine1.CallMonitorSilenceActive Then AddStatus("Error = " & AxetLine1.ErrorText, "")
        End If
        ' For a TSP whose name contains "Modem", digit monitoring needs some privilege; for others
        ' it needs the GenerateDigits capability.
        If InStr(1, AxetLine1.TAPITSP, "Modem", CompareMethod.Text) > 0 Then
            If Not AxetLine1.PrivilegeNone Then AxetLine1.CallMonitorDigitsActive = True
        ElseIf AxetLine1.AddressCapabilitiesCallFeatures And ietAddressCapabilitiesCallFeatures.ietAddressCapsCallFeature_GenerateDigits Then
            AxetLine1.CallMonitorDigitsActive = True
        End If

    End Sub
    Private Sub AxetLine1_OnConnectedID(ByVal Sender As System.Object, ByVal e As AxetTT37.IetLineEvents_OnConnectedIDEvent) Handles AxetLine1.OnConnectedID
        ' Handles other than the last offered one, including outgoing calls, are ignored here, so
        ' they neither raise OnCallConnected nor start the timer.
        If e.callHandle = _offeringHandle Then

            _connectedHandle = e.callHandle
            AxetLine1.CallHandle = e.callHandle
            RaiseEvent OnCallConnected(AxetLine1.CallConnectedIDNumber)
            CallTimer.Interval = _TimerInterval
            CallTimer.Start()
        End If

    End Sub
    Private Sub AxetLine1_OnCallEnd(ByVal Sender As System.Object, ByVal e As AxetTT37.IetLineEvents_OnCallEndEvent) Handles AxetLine1.OnCallEnd

        ' A connected call ending before the interval stops the timer, so MinTimeExceeded is not
        ' raised for short calls.
        If _connectedHandle = e.callHandle Then CallTimer.Stop()
        ' The end of the call dialled here only resets the button; it is neither logged nor passed
        ' on as OnCallEnd.
        If e.callHandle = _OutCallHandle Then
            Me.pbDialHangUp.Image = My.Resources.PhoneGreen32
            Me.pbDialHangUp.Tag = "CALL"
            Exit Sub
        End If

        ' Every other ending handle, including offered calls never connected, raises OnCallEnd and
        ' is logged, unless the caller ID is blank, which AddStatus skips.
        AxetLine1.CallHandle = e.callHandle
        RaiseEvent OnCallEnd(AxetLine1.CallCallerIDNumber)
        AddStatus(AxetLine1.CallCallerIDNumber().Trim & " Anruf beendet", AxetLine1.CallCallerIDNumber)


    End Sub

#End Region


End Class
