' Three routines lay out the 3D reinforcement of one stair run, and all follow the same two-phase
' order. First they compute a start and end point from a scale built on tdbhc and SinValue. The
' flight and landing helpers then return endpoint arrays through the ByRef nextXyzArr, and those
' arrays are filed in a dictionary under FtFbjType names. Next the points are recomputed with a
' second scale built on offsetHeight and CalcDiffLen, and the beam bars are placed. Finally each
' stored array is placed as an edge bar with Set_Stair_Fbj or Set_Stair_HXPJ, and its number comes
' from paraCol under the same key. Millimetre values become Revit feet through division by 304.8.
Imports DevExpress.Utils.Frames
Imports Microsoft.VisualBasic.Logging
Imports System.Data.SqlClient
Imports System.Windows.Forms

Imports RebarEngine
Imports Func.CreatRoomClass
Imports BaseControlLib
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB
Imports RegexLib
Imports Func
Imports RebarFunc


Partial Public Class NewStairCalcClass
    Inherits BaseGraphy


    ''' <summary>
    '''     非圆心 +1
    ''' </summary>
    Private Sub Arrange_FT1(ByVal stairRun As StairRunClass, ByVal calcPara As StairCalcParaClass, ByVal paraCol As Collection, Optional ByVal style As String = "16G101-2")
        ' Either landing may be Nothing, and every landing-specific step below is skipped when its
        ' landing is missing.
        Dim preLand = stairRun.PreLandClass
        Dim nextLand = stairRun.nextLandClass


        Dim nextXyzArr As XYZ() = Nothing
        ' Collects the edge-bar endpoint pairs produced by the drawing helpers, so the edge bars
        ' can be placed in a fixed order after all main bars exist.
        Dim xyzDic As New Dictionary(Of String, XYZ())
        Dim preStartNiuJuXYZ As XYZ = Nothing
        Dim preEndNiuJuXYZ As XYZ = Nothing


        ' The scale is tdbhc divided by SinValue, converted to feet; with tdbhc 15 and SinValue
        ' 0.5 it is 30 mm, about 0.0984 ft.
        Dim scale = tdbhc / calcPara.SinValue / 304.8
        '计算起始与终止端点
        CalcStartAndEndXyz(scale, calcPara, preStartNiuJuXYZ, preEndNiuJuXYZ, 0)
        ' This runs after CalcStartAndEndXyz and receives the same two points together with
        ' stairRun, so the points it works with are those the first call produced.
        CalcStartAndEnd(stairRun, calcPara, preStartNiuJuXYZ, preEndNiuJuXYZ)

        Dim data As String
        Dim titleStr As String
        '绘制上部平台梯板正筋
        data = paraCol.Item(StairRebarType.上部平台梯板正筋.ToString).ToString
        titleStr = "FT_SBPTTBZJ"
        Arrange_New_SWSX_DT_TBSBZJ2(data, titleStr, preStartNiuJuXYZ, preEndNiuJuXYZ, style,
                               stairRun, calcPara, preLand, nextLand, nextXyzArr)
        '放入字典中
        If nextXyzArr IsNot Nothing Then AssortFTFbj(nextXyzArr, {FtFbjType.上平台边筋.ToString, FtFbjType.上平台水平边筋.ToString}, xyzDic)

        '绘制上平台梯板配筋
        '绘制休息平台的三维配筋
        Dim landDown_newFbj As XYZ = Nothing
        ' The 休息平台边筋 key is only added here, so without a previous landing the matching placement
        ' block at the end is skipped.
        If preLand IsNot Nothing Then
            data = paraCol.Item(StairRebarType.休息平台板下部配筋.ToString).ToString
            titleStr = "FT_TBSCPTTBPF"
            Arrange_New_SWSX_TBSBZJ1(data, titleStr, style, preStartNiuJuXYZ, preEndNiuJuXYZ,
                                     stairRun, calcPara, preLand, nextXyzArr)
            If nextXyzArr IsNot Nothing Then
                xyzDic.Add(FtFbjType.休息平台边筋.ToString, nextXyzArr)
            End If
        End If

        '绘制下平台楼梯段配筋
        nextXyzArr = Nothing
        If nextLand IsNot Nothing Then
            data = paraCol.Item(StairRebarType.下部平台楼梯段配筋.ToString).ToString
            titleStr = "FT_XPTLTDPJ"
            Arrange_New_stairRun_SDPBDJ(data, titleStr, style, preStartNiuJuXYZ, preEndNiuJuXYZ,
                                     stairRun, calcPara, nextLand, nextXyzArr)
            If nextXyzArr IsNot Nothing Then
                ' The second point of the lower-landing array is kept as the target used later to
                ' stretch the beam bar's landing end.
                landDown_newFbj = nextXyzArr(1)
                xyzDic.Add(FtFbjType.休息平台水平边筋.ToString, ReverseArr(nextXyzArr))
            End If
        End If


        ' The second scale measures from offsetHeight minus the same slope-adjusted cover; with
        ' offsetHeight 200 and tdbhc/SinValue 30 it is 170 mm, about 0.558 ft. CalcDiffLen(tbHou,
        ' calcPara) is passed as the extra argument that the first call set to 0.
        scale = (calcPara.offsetHeight - tdbhc / calcPara.SinValue) / 304.8
        '重新计算起始与终止端点
        CalcStartAndEndXyz(scale, calcPara, preStartNiuJuXYZ, preEndNiuJuXYZ, CalcDiffLen(tbHou, calcPara))
        nextXyzArr = Nothing
        data = paraCol.Item(StairRebarType.梯梁配筋.ToString).ToString
        titleStr = "FT_TLPJ"
        Arrange_New_StairRun_TBDJ(data, titleStr, style, preStartNiuJuXYZ, preEndNiuJuXYZ,
                                     stairRun, calcPara, preLand, nextLand, nextXyzArr)
        ' The beam array's last point is the end that meets the lower landing, and it is moved
        ' before the array is split into two edge bars.
        If nextXyzArr IsNot Nothing Then
            '非圆心的起始点为dic&和水平边筋为同一根
            Dim preLandLjPt As XYZ = nextXyzArr(nextXyzArr.Length - 1)
            '计算水平钢筋的新端点
            If Not ThreeDCalcClass.IsXYZDblNothing(landDown_newFbj) Then
                ' The Z gap in feet is divided by CosValue and scaled to mm, then divided back to
                ' feet for GetExpendPt. With a gap of 0.1 ft and CosValue 0.8 the point moves
                ' 0.125 ft (38.1 mm) along lineVert.
                Dim cencelLen = (landDown_newFbj.Z - preLandLjPt.Z) / calcPara.CosValue * 304.8
                preLandLjPt = ThreeDCalcClass.GetExpendPt(preLandLjPt, calcPara.lineVert, cencelLen / 304.8)
            ElseIf nextLand IsNot Nothing Then
                ' Without a lower-landing bar, the target height is taken from the landing itself:
                ' maxZ minus (Height + ptbbhc + 6) mm. With Height 120 and ptbbhc 15 that is 141
                ' mm, about 0.463 ft below maxZ.
                Dim landDownZ = nextLand.maxZ - (nextLand.Height + ptbbhc + 6) / 304.8
                ' This gap is measured from preEndNiuJuXYZ.Z rather than from the beam point
                ' itself, unlike the branch above.
                Dim cencelLen = (landDownZ - preEndNiuJuXYZ.Z) / calcPara.CosValue * 304.8
                preLandLjPt = ThreeDCalcClass.GetExpendPt(preLandLjPt, calcPara.lineVert, cencelLen / 304.8)
            End If
            ' Writing back into the array makes the stretched point part of what AssortFTFbj
            ' receives.
            nextXyzArr(nextXyzArr.Length - 1) = preLandLjPt

            ' The reversed array is split into two keys, and the 梯梁下平台筋 placement below reads its
            ' two points in swapped order.
            AssortFTFbj(ReverseArr(nextXyzArr), {FtFbjType.梯梁下平台筋.ToString, FtFbjType.下平台水平边筋.ToString}, xyzDic)
        End If


        ' Edge bars are placed only for keys that were filled above. paraCol.Item throws if the
        ' collection has no entry for a key, so every placed bar type needs a number in paraCol.
        If xyzDic.ContainsKey(FtFbjType.休息平台边筋.ToString) Then
            xyzDic.TryGetValue(FtFbjType.休息平台边筋.ToString, nextXyzArr) '获取该根钢筋的数据
            data = paraCol.Item(FtFbjType.休息平台边筋.ToString).ToString '获取该根钢筋的编号
            ' The previous landing and False are passed here, while the two lower horizontal bars
            ' further down pass True.
            Set_Stair_HXPJ(data, FtFbjType.休息平台边筋.ToString, preStartNiuJuXYZ, nextXyzArr(0), nextXyzArr(1),
                           stairRun, calcPara, preLand, style, False)
        End If

        If xyzDic.ContainsKey(FtFbjType.上平台边筋.ToString) Then
            xyzDic.TryGetValue(FtFbjType.上平台边筋.ToString, nextXyzArr) '获取该根钢筋的数据
            data = paraCol.Item(FtFbjType.上平台边筋.ToString).ToString '获取该根钢筋的编号
            ' Offsets {0, 0} are used for this run type, whereas the routines below pass tdbhc as
            ' the first offset.
            Set_Stair_Fbj(data, FtFbjType.上平台边筋.ToString, preStartNiuJuXYZ, nextXyzArr(0), nextXyzArr(1), New Double() {0, 0},
                          stairRun, calcPara, Nothing, 1, False, Nothing)
        End If

        If xyzDic.ContainsKey(FtFbjType.上平台水平边筋.ToString) Then
            xyzDic.TryGetValue(FtFbjType.上平台水平边筋.ToString, nextXyzArr) '获取该根钢筋的数据
            data = paraCol.Item(FtFbjType.上平台水平边筋.ToString).ToString '获取该根钢筋的编号
            ' The next landing is passed here, though the array came from the upper-slab step.
            Set_Stair_HXPJ(data, FtFbjType.上平台水平边筋.ToString, preStartNiuJuXYZ, nextXyzArr(0), nextXyzArr(1),
                          stairRun, calcPara, nextLand, style, False)
        End If

        If xyzDic.ContainsKey(FtFbjType.下平台水平边筋.ToString) Then
            xyzDic.TryGetValue(FtFbjType.下平台水平边筋.ToString, nextXyzArr) '获取该根钢筋的数据
            data = paraCol.Item(FtFbjType.下平台水平边筋.ToString).ToString '获取该根钢筋的编号
            Set_Stair_HXPJ(data, FtFbjType.下平台水平边筋.ToString, preStartNiuJuXYZ, nextXyzArr(0), nextXyzArr(1),
                           stairRun, calcPara, preLand, style, True)
        End If

        If xyzDic.ContainsKey(FtFbjType.梯梁下平台筋.ToString) Then
            xyzDic.TryGetValue(FtFbjType.梯梁下平台筋.ToString, nextXyzArr)
            data = paraCol.Item(FtFbjType.梯梁下平台筋.ToString).ToString
            ' Index 1 is passed before index 0, the reverse of every other placement in this
            ' routine.
            Set_Stair_Fbj(data, FtFbjType.梯梁下平台筋.ToString, preStartNiuJuXYZ, nextXyzArr(1), nextXyzArr(0), New Double() {0, 0},
                          stairRun, calcPara, Nothing, 1, True, Nothing)
        End If


        If xyzDic.ContainsKey(FtFbjType.休息平台水平边筋.ToString) Then
            xyzDic.TryGetValue(FtFbjType.休息平台水平边筋.ToString, nextXyzArr)
            data = paraCol.Item(FtFbjType.休息平台水平边筋.ToString).ToString
            Set_Stair_HXPJ(data, FtFbjType.休息平台水平边筋.ToString, preStartNiuJuXYZ, nextXyzArr(0), nextXyzArr(1),
                           stairRun, calcPara, nextLand, style, True)
        End If


    End Sub


    ''' <summary>
    '''     非圆心 +0
    ''' </summary>
    Private Sub Arrange_GT(ByVal stairRun As StairRunClass, ByVal calcPara As StairCalcParaClass, ByVal paraCol As Collection, Optional ByVal style As String = "16G101-2")
        ' The run length is rounded to a whole number before use. With a next landing, the length
        ' from CalcLnLength is added, for example 2400 + 600 = 3000.
        Dim runLen As Double = Math.Round(stairRun.len)
        Dim nextLand = stairRun.nextLandClass
        '如果存在下平台，梯段的实际长度为‘梯段长+下平台长’
        If nextLand IsNot Nothing Then
            runLen = Math.Round(CalcLnLength(calcPara, stairRun, nextLand, False) + stairRun.len)
        End If

        Dim nextStartNiuJuXYZ As XYZ = Nothing
        Dim nextEndNiuJuXYZ As XYZ = Nothing
        ' Same first-phase scale as in Arrange_FT1; no CalcStartAndEnd adjustment follows in this
        ' routine.
        Dim scale = tdbhc / calcPara.SinValue / 304.8
        '计算起始与终止端点
        CalcStartAndEndXyz(scale, calcPara, nextStartNiuJuXYZ, nextEndNiuJuXYZ, 0)

        Dim nextXyzArr As XYZ() = Nothing
        Dim xyzBaseDic As New Dictionary(Of String, XYZ())
        Dim data As String
        Dim titleStr As String

        data = paraCol.Item(StairRebarType.休息平台板下部配筋.ToString).ToString
        ' The global setting is looked up by the name mCalcName followed by "全局" and formatted
        ' before being handed to the lower-bar helper.
        Dim overallName = FormatString(GetCalcSetValueByName(mCalcName & "全局"))
        ' Unlike the other routines, this lower-bar helper also receives runLen and the global
        ' setting name.
        Set_StairRun_LowerFWJ(data, "FT_TBSCPTTBPF", overallName, runLen, style, nextStartNiuJuXYZ, nextEndNiuJuXYZ,
                              stairRun, calcPara, nextXyzArr)


        ' This edge bar is placed at once rather than through the dictionary. It is offset by
        ' tdbhc at both ends.
        If nextXyzArr IsNot Nothing Then
            data = paraCol.Item(FtFbjType.梯板下平台筋.ToString).ToString '获取该根钢筋的编号
            Set_Stair_Fbj(data, FtFbjType.梯板下平台筋.ToString, nextStartNiuJuXYZ, nextXyzArr(0), nextXyzArr(1), {tdbhc, tdbhc},
                          stairRun, calcPara, Nothing, 1, False, Nothing)
        End If

        ' Cleared so that a missing result from the next helper is not confused with the lower-bar
        ' array.
        nextXyzArr = Nothing
        '绘制上部平台梯板正筋
        data = paraCol.Item(StairRebarType.上部平台梯板正筋.ToString).ToString
        titleStr = "FT_SBPTTBZJ"
        Arrange_StairRun_SDPBFWJ(data, titleStr, runLen, style, nextStartNiuJuXYZ, nextEndNiuJuXYZ,
                               stairRun, calcPara, nextLand, nextXyzArr)
        '放入字典中
        If nextXyzArr IsNot Nothing Then AssortFTFbj(nextXyzArr, {FtFbjType.上平台边筋.ToString, FtFbjType.梯梁上平台筋.ToString}, xyzBaseDic) '放入了非圆心起始点



        '绘制下平台楼梯段配筋
        nextXyzArr = Nothing
        ' nextXyzArr is intentionally not cleared after this block. Its value, from this helper or
        ' Nothing, decides which branch stretches the beam bar below.
        If nextLand IsNot Nothing Then
            data = paraCol.Item(StairRebarType.下部平台楼梯段配筋.ToString).ToString
            titleStr = "FT_XPTLTDPJ"
            Arrange_New_stairRun_SDPBDJ(data, titleStr, style, nextStartNiuJuXYZ, nextEndNiuJuXYZ,
                                     stairRun, calcPara, nextLand, nextXyzArr)
            If nextXyzArr IsNot Nothing Then
                ' The reversed lower-landing array is stored; the unreversed nextXyzArr stays
                ' available for the Z check after the beam step.
                xyzBaseDic.Add(FtFbjType.下平台边筋.ToString, ReverseArr(nextXyzArr))
            End If
        End If
        scale = (calcPara.offsetHeight - tdbhc / calcPara.SinValue) / 304.8
        '重新计算起始与终止端点
        CalcStartAndEndXyz(scale, calcPara, nextStartNiuJuXYZ, nextEndNiuJuXYZ, CalcDiffLen(tbHou, calcPara))

        Dim landDown_newFbj As XYZ = Nothing
        data = paraCol.Item(StairRebarType.梯梁配筋.ToString).ToString

        titleStr = "FT_TLPJ"
        ' This beam helper returns a single point, landDown_newFbj, instead of an array. The point
        ' stays empty when there is no turning lower landing.
        Arrange_StairRun_CT_TBDJ(data, titleStr, style, nextStartNiuJuXYZ, nextEndNiuJuXYZ, stairRun, calcPara, nextLand, landDown_newFbj)

        If Not ThreeDCalcClass.IsXYZDblNothing(landDown_newFbj) Then
            '如果存在转弯下楼梯平台,重新计算下梯梁配筋端点
            Dim nextTBDJEndNiuJuXYZ = nextEndNiuJuXYZ
            ' nextXyzArr(1) is the second point returned by the lower-landing helper above. Its Z
            ' sets how far the end point is moved along lineVert, using the same dz / CosValue
            ' conversion as in Arrange_FT1.
            If nextXyzArr IsNot Nothing Then '如果存在下平台
                Dim cencelLen = (nextXyzArr(1).Z - nextEndNiuJuXYZ.Z) / calcPara.CosValue * 304.8
                nextTBDJEndNiuJuXYZ = ThreeDCalcClass.GetExpendPt(nextTBDJEndNiuJuXYZ, calcPara.lineVert, cencelLen / 304.8)
            ElseIf nextLand IsNot Nothing Then
                ' Without a lower-landing bar, the target height falls back to maxZ minus (Height
                ' + ptbbhc + 6) mm of the next landing.
                Dim landDownZ = nextLand.maxZ - (nextLand.Height + ptbbhc + 6) / 304.8
                Dim cencelLen = (landDownZ - nextEndNiuJuXYZ.Z) / calcPara.CosValue * 304.8
                nextTBDJEndNiuJuXYZ = ThreeDCalcClass.GetExpendPt(nextTBDJEndNiuJuXYZ, calcPara.lineVert, cencelLen / 304.8)
            End If

            ' The bar runs from the returned beam point to the stretched end point. Add would
            ' throw if this key were already present, but no earlier step in this routine adds it.
            xyzBaseDic.Add(FtFbjType.梯梁下平台筋.ToString, {landDown_newFbj, nextTBDJEndNiuJuXYZ})
        End If


        ' Placement order is upper slab, beam upper landing, lower landing, beam lower landing.
        ' Each bar is skipped when its key was never filled.
        If xyzBaseDic.ContainsKey(FtFbjType.上平台边筋.ToString) Then
            xyzBaseDic.TryGetValue(FtFbjType.上平台边筋.ToString, nextXyzArr) '获取该根钢筋的数据
            data = paraCol.Item(FtFbjType.上平台边筋.ToString).ToString '获取该根钢筋的编号
            Set_Stair_Fbj(data, FtFbjType.上平台边筋.ToString, nextStartNiuJuXYZ, nextXyzArr(0), nextXyzArr(1), {tdbhc, 0},
                          stairRun, calcPara, Nothing, 1, False, Nothing)

        End If
        If xyzBaseDic.ContainsKey(FtFbjType.梯梁上平台筋.ToString) Then
            xyzBaseDic.TryGetValue(FtFbjType.梯梁上平台筋.ToString, nextXyzArr) '获取该根钢筋的数据
            data = paraCol.Item(FtFbjType.梯梁上平台筋.ToString).ToString '获取该根钢筋的编号
            Set_Stair_HXPJ(data, FtFbjType.梯梁上平台筋.ToString, nextStartNiuJuXYZ, nextXyzArr(0), nextXyzArr(1),
                           stairRun, calcPara, nextLand, style, False)
        End If
        If xyzBaseDic.ContainsKey(FtFbjType.下平台边筋.ToString) Then
            xyzBaseDic.TryGetValue(FtFbjType.下平台边筋.ToString, nextXyzArr) '获取该根钢筋的数据
            data = paraCol.Item(FtFbjType.下平台边筋.ToString).ToString '获取该根钢筋的编号
            ' True is passed for the lower-landing horizontal bar, and False for the beam
            ' upper-landing bar above.
            Set_Stair_HXPJ(data, FtFbjType.下平台边筋.ToString, nextStartNiuJuXYZ, nextXyzArr(0), nextXyzArr(1),
                           stairRun, calcPara, nextLand, style, True)
        End If
        If xyzBaseDic.ContainsKey(FtFbjType.梯梁下平台筋.ToString) Then
            xyzBaseDic.TryGetValue(FtFbjType.梯梁下平台筋.ToString, nextXyzArr) '获取该根钢筋的数据
            data = paraCol.Item(FtFbjType.梯梁下平台筋.ToString).ToString '获取该根钢筋的编号
            ' Beam-to-lower-landing bars get offset {tdbhc, 0} and True, which differs from the
            ' upper-slab bar's False.
            Set_Stair_Fbj(data, FtFbjType.梯梁下平台筋.ToString, nextStartNiuJuXYZ, nextXyzArr(0), nextXyzArr(1), {tdbhc, 0},
                          stairRun, calcPara, Nothing, 1, True, Nothing)
        End If

    End Sub


    ''' <summary>
    '''     非圆心 0条件
    ''' </summary>
    Private Sub Arrange_GT1(ByVal stairRun As StairRunClass, ByVal calcPara As StairCalcParaClass, ByVal paraCol As Collection,
                            Optional ByVal style As String = "16G101-2")

        ' Same sequence as Arrange_GT without runLen or the global setting, and with the
        ' lower-slab helper's result filed into the dictionary instead of placed at once.
        Dim nextLand = stairRun.nextLandClass
        Dim nextStartNiuJuXYZ As XYZ = Nothing
        Dim nextEndNiuJuXYZ As XYZ = Nothing
        Dim scale = tdbhc / calcPara.SinValue / 304.8
        '计算起始与终止端点
        CalcStartAndEndXyz(scale, calcPara, nextStartNiuJuXYZ, nextEndNiuJuXYZ, 0)

        Dim nextXyzArr As XYZ() = Nothing
        Dim xyzBaseDic As New Dictionary(Of String, XYZ())
        Dim data As String
        Dim titleStr As String

        data = paraCol.Item(StairRebarType.休息平台板下部配筋.ToString).ToString
        titleStr = "FT_TBSCPTTBPF"
        ' The array returned here is split into the 梯板下平台筋 and 梯梁上平台筋 keys rather than placed
        ' directly.
        Arrange_New_SWSX_TBSBZJ(data, titleStr, style, nextStartNiuJuXYZ, nextEndNiuJuXYZ,
                               stairRun, calcPara, nextLand, nextXyzArr)
        '放入字典中
        If nextXyzArr IsNot Nothing Then AssortFTFbj(nextXyzArr, {FtFbjType.梯板下平台筋.ToString, FtFbjType.梯梁上平台筋.ToString}, xyzBaseDic) '放入了非圆心起始点

        '绘制下平台楼梯段配筋
        nextXyzArr = Nothing
        If nextLand IsNot Nothing Then
            data = paraCol.Item(StairRebarType.下部平台楼梯段配筋.ToString).ToString
            titleStr = "FT_XPTLTDPJ"
            Arrange_New_stairRun_SDPBDJ(data, titleStr, style, nextStartNiuJuXYZ, nextEndNiuJuXYZ,
                                     stairRun, calcPara, nextLand, nextXyzArr)
            If nextXyzArr IsNot Nothing Then
                xyzBaseDic.Add(FtFbjType.下平台边筋.ToString, ReverseArr(nextXyzArr))
            End If
        End If

        ' Second-phase scale, as in the other routines: (offsetHeight − tdbhc/SinValue) mm in
        ' feet.
        scale = (calcPara.offsetHeight - tdbhc / calcPara.SinValue) / 304.8
        '重新计算起始与终止端点
        CalcStartAndEndXyz(scale, calcPara, nextStartNiuJuXYZ, nextEndNiuJuXYZ, CalcDiffLen(tbHou, calcPara))
        Dim landDown_newFbj As XYZ = Nothing
        data = paraCol.Item(StairRebarType.梯梁配筋.ToString).ToString
        titleStr = "FT_TLPJ"
        ' landDown_newFbj stays empty unless the beam helper finds a turning lower landing, and
        ' then the beam lower-landing bar is not created.
        Arrange_StairRun_CT_TBDJ(data, titleStr, style, nextStartNiuJuXYZ, nextEndNiuJuXYZ, stairRun, calcPara, nextLand, landDown_newFbj)


        If Not ThreeDCalcClass.IsXYZDblNothing(landDown_newFbj) Then
            '如果存在转弯下楼梯平台,重新计算下梯梁配筋端点
            Dim nextTBDJEndNiuJuXYZ = nextEndNiuJuXYZ
            ' nextXyzArr here still holds the unreversed lower-landing array, or Nothing, and it
            ' selects the height source for stretching the end point.
            If nextXyzArr IsNot Nothing Then '如果存在下平台
                Dim cencelLen = (nextXyzArr(1).Z - nextEndNiuJuXYZ.Z) / calcPara.CosValue * 304.8
                nextTBDJEndNiuJuXYZ = ThreeDCalcClass.GetExpendPt(nextTBDJEndNiuJuXYZ, calcPara.lineVert, cencelLen / 304.8)
            ElseIf nextLand IsNot Nothing Then
                Dim landDownZ = nextLand.maxZ - (nextLand.Height + ptbbhc + 6) / 304.8
                Dim cencelLen = (landDownZ - nextEndNiuJuXYZ.Z) / calcPara.CosValue * 304.8
                nextTBDJEndNiuJuXYZ = ThreeDCalcClass.GetExpendPt(nextTBDJEndNiuJuXYZ, calcPara.lineVert, cencelLen / 304.8)
            End If
            ' The endpoint pair is stored, not placed, so it is handled after all other edge bars.
            xyzBaseDic.Add(FtFbjType.梯梁下平台筋.ToString, {landDown_newFbj, nextTBDJEndNiuJuXYZ})
        End If


        ' Edge bars are placed in the order lower slab, beam upper landing, lower landing, beam
        ' lower landing. The two Fbj bars take offset {tdbhc, 0}.
        If xyzBaseDic.ContainsKey(FtFbjType.梯板下平台筋.ToString) Then
            xyzBaseDic.TryGetValue(FtFbjType.梯板下平台筋.ToString, nextXyzArr) '获取该根钢筋的数据
            data = paraCol.Item(FtFbjType.梯板下平台筋.ToString).ToString '获取该根钢筋的编号
            Set_Stair_Fbj(data, FtFbjType.梯板下平台筋.ToString, nextStartNiuJuXYZ, nextXyzArr(0), nextXyzArr(1), {tdbhc, 0},
                          stairRun, calcPara, Nothing, 1, False, Nothing)
        End If
        If xyzBaseDic.ContainsKey(FtFbjType.梯梁上平台筋.ToString) Then
            xyzBaseDic.TryGetValue(FtFbjType.梯梁上平台筋.ToString, nextXyzArr) '获取该根钢筋的数据
            data = paraCol.Item(FtFbjType.梯梁上平台筋.ToString).ToString '获取该根钢筋的编号
            Set_Stair_HXPJ(data, FtFbjType.梯梁上平台筋.ToString, nextStartNiuJuXYZ, nextXyzArr(0), nextXyzArr(1),
                           stairRun, calcPara, nextLand, style, False)
        End If
        If xyzBaseDic.ContainsKey(FtFbjType.下平台边筋.ToString) Then
            xyzBaseDic.TryGetValue(FtFbjType.下平台边筋.ToString, nextXyzArr) '获取该根钢筋的数据
            data = paraCol.Item(FtFbjType.下平台边筋.ToString).ToString '获取该根钢筋的编号
            ' True is passed only for the lower-landing horizontal bar, matching Arrange_GT.
            Set_Stair_HXPJ(data, FtFbjType.下平台边筋.ToString, nextStartNiuJuXYZ, nextXyzArr(0), nextXyzArr(1),
                           stairRun, calcPara, nextLand, style, True)
        End If
        If xyzBaseDic.ContainsKey(FtFbjType.梯梁下平台筋.ToString) Then
            xyzBaseDic.TryGetValue(FtFbjType.梯梁下平台筋.ToString, nextXyzArr)
            data = paraCol.Item(FtFbjType.梯梁下平台筋.ToString).ToString
            ' The last bar placed uses the stretched end point computed in the block above.
            Set_Stair_Fbj(data, FtFbjType.梯梁下平台筋.ToString, nextStartNiuJuXYZ, nextXyzArr(0), nextXyzArr(1), {tdbhc, 0},
                          stairRun, calcPara, Nothing, 1, True, Nothing)
        End If
    End Sub

End Class
