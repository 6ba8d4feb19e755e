''' <summary>The prompt's round button: CalbeTor's HDButton under the name the designer uses.</summary>
Public Class CustomRoundedButton
    Inherits CalbeTor.HDButton
End Class
