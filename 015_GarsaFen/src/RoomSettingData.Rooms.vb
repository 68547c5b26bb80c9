' The rest of RoomSettingData (SettingClass.vb): the flags that RoomAutoEx's finish placing (NewRoomsDecoration and
' NewRoomsDecoration1) sets per room while it places skirtings, inner walls and dados; nothing else reads them.
Partial Public Class RoomSettingData
    ''' <summary>Whether the skirting of the room was placed.</summary>
    Public bTjxCreate As Boolean = False
    ''' <summary>Whether the dado of the room was placed.</summary>
    Public bQqCreate As Boolean = False
    ''' <summary>Whether the inner-wall finish of the room was placed.</summary>
    Public bNqmCreate As Boolean = False
End Class
