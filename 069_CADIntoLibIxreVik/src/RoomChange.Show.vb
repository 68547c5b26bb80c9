' What the room conversion (RoomChange) hands its own Revit-side event (m_RevitHandler) and what it does with a picked
' CAD text; the tree lacks both, so they are written from RoomChange's calls.

''' <summary>
''' The room form's requests to its ChangeModel, raised through m_RevitHandler. ShowRoom is passed on as the layer
''' visibility mode (2: the drawing, see PublicMethod.LayerVisibleAndTagCreate), and CloseRoom saves the settings,
''' as the door and window form does with the codes 2 and 3.
''' </summary>
Public Enum EnumshowType
    ShowRoom = 2
    CloseRoom = 3
    Pickup = 4 ' chosen here: the next number after the two the callers share with the door and window form
End Enum

Friend Module TextObjectBlockReplace
    ''' <summary>The text's CAD symbol characters turned into their %%-codes (RebarChange.RegexFM.Replaced).</summary>
    <System.Runtime.CompilerServices.Extension>
    Friend Sub Replaced(ByVal text As CadLib.TextObjectBlock)
        RebarChange.RegexFM.Replaced(text)
    End Sub
End Module
