' CommandName: the names the CAD-conversion commands give their windows, log lines and cached layers; the tree lacks
' the class, written from its caller (013 StreetLampChangeCmd). The street-lamp window keys its placement rules,
' families and cache on the name that its ClassName gives ("StreerLampChangeMinForm"), so the command passes the same.
Partial Public Class CommandName
    Public Const STREETLAMPCHANGE As String = "StreerLampChangeMinForm"
End Class
