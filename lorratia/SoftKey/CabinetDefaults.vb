Namespace SoftKey
    ''' <summary>
    ''' The USB key's driver under the name this part calls it by: the one D8 of valrirel.dll, joined
    ''' rather than copied.
    ''' </summary>
    Public Class CabinetDefaults
        Inherits valrirel.SoftKey.D8
    End Class
End Namespace
