Namespace Global.dalbeno.LengthHelpers
    ''' <summary>004's HDF (lineL, getARCcenter, GETbox) under the name 008 calls it by.</summary>
    Public Class ArcCenterHelper
        Inherits Global.dalbeno.DalbeNo.HDF
    End Class
End Namespace
