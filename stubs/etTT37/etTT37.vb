' Stand-in for the etTT37 ActiveX line control (a TAPI control), which can't be had here:
' the types of its etTT37 library that the controls use.
Namespace etTT37

    Public Enum ietCallOrigin
        ietCallOriginOutbound = 1
        ietCallOriginInbound = 2
    End Enum

    <Flags()> Public Enum ietAddressCapabilitiesCallFeatures
        ietAddressCapsCallFeature_GenerateDigits = 1
        ietAddressCapsCallFeature_PlayWave = 2
    End Enum

    ''' <summary>
    ''' The names of the lines, in device order, as AxetLine.DeviceList hands them on.
    ''' </summary>
    Public Class ietDeviceList
        Public ReadOnly Property ControlDefault(ByVal index As Integer) As String
            Get
                Return AxetTT37.AxetLine.Lines(index)
            End Get
        End Property
    End Class

End Namespace
