''' <summary>
''' The placement window that CreateRailGdClass (钢轨), CreateRailDzClass (道砟), CreateRoadLJClass (路基),
''' CreateRoadLCClass (路床) and CreateRoadLMClass (路面) open. The window is not in the tree; its callers use the
''' same members as CreateMetroForm's (Init with the active document and the key of what it places), so it is that
''' window under the name they give it. How it places them is not in the tree either.
''' </summary>
Public Class CreateRailGdForm
    Inherits CreateMetroForm
End Class
