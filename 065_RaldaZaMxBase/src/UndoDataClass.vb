' UndoDataClass and MxBox (absent from the tree), written from MxCadDraw's calls: undo and redo of the drawing window's
' steps (the control keeps the drawing as it was at each step, MxCadDraw.NewStep), and a rectangle of the drawing.
Imports MxDrawXLib

Public Class UndoDataClass
    Private ReadOnly mCadDraw As MxCadDraw

    Public Sub New(pCadDraw As MxCadDraw)
        mCadDraw = pCadDraw
    End Sub

    ''' <summary>Puts the drawing back as it was before the last step; nothing happens when there is none.</summary>
    Public Sub Undo()
        If mCadDraw.MxDraw.Undo() Then mCadDraw.MxDraw.UpdateDisplay()
    End Sub

    ''' <summary>Does again the step that the last undo took back.</summary>
    Public Sub Redo()
        If mCadDraw.MxDraw.Redo() Then mCadDraw.MxDraw.UpdateDisplay()
    End Sub
End Class

''' <summary>An axis-parallel rectangle of the drawing, given by two opposite corners.</summary>
Public Class MxBox
    Public ReadOnly MinPt As MxDrawPoint
    Public ReadOnly MaxPt As MxDrawPoint

    Public Sub New(pt1 As MxDrawPoint, pt2 As MxDrawPoint)
        MinPt = MxGraphic.GraphicConstruct.ConstructPoint(Math.Min(pt1.x, pt2.x), Math.Min(pt1.y, pt2.y), 0)
        MaxPt = MxGraphic.GraphicConstruct.ConstructPoint(Math.Max(pt1.x, pt2.x), Math.Max(pt1.y, pt2.y), 0)
    End Sub

    Public Function GetCenterPt() As MxDrawPoint
        Return MxMath.GeometryMath.GetCenterPoint(MinPt, MaxPt)
    End Function
End Class
