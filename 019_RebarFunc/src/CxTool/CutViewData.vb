' RebarEngine.CxTool.CutViewData: what a section (CxToolClass.GetCutViewData) or a plan (GetPlaneViewData) of a member
' holds once its outline is worked out, written from those two and from their callers (009's tool document and 027's
' CustomToolDocument copy it onto the tool's CutView/PlaneView). It sits here, not in 028, since it holds the cut's
' Revit transform and 028 doesn't reference the Revit API; its namespace is the one its callers name.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CXSolidClass

Namespace Global.RebarEngine.CxTool

    Public Class CutViewData
        ''' <summary>The member's outline in the view (cut faces and the lines seen beyond).</summary>
        Public ListLineObjpm As List(Of GraphicsBlock)
        ''' <summary>Each outline with the face it was taken from.</summary>
        Public DicFaceOutline As Dictionary(Of GraphicsBlock, Integer)
        ''' <summary>The plane the member was cut in.</summary>
        Public CxPlane As CxPlane
        ''' <summary>A section's depth (mm) of the cut face in the view's own axes.</summary>
        Public Z As Double
        ''' <summary>A section's transform from the model to the view (Revit's), and the same as CxTransform.</summary>
        Public TsRvt As Transform
        Public TransForm As CxTransform
    End Class

End Namespace
