' Computes one quantity result for the element held in the shared field curEle and writes it into
' calcResult's formula, result, remark and characteristic. Rule strings in arrRule choose which
' intersecting element collections, all held as shared class fields, go into a
' WallClass.TWallInterElem and which flags turn on. Each of the two wall side objects then gets
' two GetWallModuleGirderBoardAreaByEntity passes that fill the length totals. Once zcHeight
' exceeds CGCondition, one of three area paths clips the wall solid by horizontal half-spaces and
' subtracts the deductions from GetTQIntersectArea. GetDedectionsCheckContent runs last, whichever
' path was taken.
Imports CPTCalc.InnerComponClass.TElecPipColl
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Math
Imports CPTCalc.CommonModule
Imports CPTCalc.ThicknessModule
Imports CPTCalc.QuantityModule
Imports CPTCalc.PubModule
Imports System.Windows.Media.Media3D
Imports Autodesk.Revit.ApplicationServices
Imports CPTCalc.DottingWallAndSuspendedCeilingModule
Imports CPTCalc.DottingSillCrownBoardModule
Imports CPTCalc.DottingLinkObjModule
Imports CPTCalc.DottingDoorWindowStoneCoverModule
Imports CPTCalc.ThinWallUpDownModule
Imports CPTCalc.WordProcessModule
Imports CPTCalc.InnerComponClass
Imports CPTCalc.ExcelProcessModule
Imports CPTCalc.WordClass
Imports CPTCalc.ElecPipeModule
Imports CptLib
Imports CPTCalc.PostItem
Imports CPTCalc.ExcelModule
Imports CPTCalc.Rooms
Imports CPTCalc.DrawModule
Imports CPTCalc.DrawLib
Imports CPTCalc.AdviseDocPubModule
Imports CPTCalc.PileUpClass
Imports RevitCXConversionLib.RevitConversionClass
Imports ComponLib.PublicSelectComponClass
Imports CPTCalc.BaoWenDecorateModule
Imports CPTCalc.BaoWenDecorateModule.TaoBanSetClass
Imports ComponentProper.PublicProperClass
Imports CPTCalc.ElecPipeProClass
Imports CPTCalc.PileUpCheckClass
Imports CPTCalc.PileUpProClass
Imports RevitLib.MEPConnect
Imports RevitLib.PipeConnect
Imports RevitLib.MoveElemClass
Imports RevitLib.MEPCoreClass
Imports RevitLib.MEPModPipe
Imports RevitLib.MEPModelClass
Imports RevitLib.PipeCreate
Imports RevitLib.RevitVersionClass
Imports RevitLib.BaseGraphy
Imports RevitLib.ElemInfo
Imports RevitLib.FaceClass
Imports RevitLib
Imports RevitLib.RevitClassModule
Imports CPTCalc.TabDataClass
Imports CptLib.NetFormClass
Imports GraphicsMathLib.CurveModule
Imports GraphicsMathLib.FindModule
Imports CadLib.CadCommand
Imports CadLib.CadControl
Imports CadLib.DimComFunModule
Imports GraphicsMathLib
Imports GraphicsMathLib.GraphicsMathClass
Imports GraphicsMathLib.TriangulatePolygon2D
Imports GraphicsMathLib.VectorOperationClass
Imports RevitGeometryLib
Imports RevitGeometryLib.BaseGeometryClass
Imports RevitGeometryLib.CurveSurfaceModule
Imports RevitGeometryLib.EquipCreateModule
Imports RevitGeometryLib.FloorSuspendCeilingModule
Imports RevitGeometryLib.IntersectModule
Imports RevitGeometryLib.PileUpCreateClass
Imports RevitGeometryLib.PipeCreateModule
Imports RevitGeometryLib.SealCreateModule
Imports RevitGeometryLib.SolidSerialize
Imports RevitTranCxSolid.SolidConverted
Imports SqlDbOperating.Base
Imports SqlDB
Imports System.Collections.ObjectModel
Imports ProjectXmlAndImge
Imports Func
Imports ElevationLib
Imports NPOI.SS.Formula.Functions
Imports ProjectXmlAndImge.ElecPipeProjectXmlClass
Imports RevitTranCxSolid
Imports System.Windows.Forms
Imports ComponentLib.CptComponentClass
Imports RevitLib.Struc
Imports CPTCalc.UserInput
Imports RevitEWDrawConversionLib.EwDrawClass
Imports CptLib.CptComponentClass
Imports CadLib.Cad2RevitVariableClass
Imports CadLib
Imports ExcelModule
Imports ReportCommonLib.BaseExportDataGridViewClass
Imports CPTCalc.ReportDataModule
Imports RevitGeometryLib.DocumentClass
Imports CommonLib.Documents
Imports System.Data.SqlClient
Imports System.Windows.Forms.TreeListView
Imports System.Data.OleDb
Imports RevitLib.Interop
Imports CptLib.Properties
Imports UIFramework
Imports UIFrameworkServices

Partial Public Class WallClass
    Inherits BaoWenDecorateBase


#Region "壁柜计算功能模块1"
    ''' <summary>
    ''' calcResult is ByRef and is filled in place; nothing is returned. Alongside its parameters
    ''' the method reads many shared fields (curEle, upheight, zcDownHeight, downHeight,
    ''' CGCondition, ZJCCondition, ply, isRectWall, polygonWallArea, isWallAmountByHeight and the
    ''' col* element collections), so those must be set before it is called. Element queries go
    ''' through curEle rather than the elem parameter. Heights and lengths are treated as
    ''' millimetres, and Revit geometry comes back in feet.
    ''' </summary>
    Private Sub CalcWallCGModule1(ByVal elem As Element, ByVal colFace As List(Of Face), ByVal colDtFace As List(Of Face), ByVal curSolid As Solid, ByVal wallSideObjs As Collection, ByVal cgHeight As Double, ByVal mbHoleCondition As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal CGAddFloormode As String, ByVal CGSplitmode As String, ByVal CGAreamode As String, ByVal colTWall1 As Collection, ByVal colTWall2 As Collection, ByVal colGirder1 As Collection, ByVal colGirder2 As Collection, ByVal colFloor1 As Collection, ByVal colFloor2 As Collection, ByVal colYXParam As Collection, ByVal colLJYParam As Collection, ByVal calcItem As String, ByRef calcResult As CptLib.CalcResult, ByVal characteristic As String)
        ' Receives the main board entries produced by every area and deduction helper below, and
        ' is finally handed to GetDedectionsCheckContent, so one collection gathers the board data
        ' from both side passes and whichever height path runs.
        Dim retMainBoardColl As New Collection
        ' isCondition and condition stay False and 0 unless CGAreamode is "按梁板". In that mode
        ' condition takes the current CGCondition and becomes the height subtracted from
        ' leftHeight in the length-times-height formulas further down.
        Dim isCondition As Boolean = False
        Dim condition As Double = 0
        If CGAreamode = "按梁板" Then
            isCondition = True
            condition = CGCondition
        End If


        ' Holds the collections of intersecting elements picked by the rule strings. Members that
        ' no rule sets keep whatever default WallClass.TWallInterElem gives them.
        Dim tInterElem As New WallClass.TWallInterElem

        ' Despite its name, this flag is set by any of many rules whose filtered or copied
        ' collection turns out non-empty: stairs, JSJ, ZD, ZM, JCL, SBJC, MTJ, DLJC, TXJC, YZYTB,
        ' YZKTB, YZLT and LB. A True value sends the rectangular-wall case to the last, face-based
        ' branch instead of the length-times-height branch.
        Dim ishasStairs As Boolean = False
        Dim _hasholeyb As Boolean = False
        ' These locals stay Nothing unless a matching rule string is present, which is how a
        ' disabled rule keeps its collection out of the helper calls below.
        Dim colgirderTWall1 As Collection = Nothing
        Dim colgirderTWall2 As Collection = Nothing
        Dim colPoleTemp As Collection = Nothing
        Dim colgirderGPole As Collection = Nothing
        Dim colTWallObj As Collection = Nothing
        Dim colgirderGirder1 As Collection = Nothing
        Dim colgirderGirder2 As Collection = Nothing
        ' Three separate girder flags, set by three different rules. More than one can be True at
        ' once, and all three are passed to every GetWallModuleGirderBoardAreaByEntity and
        ' GetTQIntersectArea call.
        Dim isCalcGirder As Boolean = False
        Dim isCalcColGirder As Boolean = False
        Dim isCalcSolidGirder As Boolean = False
        Dim _hashole As Boolean = False
        Dim _hasholevolume As Boolean = False
        Dim colBoard1 As Collection = Nothing
        Dim colBoard2 As Collection = Nothing
        Dim _colHole As Collection = Nothing
        Dim _colWallHole As Collection = Nothing
        Dim _hasholegc As Boolean = False
        Dim mcdArea As Double = 0
        Dim mcdSideArea As Double = 0
        Dim colYxParam1 As Collection = Nothing
        Dim colLJYParam1 As Collection = Nothing

        ' Starting height for the length-times-height formulas, taken as the distance from
        ' zcDownHeight up to upheight. Example: upheight 3200 and zcDownHeight 100 give 3100.
        Dim leftHeight As Integer = upheight - zcDownHeight
        ' Caps the height at cgHeight. With cgHeight 2800, the 3100 above becomes 2800, while a
        ' leftHeight of 2500 would stay unchanged.
        If leftHeight > cgHeight Then leftHeight = CInt(cgHeight) '墙实体生成的最大高度

        ' With a Nothing or empty arrRule, no rule applies. Every collection then stays Nothing
        ' and every flag stays False, so only the bare side lengths and heights enter the result.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            ' Two rules pick the pole collections separately. They are merged into colPoleTemp,
            ' and then merged with the public-member poles into tInterElem.colInterPole, which is
            ' the single pole list the helpers receive.
            If arrRule.Contains("扣柱体积") Then colgirderTWall1 = colKPole
            If arrRule.Contains("扣墙体积") Then colgirderTWall2 = colQPole

            If arrRule.Contains("梁公共构件扣减") Then colgirderGPole = colGPole
            AddTwoCollection(colgirderTWall1, colgirderTWall2, colPoleTemp)
            AddTwoCollection(colPoleTemp, colgirderGPole, tInterElem.colInterPole)


            ' Each rule check below is an independent If, so several rules can apply together and
            ' a later one can overwrite a member set by an earlier one.
            If arrRule.Contains("扣横剪刀") Then tInterElem.colInterHJD = colHJD

            ' colTWallObj is the T-wall collection handed to the helper calls. The two split
            ' T-wall collections passed in as parameters go only into tInterElem.
            If arrRule.Contains("扣T型墙") Then
                colTWallObj = colTwall
                tInterElem.colInterTWall1 = colTWall1
                tInterElem.colInterTWall2 = colTWall2
            End If

            ' This rule and the next two all load the same girder, RFQ girder and girder1/girder2
            ' collections. They differ only in which of the three girder flags they raise.
            If arrRule.Contains("扣暗梁不扣板") Then
                tInterElem.colInterGirder = colGirder
                tInterElem.listInterRFQGirder = colRFQGirder

                colgirderGirder1 = colGirder1
                colgirderGirder2 = colGirder2
                isCalcGirder = True
            End If
            If arrRule.Contains("扣暗梁") OrElse arrRule.Contains("扣梁高范围内暗梁") Then
                tInterElem.colInterGirder = colGirder
                tInterElem.listInterRFQGirder = colRFQGirder

                colgirderGirder1 = colGirder1
                colgirderGirder2 = colGirder2
                isCalcColGirder = True
            End If
            If arrRule.Contains("暗梁体积量实体扣减") Then
                tInterElem.colInterGirder = colGirder
                tInterElem.listInterRFQGirder = colRFQGirder

                colgirderGirder1 = colGirder1
                colgirderGirder2 = colGirder2
                isCalcSolidGirder = True
            End If

            ' Boards are taken from the floor collections. colBoard1 is the one passed to the
            ' second side pass and to GetWallDTGirderAreaByEntity.
            If arrRule.Contains("扣露明梁后挂板") Then
                tInterElem.colInterBoard = colFloor
                colBoard1 = colFloor1
                colBoard2 = colFloor2
            End If

            ' Either of two rules enables the MCD collection. The combined-opening rule appears in
            ' both this check and the next, so it loads both opening sources.
            If arrRule.Contains("扣门窗石材暖气罩") OrElse arrRule.Contains("主墙开洞单扣模数") Then
                _colHole = colMC
            End If

            If arrRule.Contains("主墙与墙洞分别扣减") OrElse arrRule.Contains("主墙开洞单扣模数") Then
                _colWallHole = colHole
            End If


            ' This rule sets both _hashole and _hasholevolume, while the rule after it sets only
            ' _hasholevolume.
            If arrRule.Contains("抹灰线单扣") Then
                _hashole = True
                _hasholevolume = True
            End If

            If arrRule.Contains("抹灰线分扣主墙洞口") Then
                _hasholevolume = True
            End If

            If arrRule.Contains("暗装配电箱凿墙") Then
                _hasholeyb = True
            End If

            If arrRule.Contains("收边线腰线腰线单扣") Then
                _hasholegc = True
            End If

            ' Whatever opening sources were enabled above are merged into colInterMCD. That
            ' collection feeds the side passes, CalcSubOverheightDoorWindowArea and
            ' GetTQIntersectArea.
            AddTwoCollection(_colHole, _colWallHole, tInterElem.colInterMCD)

            ' The YX and LJY parameter collections are copied into locals only under their rules,
            ' and only the second side pass receives them.
            If arrRule.Contains("优化窗台") Then
                tInterElem.colInterYX = colYX
                colYxParam1 = colYXParam
            End If

            If arrRule.Contains("") Then
                tInterElem.colInterLJY = colLJY
                colLJYParam1 = colLJYParam
            End If

            ' The landing collection is used only by the second side pass and by
            ' GetTQIntersectArea.
            If arrRule.Contains("扣楼梯休息平台") Then
                tInterElem.colInterStairsLanding = colStairsLanding
            End If

            ' The stairs collection is narrowed with FilterIntersectElement against curEle before
            ' use. Only a non-empty result raises ishasStairs.
            If arrRule.Contains("扣楼梯") Then
                tInterElem.colInterStairs = FilterIntersectElement(curEle, colStairs, True)
                If Not tInterElem.colInterStairs Is Nothing AndAlso tInterElem.colInterStairs.Count > 0 Then
                    ishasStairs = True

                End If
            End If

            If arrRule.Contains("") Then
                tInterElem.colInterYZZ = colYZZ
            End If

            ' Same pattern as stairs: the result is filtered against curEle, and a non-empty
            ' result switches the later calculation to the face-based branch.
            If arrRule.Contains("扣集水井") Then
                tInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If Not tInterElem.colInterJSJ Is Nothing AndAlso tInterElem.colInterJSJ.Count > 0 Then
                    ishasStairs = True

                End If
            End If

            If arrRule.Contains("扣遮挡") Then
                tInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not tInterElem.colInterZD Is Nothing AndAlso tInterElem.colInterZD.Count > 0 Then
                    ishasStairs = True

                End If
            End If


            If arrRule.Contains("扣阻燃带") Then
                tInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not tInterElem.colInterZM Is Nothing AndAlso tInterElem.colInterZM.Count > 0 Then
                    ishasStairs = True

                End If
            End If

            If arrRule.Contains("扣卡槽") Then
                tInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not tInterElem.colInterJCL Is Nothing AndAlso tInterElem.colInterJCL.Count > 0 Then
                    ishasStairs = True

                End If
            End If


            If arrRule.Contains("扣设备基础") Then
                tInterElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If Not tInterElem.colInterSBJC Is Nothing AndAlso tInterElem.colInterSBJC.Count > 0 Then
                    ishasStairs = True

                End If
            End If


            If arrRule.Contains("扣吗头砖") Then
                tInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not tInterElem.colInterMTJ Is Nothing AndAlso tInterElem.colInterMTJ.Count > 0 Then
                    ishasStairs = True

                End If
            End If

            ' Either of two rules loads the same DLJC collection.
            If arrRule.Contains("扣室内门") OrElse arrRule.Contains("扣室内窗") Then
                tInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not tInterElem.colInterDLJC Is Nothing AndAlso tInterElem.colInterDLJC.Count > 0 Then
                    ishasStairs = True

                End If
            End If


            ' Either of two rules loads the same TXJC collection.
            If arrRule.Contains("扣透心孔") OrElse arrRule.Contains("扣洞无底") Then
                tInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If Not tInterElem.colInterTXJC Is Nothing AndAlso tInterElem.colInterTXJC.Count > 0 Then
                    ishasStairs = True

                End If
            End If

            ' YZL, YZB and YZZ are assigned straight from the shared fields without filtering, and
            ' they do not touch ishasStairs.
            If arrRule.Contains("扣阳台柱") Then
                tInterElem.colInterYZL = colYZL
            End If

            ' Both this rule and the next copy into the same colInterYZQ target, so both sources
            ' end up in tInterElem.colInterYZQ.
            If arrRule.Contains("扣女儿墙") Then
                CopyCollection(colYZQ, tInterElem.colInterYZQ)
            End If

            If arrRule.Contains("扣女儿墙内V槽") Then
                CopyCollection(colYZNEQ, tInterElem.colInterYZQ)
            End If

            If arrRule.Contains("扣边包") Then
                tInterElem.colInterYZB = colYZB
            End If

            ' These collections are assigned unfiltered. Unlike YZL or YZB, however, a non-empty
            ' collection still raises ishasStairs.
            If arrRule.Contains("扣雨搭天沟") Then
                tInterElem.colInterYZYTB = colYZYTB
                If Not tInterElem.colInterYZYTB Is Nothing AndAlso tInterElem.colInterYZYTB.Count > 0 Then
                    ishasStairs = True

                End If
            End If

            If arrRule.Contains("扣卡台板") Then
                tInterElem.colInterYZKTB = colYZKTB
                If Not tInterElem.colInterYZKTB Is Nothing AndAlso tInterElem.colInterYZKTB.Count > 0 Then
                    ishasStairs = True

                End If
            End If

            If arrRule.Contains("扣柱后檐") Then
                tInterElem.colInterYZLT = colYZLT
                If Not tInterElem.colInterYZLT Is Nothing AndAlso tInterElem.colInterYZLT.Count > 0 Then
                    ishasStairs = True

                End If
            End If

            If arrRule.Contains("扣线盒") Then
                tInterElem.colInterLB = colLB
                If Not tInterElem.colInterLB Is Nothing AndAlso tInterElem.colInterLB.Count > 0 Then
                    ishasStairs = True

                End If
            End If

        End If

        ' Running totals in millimetres (lengths) or square millimetres (areas) for the
        ' length-times-height formulas. The ones passed to the side helpers receive their values
        ' there; every other one keeps its initial value.
        Dim isSucess As Boolean = False
        Dim length1 As Double = 0
        Dim length2 As Double
        Dim length_yfj As Double = 0
        Dim length2total As Double = 0
        Dim length4 As Double = 0
        Dim length4total As Double
        Dim formula1 As String = ""
        Dim length6 As Double = 0
        Dim length9 As Double = 0
        Dim length10 As Double = 0
        Dim length11 As Double = 0
        Dim length14 As Double = 0
        Dim length15 As Double = 0
        Dim length7 As Double = 0
        Dim length8 As Double = 0
        Dim coll2SideHoleObj As Collection = Nothing
        Dim length12 As Double = 0
        Dim length13 As Double = 0
        Dim length16 As Double = 0
        Dim length5 As Double = 0
        Dim length17 As Double = 0
        Dim length18 As Double = 0
        Dim length3 As Double
        Dim Volume As Double = 0
        Dim length19 As Double = 0
        Dim length20 As Double = 0
        Dim length21 As Double
        ' The two wall side outlines taken from wallSideObjs. If the collection is Nothing or does
        ' not hold exactly two items, both stay Nothing and both side passes are skipped.
        Dim condCurveSideObj As CadLib.GraphicsBlock = Nothing
        Dim condCurveSideObj2 As CadLib.GraphicsBlock = Nothing

        If Not wallSideObjs Is Nothing AndAlso wallSideObjs.Count = 2 Then
            condCurveSideObj = wallSideObjs.Item(1)

            '墙柜内壁面积点上去时为曲线，应该调整为矩形
            If TypeOf condCurveSideObj Is CadLib.PolyLineBlock AndAlso TypeOf curEle Is Wall Then
                ' Only a PolyLineBlock side on a Wall element is replaced. Any other side object
                ' goes through unchanged.
                condCurveSideObj = GetIntOutWallObj1(CType(curEle, Wall), condCurveSideObj)

            End If
            ' Volume holds the side outline's length from CalcLen, not a volume. It is later added
            ' to Volume2 and multiplied by a height.
            Volume = CDbl(CTDbl(condCurveSideObj.CalcLen()))
            ' First pass for this side. It receives _hashole and the length variables length16,
            ' length20, length9, length2, length7, length8, length4total, length13, length19,
            ' length_yfj, length4, length2total and length1, while the board, landing and
            ' parameter slots get Nothing.
            GetWallModuleGirderBoardAreaByEntity(curEle, isCalcGirder, isCalcColGirder, isCalcSolidGirder, _hashole, isCondition, CGCondition, cgHeight, condCurveSideObj, 1, colTWallObj, tInterElem.colInterYZL, tInterElem.colInterPole, tInterElem.colInterMCD, tInterElem.listInterRFQPole, tInterElem.colInterHJD, colgirderGirder1, tInterElem.listInterRFQGirder, length16, length20, Nothing, Nothing, Nothing, Nothing, coll2SideHoleObj, length9, length2, length7, length8, length4total, length13, length19, 0, 0, 0, 0, retMainBoardColl, length_yfj, tInterElem.colInterYZQ, length4, tInterElem.colInterYZB, length2total, length1, tInterElem.colInterYZZ)

            ' Second pass for the same side. It forces the flag in the fifth position to True,
            ' puts literal 0 in the slots the first pass filled, and instead passes length12,
            ' length3, length5 and length17 together with colBoard1, the landing collection and
            ' the YX/LJY parameters. Each total therefore comes from only one of the two passes.
            GetWallModuleGirderBoardAreaByEntity(curEle, isCalcGirder, isCalcColGirder, isCalcSolidGirder, True, isCondition, CGCondition, cgHeight, condCurveSideObj, 1, colTWallObj, tInterElem.colInterYZL, tInterElem.colInterPole, tInterElem.colInterMCD, tInterElem.listInterRFQPole, tInterElem.colInterHJD, colgirderGirder1, tInterElem.listInterRFQGirder, 0, 0, colBoard1, tInterElem.colInterStairsLanding, colYxParam1, colLJYParam1, coll2SideHoleObj, 0, 0, 0, 0, 0, 0, 0, length12, length3, length5, length17, retMainBoardColl, 0, tInterElem.colInterYZQ, 0, tInterElem.colInterYZB, 0, 0, tInterElem.colInterYZZ)

        End If
        ' Reset so that the second side's passes start with Nothing instead of the side-hole
        ' object left over from the first side.
        coll2SideHoleObj = Nothing
        Dim Volume2 As Double = 0

        If Not wallSideObjs Is Nothing AndAlso wallSideObjs.Count = 2 Then
            condCurveSideObj2 = wallSideObjs.Item(2)
            If TypeOf condCurveSideObj2 Is CadLib.PolyLineBlock AndAlso TypeOf curEle Is Wall Then
                condCurveSideObj2 = GetIntOutWallObj1(CType(curEle, Wall), condCurveSideObj2)
            End If
            ' Second side outline length, combined with Volume in every formula below.
            Volume2 = CDbl(CTDbl(condCurveSideObj2.CalcLen()))
            GetWallModuleGirderBoardAreaByEntity(curEle, isCalcGirder, isCalcColGirder, isCalcSolidGirder, _hashole, isCondition, CGCondition, cgHeight, condCurveSideObj2, 1, colTWallObj, tInterElem.colInterYZL, tInterElem.colInterPole, tInterElem.colInterMCD, tInterElem.listInterRFQPole, tInterElem.colInterHJD, colgirderGirder1, tInterElem.listInterRFQGirder, length16, length20, Nothing, Nothing, Nothing, Nothing, coll2SideHoleObj, length9, length2, length7, length8, length4total, length13, length19, 0, 0, 0, 0, retMainBoardColl, length_yfj, tInterElem.colInterYZQ, length4, tInterElem.colInterYZB, length2total, length1, tInterElem.colInterYZZ)

            GetWallModuleGirderBoardAreaByEntity(curEle, isCalcGirder, isCalcColGirder, isCalcSolidGirder, True, isCondition, CGCondition, cgHeight, condCurveSideObj2, 1, colTWallObj, tInterElem.colInterYZL, tInterElem.colInterPole, tInterElem.colInterMCD, tInterElem.listInterRFQPole, tInterElem.colInterHJD, colgirderGirder1, tInterElem.listInterRFQGirder, 0, 0, colBoard1, tInterElem.colInterStairsLanding, colYxParam1, colLJYParam1, coll2SideHoleObj, 0, 0, 0, 0, 0, 0, 0, length12, length3, length5, length17, retMainBoardColl, 0, tInterElem.colInterYZQ, 0, tInterElem.colInterYZB, 0, 0, tInterElem.colInterYZZ)

        End If
        formula1 = SimplifyFormula(formula1)
        ' The threshold is multiplied by 1000 twice, e.g. 0.5 becomes 500000. This matches mcdArea
        ' and mcdSideArea being divided by 1000 twice when they enter the result. Both areas and
        ' retMainBoardColl come from this call.
        CalcSubOverheightDoorWindowArea(tInterElem.colInterMCD, m_doc, m_app, curEle, CGCondition, mbHoleCondition * 1000 * 1000, mcdArea, mcdSideArea, retMainBoardColl)

        Dim dLength1 As Double = 0
        Dim dtColl1 As Collection = Nothing
        Dim dtColl2 As Collection = Nothing
        Dim dtColl3 As Collection = Nothing
        Dim lengthDT1 As Double = 0
        Dim lengthDT2 As Double = 0
        ' The DT length and DT areas are computed only under the _hasholeyb rule. The DT girder
        ' pass needs _hasholevolume as well, and it uses condition and the capped leftHeight.
        If _hasholeyb Then
            ' dLength1 is added to the side lengths before multiplying by height. dtColl1 and
            ' dtColl3 come out of this call and feed GetWallDTGirderAreaByEntity next.
            dLength1 = CalcDTLen(colTWallObj, tInterElem.colInterPole, tInterElem.listInterRFQPole, dtColl1, dtColl2, dtColl3, retMainBoardColl)
            If _hasholevolume Then
                GetWallDTGirderAreaByEntity(curEle, dtColl1, 1, colgirderGirder1, tInterElem.listInterRFQGirder, lengthDT2, colBoard1, Nothing, tInterElem.colInterPole, dtColl3, lengthDT1, length12, retMainBoardColl, length_yfj, tInterElem.colInterYZQ, length4, tInterElem.colInterYZB, length1, tInterElem.colInterYZZ, length2, tInterElem.colInterYZL, condition, leftHeight)
            End If
        End If
        ' Zeroes values whose rule is off, so they drop out of both formula and result.
        ' mcdSideArea needs _hasholegc, the DT values need _hasholeyb (and the DT areas also need
        ' _hasholevolume), and length19 needs _hashole.
        If Not _hasholegc Then
            mcdSideArea = 0
        End If
        If Not _hasholeyb Then
            dLength1 = 0
            lengthDT1 = 0
            lengthDT2 = 0
        End If
        If Not _hasholevolume Then
            lengthDT1 = 0
            lengthDT2 = 0
        End If
        If Not _hashole Then
            length19 = 0
        End If

        ' Called before the comparison below, which reads CGCondition, and before GetAddfloor,
        ' which reads ZJCCondition. It also receives zcHeight and the two condition collections.
        BaseGraphy.GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)

        ' A quantity is produced only when zcHeight is above CGCondition. Otherwise calcResult
        ' keeps whatever it held on entry, apart from what GetDedectionsCheckContent does at the
        ' end.
        If zcHeight > CGCondition Then
            If isWallAmountByHeight Then
                calcResult.remark &= "" & CTDbl(zcHeight) & ""
            End If
            Dim addFloorCount As Integer = 0
            If ZJCCondition > 0 Then
                ' The height handed to GetAddfloor is capped at cgHeight. Example: zcHeight 4500
                ' with cgHeight 3000 passes 3000.
                calcResult.remark &= GetAddfloor(CInt(If(zcHeight > cgHeight, cgHeight, zcHeight)), CInt(CGCondition), ZJCCondition, CGAddFloormode, addFloorCount) & ""
                calcResult.characteristic = characteristic & "" & addFloorCount & ""
            End If
            ' Three paths. A non-rectangular wall uses clipped faces and GetTQIntersectArea. A
            ' rectangular wall without any of the flagged intersections uses side length times
            ' height. A rectangular wall with them uses length times height minus
            ' GetTQIntersectArea deductions.
            If Not isRectWall Then
                Dim cutSolid As Solid = curSolid
                ' The plane's origin height is converted from millimetres to Revit feet by
                ' dividing by 304.8. Example: zcDownHeight 0 and cgHeight 3000 give z ≈ 9.843 ft.
                Dim topPlane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, -1), New XYZ(0, 0, (zcDownHeight + cgHeight) / 304.8))
                Dim sideFaces As List(Of Face) = colFace
                Dim dtFaces As List(Of Face) = colDtFace
                Dim sideArea As Double = 0
                ' CutWithHalfSpace keeps the part of the solid on the side the plane normal points
                ' to. With the normal (0,0,-1) it keeps what lies below the top height.
                cutSolid = BooleanOperationsUtils.CutWithHalfSpace(cutSolid, topPlane)
                Dim newSideFaces As New List(Of Face)
                ' Each original side face is replaced by the parts of it that GetNeedDedctionFace1
                ' finds on the clipped solid. Face.Area is in square feet, so multiplying by
                ' 0.3048 twice gives square metres (10 ft² ≈ 0.929 m²).
                For Each srcFace As Face In sideFaces
                    For Each needFace As Face In GetNeedDedctionFace1(srcFace, cutSolid)
                        sideArea += needFace.Area * 0.3048 * 0.3048
                        newSideFaces.Add(needFace)
                    Next
                Next
                sideFaces = newSideFaces
                Dim newDtFaces As New List(Of Face)
                ' The DT faces are clipped the same way, but in this mode they do not count toward
                ' sideArea.
                For Each srcFace As Face In dtFaces
                    For Each needFace As Face In GetNeedDedctionFace1(srcFace, cutSolid)
                        newDtFaces.Add(needFace)
                    Next
                Next
                dtFaces = newDtFaces
                ' In "按梁板" mode a second cut removes everything below zcDownHeight + CGCondition
                ' (normal (0,0,1) keeps the upper part). sideArea is then rebuilt from the
                ' twice-clipped side faces plus the DT faces.
                If CGAreamode = "按梁板" Then
                    sideArea = 0
                    Dim bottomPlane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                    ' The bottom cut is skipped when the solid is Nothing. GetNeedDedctionFace1 is
                    ' then still called with that solid.
                    If Not cutSolid Is Nothing Then
                        cutSolid = BooleanOperationsUtils.CutWithHalfSpace(cutSolid, bottomPlane)
                    End If
                    newSideFaces = New List(Of Face)
                    For Each srcFace As Face In sideFaces
                        For Each needFace As Face In GetNeedDedctionFace1(srcFace, cutSolid)
                            sideArea += needFace.Area * 0.3048 * 0.3048
                            newSideFaces.Add(needFace)
                        Next
                    Next
                    sideFaces = newSideFaces
                    newDtFaces = New List(Of Face)
                    For Each srcFace As Face In dtFaces
                        For Each needFace As Face In GetNeedDedctionFace1(srcFace, cutSolid)
                            sideArea += needFace.Area * 0.3048 * 0.3048
                            newDtFaces.Add(needFace)
                        Next
                    Next
                    dtFaces = newDtFaces
                End If
                ' The MCD side area is measured on the clipped solid only under _hasholegc. It is
                ' listed in the formula in both result branches below.
                Dim wallMcdSideArea As Double = 0
                If _hasholegc Then
                    wallMcdSideArea = GetTWallMCDSideArea(cutSolid, colMCD)
                End If
                ' Every deduction area used below comes from this call on the clipped solid, the
                ' clipped faces and the filled tInterElem.
                Dim moduleInfo As WallClass.TWallModuleInfo = GetTQIntersectArea(cutSolid, isCalcGirder, isCalcColGirder, isCalcSolidGirder, _hashole, sideFaces, _hasholeyb, dtFaces, _hasholevolume, tInterElem, retMainBoardColl, calcItem)
                If CGAreamode = "" Then
                    ' IIf evaluates both of its arguments, so the sum is always computed. dtArea
                    ' is zero unless _hasholeyb is set.
                    Dim dtArea As Double = CDbl(IIf(_hasholeyb, dtFaces.Sum(Function(fa) fa.Area) * 0.3048 * 0.3048, 0))
                    ' With a positive polygonWallArea, that area counts twice (once per side), and
                    ' the clipped faces are not used. Otherwise the summed clipped side faces
                    ' supply the gross area.
                    If polygonWallArea > 0 Then
                        calcResult.formula = "" & CTDbl(polygonWallArea) & "" & CTDbl(dtArea - moduleInfo.interMCDModule)
                        calcResult.result = polygonWallArea * 2 + dtArea - moduleInfo.interMCDModule
                    Else
                        Dim faceArea As Double = sideFaces.Sum(Function(fa) fa.Area) * 0.3048 * 0.3048
                        calcResult.formula = "" & CTDbl(faceArea) & "" & CTDbl(dtArea - moduleInfo.interMCDModule)
                        calcResult.result = faceArea + dtArea - moduleInfo.interMCDModule
                    End If
                    calcResult.formula &= "" & CTDbl(wallMcdSideArea) & "" & CTDbl(moduleInfo.interYZZModule) & "" & CTDbl(moduleInfo.interYZLModule) & "" & CTDbl(moduleInfo.interYZQModule) & "" & CTDbl(moduleInfo.interYZNEQModule) & "" & CTDbl(moduleInfo.interYZBModule) & "" & CTDbl(moduleInfo.interYZYTBModule) & "" & CTDbl(moduleInfo.interYZKTBModule) & "" & CTDbl(moduleInfo.interYZLTModule) & "" & CTDbl(moduleInfo.interZDModule) & "" & CTDbl(moduleInfo.interZMModule) & "" & CTDbl(moduleInfo.interJSJModule) & "" & CTDbl(moduleInfo.interJCLModule) & "" & CTDbl(moduleInfo.interMTJModule) & "" & CTDbl(moduleInfo.interSBJCModule) & "" & CTDbl(moduleInfo.interTXJCModule) & "" & CTDbl(moduleInfo.interDLJCModule) & "" & CTDbl(moduleInfo.interPoleModule) & "" & CTDbl(moduleInfo.InterRFQPoleModule) & "" & CTDbl(moduleInfo.interHJDModule) & "" & CTDbl(moduleInfo.interTWallModule) & "" & CTDbl(moduleInfo.interGirderModule) & "" & CTDbl(moduleInfo.InterRFQGirderModule) & "" & CTDbl(moduleInfo.interBoardModule) & "" & CTDbl(moduleInfo.interStairsModule) & "" & CTDbl(moduleInfo.interStairsLandingModule) & "" & CTDbl(moduleInfo.interYXModule) & "" & CTDbl(moduleInfo.interLJYModule) & "" & CTDbl(moduleInfo.interLBModule)
                    ' All intersection deductions from moduleInfo are subtracted together. Every
                    ' value is in square metres at this point.
                    calcResult.result -= (moduleInfo.interYZZModule + moduleInfo.interYZLModule + moduleInfo.interYZQModule + moduleInfo.interYZNEQModule + moduleInfo.interYZBModule + moduleInfo.interYZYTBModule + moduleInfo.interYZKTBModule + moduleInfo.interYZLTModule + moduleInfo.interZDModule + moduleInfo.interZMModule + moduleInfo.interJCLModule + moduleInfo.interJSJModule + moduleInfo.interMTJModule + moduleInfo.interSBJCModule + moduleInfo.interDLJCModule + moduleInfo.interTXJCModule + moduleInfo.interPoleModule + moduleInfo.InterRFQPoleModule + moduleInfo.interHJDModule + moduleInfo.interTWallModule + moduleInfo.interGirderModule + moduleInfo.InterRFQGirderModule + moduleInfo.interBoardModule + moduleInfo.interStairsModule + moduleInfo.interStairsLandingModule + moduleInfo.interYXModule + moduleInfo.interLJYModule + moduleInfo.interLBModule)
                Else
                    ' In this branch, DT area only counts when positive, and only then is the MCD
                    ' deduction taken from it. A zero DT area gives 0 instead of a negative value.
                    Dim dtArea As Double = CDbl(IIf(_hasholeyb, dtFaces.Sum(Function(fa) fa.Area) * 0.3048 * 0.3048, 0))
                    If dtArea > 0 Then
                        dtArea -= moduleInfo.interMCDModule
                    Else
                        dtArea = 0
                    End If
                    ' With exactly two side faces, sideArea is used; otherwise the clipped face
                    ' areas are summed.
                    If colFace.Count = 2 Then
                        calcResult.formula = "" & CTDbl(sideArea) & "" & CTDbl(dtArea)
                        calcResult.result = sideArea + dtArea
                    Else
                        ' Used when colFace does not hold exactly two faces. The area is resummed
                        ' from the clipped side faces, so DT faces are not included here even in
                        ' "按梁板" mode.
                        Dim faceArea As Double = sideFaces.Sum(Function(fa) fa.Area) * 0.3048 * 0.3048
                        calcResult.formula = "" & CTDbl(faceArea) & "" & CTDbl(dtArea)
                        calcResult.result = faceArea + dtArea
                    End If
                    calcResult.formula &= "" & CTDbl(wallMcdSideArea) & "" & CTDbl(moduleInfo.interYZZModule) & "" & CTDbl(moduleInfo.interYZLModule) & "" & CTDbl(moduleInfo.interYZQModule) & "" & CTDbl(moduleInfo.interYZNEQModule) & "" & CTDbl(moduleInfo.interYZBModule) & "" & CTDbl(moduleInfo.interYZYTBModule) & "" & CTDbl(moduleInfo.interYZKTBModule) & "" & CTDbl(moduleInfo.interYZLTModule) & "" & CTDbl(moduleInfo.interZDModule) & "" & CTDbl(moduleInfo.interZMModule) & "" & CTDbl(moduleInfo.interJSJModule) & "" & CTDbl(moduleInfo.interJCLModule) & "" & CTDbl(moduleInfo.interMTJModule) & "" & CTDbl(moduleInfo.interSBJCModule) & "" & CTDbl(moduleInfo.interTXJCModule) & "" & CTDbl(moduleInfo.interDLJCModule) & "" & CTDbl(moduleInfo.interPoleModule) & "" & CTDbl(moduleInfo.InterRFQPoleModule) & "" & CTDbl(moduleInfo.interHJDModule) & "" & CTDbl(moduleInfo.interTWallModule) & "" & CTDbl(moduleInfo.interGirderModule) & "" & CTDbl(moduleInfo.InterRFQGirderModule) & "" & CTDbl(moduleInfo.interBoardModule) & "" & CTDbl(moduleInfo.interStairsModule) & "" & CTDbl(moduleInfo.interStairsLandingModule) & "" & CTDbl(moduleInfo.interYXModule) & "" & CTDbl(moduleInfo.interLJYModule) & "" & CTDbl(moduleInfo.interLBModule)
                    ' Same deductions as the first branch, with wallMcdSideArea also subtracted in
                    ' this one.
                    calcResult.result -= (moduleInfo.interYZZModule + moduleInfo.interYZLModule + moduleInfo.interYZQModule + moduleInfo.interYZNEQModule + moduleInfo.interYZBModule + moduleInfo.interYZYTBModule + moduleInfo.interYZKTBModule + moduleInfo.interYZLTModule + moduleInfo.interZDModule + moduleInfo.interZMModule + moduleInfo.interJCLModule + moduleInfo.interJSJModule + moduleInfo.interMTJModule + moduleInfo.interSBJCModule + moduleInfo.interDLJCModule + moduleInfo.interTXJCModule + moduleInfo.interPoleModule + moduleInfo.InterRFQPoleModule + moduleInfo.interHJDModule + moduleInfo.interTWallModule + moduleInfo.interGirderModule + moduleInfo.InterRFQGirderModule + moduleInfo.interBoardModule + moduleInfo.interStairsModule + moduleInfo.interStairsLandingModule + moduleInfo.interYXModule + moduleInfo.interLJYModule + moduleInfo.interLBModule + wallMcdSideArea)
                End If
            ElseIf Not ishasStairs Then
                ' Rectangular wall with no flagged intersections. The clipped rectangle faces
                ' below only feed GetTQIntersectArea, while the result itself uses lengths times
                ' height.
                Dim rectSolid As Solid = curSolid
                Dim rectFaces As List(Of Face) = colFace
                Dim rectArea As Double = 0
                Dim rectTopPlane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, -1), New XYZ(0, 0, (zcDownHeight + cgHeight) / 304.8))
                ' Same top cut as the non-rectangular path, keeping the part below zcDownHeight +
                ' cgHeight.
                rectSolid = BooleanOperationsUtils.CutWithHalfSpace(rectSolid, rectTopPlane)
                Dim newRectFaces As New List(Of Face)
                For Each srcFace As Face In rectFaces
                    For Each needFace As Face In GetNeedDedctionFace1(srcFace, rectSolid)
                        rectArea += needFace.Area * 0.3048 * 0.3048
                        newRectFaces.Add(needFace)
                    Next
                Next
                rectFaces = newRectFaces
                If CGAreamode = "按梁板" Then
                    ' Same bottom cut at zcDownHeight + CGCondition, applied only in "按梁板" mode
                    ' and only to a non-Nothing solid.
                    Dim rectBottomPlane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                    If Not rectSolid Is Nothing Then
                        rectSolid = BooleanOperationsUtils.CutWithHalfSpace(rectSolid, rectBottomPlane)
                    End If
                    newRectFaces = New List(Of Face)
                    For Each srcFace As Face In rectFaces
                        For Each needFace As Face In GetNeedDedctionFace1(srcFace, rectSolid)
                            rectArea = needFace.Area * 0.3048 * 0.3048
                            newRectFaces.Add(needFace)
                        Next
                    Next
                    rectFaces = newRectFaces
                End If
                ' This GetTQIntersectArea overload takes the pole, T-wall, girder and board
                ' collections and the length13, length12 and length16 variables directly. No
                ' TWallModuleInfo is read from it here.
                GetTQIntersectArea(rectSolid, isCalcGirder, isCalcColGirder, isCalcSolidGirder, _hashole, rectFaces, tInterElem.colInterPole, tInterElem.listInterRFQPole, colTWallObj, colgirderGirder1, colgirderGirder2, tInterElem.listInterRFQGirder, length16, colBoard1, colBoard2, length13, length12, calcItem)
                ' Chooses between the two formula/result variants by comparing downHeight -
                ' CGCondition with zcDownHeight. The formulas list the same terms in millimetres
                ' converted to metres or square metres.
                If downHeight - CGCondition > zcDownHeight Then
                    If isSucess Then
                        calcResult.formula = "" & CTDbl(Volume / 1000 + Volume2 / 1000) & "" & CTDbl(length10 / 1000 + length11 / 1000) & "" & CTDbl(length14 / 1000 + length15 / 1000) & "" & CTDbl(dLength1 / 1000) & "" & CTDbl(length6 / 1000) & "" & CTDbl(length21 / 1000) & "" & CTDbl(leftHeight / 1000) & "" & CTDbl(condition / 1000) & "" & CTDbl(mcdArea / 1000 / 1000) & "" & CTDbl(mcdSideArea / 1000 / 1000) & "" & CTDbl(length1 / 1000 / 1000) & "" & CTDbl(length2 / 1000 / 1000) & "" & CTDbl(length_yfj / 1000 / 1000) & "" & CTDbl(length2total / 1000 / 1000) & "" & CTDbl(length4 / 1000 / 1000) & "" & CTDbl(length4total / 1000 / 1000) & "" & CTDbl(length7 / 1000 / 1000) & "" & CTDbl(length8 / 1000 / 1000) & "" & CTDbl(length9 / 1000 / 1000) & "" & CTDbl(lengthDT1 / 1000 / 1000) & "" & CTDbl(lengthDT2 / 1000 / 1000) & "" & CTDbl(length19 / 1000 / 1000) & "" & CTDbl(length20 / 1000 / 1000) & "" & CTDbl(length13 / 1000 / 1000) & "" & CTDbl(length16 / 1000 / 1000) & "" & CTDbl(length12 / 1000 / 1000) & "" & CTDbl(length3 / 1000 / 1000) & "" & CTDbl(length5 / 1000 / 1000) & "" & CTDbl(length18 / 1000 / 1000) & "" & CTDbl(length17 / 1000 / 1000)
                    Else
                        calcResult.formula = "" & CTDbl(Volume / 1000 + Volume2 / 1000) & "" & CTDbl(length10 / 1000 + length11 / 1000) & "" & CTDbl(length14 / 1000 + length15 / 1000) & "" & CTDbl(length6 / 1000) & "" & CTDbl(dLength1 / 1000) & "" & CTDbl(length21 / 1000) & "" & CTDbl(leftHeight / 1000) & "" & CTDbl(condition / 1000) & "" & CTDbl(mcdArea / 1000 / 1000) & "" & CTDbl(mcdSideArea / 1000 / 1000) & "" & CTDbl(length1 / 1000 / 1000) & "" & CTDbl(length2 / 1000 / 1000) & "" & CTDbl(length_yfj / 1000 / 1000) & "" & CTDbl(length2total / 1000 / 1000) & "" & CTDbl(length4 / 1000 / 1000) & "" & CTDbl(length4total / 1000 / 1000) & "" & CTDbl(length7 / 1000 / 1000) & "" & CTDbl(length8 / 1000 / 1000) & "" & CTDbl(length9 / 1000 / 1000) & "" & CTDbl(lengthDT1 / 1000 / 1000) & "" & CTDbl(lengthDT2 / 1000 / 1000) & "" & CTDbl(length19 / 1000 / 1000) & "" & CTDbl(length20 / 1000 / 1000) & "" & CTDbl(length13 / 1000 / 1000) & "" & CTDbl(length16 / 1000 / 1000) & "" & CTDbl(length12 / 1000 / 1000) & "" & CTDbl(length3 / 1000 / 1000) & "" & CTDbl(length5 / 1000 / 1000) & "" & CTDbl(length18 / 1000 / 1000) & "" & CTDbl(length17 / 1000 / 1000)
                    End If
                    ' Lengths are summed, multiplied by the height span, then scaled from mm² to
                    ' m², and the separately computed areas are subtracted afterwards. Example:
                    ' Volume 4000, Volume2 4000, other lengths 0, leftHeight 2800, condition 0
                    ' give 8000 × 2800 / 1e6 = 22.4 m² before area deductions. mcdArea is doubled
                    ' because both faces are opened.
                    calcResult.result = ((Volume + Volume2 - (length10 + length11 + length14 + length15) + dLength1 - length6 - length21 * 2) * (leftHeight - condition) - mcdArea * 2 + mcdSideArea) / 1000 / 1000 - length1 / 1000 / 1000 - length2 / 1000 / 1000 - length_yfj / 1000 / 1000 - length2total / 1000 / 1000 - length4 / 1000 / 1000 - length4total / 1000 / 1000 - length7 / 1000 / 1000 - length8 / 1000 / 1000 - length9 / 1000 / 1000 - lengthDT1 / 1000 / 1000 - lengthDT2 / 1000 / 1000 - length19 / 1000 / 1000 - length20 / 1000 / 1000 - length13 / 1000 / 1000 - length16 / 1000 / 1000 - length12 / 1000 / 1000 - length3 / 1000 / 1000 - length5 / 1000 / 1000 - length17 / 1000 / 1000 - length18 / 1000 / 1000
                Else
                    If isSucess Then
                        calcResult.formula = "" & CTDbl(Volume / 1000 + Volume2 / 1000) & "" & CTDbl(length10 / 1000 + length11 / 1000) & "" & CTDbl(length14 / 1000 + length15 / 1000) & "" & CTDbl(dLength1 / 1000) & "" & CTDbl(length6 / 1000) & "" & CTDbl(length21 / 1000) & "" & CTDbl(leftHeight / 1000) & "" & CTDbl(condition / 1000) & "" & CTDbl(mcdArea / 1000 / 1000) & "" & CTDbl(mcdSideArea / 1000 / 1000) & "" & CTDbl(length1 / 1000 / 1000) & "" & CTDbl(length2 / 1000 / 1000) & "" & CTDbl(length_yfj / 1000 / 1000) & "" & CTDbl(length2total / 1000 / 1000) & "" & CTDbl(length4 / 1000 / 1000) & "" & CTDbl(length4total / 1000 / 1000) & "" & CTDbl(length7 / 1000 / 1000) & "" & CTDbl(length8 / 1000 / 1000) & "" & CTDbl(length9 / 1000 / 1000) & "" & CTDbl(lengthDT1 / 1000 / 1000) & "" & CTDbl(lengthDT2 / 1000 / 1000) & "" & CTDbl(length19 / 1000 / 1000) & "" & CTDbl(length20 / 1000 / 1000) & "" & CTDbl(length13 / 1000 / 1000) & "" & CTDbl(length16 / 1000 / 1000) & "" & CTDbl(length12 / 1000 / 1000) & "" & CTDbl(length3 / 1000 / 1000) & "" & CTDbl(length5 / 1000 / 1000) & "" & CTDbl(length18 / 1000 / 1000) & "" & CTDbl(length17 / 1000 / 1000)
                    Else
                        calcResult.formula = "" & CTDbl(Volume / 1000 + Volume2 / 1000) & "" & CTDbl(length10 / 1000 + length11 / 1000) & "" & CTDbl(length14 / 1000 + length15 / 1000) & "" & CTDbl(dLength1 / 1000) & "" & CTDbl(length6 / 1000) & "" & CTDbl(length21 / 1000) & "" & CTDbl(leftHeight / 1000) & "" & CTDbl(condition / 1000) & "" & CTDbl(mcdArea / 1000 / 1000) & "" & CTDbl(mcdSideArea / 1000 / 1000) & "" & CTDbl(length1 / 1000 / 1000) & "" & CTDbl(length2 / 1000 / 1000) & "" & CTDbl(length_yfj / 1000 / 1000) & "" & CTDbl(length2total / 1000 / 1000) & "" & CTDbl(length4 / 1000 / 1000) & "" & CTDbl(length4total / 1000 / 1000) & "" & CTDbl(length7 / 1000 / 1000) & "" & CTDbl(length8 / 1000 / 1000) & "" & CTDbl(length9 / 1000 / 1000) & "" & CTDbl(lengthDT1 / 1000 / 1000) & "" & CTDbl(lengthDT2 / 1000 / 1000) & "" & CTDbl(length19 / 1000 / 1000) & "" & CTDbl(length20 / 1000 / 1000) & "" & CTDbl(length13 / 1000 / 1000) & "" & CTDbl(length16 / 1000 / 1000) & "" & CTDbl(length12 / 1000 / 1000) & "" & CTDbl(length3 / 1000 / 1000) & "" & CTDbl(length5 / 1000 / 1000) & "" & CTDbl(length18 / 1000 / 1000) & "" & CTDbl(length17 / 1000 / 1000)
                    End If
                    calcResult.result = ((Volume + Volume2 - (length10 + length11 + length14 + length15) + dLength1 - length6 - length21 * 2) * (leftHeight - condition) - mcdArea * 2 + mcdSideArea) / 1000 / 1000 - length1 / 1000 / 1000 - length2 / 1000 / 1000 - length_yfj / 1000 / 1000 - length2total / 1000 / 1000 - length4 / 1000 / 1000 - length4total / 1000 / 1000 - length7 / 1000 / 1000 - length8 / 1000 / 1000 - length9 / 1000 / 1000 - lengthDT1 / 1000 / 1000 - lengthDT2 / 1000 / 1000 - length19 / 1000 / 1000 - length20 / 1000 / 1000 - length13 / 1000 / 1000 - length16 / 1000 / 1000 - length12 / 1000 / 1000 - length3 / 1000 / 1000 - length5 / 1000 / 1000 - length17 / 1000 / 1000 - length18 / 1000 / 1000
                End If
            Else
                ' Rectangular wall with at least one flagged intersection. It clips the solid like
                ' the other paths and subtracts the module deductions from a length-times-height
                ' base.
                Dim stairSolid As Solid = curSolid
                Dim stairTopPlane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, -1), New XYZ(0, 0, (zcDownHeight + cgHeight) / 304.8))
                Dim stairFaces As List(Of Face) = colFace
                Dim stairArea As Double = 0
                stairSolid = BooleanOperationsUtils.CutWithHalfSpace(stairSolid, stairTopPlane)
                Dim newStairFaces As New List(Of Face)
                For Each srcFace As Face In stairFaces
                    For Each needFace As Face In GetNeedDedctionFace1(srcFace, stairSolid)
                        stairArea += needFace.Area * 0.3048 * 0.3048
                        newStairFaces.Add(needFace)
                    Next
                Next
                stairFaces = newStairFaces
                ' Unlike the non-rectangular path, this path clips the DT faces after the top cut
                ' and accumulates stairDtArea. Neither stairArea nor stairDtArea appears in the
                ' result below.
                Dim stairDtFaces As List(Of Face) = colDtFace
                Dim stairDtArea As Double = 0
                Dim newStairDtFaces As New List(Of Face)
                For Each srcFace As Face In stairDtFaces
                    For Each needFace As Face In GetNeedDedctionFace1(srcFace, stairSolid)
                        stairDtArea += needFace.Area * 0.3048 * 0.3048
                        newStairDtFaces.Add(needFace)
                    Next
                Next
                stairDtFaces = newStairDtFaces
                ' In "按梁板" mode, both accumulated areas restart at zero and are rebuilt from faces
                ' clipped by the extra bottom cut.
                If CGAreamode = "按梁板" Then
                    stairArea = 0
                    Dim stairBottomPlane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                    If Not stairSolid Is Nothing Then
                        stairSolid = BooleanOperationsUtils.CutWithHalfSpace(stairSolid, stairBottomPlane)
                    End If
                    newStairFaces = New List(Of Face)
                    For Each srcFace As Face In stairFaces
                        For Each needFace As Face In GetNeedDedctionFace1(srcFace, stairSolid)
                            stairArea += needFace.Area * 0.3048 * 0.3048
                            newStairFaces.Add(needFace)
                        Next
                    Next
                    stairFaces = newStairFaces
                    stairDtArea = 0
                    newStairDtFaces = New List(Of Face)
                    For Each srcFace As Face In stairDtFaces
                        For Each needFace As Face In GetNeedDedctionFace1(srcFace, stairSolid)
                            stairDtArea += needFace.Area * 0.3048 * 0.3048
                            newStairDtFaces.Add(needFace)
                        Next
                    Next
                    stairDtFaces = newStairDtFaces
                End If
                ' Deductions come from the face-based overload with the fully clipped solid and
                ' faces.
                Dim stairModuleInfo As WallClass.TWallModuleInfo = GetTQIntersectArea(stairSolid, isCalcGirder, isCalcColGirder, isCalcSolidGirder, _hashole, stairFaces, _hasholeyb, stairDtFaces, _hasholevolume, tInterElem, retMainBoardColl, calcItem)
                Dim stairMcdSideArea As Double = 0
                If _hasholegc Then
                    stairMcdSideArea = GetTWallMCDSideArea(stairSolid, colMCD)
                End If
                ' dLength1 is recomputed from the number of clipped DT faces times ply, replacing
                ' any CalcDTLen value. Example: 2 faces with ply 200 give 400 mm.
                dLength1 = stairDtFaces.Count * ply
                calcResult.formula = "" & CTDbl(Volume / 1000 + Volume2 / 1000) & "" & CTDbl(dLength1 / 1000) & "" & CTDbl(leftHeight / 1000) & "" & CTDbl(condition / 1000) & "" & CTDbl(stairMcdSideArea) & "" & CTDbl(stairModuleInfo.interYZZModule) & "" & CTDbl(stairModuleInfo.interYZLModule) & "" & CTDbl(stairModuleInfo.interYZQModule) & "" & CTDbl(stairModuleInfo.interYZNEQModule) & "" & CTDbl(stairModuleInfo.interYZBModule) & "" & CTDbl(stairModuleInfo.interYZYTBModule) & "" & CTDbl(stairModuleInfo.interYZKTBModule) & "" & CTDbl(stairModuleInfo.interYZLTModule) & "" & CTDbl(stairModuleInfo.interZDModule) & "" & CTDbl(stairModuleInfo.interZMModule) & "" & CTDbl(stairModuleInfo.interJSJModule) & "" & CTDbl(stairModuleInfo.interJCLModule) & "" & CTDbl(stairModuleInfo.interMTJModule) & "" & CTDbl(stairModuleInfo.interSBJCModule) & "" & CTDbl(stairModuleInfo.interTXJCModule) & "" & CTDbl(stairModuleInfo.interDLJCModule) & "" & CTDbl(stairModuleInfo.interPoleModule) & "" & CTDbl(stairModuleInfo.InterRFQPoleModule) & "" & CTDbl(stairModuleInfo.interHJDModule) & "" & CTDbl(stairModuleInfo.interTWallModule) & "" & CTDbl(stairModuleInfo.interGirderModule) & "" & CTDbl(stairModuleInfo.InterRFQGirderModule) & "" & CTDbl(stairModuleInfo.interBoardModule) & "" & CTDbl(stairModuleInfo.interStairsModule) & "" & CTDbl(stairModuleInfo.interStairsLandingModule) & "" & CTDbl(stairModuleInfo.interMCDModule) & "" & CTDbl(stairModuleInfo.interYXModule) & "" & CTDbl(stairModuleInfo.interLBModule) & "" & CTDbl(stairModuleInfo.interLJYModule)
                ' Base area is (side lengths + dLength1) × (leftHeight − condition) in mm²,
                ' converted to m². Example: (4000 + 4000 + 400) × 2800 / 1e6 = 23.52 m², then
                ' module deductions are subtracted and stairMcdSideArea is added back.
                calcResult.result = (Volume + Volume2 + dLength1) * (leftHeight - condition) / 1000 / 1000 - (stairModuleInfo.interYZZModule + stairModuleInfo.interYZLModule + stairModuleInfo.interJCLModule + stairModuleInfo.interJSJModule + stairModuleInfo.interMTJModule + stairModuleInfo.interSBJCModule + stairModuleInfo.interDLJCModule + stairModuleInfo.interTXJCModule + stairModuleInfo.interYZQModule + stairModuleInfo.interYZNEQModule + stairModuleInfo.interYZBModule + stairModuleInfo.interYZYTBModule + stairModuleInfo.interYZKTBModule + stairModuleInfo.interYZLTModule + stairModuleInfo.interZDModule + stairModuleInfo.interZMModule + stairModuleInfo.interPoleModule + stairModuleInfo.InterRFQPoleModule + stairModuleInfo.interHJDModule + stairModuleInfo.interTWallModule + stairModuleInfo.interGirderModule + stairModuleInfo.InterRFQGirderModule + stairModuleInfo.interBoardModule + stairModuleInfo.interStairsModule + stairModuleInfo.interStairsLandingModule + stairModuleInfo.interMCDModule + stairModuleInfo.interYXModule + stairModuleInfo.interLJYModule + stairModuleInfo.interLBModule) + stairMcdSideArea
            End If
            ' With CGSplitmode "按梁板", the whole result is multiplied by addFloorCount. That count
            ' is 0 when ZJCCondition was not positive, which gives a result of 0.
            If CGSplitmode = "按梁板" Then
                calcResult.formula = "" & calcResult.formula & "" & addFloorCount
                calcResult.result *= addFloorCount
            End If
        End If

        ' Runs on every call, including when zcHeight did not exceed CGCondition. It receives the
        ' original colFace, every main board entry collected above and the current calcResult.
        GetDedectionsCheckContent(colFace, retMainBoardColl, ElevationLib.MemoryProperDataClass.CurType, calcItem, calcResult)

    End Sub

#End Region


End Class
