' Integer codes, kept in the My namespace, that tell desktop mode from netbook mode.
Namespace My
    Public Enum DeviceType As Integer
        mode_desktop = 0
        mode_netbook = 1
    End Enum
End Namespace
