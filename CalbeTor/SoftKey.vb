Namespace SoftKey
    ''' <summary>The one USB-key driver (valrirel.dll) under this part's name, as Setting, Save, Buckle and the forms call it.</summary>
    Public Class D8
        Inherits valrirel.SoftKey.D8
    End Class

    Friend Class Covert
        Inherits valrirel.SoftKey.Covert
    End Class
End Namespace
