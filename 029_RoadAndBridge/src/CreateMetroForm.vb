Imports Autodesk.Revit.DB

''' <summary>
''' The placement window that CreateRailWayClass (轨枕), CreateTelegraphClass (接触网), CreateMarkingClass (标线),
''' CreateRoadSignClass (标志) and CreateRoadLampClass (路灯) open. The window is not in the tree; it is written from
''' those callers with what they use: Init hands it the active document and the key of what it places, before the
''' command shows it modeless. How it places them is not in the tree either.
''' </summary>
Public Class CreateMetroForm
    Inherits System.Windows.Forms.Form

    ''' <summary>The document the command was run on.</summary>
    Public ReadOnly Property Doc As Document
    ''' <summary>What the window places: 轨枕, 接触网, 标线, 标志 or 路灯.</summary>
    Public ReadOnly Property Key As String

    Public Sub Init(ByVal doc As Document, ByVal key As String)
        _Doc = doc
        _Key = key
    End Sub
End Class
