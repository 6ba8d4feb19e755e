' bradebex.SoftKey.D8 is the key driver of valrirel.dll (SoftKey/D8.vb), named in this part's namespace.
Namespace SoftKey
    Public Class D8
        Inherits valrirel.SoftKey.D8
    End Class
End Namespace
