Imports System.ComponentModel

Public Class ListBoxCallItem
    Private _Text As String
    Private _PhoneNumber As String

    Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
        End Set
    End Property

    Property PhoneNumber() As String
        Get
            Return _PhoneNumber
        End Get
        Set(ByVal value As String)
            _PhoneNumber = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' List controls show this label. It is Nothing until Text is set.
        Return Text
    End Function
End Class

Public Class ctiConfigControl

    ' Note: damit eine CTI Anlage angesteuert werden kann, muss wie folgt das TSP File verwendet werden
    ' für TAPI32 -> ET...../ET22TSP.TSP
    ' für TAPI3  -> ET22TSPV3.TSP
    Public Event CTI_Config_Successfully(ByVal DeviceID As Integer)
    Public Event CTI_Config_Error(ByVal ErrorText As String)

    Public Property setCTIDeviceID() As Integer
        Get
            Return AxetLine1.DeviceID
        End Get
        Set(ByVal val As Integer)
            AxetLine1.DeviceID = val
            ' Setting SelectedIndex raises SelectedIndexChanged, which sets DeviceID again and
            ' raises one of the two events. A value at or beyond the item count, as every value
            ' before Load fills the list, only sets DeviceID.
            If val < cbLines.Items.Count Then cbLines.SelectedIndex = val
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        Try
            InitializeComponent()
        Catch ex As Exception
            Throw
        End Try
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub ctiConfigControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AxetLine1.Enabled = True
        AxetLine1.DeviceID = 0

        ' With no devices the loop never runs, and the list stays empty.
        For i As Integer = 0 To AxetLine1.DeviceCount - 1
            cbLines.Items.Add(AxetLine1.DeviceList.ControlDefault(i))
        Next
    End Sub

    Private Sub cbLines_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbLines.SelectedIndexChanged
        ' The list position is used as the device number. This holds only because Load adds the
        ' devices in order 0 to DeviceCount - 1. A cleared selection passes -1.
        AxetLine1.DeviceID = cbLines.SelectedIndex
        If AxetLine1.ErrorNumber <> 0 Then
            RaiseEvent CTI_Config_Error(AxetLine1.ErrorText)
        Else
            RaiseEvent CTI_Config_Successfully(AxetLine1.DeviceID)
        End If
    End Sub
End Class
