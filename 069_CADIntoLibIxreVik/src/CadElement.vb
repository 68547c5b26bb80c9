' Plain data holders for CAD objects: a base with id and name text block, plus subclasses adding
' width, height, graphics blocks and a host reference.
Imports CadLib

Public Class CadElement
    Public Id As Integer
    Public Name As TextObjectBlock
End Class
Public Class CadWall
    Inherits CadElement
    Public Width As Integer
    Public Obj As GraphicsBlock
End Class
Public Class CadMCD
    Inherits CadElement
    Public Width As Integer
    Public Height As Integer
    Public HostObj As GraphicsBlock
    Public HostObjId As Integer
    Public Obj As GraphicsBlock
    Public type As String
End Class
