' Outlines the current element from above: each top face becomes a 2D area graphic in one block
' set, duplicates are dropped, the largest closed area is found, and its first split group is
' merged into one UnionBlock returned as Object.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Math
Imports GraphicsMathLib
Imports Graphics2DLib
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports CadLib.CADEget
Imports BaseControlLib

Partial Public Class StepClass
    Inherits BaseGraphy

    Private Function GetStepAreaObj() As Object

        Dim FaceList As List(Of Face) = CalcGeometry3D.GetTopListFace(curEle)
        Dim blockdata As New GraphicsBlockDataClass
        For Each faceItem In FaceList
            Dim blockchuang = Graphics2D.GetAreaGraphyByFace(faceItem)
            blockdata.DrawObj(blockchuang, 1)
        Next
        '重新合并
        Dim BaseBlockSplitArray As Collection() = Nothing
        Dim BasePointSplieArray As Collection() = Nothing
        Dim newClss As New CloseClassNew
        blockdata.DelSameObj()
        newClss.SetData(blockdata.Tkeylist, blockdata.BlockInfoDic)
        newClss.GetMaxCloseArea(BaseBlockSplitArray, BasePointSplieArray)
        Dim bbb As UnionBlock = Nothing
        ' Only index 0 is merged; an empty or Nothing array fails here.
        newClss.UnionPsToUnion(BaseBlockSplitArray(0), bbb)
        Return bbb

    End Function


End Class
