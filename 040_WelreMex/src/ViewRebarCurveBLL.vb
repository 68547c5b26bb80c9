' Declares a memberless public class, importing Revit API database, UI and selection namespaces.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Public Class ViewRebarCurveBLL

End Class
