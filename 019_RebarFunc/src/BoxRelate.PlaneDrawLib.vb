' Written for 055 PlaneDrawLib (the tree lacks it): CreateBuildFrm keeps one BoxRelate for its view boxes and calls
' no member of it.
Public Class BoxRelate
End Class
