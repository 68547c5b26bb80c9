Imports Autodesk.Revit.DB

''' <summary>
''' The placement window that CreateRailGdClass (钢轨), CreateRailDzClass (道砟), CreateRoadLJClass (路基),
''' CreateRoadLCClass (路床) and CreateRoadLMClass (路面) open. The window is not in the tree; it is written from
''' those callers with what they use: Init hands it the active document and the key of what it places, before the
''' command shows it modeless. How it places them is not in the tree either.
''' </summary>
Public Class CreateRailGdForm
    Inherits System.Windows.Forms.Form

    ''' <summary>The document the command was run on.</summary>
    Public ReadOnly Property Doc As Document
    ''' <summary>What the window places: 钢轨, 道砟, 路基, 路床 or 路面.</summary>
    Public ReadOnly Property Key As String

    Public Sub Init(ByVal doc As Document, ByVal key As String)
        _Doc = doc
        _Key = key
    End Sub
End Class
