' Plain data holders: one class keeps a beam rule's settings as public fields with defaults, the
' other pairs an integer id with one such rule.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI.Selection

Imports System.Windows.Forms
Imports CADLib
Imports DevExpress.XtraVerticalGrid.Rows

Imports DevExpress.XtraTreeList
Imports RevitGeometryLib

Public Class BeamGLRuleData
    Public bCheck As Boolean = False
    ''' <summary>
    ''' OpeningMin and OpeningMax start at 0 and 100, and nothing here keeps the minimum below the
    ''' maximum.
    ''' </summary>
    Public OpeningMin As Integer = 0
    Public OpeningMax As Integer = 100
    Public H As Integer = 100
    Public DTL As Integer = 100
    ''' <summary>
    ''' Stays Nothing until a family is assigned.
    ''' </summary>
    Public BeamFamily As Family = Nothing
    Public pjType As String = "矩形配筋"
    Public gjUp As String = "2C20"
    Public gjDown As String = "2C22"
    Public fbGj As String = "A10@100"
    Public guJ As String = "A8@100"
    Public gjType As String = "2"
End Class
Public Class BeamGLDY
    Public pubid As Integer
    ''' <summary>
    ''' BeamGLRuleData is a class, so entries given the same rule object share it, and a change made
    ''' through one shows in all.
    ''' </summary>
    Public rule As BeamGLRuleData
End Class
