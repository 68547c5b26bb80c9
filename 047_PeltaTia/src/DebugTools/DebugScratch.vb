' A Friend-only scratch entry point for debugging, whose Run method has an empty body.
Imports PeltaTia
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.Creation
Imports Application = Autodesk.Revit.ApplicationServices.Application

Namespace Global.DebugTools
Friend Class DebugScratch
    ''' <summary>
    ''' Shared by every caller and starts as False.
    ''' </summary>
    Private Shared initialized As Boolean

    Friend Shared Sub Run()
    End Sub
End Class
End Namespace
