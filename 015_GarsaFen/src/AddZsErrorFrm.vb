''' <summary>
''' The list of finish types that the Excel import of the room-finish window (AutoRoomForm.ImportExcel) did not add: its
''' caller fills DataGridView1 (kind, type name, reason) and shows it. Written from that caller; the tree lacks it.
''' Its title, texts, messages and layout are chosen here.
''' </summary>
Public Class AddZsErrorFrm
End Class
