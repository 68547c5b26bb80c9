' RebarChange.InitClass: the start of the drawing-conversion library (RebarChange, whose drawing classes 074 holds) that
' 069's commands call before a conversion. The tree lacks it; written from that call
' (RebarChange.InitClass.Init(sysPath, Nothing, Nothing)): the library's system folder is the add-in's.
Namespace Global.RebarChange
    Partial Public Class InitClass
        ''' <summary>Sets the library's system folder; the other two arguments (given as Nothing) are not used.</summary>
        Public Shared Sub Init(ByVal path As String, ByVal db As Object, ByVal owner As Object)
            ComponentLib.PubModule.sysPath = path
        End Sub
    End Class
End Namespace
