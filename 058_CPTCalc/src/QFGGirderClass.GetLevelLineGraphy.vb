' Collects the pieces of a level line that fall inside the plan areas of neighbouring cross
' girders, cross boards, side girders, end girders and wall or column girder areas around the
' current girder element. Each candidate gets an absolute top and bottom height, read directly or
' rebuilt from its bounding box and pinned to the current element's top, and candidates whose
' range does not cross the current element's range are dropped. The plan area of each remaining
' candidate is overlaid with the line through OverlayClass.GetOverObj1Graphy, and every returned
' piece is stored as a LevelLineGraphy carrying that candidate's heights and element. The method
' reads the shared members m_doc, m_app, CadObj, CurGraphy and curEle, so they must be set before
' it runs.
Imports System.Math
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports BaseControlLib
Imports CADLib
Imports CPTCalc.ComponentClass
Imports CPTCalc.ElevationClass
Imports CPTCalc.General
Imports CPTCalc.GirderClass
Imports CPTCalc.LocationClass
Imports CPTCalc.ModelCreateClass
Imports CPTCalc.UiClass
Imports ElevationLib.MemoryProperDataClass
Imports EwDrawCxConversionLib
Imports EwDrawDxConversionLib
Imports Func
Imports GraphicsMathLib
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports ProjectXmlAndImge
Imports RevitGeometryLib
Imports SqlDB
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports CptLib

Partial Public Class QFGGirderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Returns a Collection of LevelLineGraphy values, one per overlapped line piece, in this
    ''' order: cross girders, cross boards, side girders, end girders, then wall and column areas.
    ''' The result is empty, never Nothing, when nothing overlaps.
    ''' </summary>
    Private Function GetLevelLineGraphy(ByVal elem As Element, ByVal xs As Double, _
            ByVal lineGraphy As GraphicsBlock, _
            ByVal poleWallGirderAreaParam As Collection, _
            ByVal colCrossGirder As Collection, _
            ByVal colCrossBoard As Collection, _
            ByVal colEndGirder0 As Collection, _
            ByVal colEndGirder1 As Collection, _
            ByVal colSideGirder As Collection) As Collection
        Dim collResult As New Collection
        ' OrElse binds looser than AndAlso, so this returns early when the line is missing, or
        ' when all six candidate collections are Nothing or empty.
        If lineGraphy Is Nothing OrElse (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso _
        (colEndGirder0 Is Nothing OrElse colEndGirder0.Count = 0) AndAlso (colEndGirder1 Is Nothing OrElse colEndGirder1.Count = 0) _
        AndAlso (colSideGirder Is Nothing OrElse colSideGirder.Count = 0) AndAlso (poleWallGirderAreaParam Is Nothing OrElse poleWallGirderAreaParam.Count = 0) _
        AndAlso (colCrossBoard Is Nothing OrElse colCrossBoard.Count = 0) Then
            Return collResult
        End If

        Dim upHight = 0.0, downHight = 0.0
        ' The current element's own bottom and top form the range every candidate is tested
        ' against. The callee takes the bottom value before the top, matching the other calls
        ' below.
        GetQFAbsoluteUDHeight(m_doc, m_app, elem, downHight, upHight) '顶部不包含下沉 

        '获取檐口高度
        Dim girderHeight = 0
        Dim girderDownHeight = 0
        ' Only girderHeight is used afterwards, as the threshold that end girders must exceed.
        GetGriderHeight(m_doc, elem, girderHeight, girderDownHeight, m_app)

        '获取横梁，圈梁，端架
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            Dim girderUpHeight As Double = 0
            Dim girderElevHeight As Double = 0
            Dim highCurve As GraphicsBlock
            Dim girderXs As Double
            ' Both heights are reset on each pass so that a skipped lookup cannot carry values
            ' over from the previous girder.
            For Each eleComp As Element In colCrossGirder
                girderUpHeight = 0 : girderElevHeight = 0
                '获取组件起止高度 
                highCurve = GetComponentLineGraphy(m_doc, m_app, eleComp)
                If highCurve Is Nothing Then Continue For
                girderXs = GriderClass.GetGirderXS(highCurve, eleComp)
                ' A GetGirderXS result within 0.0001 of 1 lets the absolute heights be read
                ' directly. Any other value rebuilds them from the bounding box below.
                If Abs(girderXs - 1) < 0.0001 Then
                    GetQFAbsoluteUDHeight(m_doc, m_app, eleComp, girderElevHeight, girderUpHeight)
                Else
                    ' The bounding box is taken in the girder's owner view, and its Z values in
                    ' Revit feet are converted to millimetres by the factor 304.8.
                    Dim bd As BoundingBoxXYZ = eleComp.BoundingBox(m_doc.GetElement(eleComp.OwnerViewId))
                    Dim locUpValues As Double = (bd.Max.Z) * 304.8
                    Dim locDownValue As Double = (bd.Min.Z) * 304.8
                    Dim center As Double = (locUpValues + locDownValue) / 2
                    Dim girderElevationOffset As Double = 0
                    GetGriderHeight(m_doc, eleComp, girderElevationOffset, 0, m_app)
                    ' The girder's height is split evenly about the box centre. For example, Z
                    ' from 3 to 4 feet gives 914.4 and 1219.2 mm, so the centre is 1066.8. A
                    ' height of 300 then gives a top of 1216.8 and a bottom of 916.8.
                    girderUpHeight = center + girderElevationOffset / 2
                    girderElevHeight = center - girderElevationOffset / 2

                    ' Shifting both values by the same amount keeps the girder's height but moves
                    ' its top onto the current element's top. Continuing the example with upHight
                    ' 3000, buffVal is 1783.2, so the range becomes 2700 to 3000.
                    Dim buffVal As Double = upHight - girderUpHeight
                    girderUpHeight = girderUpHeight + buffVal
                    girderElevHeight = girderElevHeight + buffVal
                End If
                ' Girders whose height range does not cross the current element's range contribute
                ' nothing, even if their plan area overlaps the line.
                If Not IsCross(upHight, downHight, girderUpHeight, girderElevHeight, 0) Then Continue For
                Dim glassGirderArea As GraphicsBlock = ConstructGirderAreaObj(eleComp)
                If glassGirderArea Is Nothing Then Continue For

                Dim rets() As GraphicsBlock = Nothing
                ' rets receives the pieces of the line that lie in the girder area. When it stays
                ' Nothing there is no overlap and the girder is skipped.
                OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, glassGirderArea, rets)
                If rets Is Nothing Then Continue For

                ' Every overlapped piece is recorded separately, each tagged with the same girder
                ' heights and element.
                For Each retObj As GraphicsBlock In rets
                    Dim obj As LevelLineGraphy
                    obj.lineGraphy = retObj
                    obj.upheight = girderUpHeight
                    obj.downheight = girderElevHeight
                    obj.elem = eleComp
                    collResult.Add(obj)
                Next
            Next
        End If

        If Not colCrossBoard Is Nothing AndAlso colCrossBoard.Count > 0 Then '横向板
            Dim girderUpHeight = 0
            Dim girderElevHeight = 0
            For Each eleComp As Element In colCrossBoard
                ' The return value of GetBoardXS is not used here; it is only called for boards
                ' that are not family instances.
                If TypeOf eleComp IsNot FamilyInstance Then BoardClass.GetBoardXS(eleComp.Document, m_app, eleComp, False)
                girderUpHeight = 0 : girderElevHeight = 0
                '获取组件起止高度 
                GetBoardAbsoluteUDHeight(m_doc, eleComp, girderUpHeight, girderElevHeight)
                If Not IsCross(upHight, downHight, girderUpHeight, girderElevHeight, 0) Then Continue For
                '获取边缘线
                Dim highCurve1 As GraphicsBlock = GetBoardBottomAreaObj(eleComp)
                If highCurve1 Is Nothing Then Continue For

                Dim rets1() As GraphicsBlock = Nothing
                OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, highCurve1, rets1)
                If rets1 Is Nothing Then Continue For
                For Each retObj As GraphicsBlock In rets1
                    Dim obj As LevelLineGraphy
                    obj.lineGraphy = retObj
                    obj.upheight = girderUpHeight
                    obj.downheight = girderElevHeight
                    obj.elem = eleComp
                    collResult.Add(obj)
                Next
            Next
        End If

        If Not colSideGirder Is Nothing AndAlso colSideGirder.Count > 0 Then '封边梁
            For Each eleComp As Element In colSideGirder
                ' The current element is excluded so that it is never counted as its own
                ' neighbour.
                If eleComp.Id = elem.Id Then Continue For
                Dim girderUpHeight As Double = 0
                Dim girderElevHeight As Double = 0
                Dim highCurve As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, eleComp)
                ' The location is rebuilt against every other side girder plus curEle, so each
                ' neighbour's shape depends on the girders around it.
                Dim tempColl As New Collection
                For Each temptEle As Element In colSideGirder
                    If temptEle.Id.IntegerValue = eleComp.Id.IntegerValue Then Continue For
                    tempColl.Add(temptEle)
                Next
                tempColl.Add(curEle)
                highCurve = GirderBase.ConstructQFGGirderLocationGraphy(eleComp, highCurve, tempColl, Nothing)
                ' The Nothing check comes after ConstructQFGGirderLocationGraphy, so a missing
                ' line from GetComponentLineGraphy is only caught here.
                If highCurve Is Nothing Then Continue For
                Dim girderXs As Double = GriderClass.GetGirderXS(highCurve, eleComp)
                If Abs(girderXs - 1) < 0.0001 Then
                    GetQFAbsoluteUDHeight(m_doc, m_app, eleComp, girderElevHeight, girderUpHeight)
                Else
                    Dim bd As BoundingBoxXYZ = eleComp.BoundingBox(m_doc.GetElement(eleComp.OwnerViewId))
                    Dim locUpValues = (bd.Max.Z) * 304.8
                    Dim locDownValue = (bd.Min.Z) * 304.8
                    Dim center = (locUpValues + locDownValue) / 2
                    Dim girderElevationOffset As Double = 0
                    GetGriderHeight(m_doc, eleComp, girderElevationOffset, 0, m_app)
                    girderUpHeight = center + girderElevationOffset / 2
                    girderElevHeight = center - girderElevationOffset / 2

                    Dim buffVal = upHight - girderUpHeight
                    girderUpHeight = girderUpHeight + buffVal
                    girderElevHeight = girderElevHeight + buffVal
                End If

                If Not IsCross(upHight, downHight, girderUpHeight, girderElevHeight, 0) Then Continue For

                Dim areaWidth As Double = 0
                Dim areaHeight As Double = 0
                ' The third and fourth arguments receive height and width. Only the width is used,
                ' to widen the location line into a band.
                GetGriderHeight(m_doc, eleComp, areaHeight, areaWidth, Nothing)
                ' The band extends half the girder's width on each side of the rebuilt location
                ' line.
                Dim girderAreaJz As GraphicsBlock = GetAreaObj(highCurve, areaWidth / 2)
                If girderAreaJz Is Nothing Then Continue For
                Dim rets() As GraphicsBlock = Nothing
                OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, girderAreaJz, rets)
                If rets Is Nothing Then Continue For

                If OverlayClass.IsOverGraphy1(CurGraphy, girderAreaJz) Then
                    For Each retObj As GraphicsBlock In rets
                        Dim obj As LevelLineGraphy
                        obj.lineGraphy = retObj
                        obj.upheight = girderUpHeight
                        obj.downheight = girderElevHeight
                        obj.elem = eleComp
                        collResult.Add(obj)
                    Next
                Else
                    For Each retObj As GraphicsBlock In rets
                        Dim obj As LevelLineGraphy
                        obj.lineGraphy = retObj
                        obj.upheight = girderUpHeight
                        obj.downheight = girderElevHeight
                        obj.elem = eleComp
                        collResult.Add(obj)
                    Next
                End If
            Next
        End If

        '获取端头梁
        Dim colEndGird As New Collection
        ' An end girder is only considered when its collection holds exactly one element, read at
        ' index 1 because Collection is 1-based.
        If Not colEndGirder0 Is Nothing AndAlso colEndGirder0.Count > 0 AndAlso colEndGirder0.Count = 1 Then
            Dim editeGirderOne As Element = colEndGirder0(1)
            ' Only end girders not parallel to the current graphy qualify, despite the trailing
            ' note.
            If Not LayerObjectClass.IsParallelObj(GetComponentLineGraphy(m_doc, m_app, editeGirderOne), CurGraphy) Then '平行
                Dim girderOneUPHeight = 0
                Dim girderOneElevationOffset = 0
                GetGriderHeight(m_doc, editeGirderOne, girderOneUPHeight, girderOneElevationOffset, m_app)
                ' The end girder is kept only when its height from GetGriderHeight exceeds the
                ' current element's girderHeight. For example, 400 against 300 keeps it, while an
                ' equal height drops it.
                If girderOneUPHeight > girderHeight Then colEndGird.Add(editeGirderOne)
            End If
        End If
        If Not colEndGirder1 Is Nothing AndAlso colEndGirder1.Count > 0 AndAlso colEndGirder1.Count = 1 Then
            Dim editeGirderOne As Element = colEndGirder1(1)
            If Not LayerObjectClass.IsParallelObj(GetComponentLineGraphy(m_doc, m_app, editeGirderOne), CurGraphy) Then '平行
                Dim girderOneUPHeight = 0
                Dim girderOneElevationOffset = 0
                GetGriderHeight(m_doc, editeGirderOne, girderOneUPHeight, girderOneElevationOffset, m_app)
                If girderOneUPHeight > girderHeight Then colEndGird.Add(editeGirderOne)
            End If
        End If
        ' Qualifying end girders go through the same height pinning, IsCross test and area overlay
        ' as the cross girders.
        If colEndGird.Count > 0 Then
            For Each eleComp As Element In colEndGird
                ' An end girder that is the current element itself is skipped.
                If eleComp.Id = elem.Id Then Continue For
                Dim girderUpHeight As Double = 0
                Dim girderElevHeight As Double = 0
                Dim highCurve As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, eleComp)
                If highCurve Is Nothing Then Continue For
                Dim girderXs As Double = GriderClass.GetGirderXS(highCurve, eleComp)
                If Abs(girderXs - 1) < 0.0001 Then
                    GetQFAbsoluteUDHeight(m_doc, m_app, eleComp, girderElevHeight, girderUpHeight)
                Else
                    Dim bd As BoundingBoxXYZ = eleComp.BoundingBox(m_doc.GetElement(eleComp.OwnerViewId))
                    Dim locUpValues = (bd.Max.Z) * 304.8
                    Dim locDownValue = (bd.Min.Z) * 304.8
                    Dim center = (locUpValues + locDownValue) / 2
                    Dim girderElevationOffset As Double = 0
                    GetGriderHeight(m_doc, eleComp, girderElevationOffset, 0, m_app)
                    girderUpHeight = center + girderElevationOffset / 2
                    girderElevHeight = center - girderElevationOffset / 2

                    Dim buffVal = upHight - girderUpHeight
                    girderUpHeight = girderUpHeight + buffVal
                    girderElevHeight = girderElevHeight + buffVal
                End If

                If Not IsCross(upHight, downHight, girderUpHeight, girderElevHeight, 0) Then Continue For
                Dim highcurve11 As GraphicsBlock = ConstructGirderAreaObj(eleComp)
                If highcurve11 Is Nothing Then Continue For
                Dim rets() As GraphicsBlock = Nothing
                OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, highcurve11, rets)
                If rets Is Nothing Then Continue For
                For Each retObj As GraphicsBlock In rets
                    Dim obj As LevelLineGraphy
                    obj.lineGraphy = retObj
                    obj.upheight = girderUpHeight
                    obj.downheight = girderElevHeight
                    obj.elem = eleComp
                    collResult.Add(obj)
                Next
            Next
        End If

        '获取墙面和柱面梁
        If Not poleWallGirderAreaParam Is Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            For Each obj As OverObjClass In poleWallGirderAreaParam
                ' Entries with a DBNull or zero id, or without an area graphic, are skipped before
                ' any overlay is attempted.
                If IsDBNull(obj.id) OrElse obj.id = 0 OrElse obj.obj Is Nothing Then Continue For
                Dim rets() As GraphicsBlock = Nothing
                OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, obj.obj, rets)
                If rets Is Nothing Then Continue For
                For Each retObj As GraphicsBlock In rets
                    Dim levelobj As LevelLineGraphy
                    ' Assigning Nothing resets the structure to its default values before its
                    ' fields are filled.
                    levelobj = Nothing
                    levelobj.lineGraphy = retObj
                    ' Wall and column areas carry their own precomputed heights, so no IsCross
                    ' filtering is applied to them here.
                    levelobj.upheight = obj.upHeight
                    levelobj.downheight = obj.downHeight
                    ' The element is looked up from the stored numeric id in the active document.
                    levelobj.elem = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(obj.id))
                    collResult.Add(levelobj)
                Next
            Next
        End If

        ' Callers get the overlapped pieces in the order the sections above added them, which may
        ' include several pieces per candidate.
        Return collResult
    End Function

End Class
