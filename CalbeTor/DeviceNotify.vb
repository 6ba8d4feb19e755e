''' <summary>The USB key's device-arrival notifier (its SDK is not here); Form1 and Setting hold an unused field of it.</summary>
Public Class DeviceNotify
End Class
