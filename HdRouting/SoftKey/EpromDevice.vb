Namespace SoftKey
    ''' <summary>The key's device under the name 008 calls it by: valrirel's one SoftKey.D8.</summary>
    Public Class EpromDevice
        Inherits valrirel.SoftKey.D8
    End Class
End Namespace
