''' <summary>
''' Shows a config control over the two lines that Shown installs and checks three things. The list
''' is filled from those names, and CTI_Config_Successfully is raised with the index chosen in the
''' list or set through setCTIDeviceID. CTI_Config_Error is raised with the line's own error text
''' when the selection is cleared.
''' </summary>
Public Class ConfigControlTests

    <Fact>
    Public Sub ListsTheLinesAndRaisesTheChosenIndex()
        ' A saved device set before Load fills the list selects nothing.
        Dim c As New ctiConfigControl With {.setCTIDeviceID = 1}, chosen As New List(Of Integer)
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
