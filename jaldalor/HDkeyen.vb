''' <summary>The template package reader is CalbeTor's one HDkeyen.</summary>
Public Class HDkeyen
    Inherits CalbeTor.HDkeyen
End Class
