''' <summary>
''' Integer codes for a device's connection, synchronization and readiness states.
''' </summary>
Public Enum FTDeviceMode As Integer
    device_connected = 0
    device_synchronizing = 1
    device_disconnected = 2
    device_connected_not_ready = 3
    device_not_initialized = 4
End Enum
