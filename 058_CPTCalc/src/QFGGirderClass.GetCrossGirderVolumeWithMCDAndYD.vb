' Computes how far a girder's own plan-area block overlaps in height with the area blocks of other
' components, and returns that overlap volume for girder-type components. The girder outline and
' its absolute top and bottom heights are built first. Area blocks from the input collections are
' then gathered, ordered and handed group by group, together with the girder, to
' GetOverObjWithoutRepeat, which is steered by five component-name lists. Each overlap it yields
' is sorted by component class. Girder-type hits feed the returned volume and the
' BottomAreas/Heights arrays, listed sub-component classes add to the ByRef volume totals, and the
' id of every crossing element is collected in col3DCheckId.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports CadLib.CADFunc
Imports CadLib.CADOperation
Imports CadLib.ContourTool
Imports CadLib.InnerPoint
Imports CadLib.MathDefine
Imports CadLib.OBJECT_DB
Imports CptLib
Imports CptLib.CPTDataClass
Imports CptLib.CPTOperation
Imports CptLib.OverObjClass
Imports ElevationLib.ELevationComponentPropertyClass
Imports ElevationLib.ELEVATIONPROPERTY
Imports ElevationLib.ElevationView
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib.GraphicsMath
Imports RevitLib.BaseObj
Imports RevitLib.BeamObj
Imports RevitLib.FamilyObjs
Imports RevitLib.FloorObj
Imports RevitLib.FuncObj
Imports RevitLib.GraphicsObj
Imports RevitLib.Operation
Imports RevitLib.RevitConvert
Imports RevitLib.param
Imports RevitLib.View
Imports RevitLib.WallObj
Imports RevitLib.common
Imports ComponentLib.HalfFloor

Partial Public Class QFGGirderClass
    Inherits BaseGraphy

#Region "cube2.2"
    ''' <summary>
    ''' 计算立管墙面积放在气梁模块
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="colCrossGirder">横梁</param>
    ''' <param name="colCrossBoard">横板</param>
    ''' <param name="colCrossMCD">横MCD</param>
    ''' <param name="colEndGirder0">端梁</param>
    ''' <param name="colEndGirder1">端梁</param>
    ''' <param name="colSideGirder">边梁</param>
    ''' <param name="colYD">圆洞</param>
    ''' <param name="poleWallAreaGraphyParam">立管墙所在面积图形</param>
    ''' <param name="GZZvol">挂钢筋用钢板带量扣除，不然所有模块都要改</param>
    ''' <returns></returns>
    Public Function GetCrossGirderVolume(ByVal elem As Element, ByVal colCrossGirder As Microsoft.VisualBasic.Collection, ByVal colCrossBoard As Microsoft.VisualBasic.Collection, ByVal colCrossMCD As Microsoft.VisualBasic.Collection,
                                         ByVal colEndGirder0 As Microsoft.VisualBasic.Collection, ByVal colEndGirder1 As Microsoft.VisualBasic.Collection, ByVal colSideGirder As Microsoft.VisualBasic.Collection,
                                         ByVal colYD As Microsoft.VisualBasic.Collection, ByVal poleWallAreaGraphyParam As Microsoft.VisualBasic.Collection,
                                         ByRef BottomAreas() As Double, ByRef Heights() As Double, ByRef GZZvol As Double, ByRef boardVol As Double, ByRef mcdVol As Double, ByRef YDVol As Double, ByRef col3DCheckId As Microsoft.VisualBasic.Collection) As Double '返回横梁的体积
        ' Returns 0 without touching any ByRef output only when every input collection is Nothing
        ' or empty, so a single non-empty collection is enough to proceed.
        If (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) _
           AndAlso (colCrossBoard Is Nothing OrElse colCrossBoard.Count = 0) _
           AndAlso (colEndGirder0 Is Nothing OrElse colEndGirder0.Count = 0) _
           AndAlso (colEndGirder1 Is Nothing OrElse colEndGirder1.Count = 0) _
           AndAlso (colSideGirder Is Nothing OrElse colSideGirder.Count = 0) _
           AndAlso (colYD Is Nothing OrElse colYD.Count = 0) _
           AndAlso (colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0) AndAlso (poleWallAreaGraphyParam Is Nothing OrElse poleWallAreaGraphyParam.Count = 0) Then Return 0

        ' The girder's own area block is what every other block is intersected with, so without it
        ' the function returns 0 and leaves all outputs unchanged.
        Dim objSelfArea As GraphicsBlock = ConstructGirderAreaObj(elem)
        If objSelfArea Is Nothing Then Return 0
        Dim sgupHeight As Double = 0
        Dim sgdownHeight As Double = 0
        ' Both heights are filled by reference, and CInt later rounds them to whole numbers for
        ' the self object and for the IsCross test.
        GetQFAbsoluteUDHeight(m_doc, m_app, elem, sgdownHeight, sgupHeight)

        ' Each name collection uses the name itself as its key, so adding the same name twice to
        ' one collection would raise an error. The five lists are passed to
        ' GetOverObjWithoutRepeat in the order BeamPlateStr, UpFloorStr, DownFloorStr, FloorStr,
        ' UpWallStr.
        Dim BeamPlateStr As New Microsoft.VisualBasic.Collection
        BeamPlateStr.Add(牛腿欠口预埋钢板, 牛腿欠口预埋钢板)
        BeamPlateStr.Add(牛腿欠口槽钢, 牛腿欠口槽钢)
        BeamPlateStr.Add(牛腿过口预埋钢板, 牛腿过口预埋钢板)
        BeamPlateStr.Add(牛腿过口槽钢, 牛腿过口槽钢)
        Dim UpFloorStr As New Microsoft.VisualBasic.Collection
        UpFloorStr.Add(牛腿欠口板缝圈梁, 牛腿欠口板缝圈梁)
        UpFloorStr.Add(牛腿欠口钢板, 牛腿欠口钢板)
        UpFloorStr.Add(牛腿欠口槽钢封堵, 牛腿欠口槽钢封堵)
        UpFloorStr.Add(牛腿欠口横板, 牛腿欠口横板)
        Dim DownFloorStr As New Microsoft.VisualBasic.Collection
        DownFloorStr.Add(牛腿欠口横梁, 牛腿欠口横梁)
        Dim FloorStr As New Microsoft.VisualBasic.Collection
        FloorStr.Add(楼板, 楼板)
        FloorStr.Add(圆洞, 圆洞)
        Dim UpWallStr As New Microsoft.VisualBasic.Collection
        UpWallStr.Add(墙体, 墙体)
        UpWallStr.Add(短墙体, 短墙体)

        ' colYD is not an argument of GetLevelAreaGraphy, while colCrossGirder is, so this call
        ' has to come before it.
        AddTwoCollection(Nothing, colYD, colCrossGirder)
        Dim colAreaGraphysParam As Microsoft.VisualBasic.Collection = GetLevelAreaGraphy(elem, False, False, objSelfArea, poleWallAreaGraphyParam, colCrossGirder, colCrossBoard, colCrossMCD, Nothing, colEndGirder0, colEndGirder1, colSideGirder)
        Dim resultAreGraphysParam As Microsoft.VisualBasic.Collection = OrderAreaGraphysByElevation(colAreaGraphysParam) '所有的面积块
        Dim VoidVolume As Double = 0
        If resultAreGraphysParam IsNot Nothing AndAlso resultAreGraphysParam.Count > 0 Then
            ' The girder's own overlap object is built once and reused as the reference for every
            ' group.
            Dim selfOverObj As New OverObjClass
            selfOverObj.obj = objSelfArea
            selfOverObj.upHeight = CInt(sgupHeight)
            selfOverObj.downHeight = CInt(sgdownHeight)
            selfOverObj.id = elem.Id.IntegerValue
            Dim judeg As New Judgement
            Dim colOverObjs As New Microsoft.VisualBasic.Collection
            ' Each item of resultAreGraphysParam is itself a collection of LevelAreaGraphy, and
            ' empty groups are skipped.
            For Each colAreaGraphys As Microsoft.VisualBasic.Collection In resultAreGraphysParam
                If colAreaGraphys.Count <> 0 Then
                    Dim colOverObjDatas As New Microsoft.VisualBasic.Collection
                    For Each area As LevelAreaGraphy In colAreaGraphys
                        Dim overObj As New OverObjClass
                        overObj.obj = area.areaGraphy
                        overObj.upHeight = CInt(area.upheight)
                        overObj.downHeight = CInt(area.downheight)
                        overObj.id = area.elem.Id.IntegerValue
                        colOverObjDatas.Add(overObj)
                    Next
                    Dim colOverObjResult As Microsoft.VisualBasic.Collection = Nothing
                    GetOverObjWithoutRepeat(selfOverObj, BeamPlateStr, UpFloorStr, DownFloorStr, FloorStr, UpWallStr, colOverObjDatas, colOverObjResult)
                    If colOverObjResult IsNot Nothing AndAlso colOverObjResult.Count > 0 Then
                        For ii As Integer = 1 To colOverObjResult.Count
                            Dim overObj As OverObjClass = colOverObjResult(ii)
                            If Not IsDBNull(overObj.id) AndAlso overObj.id <> 0 Then
                                Dim cmpt As String = ""
                                ' An empty class name fails the check below, so that overlap is
                                ' ignored entirely and is not recorded in col3DCheckId either.
                                cmpt = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(overObj.id)), m_doc, "")
                                Dim overVolume As Integer = 0 '这是相交的高度
                                ' IsCross writes the overlapping height, not a volume, into
                                ' overVolume. For example, a girder spanning 0 to 800 against a
                                ' block spanning 500 to 1200 gives an overlap of 300.
                                If IsCross(CInt(sgupHeight), CInt(sgdownHeight), overObj.upHeight, overObj.downHeight, overVolume) AndAlso cmpt <> "" Then
                                    If judeg.IsMainGirder(cmpt) OrElse judeg.IsQFGirder(cmpt) OrElse judeg.IsCT(cmpt) Then
                                        Dim area As Double = overObj.obj.CalcArea
                                        ' A zero-area hit jumps to the next result before its id
                                        ' can reach col3DCheckId.
                                        If area = 0 Then Continue For
                                        ' The three divisions by 1000 scale area times height
                                        ' down. For example, an area of 2,000,000 with an overlap
                                        ' of 500 adds 2 × 0.5 = 1.
                                        VoidVolume = VoidVolume + area / 1000 / 1000 * overVolume / 1000
                                        ' BottomAreas and Heights each grow by one slot per
                                        ' girder-type hit, in lockstep, so index i in both
                                        ' describes the same overlap. BottomAreas keeps the
                                        ' unscaled area.
                                        If BottomAreas Is Nothing Then
                                            ReDim BottomAreas(0)
                                        Else
                                            ReDim Preserve BottomAreas(BottomAreas.Length)
                                        End If
                                        BottomAreas(BottomAreas.Length - 1) = area
                                        '记录高度
                                        If Heights Is Nothing Then
                                            ReDim Heights(0)
                                        Else
                                            ReDim Preserve Heights(Heights.Length)
                                        End If
                                        Heights(Heights.Length - 1) = overVolume
                                    Else
                                        ' These ByRef totals take unscaled area times height and
                                        ' are only ever added to, so a caller wanting a per-call
                                        ' figure must zero them first. Classes not named here add
                                        ' nothing.
                                        If cmpt = 牛腿欠口横梁 Then
                                            GZZvol += (overObj.obj.CalcArea * overVolume)
                                        ElseIf cmpt = 牛腿欠口圆洞 Then
                                            YDVol += (overObj.obj.CalcArea * overVolume)
                                        ElseIf cmpt = 牛腿过口横板 Then
                                            boardVol += (overObj.obj.CalcArea * overVolume)
                                        ElseIf cmpt = 牛腿欠口封口钢板 OrElse cmpt = 牛腿过口钢板 OrElse cmpt = 牛腿欠口槽钢封口 OrElse cmpt = 牛腿过口槽钢封堵 OrElse cmpt = 牛腿欠口圈梁 OrElse cmpt = 牛腿过口板缝圈梁 Then
                                            mcdVol += (overObj.obj.CalcArea * overVolume)
                                        End If
                                    End If

                                    ' col3DCheckId must already exist. Keying by the id string
                                    ' together with the Contains check keeps an element that
                                    ' overlaps in several groups from raising a duplicate-key
                                    ' error.
                                    If Not col3DCheckId.Contains(overObj.id.ToString) Then col3DCheckId.Add(overObj.id, overObj.id.ToString)
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        End If
        ' Only girder-type overlaps make up this value, and it is 0 when no area groups were
        ' found.
        Return VoidVolume
    End Function
#End Region
End Class
