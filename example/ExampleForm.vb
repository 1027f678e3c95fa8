''' <summary>
''' A host program's part: choosing a line puts a call control for it on the form, and what the call
''' control reports is listed under the controls.
''' </summary>
Public Class ExampleForm
    Inherits Form

    Private WithEvents Config As New ctiConfigControl With {.Dock = DockStyle.Top}
    Private CallControl As ctiCallControl
    Private ReadOnly Reports As New ListBox With {.Dock = DockStyle.Fill}

    Public Sub New()
        Text = "renveVel"
        Controls.Add(Reports)
        Controls.Add(Config)
    End Sub

    Private Sub Config_CTI_Config_Successfully(ByVal DeviceID As Integer) Handles Config.CTI_Config_Successfully
        If CallControl IsNot Nothing Then CallControl.Dispose()
        CallControl = New ctiCallControl(DeviceID, 5000) With {.Dock = DockStyle.Top}
        AddHandler CallControl.OnIncomingCall, Sub(PhoneNumber) Report("OnIncomingCall", PhoneNumber)
        AddHandler CallControl.OnCallConnected, Sub(PhoneNumber) Report("OnCallConnected", PhoneNumber)
        AddHandler CallControl.OnCallEnd, Sub(PhoneNumber) Report("OnCallEnd", PhoneNumber)
        AddHandler CallControl.MinTimeExceeded, Sub(PhoneNumber) Report("MinTimeExceeded", PhoneNumber)
        AddHandler CallControl.OnSearchByTelNumber, Sub(PhoneNumber) Report("OnSearchByTelNumber", PhoneNumber)
        Controls.Add(CallControl)
        ' Docked between the chooser and the list.
        Controls.SetChildIndex(CallControl, 1)
    End Sub

    Private Sub Config_CTI_Config_Error(ByVal ErrorText As String) Handles Config.CTI_Config_Error
        MessageBox.Show(ErrorText, "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub Report(ByVal EventName As String, ByVal PhoneNumber As String)
        Reports.Items.Add(EventName & ": " & PhoneNumber)
    End Sub

End Class

Module Program
    Sub Main()
        Application.Run(New ExampleForm)
    End Sub
End Module
