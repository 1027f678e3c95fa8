Imports etTT37

''' <summary>
''' A call control on line 0 with a timer of 100 ms; Events lists what it reports.
''' </summary>
Public Class CallControlTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own control on device 0.
    ''' The stub's calls, open lines and handle counter are Shared, so they carry over from test to
    ''' test.
    ''' </summary>
    Private ReadOnly Phone As New ctiCallControl(0, 100)
    ''' <summary>
    ''' Each entry is a short label and the number the event carried, in the order the control
    ''' raised them, e.g. "Incoming 0301234".
    ''' </summary>
    Private ReadOnly Events As New List(Of String)

    Public Sub New()
        AddHandler Phone.OnIncomingCall, Sub(n) Events.Add("Incoming " & n)
        AddHandler Phone.OnCallConnected, Sub(n) Events.Add("Connected " & n)
        AddHandler Phone.OnCallEnd, Sub(n) Events.Add("End " & n)
        AddHandler Phone.MinTimeExceeded, Sub(n) Events.Add("MinTime " & n)
        AddHandler Phone.OnSearchByTelNumber, Sub(n) Events.Add("Search " & n)
    End Sub

    ' Frees the line of a call that a test left up.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit calls this after each test. CallHangup acts on the call that CallHandle selects;
        ' if that call has ended, it only sets error 5 and returns False. A call left up on device
        ' 0 would make the next test's CallDial fail with error 4.
        Phone.AxetLine1.CallHangup()
    End Sub

    Private ReadOnly Property Button() As String
        Get
            ' The tag names the button's state: the tests see CALL when idle, HANGUP while the
            ' control's own call is up, and ERROR when the line could not be opened.
            Return Phone.pbDialHangUp.Tag
        End Get
    End Property

    <Fact>
    Public Sub OpensItsLineOnLoad()
        Using Shown(Phone)
            Assert.Equal("CALL", Button)
            Assert.Equal("PhoneGreen32", Shows(Phone.pbDialHangUp))
            ' Shown installs the two names before showing, so device 0 is Leitung 1. The stub
            ' fills the device name only when the line is opened.
            Assert.Equal("Leitung 1", Phone.DeviceName)
        End Using
    End Sub

    <Fact>
    Public Sub AMissingLineGivesTheErrorButton()
        ' Device 7 is past the two lines, so the stub's LineExists fails with error 1 and the line
        ' stays closed.
        Dim c As New ctiCallControl(7, 100)
        Using Shown(c)
            Assert.Equal("ERROR", c.pbDialHangUp.Tag)
            Assert.Equal("PhoneGrey32", Shows(c.pbDialHangUp))
        End Using
    End Sub

    <Fact>
    Public Sub EnterDialsTheCleanedNumber()
        Using Shown(Phone)
            Phone.TextPhoneNumber.Text = "030 12345"
            Fire(Phone.TextPhoneNumber, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            ' The expected number has the space dropped and a 0 put before it: "030 12345" becomes
            ' "003012345".
            Assert.Equal("003012345", Phone.AxetLine1.CallPhoneNumber)
            Assert.Equal("HANGUP", Button)
            Assert.Equal("PhoneRed32", Shows(Phone.pbDialHangUp))
        End Using
    End Sub

    <Fact>
    Public Sub DialRules()
        Using Shown(Phone)
            Phone.CallNumber("abc")
            Phone.CallNumber("")
            ' Neither input reached the line, so the number it would dial was never set.
            Assert.Null(Phone.AxetLine1.CallPhoneNumber)
            ' Another call is up: the line refuses, and the control hangs up.
            AxetLine.Offer(0, "0301234")
            Phone.CallNumber("123")
            Assert.Equal("123", Phone.AxetLine1.CallPhoneNumber)
            Assert.Equal("CALL", Button)
            Phone.CallNumber("123")
            Assert.Equal("HANGUP", Button)
        End Using
    End Sub

    <Fact>
    Public Sub TheOwnCallEndsQuietly()
        Using Shown(Phone)
            Phone.CallNumber("123")
            Fire(Phone.pbDialHangUp, "OnClick", EventArgs.Empty)
            Assert.Equal("CALL", Button)
            Phone.CallNumber("123")
            ' The far end ending the control's own call raises OnCallEnd like any other call, yet
            ' it still leaves no event and no list entry.
            AxetLine.Release(Phone.AxetLine1.CallHandle)
            Assert.Equal("CALL", Button)
            Assert.Empty(Events)
            Assert.Empty(Phone.lbStatus.Items)
            ' The button hangs up the own call, not one that came in meanwhile.
            Phone.CallNumber("123")
            Dim incoming As Integer = AxetLine.Offer(0, "0301234")
            Fire(Phone.pbDialHangUp, "OnClick", EventArgs.Empty)
            AxetLine.Release(incoming)
            ' The click that ended the control's own call added no entry; the only End is that of
            ' the incoming call.
            Assert.Equal({"Incoming 0301234", "End 0301234"}, Events)
        End Using
    End Sub

    <Fact>
    Public Sub TheButtonLightsUpUnderThePointer()
        Using Shown(Phone)
            ' Enter and leave are fired in turn, so each use returns the image under the pointer
            ' and the image after the pointer has left.
            Dim hover = Function() As String
                            Fire(Phone.pbDialHangUp, "OnMouseEnter", EventArgs.Empty)
                            Dim over As String = Shows(Phone.pbDialHangUp)
                            Fire(Phone.pbDialHangUp, "OnMouseLeave", EventArgs.Empty)
                            Return over & " " & Shows(Phone.pbDialHangUp)
                        End Function
            Assert.Equal("PhoneGreen32Over PhoneGreen32", hover())
            Phone.CallNumber("123")
            Assert.Equal("PhoneRed32Over PhoneRed32", hover())
        End Using
    End Sub

    <Fact>
    Public Sub AnIncomingCallIsReported()
        Using Shown(Phone)
            ' The spaces around the caller number are gone in the report.
            AxetLine.Offer(0, " 0301234 ")
            Assert.Equal({"Incoming 0301234"}, Events)
        End Using
    End Sub

    <Fact>
    Public Sub AConnectedCallIsReportedAndTimedOnce()
        Using Shown(Phone)
            Dim h As Integer = AxetLine.Offer(0, "0301234")
            ' Connect raises OnConnected and then OnConnectedID; the report carries the connected
            ' number 0307777, not the caller's.
            AxetLine.Connect(h, "0307777")
            ' A call waiting meanwhile leaves the timed call's number.
            Dim waiting As Integer = AxetLine.Offer(0, "0309999")
            ' 500 ms spans five periods of the 100 ms timer, yet the expected list has a single
            ' MinTime entry.
            Pump(500)
            AxetLine.Release(h)
            AxetLine.Release(waiting)
            ' Each End carries the caller number of its call, not the connected one.
            Assert.Equal({"Incoming 0301234", "Connected 0307777", "Incoming 0309999", "MinTime 0307777", "End 0301234", "End 0309999"}, Events)
        End Using
    End Sub

    <Fact>
    Public Sub MinTimeRules()
        Using Shown(Phone)
            ' Without a connected number "0" is reported.
            Dim h As Integer = AxetLine.Offer(0, "0301234")
            AxetLine.Connect(h, Nothing)
            Pump(500)
            AxetLine.Release(h)
            ' A call that ends first is not timed.
            h = AxetLine.Offer(0, "0301234")
            AxetLine.Connect(h, "0307777")
            AxetLine.Release(h)
            ' 250 ms is more than two timer periods, so a timer still running for the released
            ' call would have fired by now.
            Pump(250)
            Assert.Equal({"MinTime 0"}, Events.Where(Function(e) e.StartsWith("MinTime")))
        End Using
    End Sub

    <Fact>
    Public Sub ConnectSwitchesOnMonitoringAsTheLineAllows()
        Dim features As ietAddressCapabilitiesCallFeatures = AxetLine.CallFeatures, provider As String = AxetLine.ServiceProvider
        Dim monitors = Function(inbound As Boolean) As String
                           Dim h As Integer
                           ' An outbound call takes its handle from the line, where CallDial
                           ' stored it.
                           If inbound Then h = AxetLine.Offer(0, "0301234") Else Phone.CallNumber("123") : h = Phone.AxetLine1.CallHandle
                           AxetLine.Connect(h, "0307777")
                           ' The flags are read before Release, since Drop switches both monitors
                           ' off.
                           Dim result As String = Phone.AxetLine1.CallMonitorSilenceActive & " " & Phone.AxetLine1.CallMonitorDigitsActive
                           AxetLine.Release(h)
                           Return result
                       End Function
        Using Shown(Phone)
            Try
                ' With the Standard edition and both features, an inbound call gets silence and
                ' digit monitoring, and an outbound call gets digits only. The Lite edition drops
                ' silence, an Enterprise line without digit generation drops digits, and the
                ' Unimodem provider brings digits back.
                Assert.Equal("True True", monitors(True))
                Assert.Equal("False True", monitors(False))
                AxetLine.Edition = "Lite"
                Assert.Equal("False True", monitors(True))
                AxetLine.Edition = "Enterprise"
                AxetLine.CallFeatures = ietAddressCapabilitiesCallFeatures.ietAddressCapsCallFeature_PlayWave
                Assert.Equal("True False", monitors(True))
                AxetLine.ServiceProvider = "Unimodem"
                Assert.Equal("True True", monitors(True))
            Finally
                AxetLine.Edition = "Standard"
                AxetLine.CallFeatures = features
                AxetLine.ServiceProvider = provider
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AnEndedCallIsReportedAndListed()
        Using Shown(Phone)
            AxetLine.Release(AxetLine.Offer(0, "0301234"))
            Assert.Equal({"Incoming 0301234", "End 0301234"}, Events)
            ' The ended call's entry is the one selected.
            Dim item As ListBoxCallItem = Phone.lbStatus.SelectedItem
            Assert.EndsWith(" | 0301234 Anruf beendet", item.Text)
            Assert.Equal("0301234", item.PhoneNumber)
        End Using
    End Sub

    <Fact>
    Public Sub TheStatusListIsDrawnSelectedByMouseAndDeletedByKey()
        ' The height is set before showing, so the list is laid out at this size before the click
        ' near its bottom edge.
        Phone.Height = 150
        Using Shown(Phone)
            Dim lb As ListBox = Phone.lbStatus
            AxetLine.Release(AxetLine.Offer(0, "0301"))
            AxetLine.Release(AxetLine.Offer(0, "0302"))
            ' This key is not Delete, and the counts checked later show it removed nothing.
            Fire(lb, "OnKeyDown", New KeyEventArgs(Keys.A))
            Using bmp As New Bitmap(200, 20), g As Graphics = Graphics.FromImage(bmp)
                ' Draws entry 0 as selected into a 200 by 20 bitmap. The corner pixel must be the
                ' green selection fill, and some pixel in row 8 must be dark, which shows that
                ' text was drawn.
                Fire(lb, "OnDrawItem", New DrawItemEventArgs(g, lb.Font, New Rectangle(0, 0, 200, 20), 0, DrawItemState.Selected))
                Assert.Equal(Color.FromArgb(157, 235, 124).ToArgb(), bmp.GetPixel(199, 19).ToArgb())
                Assert.Contains(Enumerable.Range(0, 200), Function(x) bmp.GetPixel(x, 8).R < 100)
            End Using
            Dim first As Point = lb.GetItemRectangle(0).Location + New Size(1, 1)
            ' A right click on the first entry selects it.
            Fire(lb, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, first.X, first.Y, 0))
            Assert.Equal(0, lb.SelectedIndex)
            Fire(lb, "OnKeyDown", New KeyEventArgs(Keys.Delete))
            ' Delete removed entry 0, so 0302, which was listed after 0301, moved up.
            Assert.Equal("0302", CType(lb.Items(0), ListBoxCallItem).PhoneNumber)
            ' A right click below the remaining entry clears the selection without removing
            ' anything.
            Fire(lb, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 2, lb.ClientSize.Height - 2, 0))
            Assert.Equal(-1, lb.SelectedIndex)
            Assert.Equal(1, lb.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub TheContextMenuActsOnTheSelectedEntry()
        Using Shown(Phone)
            AxetLine.Release(AxetLine.Offer(0, "0301"))
            ' Drops the Incoming and End entries of the setup call.
            Events.Clear()
            Phone.lbStatus.SelectedIndex = -1
            Dim all As ToolStripItem() = {Phone.tsmCall, Phone.tsmSearch, Phone.tsmDelete}
            ' With nothing selected, Call, Search and Delete each do nothing.
            Array.ForEach(all, Sub(item) item.PerformClick())
            Assert.Equal(1, Phone.lbStatus.Items.Count)
            Assert.Equal("CALL", Button)
            Phone.lbStatus.SelectedIndex = 0
            ' With the entry selected, Call dials it with a 0 in front, Search reports its number
            ' and Delete removes it. The dialled call stays up until Dispose hangs it up.
            Array.ForEach(all, Sub(item) item.PerformClick())
            Assert.Equal("00301", Phone.AxetLine1.CallPhoneNumber)
            Assert.Equal("HANGUP", Button)
            Assert.Equal({"Search 0301"}, Events)
            Assert.Empty(Phone.lbStatus.Items)
        End Using
    End Sub

End Class
