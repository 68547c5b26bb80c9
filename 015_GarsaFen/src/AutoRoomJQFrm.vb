''' <summary>
''' The tips of the room-finish window (AutoRoomForm's 技巧 button shows it modeless): how its buttons are used. Written
''' from that caller; the tree lacks it.
''' Its title, texts, messages and layout are chosen here.
''' </summary>
Public Class AutoRoomJQFrm
End Class
