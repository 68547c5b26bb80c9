Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports RevitLib.Common
Imports RevitLib.Geometry
Imports RevitLib
Imports RevitLib.[Class]
Imports DevExpress.XtraGrid.Columns
Imports Autodesk.Revit.DB.Structure
Imports DevExpress.XtraEditors.Repository
Imports CXSolidClass

Partial Public Class UndergroundDiaphragmWallForm
    Inherits System.Windows.Forms.Form

End Class
