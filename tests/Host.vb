Imports System.Reflection

' Forms built on two threads at once crash Mono's font look-up.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests do as a host program and a user would: show a control, raise its events, look at it.
''' </summary>
Friend Module Host

    ''' <summary>
    ''' Shows the control on a form, over the stand-in's two lines.
    ''' </summary>
    Function Shown(ByVal ctl As Control) As Form
        AxetLine.Lines.Clear()
        AxetLine.Lines.AddRange({"Leitung 1", "Leitung 2"})
        Dim f As New Form
        f.Controls.Add(ctl)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Raises an event of a control as Windows Forms does, through its protected On... method.
    ''' </summary>
    Sub Fire(ByVal ctl As Control, ByVal method As String, ByVal e As EventArgs)
        ctl.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, {e})
    End Sub

    Sub Pump(ByVal ms As Integer)
        Dim until As Date = Now.AddMilliseconds(ms)
        Do While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' The name of the phone image that the picture box shows.
    ''' </summary>
    Function Shows(ByVal pb As PictureBox) As String
        For Each name As String In {"PhoneGreen32", "PhoneGreen32Over", "PhoneGrey32", "PhoneRed32", "PhoneRed32Over"}
            Dim image As Bitmap = Global.renveVel.My.Resources.ResourceManager.GetObject(name)
            If image.GetPixel(0, 0) = CType(pb.Image, Bitmap).GetPixel(0, 0) Then Return name
        Next
        Return Nothing
    End Function

End Module
