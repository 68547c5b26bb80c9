Imports Autodesk.Revit.DB
''' <summary>
''' A station on the route for the abutment rib placement (SubstructureForm.SingleFLs): dis is the station's distance
''' from the route start in feet, oriline the route curve. Written for this part from its callers; the first commit
''' lacks it.
''' </summary>
Public Class ZhClass
    Public dis As Double
    Public oriline As Curve
End Class
