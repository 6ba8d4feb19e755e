Namespace SoftKey
    ''' <summary>The key driver is valrirel's one D8.</summary>
    Public Class D8
        Inherits valrirel.SoftKey.D8
    End Class
End Namespace
