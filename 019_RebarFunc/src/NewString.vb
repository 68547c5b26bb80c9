''' <summary>
''' The text record that LJYParameter keeps for each of a beam's bar groups (side, top, bottom, stirrups); the tree
''' lacks the class and nothing reads a member of it, so it holds none.
''' </summary>
Public Class NewString
End Class
