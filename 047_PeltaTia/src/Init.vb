''' <summary>
''' Empty class with no members, so it holds no state and runs nothing.
''' </summary>
Public Class Init
   
End Class
