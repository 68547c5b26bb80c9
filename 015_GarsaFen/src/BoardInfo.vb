' Holds a Revit floor element with two height values and a CadLib graphics block.
Imports Autodesk.Revit.DB
Imports CadLib

Public Class BoardInfo
    Public floor As Element
    Public upheight As Double
    Public downheight As Double
    Public boardAreaGraphy As GraphicsBlock
    Public xs As Double
End Class
