' Stand-in for the phone's motion sensor (Microsoft.Devices.Sensors.Motion). A desktop has none,
' so IsSupported is False.
Namespace Global.Microsoft.Devices.Sensors
    Public Class Motion
        Public Shared ReadOnly Property IsSupported As Boolean = False
    End Class
End Namespace
