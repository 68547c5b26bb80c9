Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' CenterInView, which the check list (InspectForm) calls through RevitCPUClass: the view zoom that 056
''' ComponentFunctionLib's GeometryClass holds.
''' </summary>
Partial Public Class RevitCPUClass
    Public Shared Sub CenterInView(ByVal uiDoc As UIDocument, ByVal elem As Element, Optional ByVal Range As Double = 5)
        ComponentFunctionLib.GeometryClass.CenterInView(uiDoc, elem, Range)
    End Sub

    Public Shared Sub CenterInView(ByVal uiDoc As UIDocument, ByVal pt As XYZ, Optional ByVal Range As Double = 5)
        ComponentFunctionLib.GeometryClass.CenterInView(uiDoc, pt, Range)
    End Sub
End Class
