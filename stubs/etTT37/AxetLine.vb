' Stand-in for the etTT37 ActiveX line control (a TAPI control), which can't be had here:
' the AxetLine wrapper and its events, on lines that are only names. The far end of the line
' (Offer, Connect, Release) is played by a host, an example or a test.
Imports etTT37

Namespace AxetTT37

    Public Class IetLineEvents_OnOfferingEvent
        Public callHandle As Integer
    End Class

    Public Class IetLineEvents_OnConnectedEvent
        Public callHandle As Integer
    End Class

    Public Class IetLineEvents_OnConnectedIDEvent
        Public callHandle As Integer
    End Class

    Public Class IetLineEvents_OnCallEndEvent
        Public callHandle As Integer
    End Class

    Public Class AxetLine
        Inherits Control
        Implements ISupportInitialize

        Private Class LineCall
            Public Handle, DeviceID As Integer
            Public Origin As ietCallOrigin
            Public CallerID As String = ""
            Public ConnectedID As String
            Public Ended As Boolean
            Public SilenceDuration As Integer
            Public SilenceActive, DigitsActive As Boolean
        End Class

        ''' <summary>
        ''' The line names, device 0 first: filled at start from ETTT37_LINES (names separated by ";"),
        ''' and a caller may add more.
        ''' </summary>
        Public Shared ReadOnly Lines As New List(Of String)(
            (Environment.GetEnvironmentVariable("ETTT37_LINES") & "").Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries))

        ' The control's edition, the line's service provider and its call features, alike for every line.
        Public Shared Edition As String = "Standard"
        Public Shared ServiceProvider As String = "etTT37 Stand-in Service Provider"
        Public Shared CallFeatures As ietAddressCapabilitiesCallFeatures =
            ietAddressCapabilitiesCallFeatures.ietAddressCapsCallFeature_GenerateDigits Or ietAddressCapabilitiesCallFeatures.ietAddressCapsCallFeature_PlayWave

        Private Shared ReadOnly Calls As New Dictionary(Of Integer, LineCall)
        Private Shared ReadOnly OpenLines As New List(Of AxetLine)
        Private Shared ReadOnly NoCall As New LineCall With {.DeviceID = -1, .Ended = True}
        Private Shared _LastHandle As Integer

        Public Event OnOffering(ByVal sender As Object, ByVal e As IetLineEvents_OnOfferingEvent)
        Public Event OnConnected(ByVal sender As Object, ByVal e As IetLineEvents_OnConnectedEvent)
        Public Event OnConnectedID(ByVal sender As Object, ByVal e As IetLineEvents_OnConnectedIDEvent)
        Public Event OnCallEnd(ByVal sender As Object, ByVal e As IetLineEvents_OnCallEndEvent)

        ''' <summary>
        ''' Here OcxState is a plain property that nothing reads. In an AxHost wrapper, OcxState
        ''' holds the ActiveX control's persisted state, and setting it loads that state into the
        ''' control.
        ''' </summary>
        Public Property OcxState As AxHost.State
        Public Property PrivilegeMonitor As Boolean
        Public Property PrivilegeOwner As Boolean
        Public Property CallPhoneNumber As String
        Public Property CallHandle As Integer
        Public ReadOnly Property ErrorNumber As Integer
        Public ReadOnly Property ErrorText As String = ""
        Public ReadOnly Property DeviceName As String

        Private _DeviceID As Integer
        Private _DeviceActive As Boolean

        Public Property DeviceID() As Integer
            Get
                Return _DeviceID
            End Get
            Set(ByVal value As Integer)
                _DeviceID = value
                LineExists()
            End Set
        End Property

        ''' <summary>
        ''' Setting it True opens the line that DeviceID names, or leaves it closed with the error set.
        ''' </summary>
        Public Property DeviceActive() As Boolean
            Get
                Return _DeviceActive
            End Get
            Set(ByVal value As Boolean)
                If value = _DeviceActive OrElse (value AndAlso Not LineExists()) Then Exit Property
                _DeviceActive = value
                If value Then
                    _DeviceName = Lines(_DeviceID)
                    OpenLines.Add(Me)
                Else
                    OpenLines.Remove(Me)
                End If
            End Set
        End Property

        Public ReadOnly Property DeviceCount() As Integer
            Get
                Return Lines.Count
            End Get
        End Property

        Public ReadOnly Property DeviceList() As ietDeviceList
            Get
                Return New ietDeviceList
            End Get
        End Property

        Public ReadOnly Property AboutLevel() As String
            Get
                Return Edition
            End Get
        End Property

        Public ReadOnly Property TAPITSP() As String
            Get
                Return ServiceProvider
            End Get
        End Property

        Public ReadOnly Property AddressCapabilitiesCallFeatures() As ietAddressCapabilitiesCallFeatures
            Get
                Return CallFeatures
            End Get
        End Property

        Public ReadOnly Property PrivilegeNone() As Boolean
            Get
                Return Not (PrivilegeMonitor Or PrivilegeOwner)
            End Get
        End Property

        ''' <summary>
        ''' The selected call, or NoCall when CallHandle names none.
        ''' </summary>
        Private ReadOnly Property Current() As LineCall
            Get
                If Calls.ContainsKey(CallHandle) Then Return Calls(CallHandle)
                Return NoCall
            End Get
        End Property

        ''' <summary>
        ''' Dials CallPhoneNumber on the open line; a line carries one call at a time.
        ''' </summary>
        Public Function CallDial() As Boolean
            If Not (Check(_DeviceActive, 2, "Line " & _DeviceID & " is not open") AndAlso
                    Check(CallPhoneNumber <> "", 3, "No number to dial") AndAlso
                    Check(Not Calls.Values.Any(Function(c) c.DeviceID = _DeviceID AndAlso Not c.Ended), 4, "Another call is up on line " & _DeviceID)) Then Return False
            CallHandle = NewCall(_DeviceID, ietCallOrigin.ietCallOriginOutbound, "").Handle
            Return True
        End Function

        Public Function CallHangup() As Boolean
            If Not Check(Not Current.Ended, 5, "No call is up") Then Return False
            Drop(Current)
            Return True
        End Function

        Public Function CallCallerIDNumber() As String
            Return Current.CallerID
        End Function

        Public ReadOnly Property CallConnectedIDNumber() As String
            Get
                Return Current.ConnectedID
            End Get
        End Property

        Public ReadOnly Property CallOrigin() As ietCallOrigin
            Get
                Return Current.Origin
            End Get
        End Property

        Public Property CallMonitorSilenceDuration() As Integer
            Get
                Return Current.SilenceDuration
            End Get
            Set(ByVal value As Integer)
                If Current IsNot NoCall Then Current.SilenceDuration = value
            End Set
        End Property

        Public Property CallMonitorSilenceActive() As Boolean
            Get
                Return Current.SilenceActive
            End Get
            Set(ByVal value As Boolean)
                If Check(Not (value AndAlso Current.Ended), 5, "No call is up") Then Current.SilenceActive = value
            End Set
        End Property

        Public Property CallMonitorDigitsActive() As Boolean
            Get
                Return Current.DigitsActive
            End Get
            Set(ByVal value As Boolean)
                If Check(Not (value AndAlso Current.Ended), 5, "No call is up") Then Current.DigitsActive = value
            End Set
        End Property

        ''' <summary>
        ''' The far end offers a new inbound call on a line: it reaches every AxetLine that has the line open.
        ''' </summary>
        Public Shared Function Offer(ByVal deviceID As Integer, ByVal callerNumber As String) As Integer
            Dim c As LineCall = NewCall(deviceID, ietCallOrigin.ietCallOriginInbound, callerNumber)
            Notify(c, "Offering")
            Return c.Handle
        End Function

        ''' <summary>
        ''' The far end answers the call.
        ''' </summary>
        Public Shared Sub Connect(ByVal callHandle As Integer, ByVal connectedNumber As String)
            Dim c As LineCall = Calls(callHandle)
            c.ConnectedID = connectedNumber
            Notify(c, "Connected")
            Notify(c, "ConnectedID")
        End Sub

        ''' <summary>
        ''' The far end hangs up.
        ''' </summary>
        Public Shared Sub Release(ByVal callHandle As Integer)
            Drop(Calls(callHandle))
        End Sub

        Private Shared Function NewCall(ByVal deviceID As Integer, ByVal origin As ietCallOrigin, ByVal callerID As String) As LineCall
            _LastHandle += 1
            Dim c As New LineCall With {.Handle = _LastHandle, .DeviceID = deviceID, .Origin = origin, .CallerID = callerID}
            Calls.Add(c.Handle, c)
            Return c
        End Function

        Private Shared Sub Drop(ByVal c As LineCall)
            c.Ended = True
            c.SilenceActive = False
            c.DigitsActive = False
            Notify(c, "CallEnd")
        End Sub

        ''' <summary>
        ''' Raises an event of call c on every AxetLine that has its line open.
        ''' </summary>
        Private Shared Sub Notify(ByVal c As LineCall, ByVal eventName As String)
            For Each line As AxetLine In OpenLines.Where(Function(l) l._DeviceID = c.DeviceID).ToArray()
                line.Report(c.Handle, eventName)
            Next
        End Sub

        ''' <summary>
        ''' The selected call stays as it is: a handler sets CallHandle to the event's call to read it.
        ''' </summary>
        Private Sub Report(ByVal handle As Integer, ByVal eventName As String)
            Select Case eventName
                Case "Offering" : RaiseEvent OnOffering(Me, New IetLineEvents_OnOfferingEvent With {.callHandle = handle})
                Case "Connected" : RaiseEvent OnConnected(Me, New IetLineEvents_OnConnectedEvent With {.callHandle = handle})
                Case "ConnectedID" : RaiseEvent OnConnectedID(Me, New IetLineEvents_OnConnectedIDEvent With {.callHandle = handle})
                Case "CallEnd" : RaiseEvent OnCallEnd(Me, New IetLineEvents_OnCallEndEvent With {.callHandle = handle})
            End Select
        End Sub

        Private Function LineExists() As Boolean
            Return Check(_DeviceID >= 0 AndAlso _DeviceID < Lines.Count, 1, "There is no line " & _DeviceID)
        End Function

        Private Function Check(ByVal ok As Boolean, ByVal number As Integer, ByVal text As String) As Boolean
            _ErrorNumber = If(ok, 0, number)
            _ErrorText = If(ok, "", text)
            Return ok
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            OpenLines.Remove(Me)
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Both init calls are empty here, and the class derives from Control rather than AxHost.
        ''' An AxHost wrapper inherits these calls from AxHost, whose EndInit creates the ActiveX
        ''' control when the wrapper already has a parent.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
