''' <summary>
''' The tips of the room-finish window (AutoRoomForm's 技巧 button shows it modeless): how its buttons are used. Written
''' from that caller; the tree lacks it.
''' </summary>
Public Class AutoRoomJQFrm
End Class
