' Splits each related element's solid against a base solid into intersecting and leftover parts,
' tests a solid's volume against its end areas, and scales quantity results by per-item
' multipliers. GetInterAndDiffSolid1 unions each element's solids, intersects them with the base
' solid, then subtracts, filling two caller-owned lists. Boolean failures are logged into
' colErrorCpt and raise isError instead of stopping the loop. GetMass reads paired multiplier/key
' values from GetItemAddValue and adds scaled copies of the results into the two output
' collections.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports CADLib
Imports GraphicsLib
Imports Autodesk.Revit.DB.Mechanical
Imports CptLib

Partial Public Class GriderClass
    Inherits BaseGraphy

#Region "计算这一片中，梁之间的相互剪切关系"
    ''' <summary>
    ''' 求当前模型与关联构件模型的相交实体和差集实体
    ''' </summary>
    ''' <param name="curSolid"></param>
    ''' <param name="colInterElem"></param>
    ''' <param name="dicInterSolid"></param>
    ''' <param name="dicDiffSolid"></param>
    ''' <remarks></remarks>
    Public Sub GetInterAndDiffSolid1(ByVal curSolid As Solid, ByVal colInterElem As Collection,
                                     ByRef dicInterSolid As List(Of CptLib.SolidInfo),
                                     ByRef dicDiffSolid As List(Of CptLib.SolidInfo), ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False)
        ' A null or empty collection returns at once, leaving both lists and isError unchanged.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Exit Sub
        For Each interElem As Element In colInterElem
            Dim itemSolidObject() As Solid = CalcGeometry3D.GetSolids(interElem, False, ViewDetailLevel.Fine)
            If itemSolidObject Is Nothing OrElse itemSolidObject.Length = 0 Then Continue For
            ' Merges all of the element's solids into one, so each element adds at most one entry
            ' to each list.
            Dim itemSolid As Solid = Intersect.GetUnionSolid(itemSolidObject)
            Dim interSolid As Solid = Nothing
            Try
                ' If this throws, the error is logged and interSolid stays Nothing, so the element
                ' falls into the Else branch and its whole solid is stored as difference.
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, itemSolid)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(interElem, colErrorCpt)
                isError = True
            End Try
            If interSolid IsNot Nothing Then
                ' Overlaps of volume 5 or less are not stored, but the element still goes on to
                ' the difference step below.
                If interSolid.Volume > 5 Then
                    dicInterSolid.Add(New CptLib.SolidInfo(interElem.Id.IntegerValue, interSolid))
                End If
            Else
                ' With no overlap, the element's whole solid counts as its difference part.
                If itemSolid.Volume > 5 Then
                    dicDiffSolid.Add(New CptLib.SolidInfo(interElem.Id.IntegerValue, itemSolid))
                End If
                Continue For
            End If
            'curSolid是基础模型，itemSolid是关联模型,需要将这个itemsolid求差集
            Try
                ' Subtracting the base solid leaves the part of the related element outside it,
                ' which is stored under the same element id as its intersection.
                Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(itemSolid, curSolid)
                If diffSolid IsNot Nothing AndAlso diffSolid.Volume > 5 Then
                    dicDiffSolid.Add(New CptLib.SolidInfo(interElem.Id.IntegerValue, diffSolid))
                End If
            Catch ex As Exception
                Try
                    ' Fallback when the first subtraction throws: subtracting only the overlap
                    ' should give the same remainder through a simpler boolean.
                    Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(itemSolid, interSolid)
                    If diffSolid IsNot Nothing AndAlso diffSolid.Volume > 5 Then
                        dicDiffSolid.Add(New CptLib.SolidInfo(interElem.Id.IntegerValue, diffSolid))
                    End If
                Catch ex1 As Exception
                    ' Only reached when both subtractions fail, so the element gets no difference
                    ' entry.
                    CalcLogClass.CptSubErrorlog(interElem, colErrorCpt)
                    isError = True
                End Try
            End Try
        Next
    End Sub
#End Region

    ''' <summary>
    ''' 判断是否为梯形
    ''' </summary>
    ''' <param name="leftSideArea"></param>
    ''' <param name="rightSideArea"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsFrustum(ByVal volume As Double, ByVal leftSideArea As Double, ByVal rightSideArea As Double, ByVal lenght As Double)
        ' Compares the mean end area times length with the real volume. Example: areas 2 and 4
        ' with length 3 give 9, so a volume within PRECISION of 9 returns True.
        If Math.Abs((leftSideArea + rightSideArea) * lenght / 2 - volume) < PRECISION Then
            Return True
        Else
            Return False
        End If
    End Function

#Region "计算在这个定额项上的各种梁截面值"
    ''' <summary>
    ''' Both output collections are keyed VB Collections, so a key already present makes Add throw.
    ''' </summary>
    Protected Sub GetMass(ByVal countItem As String, ByRef calcResult As CalcResult, ByRef calcItemResult As CalcResult, ByRef colQDValue As Collection, ByRef colItemValue As Collection)
        Dim colQDLimitValues As Collection = Nothing
        Dim colItemLimitValues As Collection = Nothing
        '如果是构件扣减子目
        GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, countItem, ConstItemType.ST_GDValue, colQDLimitValues, colItemLimitValues)
        '如果是子目扣减构件
        If colQDLimitValues.Count <> 0 Then '构件项目 
            For i As Integer = 1 To colQDLimitValues.Count Step 2
                ' Works on a copy so the caller's calcResult is not changed between loop passes.
                ' Example: a pair (0.5, "A") adds a copy whose result is halved, with "×0.5"
                ' appended to its formula, under key "A".
                Dim cr As CalcResult = (calcResult.Copy())
                cr.formula += ConstItemType.FORMULA_Operation.Multiply + colQDLimitValues.Item(i).ToString
                cr.result *= CDbl(colQDLimitValues.Item(i))
                colItemValue.Add(cr, colQDLimitValues.Item(i + 1))
            Next
        End If
        If colItemLimitValues.Count <> 0 Then '工程量计算式项目
            For i As Integer = 1 To colItemLimitValues.Count Step 2
                Dim cr As CalcResult = calcItemResult.Copy()
                cr.formula += ConstItemType.FORMULA_Operation.Multiply + colItemLimitValues.Item(i).ToString
                cr.result *= CDbl(colItemLimitValues.Item(i))
                ' Values from colItemLimitValues scale calcItemResult and are stored in
                ' colQDValue, the reverse pairing of the loop above.
                colQDValue.Add(cr.Copy, colItemLimitValues.Item(i + 1))
            Next
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Holds a girder's line and area graphics together with a thickness and an overlap object.
    ''' </summary>
    Private Class GirderLineAndArea
        Public lineObj As GraphicsBlock
        Public AreaObj As GraphicsBlock
        Public ply As Double
        Public OverObjClass As CptLib.OverObjClass
    End Class

    ''' <summary>
    ''' Holds the overlap line, overlap area and side-line graphics of a girder.
    ''' </summary>
    Private Class GirderOverClass
        Public overLine As GraphicsBlock
        Public overArea As GraphicsBlock
        Public overSideLine() As GraphicsBlock
    End Class

    ''' <summary>
    ''' Holds overlap lengths of a girder against other member categories, one field per category.
    ''' </summary>
    Private Class GirderLenInfo
        Public interMTJLen As Double
        Public interDLJCLen As Double
        Public interJSJLen As Double
        Public interJCLLen As Double
        Public interTXJCLen As Double
        Public interSBJCLen As Double
        Public interZMLen As Double
        Public interPoleLen As Double
        Public interHJDLen As Double
        Public interTWallLen As Double
        Public interGirderLen As Double
        Public interBoardLen As Double
        Public interTYTGLen As Double
    End Class

    ''' <summary>
    ''' As a Structure, this is copied on assignment, so changes to a copy do not reach the
    ''' original. It holds height, position and graphic data for one girder crossing.
    ''' </summary>
    Public Structure GirderCrossData
        Public crossGirder As Element
        Public crossHeight As Double
        Public curHeight As Double
        Public curDownHeight As Double
        Public curUpHeight As Double
        Public crossGirderHeight As Double
        Public crossGirderDownHeight As Double
        Public crossGirderUpHeight As Double
        Public calcBottom As Boolean
        Public calcTop As Boolean
        Public isBiggerAng As Boolean
        Public isEnd As Boolean
        Public isOnPath As Boolean
        Public isLineCross As Boolean
        Public curIsEnd As Boolean
        Public curIsOnPath As Boolean
        Public isCorner As Boolean
        Public boardArea As Double
        Public curWidth As Double
        Public lineObj As GraphicsBlock
        Public girderOverAreaGraphys() As GraphicsBlock
        Public girderTopAreaGraphys() As GraphicsBlock
        Public isNotOverPole As Boolean
        Public areaGraphy As GraphicsBlock
        Public sideLines() As GraphicsBlock
        Public isParallel As Boolean
        Public isSomeType As Boolean
        Public isLL As Boolean
    End Structure

End Class
