''' <summary>
''' MarqueeProgressClass's worker thread shows or hides it and writes the tip into labelTip.
''' </summary>
Public Class MarqueeProgress

End Class
