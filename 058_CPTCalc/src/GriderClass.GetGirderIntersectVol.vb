' Computes how much of a girder element's 3D solid is overlapped by each category of neighbouring
' element, so the overlaps can be deducted from the girder's volume. Each method builds one solid
' for the girder. It then hands that solid to a GetIntersectVolume-family routine, one collection
' of intersecting elements at a time, and stores or returns the volumes it needs. Most calls share
' one collection of found elements, which goes to AddErrorInfo with the element and calculation
' item at the end, and a ByRef collection of 3D-check IDs is threaded through them. Both
' GetPolygonGirderIntersectVol1 overloads stop at the first call that raises the error flag, while
' the other two methods run every call without checking.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Microsoft.VisualBasic.FileIO
Imports ModelDescribeClass = BaseControlLib.DataSource.ModelDescribeClass
Imports CPTCalc.ArrayList
Imports Constants = CommonLib.Command.Constants
Imports BaseControlLib.DataSource
Imports GraphicsMathLib.CPTMATH
Imports CPTCalc.FACalcWallNum
Imports CPTCalc.DocumentEventHandler
Imports CptLib.FPolygonConstants
Imports CPTCalc.CreationClass
Imports CommonLib.Log
Imports CPTCalc.CalcGeometry3D
Imports CPTCalc.CalcGeometry

Partial Public Class GriderClass
    Inherits BaseGraphy



#Region "FGirderLibCalc"
    ''' <summary>
    ''' 获取yl、nl扣减 包括预留洞口计算函数
    ''' </summary>
    ''' <param name="girderInterElem"></param>
    ''' <param name="colInterBoard"></param>
    ''' <param name="col3DCheckId"></param>
    ''' <returns></returns>
    Private Function GetGirderIntersectVol(ByVal curEle As Element, ByVal girderInterElem As GirderVolInterELem,
                                   ByVal colInterBoard As Collection, ByVal colInterSlopeBoard As Collection, ByRef col3DCheckId As Collection, ByVal calcItem As String) As Double
        ' The returned value comes only from the slope-board overlap, so a missing or empty
        ' slope-board collection returns 0 at once, before any solid is built or any other
        ' category is visited. For example, a girder touching ordinary boards but no slope boards
        ' yields 0.
        If colInterSlopeBoard Is Nothing OrElse colInterSlopeBoard.Count = 0 Then
            Return 0
        End If

        ' This one solid instance is passed to every intersection call below, so all categories
        ' are measured against the same girder geometry.
        Dim newGirderSolid As Solid = CreationClass.CreateGirderSolid(curEle)
        ' Only the slope-board call receives this collection; the earlier calls get Nothing, so
        ' AddErrorInfo later sees only elements gathered by that call.
        Dim colInterElem As New Collection
        ' These fourteen calls, down to the colInterTYTG one, get no shared collection and no
        ' col3DCheckId, and their returned volumes are not kept. They run before the slope-board
        ' call, on the same solid.
        GetIntersectVolumeYZL(girderInterElem.colInterYZL, newGirderSolid, Nothing, False)
        GetIntersectVolumeYZQ(girderInterElem.colInterYZQ, newGirderSolid, Nothing, False)
        GetIntersectVolumeYZB(girderInterElem.colInterYZB, newGirderSolid, Nothing, False)
        GetIntersectVolumeYZYTB(girderInterElem.colInterYZYTB, newGirderSolid, Nothing, False)
        GetIntersectVolumeYZKTB(girderInterElem.colInterYZKTB, newGirderSolid, Nothing, False)
        GetIntersectVolume(girderInterElem.colInterYZLT, newGirderSolid, Nothing, False)
        GetIntersectVolume(girderInterElem.colInterXG, newGirderSolid, Nothing, False)
        GetIntersectVolume(girderInterElem.colInterZM, newGirderSolid, Nothing, False)
        GetIntersectVolume(girderInterElem.colInterPole, newGirderSolid, Nothing, False)
        GetIntersectVolumeHJD(girderInterElem.colInterHJD, newGirderSolid, Nothing, False)
        GetIntersectVolume(girderInterElem.colInterTWall, newGirderSolid, Nothing, False)
        GetIntersectVolume(girderInterElem.colInterGirder, newGirderSolid, Nothing, False)
        ' The board collection here is the colInterBoard parameter, not
        ' girderInterElem.colInterBoard, so the caller decides which boards are visited.
        GetIntersectVolume(colInterBoard, newGirderSolid, Nothing, False)
        GetIntersectVolume(girderInterElem.colInterTYTG, newGirderSolid, Nothing, False)
        '异形板
        Dim interBoardVol As Double
        ' The only call whose volume is kept. It is also the only call here given col3DCheckId and
        ' the shared collection. The trailing constant False means no error flag reaches this
        ' method.
        interBoardVol = GetIntersectVolume(colInterSlopeBoard, newGirderSolid, colInterElem, col3DCheckId, False)

        ' Reports the elements gathered by the slope-board call against curEle under calcItem.
        ' This runs whatever the volume turned out to be.
        AddErrorInfo(curEle, colInterElem, calcItem)

        Return interBoardVol
    End Function


    ''' <summary>
    ''' Uses CalcGeometry3D.ExtraSolid for the girder solid rather than
    ''' CreationClass.CreateGirderSolid. It visits fourteen categories, each feeding its own
    ''' GirderVolInfo field, and has no YZ-prefixed categories.
    ''' </summary>
    Private Function GetPolygonGirderIntersectVol1(ByVal curEle As Element, ByVal girderInterElem As GirderVolInterELem,
                                   ByRef col3DCheckId As Collection, ByVal calcItem As String, ByRef isError As Boolean) As GirderVolInfo
        ' A new GirderVolInfo is built per call, and each field is the target of exactly one call
        ' in this method, so no field sums more than one category.
        Dim girderVolInfo As New GirderVolInfo

        Dim newGirderSolid As Solid = CalcGeometry3D.ExtraSolid(curEle)
        Dim colInterElem As New Collection
        ' isError is passed by reference and tested straight after each call. The routine's
        ' verdict therefore decides whether the next category is visited at all.
        girderVolInfo.interXGVol += GetIntersectVolume(girderInterElem.colInterXG, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            ' On error, the caller's col3DCheckId is replaced by a new empty collection and
            ' Nothing is returned. AddErrorInfo is skipped and all volumes gathered so far are
            ' dropped. For example, if the DLJC call sets isError, the XG and MTJ volumes already
            ' computed are lost and the caller sees Nothing with an empty ID collection.
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interMTJVol += GetIntersectVolume(girderInterElem.colInterMTJ, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interDLJCVol += GetIntersectVolume(girderInterElem.colInterDLJC, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interJSJVol += GetIntersectVolume(girderInterElem.colInterJSJ, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interJCLVol += GetIntersectVolume(girderInterElem.colInterJCL, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interTXJCVol += GetIntersectVolume(girderInterElem.colInterTXJC, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interSBJCVol += GetIntersectVolume(girderInterElem.colInterSBJC, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interZMVol += GetIntersectVolume(girderInterElem.colInterZM, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interPoleVol += GetIntersectVolume(girderInterElem.colInterPole, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        ' HJD elements go through their own GetIntersectVolumeHJD routine rather than the generic
        ' one, but follow the same error rule.
        girderVolInfo.interHJDVol += GetIntersectVolumeHJD(girderInterElem.colInterHJD, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interTWallVol += GetIntersectVolume(girderInterElem.colInterTWall, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interGirderVol += GetIntersectVolume(girderInterElem.colInterGirder, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interBoardVol += GetIntersectVolume(girderInterElem.colInterBoard, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interTYTGVol += GetIntersectVolume(girderInterElem.colInterTYTG, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If

        ' Reached only when all fourteen calls left isError False, so AddErrorInfo runs only for a
        ' complete result.
        AddErrorInfo(curEle, colInterElem, calcItem)
        Return girderVolInfo
    End Function

    ''' <summary>
    ''' Takes its girder solid from GetGirderSolid. It visits 21 categories: the seven YZ-prefixed
    ''' ones first, then the same fourteen as the other overload. The three deduction flags are used
    ''' only by the TWall call.
    ''' </summary>
    Private Function GetPolygonGirderIntersectVol1(ByVal curEle As Element, ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean, ByVal isDedUnparallel As Boolean, ByVal girderInterElem As GirderVolInterELem,
                                   ByRef col3DCheckId As Collection, ByVal calcItem As String, ByRef isError As Boolean) As GirderVolInfo
        Dim girderVolInfo As New GirderVolInfo
        Dim newGirderSolid As Solid = GetGirderSolid(curEle)
        Dim colInterElem As New Collection
        '三维
        girderVolInfo.interYZZVol += GetIntersectVolumeYZZ(girderInterElem.colInterYZZ, newGirderSolid, colInterElem, col3DCheckId, isError)
        ' Same early-exit rule as the other overload. An error in any of the 21 calls empties
        ' col3DCheckId and returns Nothing, and AddErrorInfo is skipped.
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        ' Each YZ category has a dedicated routine, and each result lands in a field that the
        ' other overload never fills.
        girderVolInfo.interYZLVol += GetIntersectVolumeYZL(girderInterElem.colInterYZL, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interYZQVol += GetIntersectVolumeYZQ(girderInterElem.colInterYZQ, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interYZBVol += GetIntersectVolumeYZB(girderInterElem.colInterYZB, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interYZYTBVol += GetIntersectVolumeYZYTB(girderInterElem.colInterYZYTB, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interYZKTBVol += GetIntersectVolumeYZKTB(girderInterElem.colInterYZKTB, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        ' YZLT has its own routine here. GetGirderIntersectVol sends the same collection through
        ' the generic GetIntersectVolume, and the other overload skips YZLT altogether.
        girderVolInfo.interYZLTVol += GetIntersectVolumeYZLT(girderInterElem.colInterYZLT, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If


        ' From here on, the calls and fields match the other overload, except for the TWall call
        ' below.
        girderVolInfo.interXGVol += GetIntersectVolume(girderInterElem.colInterXG, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interMTJVol += GetIntersectVolume(girderInterElem.colInterMTJ, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interDLJCVol += GetIntersectVolume(girderInterElem.colInterDLJC, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interJSJVol += GetIntersectVolume(girderInterElem.colInterJSJ, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interJCLVol += GetIntersectVolume(girderInterElem.colInterJCL, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interTXJCVol += GetIntersectVolume(girderInterElem.colInterTXJC, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interSBJCVol += GetIntersectVolume(girderInterElem.colInterSBJC, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interZMVol += GetIntersectVolume(girderInterElem.colInterZM, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interPoleVol += GetIntersectVolume(girderInterElem.colInterPole, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interHJDVol += GetIntersectVolumeHJD(girderInterElem.colInterHJD, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        ' The only place the three flags isDedParallel1, isDedParallel2 and isDedUnparallel take
        ' effect. GetIntersectTWallVolume receives them with the TWall collection, while every
        ' other category ignores them.
        girderVolInfo.interTWallVol += GetIntersectTWallVolume(girderInterElem.colInterTWall, isDedParallel1, isDedParallel2, isDedUnparallel, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interGirderVol += GetIntersectVolume(girderInterElem.colInterGirder, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        ' Board volume here comes from girderInterElem.colInterBoard, unlike
        ' GetGirderIntersectVol, which takes boards as a separate parameter.
        girderVolInfo.interBoardVol += GetIntersectVolume(girderInterElem.colInterBoard, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interTYTGVol += GetIntersectVolume(girderInterElem.colInterTYTG, newGirderSolid, colInterElem, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If

        ' Runs only if none of the 21 calls raised isError. The returned GirderVolInfo then holds
        ' every category's volume.
        AddErrorInfo(curEle, colInterElem, calcItem)
        Return girderVolInfo
    End Function

    ''' <summary>
    ''' 异形柱、预留洞口暗梁启用
    ''' </summary>
    ''' <param name="girderInterElem"></param>
    ''' <param name="col3DCheckId"></param>
    ''' <returns></returns>
    Private Function GetPolygonGirderIntersectVol2(ByVal curEle As Element, ByVal girderInterElem As GirderVolInterELem,
                                   ByRef col3DCheckId As Collection, ByVal calcItem As String) As GirderVolInfo
        ' Builds its solid with CreationClass.CreateGirderSolid and visits the same fourteen
        ' categories as the ExtraSolid overload of GetPolygonGirderIntersectVol1. It passes the
        ' constant False instead of an error variable, so nothing can stop the sequence. It always
        ' returns a filled GirderVolInfo and always calls AddErrorInfo.
        Dim girderVolInfo As New GirderVolInfo

        Dim newGirderSolid As Solid = CreationClass.CreateGirderSolid(curEle)
        Dim colInterElem As New Collection
        ' Each call in the With block adds into one field of girderVolInfo and shares colInterElem
        ' and col3DCheckId. Elements and check IDs from all fourteen categories therefore pile up
        ' in the same two collections.
        With girderVolInfo
            .interXGVol += GetIntersectVolume(girderInterElem.colInterXG, newGirderSolid, colInterElem, col3DCheckId, False)
            .interMTJVol += GetIntersectVolume(girderInterElem.colInterMTJ, newGirderSolid, colInterElem, col3DCheckId, False)
            .interDLJCVol += GetIntersectVolume(girderInterElem.colInterDLJC, newGirderSolid, colInterElem, col3DCheckId, False)
            .interJSJVol += GetIntersectVolume(girderInterElem.colInterJSJ, newGirderSolid, colInterElem, col3DCheckId, False)
            .interJCLVol += GetIntersectVolume(girderInterElem.colInterJCL, newGirderSolid, colInterElem, col3DCheckId, False)
            .interTXJCVol += GetIntersectVolume(girderInterElem.colInterTXJC, newGirderSolid, colInterElem, col3DCheckId, False)
            .interSBJCVol += GetIntersectVolume(girderInterElem.colInterSBJC, newGirderSolid, colInterElem, col3DCheckId, False)
            .interZMVol += GetIntersectVolume(girderInterElem.colInterZM, newGirderSolid, colInterElem, col3DCheckId, False)
            .interPoleVol += GetIntersectVolume(girderInterElem.colInterPole, newGirderSolid, colInterElem, col3DCheckId, False)
            .interHJDVol += GetIntersectVolumeHJD(girderInterElem.colInterHJD, newGirderSolid, colInterElem, col3DCheckId, False)
            .interTWallVol += GetIntersectVolume(girderInterElem.colInterTWall, newGirderSolid, colInterElem, col3DCheckId, False)
            .interGirderVol += GetIntersectVolume(girderInterElem.colInterGirder, newGirderSolid, colInterElem, col3DCheckId, False)
            .interBoardVol += GetIntersectVolume(girderInterElem.colInterBoard, newGirderSolid, colInterElem, col3DCheckId, False)
            .interTYTGVol += GetIntersectVolume(girderInterElem.colInterTYTG, newGirderSolid, colInterElem, col3DCheckId, False)
        End With
        ' Reports every element gathered by all fourteen calls, because no error path can skip
        ' this step.
        AddErrorInfo(curEle, colInterElem, calcItem)

        Return girderVolInfo
    End Function


#End Region
End Class
