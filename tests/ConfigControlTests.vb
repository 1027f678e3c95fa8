' Forms built on two threads at once crash Mono's font look-up.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ConfigControlTests

    ''' <summary>
    ''' Shows the control on a form, over the stand-in's two lines.
    ''' </summary>
    Friend Shared Function Shown(ByVal ctl As Control) As Form
        AxetLine.Lines.Clear()
        AxetLine.Lines.AddRange({"Leitung 1", "Leitung 2"})
        Dim f As New Form
        f.Controls.Add(ctl)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    <Fact>
    Public Sub ListsTheLinesAndRaisesTheChosenIndex()
        Dim c As New ctiConfigControl, chosen As New List(Of Integer)
        AddHandler c.CTI_Config_Successfully, Sub(id) chosen.Add(id)
        Using Shown(c)
            Assert.Equal({"Leitung 1", "Leitung 2"}, c.cbLines.Items.Cast(Of String)())
            c.cbLines.SelectedIndex = 1
            c.setCTIDeviceID = 0
            Assert.Equal({1, 0}, chosen)
        End Using
    End Sub

    <Fact>
    Public Sub AClearedSelectionRaisesTheLineError()
        Dim c As New ctiConfigControl, errors As New List(Of String)
        AddHandler c.CTI_Config_Error, Sub(text) errors.Add(text)
        Using Shown(c)
            c.cbLines.SelectedIndex = 0
            c.cbLines.SelectedIndex = -1
            Assert.Equal({c.AxetLine1.ErrorText}, errors)
            Assert.NotEqual("", errors(0))
        End Using
    End Sub

End Class
