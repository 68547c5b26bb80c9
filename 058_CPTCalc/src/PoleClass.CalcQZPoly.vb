' Computes the quantity results for one pole element, curEle, for every calculation key that is
' both defined for the current type and applied. Each result is filed under its key in two
' parallel collections, resultCol and resultQDCol. Shared inputs are gathered once before the key
' loop: the element's solids and their union, the face set, the plan area and perimeter, the
' scaled thickness bounds, the method modes for both sides and one characteristic string. A Select
' Case then routes each key to one of the CalcQZPoly* or CalcPoleCGModule* helpers, or to a direct
' value, filling dResult and dResultQD. When isQDDERule is True, both collections are
' post-processed at the end in a fixed order.
Imports System.Data.Common
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI

Imports Autodesk.Revit.UI.Selection
Imports GraphicsMathLib
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.UI.Events
Imports CadLib

Imports ElevationLib
Imports CptLib

Imports ComponentLib

Imports System.Windows.Forms
Imports BaseControlLib

Imports System.Windows
Imports System.Data.SqlClient
Imports SqlDB

Imports CommonLib

Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid

Imports System.Linq
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Columns
Imports ComponentProper
Imports CommonLib.EnumClass
Imports System.Data.SQLite
Imports ReportCommonLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Many class-level fields are read rather than passed, among them curEle, zcHeight,
    ''' zcHeightQD, zcUpHeight, zcUpHeightQD, isQDDERule, CGCondition and the col* element
    ''' collections, so they must hold the current pole's values before this runs. boardPly is
    ''' forwarded only to CalcQZPolyCGVol for the CalcTiBanVol key. Both result collections are
    ''' local, so their only consumers are the post-processing calls at the end.
    ''' </summary>
    Private Sub CalcQZPoly(boardPly As Double, boardVol As Double, boardArea As Double)
        ' xgAreaObj may be Nothing. The CalcTfBoardPloyHeight key is skipped in that case, while
        ' the volume helpers receive the value as it is.
        Dim xgAreaObj As CadLib.GraphicsBlock = GetXGAreaObj(curEle)
        ' The solids are read at Fine detail. The separate array is kept alongside the union
        ' because the CalcLBTermination key filters the individual solids by graphics style, while
        ' the union feeds the geometric helpers.
        Dim m_solids As Solid() = ComponentLib.CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        ' Every geometric helper in the loop works on this single merged solid rather than on the
        ' separate pieces, so overlapping pieces are not counted twice by them.
        Dim unionSolid As Solid = Intersect.GetUnionSolid(m_solids)
        ' These faces come from the union solid and are handed unchanged to every surface-area and
        ' CG helper below.
        Dim listPoleMoudle As FaceArray = GetPoleMoudle(unionSolid)

        ' CalcCoverLB is called once per pole with False as its second argument, before any key is
        ' processed.
        Dim lbValues = CalcCoverLB(curEle, False)

        ' For slanted poles the precomputed SlantedPoleArea is used instead of measuring
        ' CurGraphy, so the area comes from the same source as the perimeter chosen below.
        Dim graphyArea = 0.0
        If Slanted = True Then
            graphyArea = SlantedPoleArea
        Else
            graphyArea = CurGraphy.CalcArea()
        End If

        ' The perimeter follows the same Slanted switch as the area, so a slanted pole never mixes
        ' a measured area with a stored perimeter or the reverse.
        Dim graphyPerimeter = 0.0

        If Slanted = True Then
            graphyPerimeter = SlantedPolePerimeter
        Else
            graphyPerimeter = CurGraphy.CalcLen()
        End If

        ' qdMin and qdMax are passed only to the surface-area and CG helpers. Their equality is
        ' part of the test that lets one computation serve both collections.
        Dim qdMin = 0.0
        Dim qdMax = 0.0
        Dim info_qd = PubModule.PlateThicknessCalcCondition

        ' When the thickness condition is configured, GetConditionValue fills both bounds.
        ' Otherwise both get Integer.MaxValue, which makes qdMin equal qdMax, so thickness never
        ' forces the two-call branches in that case.
        If floorParam.calcCondition.Contains(PubModule.PlateThicknessCalcCondition) Then
            GetConditionValue(info_qd, qdMin, qdMax)
        Else
            qdMin = Integer.MaxValue
            qdMax = Integer.MaxValue
        End If

        ' Both bounds are scaled by 1,000,000 in Double arithmetic, so 0.12 becomes 120000. The
        ' Integer.MaxValue fallback becomes about 2.147e15 without overflow because the variables
        ' are Double.
        qdMin = qdMin * 1000 * 1000
        qdMax = qdMax * 1000 * 1000

        Dim colLJYByVol As Collection

        ' colLJYByVol is derived from colLJY against the union solid and passed to every area
        ' helper. In the branches without isQDDERule it is used only when the rule list contains
        ' CalcLJY.
        colLJYByVol = GetLJYParam(curEle, unionSolid, colLJY)

        ' tqdType and tqdKind start at -1 and the names start empty, so whatever GetTQD leaves
        ' unset reaches AddTQDCharacteristic and AddTQDRemark with these defaults.
        Dim tqdType As Integer = -1
        Dim tqdKind As Integer = -1
        Dim mtrName As String = String.Empty
        Dim mtrSymbol As String = ""
        GetTQD(curEle, PubModule.CalcMaterialParamName, tqdType, tqdKind, mtrName, mtrSymbol)
        ' bMs is derived from the material name only, and then travels with the type and kind into
        ' both the characteristic and the volume remark.
        Dim bMs = IsMs(mtrName)

        ' classCounts fixes the order in which keys are processed. A key that is applied but
        ' missing from classCounts produces nothing.
        Dim classCounts = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)

        ' resultCol and resultQDCol are keyed by calculation key. VB Collection.Add throws on a
        ' duplicate key, so each key may appear only once in classCounts.
        Dim resultCol As New Collection
        Dim resultQDCol As New Collection

        ' pjName is the current type again and is used only to look up the user-defined rule lists
        ' per key.
        Dim pjName = ElevationLib.MemoryProperDataClass.CurType
        Dim curstr = ""

        ' appliedCounts is read once and acts purely as a filter inside the loop.
        Dim appliedCounts = GetAppliedCountItem()

        ' Each of the four modes, volume, area, up-volume and up-area, is fetched here from
        ' GetMethodValue for the resultCol side.
        Dim vMethod = GetMethodValue(PubModule.CalcVolumn)
        Dim vAreaMethod = GetMethodValue(PubModule.CalcArea)
        Dim vUpMethod = GetMethodValue(PubModule.CalcUpVolumn)
        Dim areaUpMethod = GetMethodValue(PubModule.CalcUpArea)

        ' The same four modes are fetched again from GetMethodQDValue for the resultQDCol side.
        ' The branches compare .mode values pairwise to decide whether one computation can serve
        ' both sides.
        Dim vQDMethod = GetMethodQDValue(PubModule.CalcVolumn)
        Dim vQDAreaMethod = GetMethodQDValue(PubModule.CalcArea)
        Dim vQDUpMethod = GetMethodQDValue(PubModule.CalcUpVolumn)
        Dim areaQDUpMethod = GetMethodQDValue(PubModule.CalcUpArea)

        ' vCharacteristic is built once, in a fixed order: element properties, TQD data, the
        ' category of the element's type, the module marker, the perimeter, the pole height, and
        ' then the annotation. Every CalcResult in the loop starts from this same string, so its
        ' text does not depend on the key.
        Dim vCharacteristic = ""

        AddCharacteristic(curEle, vCharacteristic)

        AddTQDCharacteristic(tqdType, tqdKind, bMs, mtrSymbol, vCharacteristic)
        ' The category is read from the element's type, obtained through GetTypeId, and not from
        ' the instance, so all poles of one type share it.
        Dim polecategory = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId()), PubModule.CalcCategoryName, m_doc)
        AddCharacteristic(PubModule.CalcCategoryName, polecategory, vCharacteristic)

        AddCharacteristic(PubModule.CalcStr, PubModule.CalcPoleModule, vCharacteristic)
        ' Perimeter and pole height are divided by 1000 before formatting, so a perimeter of 2400
        ' appears as 2.4.
        AddCharacteristic(PubModule.CalcPerimeter, CTDbl(graphyPerimeter / 1000), vCharacteristic)
        AddCharacteristic(PubModule.CalcPoleHeight, CTDbl(zcHeight / 1000), vCharacteristic)

        ' The annotation is appended last, after the numeric entries, so it ends the
        ' characteristic text.
        AddAnnotation(curEle, vCharacteristic)

        For Each curkey As String In classCounts
            ' Keys that are not applied are skipped before any result object is created, so
            ' GetRemark is not called for them.
            If appliedCounts.Contains(curkey) = False Then Continue For

            ' col is a fresh collection per key. It is passed only to GetDedectionsCheckContent
            ' and CalcPoleCGModule and is never stored in a result collection.
            Dim col As New Collection

            ' Both results start with the same characteristic and key-specific remark. dResultQD
            ' only matters where the two sides can end up with different values.
            Dim dResult As New CalcResult With {.characteristic = vCharacteristic, .remark = GetRemark(curEle, curValue.cptClass, curkey)}
            Dim dResultQD As New CalcResult With {.characteristic = vCharacteristic, .remark = GetRemark(curEle, curValue.cptClass, curkey)}

            Select Case curkey
                ' Height needs no rule split, so the same dResult object goes to both collections.
                ' The height is divided by 1000, so 4500 becomes 4.5.
                Case PubModule.CalcHeight
                    dResult.formula = PubModule.CalcFrmCalcHeight & CTDbl(height / 1000)
                    dResult.result = height / 1000
                    resultCol.Add(dResult, curkey)
                    resultQDCol.Add(dResult, curkey)
                ' The plan area is divided by 1000 twice, so 360000 becomes 0.36, and the same
                ' result is again stored on both sides.
                Case PubModule.CalcSurfaceArea
                    dResult.formula = PubModule.CalcFrmCalcSurfaceArea & CTDbl(graphyArea / 1000 / 1000)
                    dResult.result = graphyArea / 1000 / 1000
                    resultCol.Add(dResult, curkey)
                    resultQDCol.Add(dResult, curkey)
                ' Only solids whose graphics style is named PubModule.CalcLBInPolyBox are summed.
                ' A solid whose style element is Nothing fails the IsNot test and is skipped
                ' without error.
                Case PubModule.CalcLBTermination
                    Dim volume As Double = 0
                    For Each sld As Solid In m_solids
                        Dim styleId As GraphicsStyle = m_doc.GetElement(sld.GraphicsStyleId)
                        If styleId IsNot Nothing AndAlso styleId.Name = PubModule.CalcLBInPolyBox Then '判断体积显示样式是否为偏移框内的体积名字为偏移框内体积
                            ' Revit reports volume in cubic feet, and multiplying by 304.8 three
                            ' times gives cubic millimetres. For example, 1 cubic foot becomes
                            ' 28316846.592 and, after the three divisions by 1000 below, 0.0283.
                            volume += sld.Volume * 304.8 * 304.8 * 304.8
                        End If
                    Next
                    ' Unlike the height and area keys, the formula here is only the number, with
                    ' no prefix text.
                    dResult.formula = CTDbl(volume / 1000 / 1000 / 1000)
                    dResult.result = volume / 1000 / 1000 / 1000
                    ' formula and result are set before the deduction call so that it works on the
                    ' full summed volume. The same dResult is then stored on both sides.
                    GetDedectionsCheckContent(curEle, col, ElevationLib.MemoryProperDataClass.CurType, curkey, dResult) '扣减计算
                    resultCol.Add(dResult, curkey)
                    resultQDCol.Add(dResult, curkey)
                Case PubModule.CalcTfBoardPloyHeight
                    ' Without the area object nothing is recorded for this key, in either
                    ' collection, because Continue For skips the Add calls.
                    If xgAreaObj Is Nothing Then
                        Continue For
                    End If
                    dResult.formula = CTDbl(height / 1000)
                    dResult.result = height / 1000
                    resultCol.Add(dResult, curkey)
                    resultQDCol.Add(dResult, curkey)

                ' CalcQZPolyVol takes a height and a rule list but no thickness bound or mode, so
                ' equal heights alone decide whether one call can serve both sides.
                Case PubModule.CalcQZVolumn

                    ' AddTQDRemark receives both result objects, so the type, kind and material
                    ' data reach both sides' remarks.
                    AddTQDRemark(tqdType, tqdKind, bMs, mtrSymbol, dResult, dResultQD)

                    dResult.remark = volRemark
                    dResultQD.remark = volRemark
                    ' When isQDDERule is False, this key adds nothing to either collection.
                    If isQDDERule = True Then
                        Dim minRuleCol As ArrayList = Nothing
                        Dim maxRuleCol As ArrayList = Nothing
                        ' This GetUserDefineRule overload fills separate minimum and maximum rule
                        ' lists. minRuleCol is paired with zcHeight for resultCol, and maxRuleCol
                        ' with zcHeightQD for resultQDCol.
                        If GetUserDefineRule(pjName, curkey, minRuleCol, maxRuleCol) = True Then
                            ' With equal heights, one computation with minRuleCol is stored on
                            ' both sides, so maxRuleCol is not consulted at all in this branch.
                            If zcHeight = zcHeightQD Then
                                CalcQZPolyVol(curEle, unionSolid, graphyArea, zcHeight, minRuleCol,
                                              xgAreaObj, dResult, curkey)
                                resultCol.Add(dResult, curkey)
                                resultQDCol.Add(dResult, curkey)
                            Else
                                ' With different heights, each side is computed separately and
                                ' stored on its own side.
                                CalcQZPolyVol(curEle, unionSolid, graphyArea, zcHeight, minRuleCol,
                                              xgAreaObj, dResult, curkey)

                                CalcQZPolyVol(curEle, unionSolid, graphyArea, zcHeightQD, maxRuleCol,
                                              xgAreaObj, dResultQD, curkey)

                                resultCol.Add(dResult, curkey)
                                resultQDCol.Add(dResultQD, curkey)
                            End If
                        Else

                            ' When no user rule is found, both sides are still computed, each with
                            ' whatever GetUserDefineRule left in its list. Both lists start as
                            ' Nothing.
                            CalcQZPolyVol(curEle, unionSolid, graphyArea, zcHeight, minRuleCol,
                                          xgAreaObj, dResult, curkey)
                            CalcQZPolyVol(curEle, unionSolid, graphyArea, zcHeightQD, maxRuleCol,
                                          xgAreaObj, dResultQD, curkey)

                            resultCol.Add(dResult, curkey)
                            resultQDCol.Add(dResultQD, curkey)
                        End If
                    End If

                ' For height-dependent volume, the remark is replaced by templeteRemark plus a
                ' line break when one exists, before the height note is appended to it.
                Case PubModule.CalcQZHeightVolumn
                    If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                        dResult.remark = templeteRemark & vbCrLf
                        dResultQD.remark = templeteRemark & vbCrLf
                    End If
                    Dim upheight = zcUpHeight
                    Dim downheight = zcDownHeight
                    Dim delta = upheight - downheight

                    ' The height note is appended per side only when counting by height is on and
                    ' that side's height exceeds CGCondition. For example, with CGCondition 3600 a
                    ' height of 3900 adds the note, while 3600 does not.
                    If isPoleAmountByHeight = True AndAlso zcHeight > CGCondition Then
                        dResult.remark += PubModule.CalcPoleHeight1 & CTDbl(zcHeight) & PubModule.CalcHeight1
                    End If

                    ' The resultQDCol side tests its own zcHeightQD, so one side can carry the
                    ' note while the other does not.
                    If isPoleAmountByHeight = True AndAlso zcHeightQD > CGCondition Then
                        dResultQD.remark += PubModule.CalcPoleHeight1 & CTDbl(zcHeightQD) & PubModule.CalcHeight1
                    End If

                    ' From here on the logic matches the CalcQZVolumn key: one shared call when
                    ' the heights match, two separate calls otherwise, and nothing stored when
                    ' isQDDERule is False.
                    If isQDDERule = True Then
                        Dim minRuleCol As ArrayList = Nothing
                        Dim maxRuleCol As ArrayList = Nothing

                        If GetUserDefineRule(pjName, curkey, minRuleCol, maxRuleCol) = True Then
                            If zcHeight = zcHeightQD Then
                                CalcQZPolyVol(curEle, unionSolid, graphyArea, zcHeight, minRuleCol,
                                              xgAreaObj, dResult, curkey)
                                resultCol.Add(dResult, curkey)
                                resultQDCol.Add(dResult, curkey)
                            Else
                                CalcQZPolyVol(curEle, unionSolid, graphyArea, zcHeight, minRuleCol,
                                              xgAreaObj, dResult, curkey)
                                CalcQZPolyVol(curEle, unionSolid, graphyArea, zcHeightQD, maxRuleCol,
                                              xgAreaObj, dResultQD, curkey)

                                resultCol.Add(dResult, curkey)
                                resultQDCol.Add(dResultQD, curkey)
                            End If
                        Else

                            CalcQZPolyVol(curEle, unionSolid, graphyArea, zcHeight, minRuleCol,
                                          xgAreaObj, dResult, curkey)

                            CalcQZPolyVol(curEle, unionSolid, graphyArea, zcHeightQD, maxRuleCol,
                                          xgAreaObj, dResultQD, curkey)

                            resultCol.Add(dResult, curkey)
                            resultQDCol.Add(dResultQD, curkey)
                        End If
                    End If

                ' Surface area starts with the same remark and height-note handling as
                ' height-dependent volume.
                Case PubModule.CalcQZSurfaceArea
                    If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                        dResult.remark = templeteRemark & vbCrLf
                        dResultQD.remark = templeteRemark & vbCrLf
                    End If

                    Dim upheight = zcUpHeight
                    Dim downheight = zcDownHeight
                    Dim delta = upheight - downheight

                    If isPoleAmountByHeight = True AndAlso zcHeight > CGCondition Then
                        dResult.remark += PubModule.CalcPoleHeight1 & CTDbl(zcHeight) & PubModule.CalcHeight1
                    End If

                    If isPoleAmountByHeight = True AndAlso zcHeightQD > CGCondition Then
                        dResultQD.remark += PubModule.CalcPoleHeight1 & CTDbl(zcHeightQD) & PubModule.CalcHeight1
                    End If

                    If isQDDERule = True Then
                        Dim minRuleCol As ArrayList = Nothing
                        Dim maxRuleCol As ArrayList = Nothing

                        ' Unlike the volume keys, CalcQZPolyArea also takes a thickness bound, so
                        ' sharing one result needs qdMin = qdMax as well as equal heights.
                        If GetUserDefineRule(pjName, curkey, minRuleCol, maxRuleCol) = True Then
                            If zcHeight = zcHeightQD AndAlso qdMin = qdMax Then
                                ' The resultCol side uses zcHeight, minRuleCol and qdMin; the
                                ' resultQDCol side uses zcHeightQD, maxRuleCol and qdMax. The
                                ' perimeter, faces and colLJYByVol are the same for both.
                                CalcQZPolyArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter, zcHeight, minRuleCol,
                                 qdMin, colLJYByVol, dResult, curkey)
                                resultCol.Add(dResult, curkey)
                                resultQDCol.Add(dResult, curkey)
                            Else
                                CalcQZPolyArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter, zcHeight, minRuleCol,
                                qdMin, colLJYByVol, dResult, curkey)

                                CalcQZPolyArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter, zcHeightQD, maxRuleCol,
                                 qdMax, colLJYByVol, dResultQD, curkey)

                                resultCol.Add(dResult, curkey)
                                resultQDCol.Add(dResultQD, curkey)
                            End If
                        Else

                            ' Without a user rule, both sides are computed even when their inputs
                            ' are equal.
                            CalcQZPolyArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter, zcHeight, minRuleCol,
                             qdMin, colLJYByVol, dResult, curkey)

                            CalcQZPolyArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter, zcHeightQD, maxRuleCol,
                             qdMax, colLJYByVol, dResultQD, curkey)

                            resultCol.Add(dResult, curkey)
                            resultQDCol.Add(dResultQD, curkey)
                        End If
                    End If

                ' CG height also passes the upper height and three method modes. Sharing one
                ' result therefore needs equal heights, equal up-volume, up-area and volume modes
                ' on both sides, and qdMin = qdMax. This key adds nothing when isQDDERule is
                ' False.
                Case PubModule.CalcCGHeight
                    If isQDDERule = True Then
                        Dim minRuleCol As ArrayList = Nothing
                        Dim maxRuleCol As ArrayList = Nothing

                        If GetUserDefineRule(pjName, curkey, minRuleCol, maxRuleCol) = True Then
                            If zcHeight = zcHeightQD AndAlso vUpMethod.mode = vQDUpMethod.mode AndAlso
                                    areaUpMethod.mode = areaQDUpMethod.mode AndAlso vMethod.mode = vQDMethod.mode AndAlso
                                    qdMin = qdMax Then
                                ' The resultCol side takes zcUpHeight with the GetMethodValue
                                ' modes, while the resultQDCol side below takes zcUpHeightQD with
                                ' the GetMethodQDValue modes. vCharacteristic is passed to both
                                ' calls.
                                CalcQZPolyCGArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter, zcHeight, zcUpHeight, minRuleCol,
                            vUpMethod, areaUpMethod, vMethod,
                            qdMin, colLJYByVol, dResult, curkey, vCharacteristic)
                                resultCol.Add(dResult, curkey)
                                resultQDCol.Add(dResult, curkey)
                            Else
                                CalcQZPolyCGArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter, zcHeight, zcUpHeight, minRuleCol,
                            vUpMethod, areaUpMethod, vMethod,
                            qdMin, colLJYByVol, dResult, curkey, vCharacteristic)

                                CalcQZPolyCGArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter, zcHeightQD, zcUpHeightQD, maxRuleCol,
                            vQDUpMethod, areaQDUpMethod, vQDMethod,
                            qdMax, colLJYByVol, dResultQD, curkey, vCharacteristic)

                                resultCol.Add(dResult, curkey)
                                resultQDCol.Add(dResultQD, curkey)
                            End If
                        Else
                            CalcQZPolyCGArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter, zcHeight, zcUpHeight, minRuleCol,
                            vUpMethod, areaUpMethod, vMethod,
                            qdMin, colLJYByVol, dResult, curkey, vCharacteristic)

                            CalcQZPolyCGArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter, zcHeightQD, zcUpHeightQD, maxRuleCol,
                            vQDUpMethod, areaQDUpMethod, vQDMethod,
                            qdMax, colLJYByVol, dResultQD, curkey, vCharacteristic)

                            resultCol.Add(dResult, curkey)
                            resultQDCol.Add(dResultQD, curkey)
                        End If

                    End If
                ' When the current rule name does not contain CalcColumCover and CGCondition is 0,
                ' AddResult stores the plain result with no per-height breakdown, whichever rule
                ' mode is active.
                Case PubModule.CalcLB
                    If PubModule.curCalcRuleName.Contains(PubModule.CalcColumCover) = False AndAlso CGCondition = 0 Then
                        AddResult(resultCol, resultQDCol, dResult, curkey)
                    Else
                        ' groupcol and groupcolQD hold one result per configured height entry,
                        ' keyed by that entry's type string. Each group collection itself becomes
                        ' the value stored under curkey.
                        Dim groupcol As New Collection
                        Dim groupcolQD As New Collection
                        If isQDDERule = True Then
                            Dim minRuleCol As ArrayList = Nothing
                            Dim maxRuleCol As ArrayList = Nothing
                            If GetUserDefineRule(pjName, curkey, minRuleCol, maxRuleCol) = True Then
                                ' The equality test is the same as for CG height, but here it
                                ' decides only whether the two height loops may share one cache,
                                ' since each loop computes its own results.
                                If zcHeight = zcHeightQD AndAlso vUpMethod.mode = vQDUpMethod.mode AndAlso
                                    areaUpMethod.mode = areaQDUpMethod.mode AndAlso vMethod.mode = vQDMethod.mode AndAlso
                                    qdMin = qdMax Then
                                    ' GetItemAddValue returns two flat lists, yscol and yxcol, of
                                    ' height and type pairs: each odd position holds a height and
                                    ' the next position holds its type key. Both lists are used
                                    ' without a Nothing check, so the call must supply both.
                                    Dim yscol As Collection = Nothing
                                    Dim yxcol As Collection = Nothing
                                    GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, curkey, PubModule.CalcPoleHeight, yscol, yxcol)

                                    ' colqz caches one result per height value, so a repeated
                                    ' height is copied instead of recomputed. In this branch both
                                    ' sides' inputs are equal, so the yxcol loop shares the cache
                                    ' and reuses yscol results for matching heights.
                                    Dim colqz As New Collection
                                    If yscol.Count > 0 Then
                                        ' Collection indices start at 1 and the loop steps by 2.
                                        ' For example, a yscol of 3.6, "A", 4.5, "B" visits i = 1
                                        ' and i = 3, and 3.6 is scaled to a heightnum of 3600.
                                        For i As Integer = 1 To yscol.Count Step 2
                                            Dim oldstrType = yscol(i + 1)
                                            If colqz.Contains(yscol(i)) = True Then
                                                ' A cached hit is read with the key converted by
                                                ' CStr, because Collection keys are strings. The
                                                ' entry is then stored in the group under this
                                                ' pair's own type, so two types with the same height
                                                ' each get an entry.
                                                dResultQD = colqz(CStr(yscol(i))).Copy()
                                                groupcolQD.Add(dResultQD.Copy(), oldstrType)
                                            Else
                                                Dim heightnum As Double = yscol(i) * 1000
                                                ' CalcQZPolyCGYSArea writes into the working
                                                ' dResultQD, which is reused on every iteration.
                                                ' That is why both the group and the cache receive
                                                ' Copy() of it rather than the working object.
                                                CalcQZPolyCGYSArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter,
                                            zcHeight, minRuleCol, heightnum,
                                            vUpMethod, areaUpMethod, vMethod,
                                            qdMin, colLJYByVol, dResultQD, curkey, vCharacteristic)
                                                groupcolQD.Add(dResultQD.Copy(), oldstrType)
                                                colqz.Add(dResultQD.Copy(), yscol(i))
                                            End If
                                        Next
                                    End If

                                    ' The yxcol loop uses the max-side inputs (zcHeightQD,
                                    ' maxRuleCol, qdMax and the GetMethodQDValue modes) and writes
                                    ' into dResult.
                                    If yxcol.Count > 0 Then
                                        For i As Integer = 1 To yxcol.Count Step 2
                                            Dim oldstrType = yxcol(i + 1)
                                            If colqz.Contains(yxcol(i)) = True Then
                                                dResult = colqz(CStr(yxcol(i))).Copy()
                                                groupcol.Add(dResult.Copy(), oldstrType)
                                            Else
                                                Dim heightnum As Double = yxcol(i) * 1000
                                                CalcQZPolyCGYSArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter,
                                            zcHeightQD, maxRuleCol, heightnum,
                                             vQDUpMethod, areaQDUpMethod, vQDMethod,
                                            qdMax, colLJYByVol, dResult, curkey, vCharacteristic)
                                                groupcol.Add(dResult.Copy(), oldstrType)
                                                colqz.Add(dResult.Copy(), yxcol(i))
                                            End If
                                        Next
                                    End If

                                    ' The group built from yscol with min-side inputs goes to
                                    ' resultCol, and the group built from yxcol with max-side
                                    ' inputs goes to resultQDCol.
                                    resultCol.Add(groupcolQD, curkey)
                                    resultQDCol.Add(groupcol, curkey)

                                Else
                                    ' The inputs differ between the sides here, so the yxcol loop
                                    ' below keeps its own cache, colqz1. Sharing colqz would hand
                                    ' min-side results to the max side whenever the heights
                                    ' coincide.
                                    Dim yscol As Collection = Nothing
                                    Dim yxcol As Collection = Nothing

                                    GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, curkey, PubModule.CalcPoleHeight, yscol, yxcol)

                                    Dim colqz As New Collection
                                    If yscol.Count > 0 Then
                                        For i As Integer = 1 To yscol.Count Step 2
                                            Dim oldstrType = yscol(i + 1)
                                            If colqz.Contains(yscol(i)) = True Then
                                                dResultQD = colqz(CStr(yscol(i))).Copy()
                                                groupcolQD.Add(dResultQD.Copy(), oldstrType)
                                            Else
                                                Dim heightnum As Double = yscol(i) * 1000
                                                CalcQZPolyCGYSArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter,
                                            zcHeight, minRuleCol, heightnum,
                                            vUpMethod, areaUpMethod, vMethod,
                                            qdMin, colLJYByVol, dResultQD, curkey, vCharacteristic)
                                                groupcolQD.Add(dResultQD.Copy(), oldstrType)
                                                colqz.Add(dResultQD.Copy(), yscol(i))
                                            End If
                                        Next
                                    End If

                                    Dim colqz1 As New Collection
                                    ' colqz1 is filled only by yxcol heights, so a yxcol height
                                    ' that also appears in yscol is still computed with max-side
                                    ' inputs.
                                    If yxcol.Count > 0 Then
                                        For i As Integer = 1 To yxcol.Count Step 2
                                            Dim oldstrType = yxcol(i + 1)
                                            If colqz1.Contains(yxcol(i)) = True Then
                                                dResult = colqz1(CStr(yxcol(i))).Copy()
                                                groupcol.Add(dResult.Copy(), oldstrType)
                                            Else
                                                Dim heightnum As Double = yxcol(i) * 1000
                                                CalcQZPolyCGYSArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter,
                                            zcHeightQD, maxRuleCol, heightnum,
                                             vQDUpMethod, areaQDUpMethod, vQDMethod,
                                            qdMax, colLJYByVol, dResult, curkey, vCharacteristic)
                                                groupcol.Add(dResult.Copy(), oldstrType)
                                                colqz1.Add(dResult.Copy(), yxcol(i))
                                            End If
                                        Next
                                    End If
                                    resultCol.Add(groupcolQD, curkey)
                                    resultQDCol.Add(groupcol, curkey)
                                End If
                            Else
                                ' When no user rule is found, the per-height computation is the
                                ' same as in the unequal case, using the rule lists as
                                ' GetUserDefineRule left them.
                                Dim yscol As Collection = Nothing
                                Dim yxcol As Collection = Nothing
                                GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, curkey, PubModule.CalcPoleHeight, yscol, yxcol)
                                Dim colqz As New Collection
                                If yscol.Count > 0 Then
                                    For i As Integer = 1 To yscol.Count Step 2
                                        Dim oldstrType = yscol(i + 1)
                                        If colqz.Contains(yscol(i)) = True Then
                                            dResultQD = colqz(CStr(yscol(i))).Copy()
                                            groupcolQD.Add(dResultQD.Copy(), oldstrType)
                                        Else
                                            Dim heightnum As Double = yscol(i) * 1000
                                            CalcQZPolyCGYSArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter,
                                            zcHeight, minRuleCol, heightnum,
                                            vUpMethod, areaUpMethod, vMethod,
                                            qdMin, colLJYByVol, dResultQD, curkey, vCharacteristic)
                                            groupcolQD.Add(dResultQD.Copy(), oldstrType)
                                            colqz.Add(dResultQD.Copy(), yscol(i))
                                        End If
                                    Next
                                End If

                                Dim colqz1 As New Collection
                                If yxcol.Count > 0 Then
                                    For i As Integer = 1 To yxcol.Count Step 2
                                        Dim oldstrType = yxcol(i + 1)
                                        If colqz1.Contains(yxcol(i)) = True Then
                                            dResult = colqz1(CStr(yxcol(i))).Copy()
                                            groupcol.Add(dResult.Copy(), oldstrType)
                                        Else
                                            Dim heightnum As Double = yxcol(i) * 1000
                                            CalcQZPolyCGYSArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter,
                                          zcHeightQD, maxRuleCol, heightnum,
                                           vQDUpMethod, areaQDUpMethod, vQDMethod,
                                          qdMax, colLJYByVol, dResult, curkey, vCharacteristic)
                                            groupcol.Add(dResult.Copy(), oldstrType)
                                            colqz1.Add(dResult.Copy(), yxcol(i))
                                        End If
                                    Next
                                End If

                                resultCol.Add(groupcolQD, curkey)
                                resultQDCol.Add(groupcol, curkey)
                            End If
                        Else
                            ' When isQDDERule is False and the up-volume mode is CalcModeNone,
                            ' only the plain result is stored.
                            If vUpMethod.mode = PubModule.CalcModeNone Then
                                AddResult(resultCol, resultQDCol, dResult, curkey)
                            Else
                                Dim qdHeight As Double = 0
                                ' qdAddCol and deAddCol use the same height and type pair layout
                                ' as yscol. They come from GetQDAddValue and from the overload of
                                ' GetItemAddValue that returns a single collection.
                                Dim qdAddCol As Collection = GetQDAddValue(ElevationLib.MemoryProperDataClass.CurType, curkey, PubModule.CalcPoleHeight)
                                Dim deHeight As Double = 0
                                Dim deAddCol As Collection = GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, curkey, PubModule.CalcPoleHeight)
                                ' This overload returns a single rule list, which decides which
                                ' element groups are placed in interElem. Only the CalcZM and
                                ' CalcZD groups are filtered against curEle, and only a non-empty
                                ' filtered result sets hasInter; the other groups are passed whole
                                ' and never affect hasInter.
                                Dim ruleCol As ArrayList = GetUserDefineRule(pjName, curkey)
                                Dim interElem As New PoleAreaInterElem
                                Dim hasInter As Boolean = False
                                Dim ljyCol As Collection = Nothing
                                If ruleCol IsNot Nothing AndAlso ruleCol.Count > 0 Then
                                    If ruleCol.Contains(PubModule.CalcZM) Then
                                        interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                        If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                                            hasInter = True
                                        End If
                                    End If
                                    If ruleCol.Contains(PubModule.CalcZD) Then
                                        interElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                                        If interElem.colInterZD IsNot Nothing AndAlso interElem.colInterZD.Count > 0 Then
                                            hasInter = True
                                        End If
                                    End If
                                    ' For CalcPole and CalcGirder, two collections are set on
                                    ' interElem from the class fields, one of them the RFQ list.
                                    If ruleCol.Contains(PubModule.CalcPole) Then
                                        interElem.colInterPole = colPole
                                        interElem.listInterRFQPole = colRFQPole
                                    End If
                                    If ruleCol.Contains(PubModule.CalcTWall) Then
                                        interElem.colInterTWall = colTwall
                                    End If
                                    If ruleCol.Contains(PubModule.CalcGirder) Then
                                        interElem.colInterGirder = colGirder
                                        interElem.listInterRFQGirder = colRFQGirder
                                    End If
                                    If ruleCol.Contains(PubModule.CalcBoard) Then
                                        interElem.colInterBoard = colFloor
                                    End If
                                    If ruleCol.Contains(PubModule.CalcStairsLanding) Then
                                        interElem.colInterStairsLanding = colStairsLanding
                                    End If
                                    If ruleCol.Contains(PubModule.CalcJCL) Then
                                        interElem.colInterJCL = colJCL
                                    End If
                                    ' ljyCol stays Nothing unless CalcLJY is in the rule list, so
                                    ' the helper receives colLJYByVol only when it is requested.
                                    ' An empty or missing rule list leaves interElem with only its
                                    ' defaults.
                                    If ruleCol.Contains(PubModule.CalcLJY) Then
                                        ljyCol = colLJYByVol
                                        interElem.colInterLJY = colLJY
                                    End If
                                End If

                                ' colcg caches results by the raw height value. A height that is
                                ' not below zcHeight is neither computed nor cached, so its type
                                ' gets no entry in groupcol.
                                Dim colcg As New Collection
                                If qdAddCol.Count > 0 Then
                                    For i As Integer = 1 To qdAddCol.Count Step 2
                                        If colcg.Contains(qdAddCol(i)) = True Then
                                            dResult = colcg(qdAddCol(i)).Copy()
                                            groupcol.Add(dResult.Copy(), qdAddCol(i + 1))
                                        Else
                                            qdHeight = qdAddCol(i) * 1000
                                            ' Only heights below the pole height are evaluated.
                                            ' For example, with a zcHeight of 4500, a configured
                                            ' 3.6 (3600) is computed and a configured 5.0 (5000)
                                            ' is skipped.
                                            If zcHeight > qdHeight Then
                                                ' formula and result are reset to the perimeter
                                                ' before each call because dResult still holds the
                                                ' previous iteration's values. True is passed as the
                                                ' fourth argument in every call here.
                                                dResult.formula = PubModule.CalcFrmCalcPerimeter & CTDbl(graphyPerimeter / 1000)
                                                dResult.result = graphyPerimeter / 1000
                                                CalcPoleCGModule(curEle, unionSolid, listPoleMoudle, True, hasInter, qdHeight, qdMin,
                                                    areaUpMethod.mode, vMethod.mode, vUpMethod.mode, interElem, ljyCol, curkey, dResult, col, vCharacteristic)
                                                groupcol.Add(dResult.Copy(), qdAddCol(i + 1))
                                                colcg.Add(dResult.Copy(), qdAddCol(i))
                                            End If
                                        End If
                                    Next
                                End If

                                ' The deAddCol loop has no cache, so repeated heights are
                                ' recomputed. Like the qdAddCol loop, it passes qdMin and the
                                ' resultCol-side modes, and it writes into dResultQD.
                                If deAddCol.Count > 0 Then
                                    For i As Integer = 1 To deAddCol.Count Step 2
                                        deHeight = deAddCol(i) * 1000
                                        If zcHeight > deHeight Then
                                            dResultQD.formula = PubModule.CalcFrmCalcPerimeter & CTDbl(graphyPerimeter / 1000)
                                            dResultQD.result = graphyPerimeter / 1000
                                            CalcPoleCGModule(curEle, unionSolid, listPoleMoudle, True, hasInter, deHeight, qdMin,
                                                areaUpMethod.mode, vMethod.mode, vUpMethod.mode, interElem, ljyCol, curkey, dResultQD, col, vCharacteristic)
                                            groupcolQD.Add(dResultQD.Copy(), deAddCol(i + 1))
                                        End If
                                    Next
                                End If

                                ' This AddResult overload receives both groups: groupcolQD, filled
                                ' from deAddCol, and groupcol, filled from qdAddCol.
                                AddResult(resultCol, resultQDCol, groupcolQD, groupcol, curkey)
                            End If
                        End If
                    End If
                ' Column cover has the same structure as CalcLB, but its per-height results come
                ' from CalcQZPolyCGYXArea and, without isQDDERule, from CalcPoleCGModule1.
                Case PubModule.CalcCGColumCover
                    If PubModule.curCalcRuleName.Contains(PubModule.CalcColumCover) = False AndAlso CGCondition = 0 Then
                        AddResult(resultCol, resultQDCol, dResult, curkey)
                    Else
                        Dim groupcol As New Collection
                        Dim groupcolQD As New Collection
                        If isQDDERule = True Then
                            Dim minRuleCol As ArrayList = Nothing
                            Dim maxRuleCol As ArrayList = Nothing
                            If GetUserDefineRule(pjName, curkey, minRuleCol, maxRuleCol) = True Then
                                If zcHeight = zcHeightQD AndAlso vUpMethod.mode = vQDUpMethod.mode AndAlso
                                    areaUpMethod.mode = areaQDUpMethod.mode AndAlso vMethod.mode = vQDMethod.mode AndAlso
                                    qdMin = qdMax Then
                                    Dim yscol As Collection = Nothing
                                    Dim yxcol As Collection = Nothing
                                    GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, curkey, PubModule.CalcPoleHeight, yscol, yxcol)

                                    Dim colqz As New Collection
                                    ' The same pair layout and caching apply as in CalcLB. In this
                                    ' equal-inputs branch the yxcol loop again reuses cached yscol
                                    ' results for matching heights.
                                    If yscol.Count > 0 Then
                                        For i As Integer = 1 To yscol.Count Step 2
                                            Dim oldstrType = yscol(i + 1)
                                            If colqz.Contains(yscol(i)) = True Then
                                                dResultQD = colqz(CStr(yscol(i))).Copy()
                                                groupcolQD.Add(dResultQD.Copy(), oldstrType)
                                            Else
                                                Dim heightnum As Double = yscol(i) * 1000
                                                CalcQZPolyCGYXArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter,
                                            zcHeight, minRuleCol, heightnum,
                                            vUpMethod, areaUpMethod, vMethod,
                                            qdMin, colLJYByVol, dResultQD, curkey, vCharacteristic)
                                                groupcolQD.Add(dResultQD.Copy(), oldstrType)
                                                colqz.Add(dResultQD.Copy(), yscol(i))
                                            End If
                                        Next
                                    End If

                                    If yxcol.Count > 0 Then
                                        For i As Integer = 1 To yxcol.Count Step 2
                                            Dim oldstrType = yxcol(i + 1)
                                            If colqz.Contains(yxcol(i)) = True Then
                                                dResult = colqz(CStr(yxcol(i))).Copy()
                                                groupcol.Add(dResult.Copy(), oldstrType)
                                            Else
                                                Dim heightnum As Double = yxcol(i) * 1000
                                                CalcQZPolyCGYXArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter,
                                            zcHeightQD, maxRuleCol, heightnum,
                                             vQDUpMethod, areaQDUpMethod, vQDMethod,
                                            qdMax, colLJYByVol, dResult, curkey, vCharacteristic)
                                                groupcol.Add(dResult.Copy(), oldstrType)
                                                colqz.Add(dResult.Copy(), yxcol(i))
                                            End If
                                        Next
                                    End If

                                    resultCol.Add(groupcolQD, curkey)
                                    resultQDCol.Add(groupcol, curkey)

                                Else
                                    Dim yscol As Collection = Nothing
                                    Dim yxcol As Collection = Nothing

                                    GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, curkey, PubModule.CalcPoleHeight, yscol, yxcol)

                                    ' The inputs differ between the sides, so here too the max
                                    ' side keeps a separate cache, colqz1.
                                    Dim colqz As New Collection
                                    If yscol.Count > 0 Then
                                        For i As Integer = 1 To yscol.Count Step 2
                                            Dim oldstrType = yscol(i + 1)
                                            If colqz.Contains(yscol(i)) = True Then
                                                dResultQD = colqz(CStr(yscol(i))).Copy()
                                                groupcolQD.Add(dResultQD.Copy(), oldstrType)
                                            Else
                                                Dim heightnum As Double = yscol(i) * 1000
                                                CalcQZPolyCGYXArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter,
                                            zcHeight, minRuleCol, heightnum,
                                            vUpMethod, areaUpMethod, vMethod,
                                            qdMin, colLJYByVol, dResultQD, curkey, vCharacteristic)
                                                groupcolQD.Add(dResultQD.Copy(), oldstrType)
                                                colqz.Add(dResultQD.Copy(), yscol(i))
                                            End If
                                        Next
                                    End If

                                    Dim colqz1 As New Collection
                                    If yxcol.Count > 0 Then
                                        For i As Integer = 1 To yxcol.Count Step 2
                                            Dim oldstrType = yxcol(i + 1)
                                            If colqz1.Contains(yxcol(i)) = True Then
                                                dResult = colqz1(CStr(yxcol(i))).Copy()
                                                groupcol.Add(dResult.Copy(), oldstrType)
                                            Else
                                                Dim heightnum As Double = yxcol(i) * 1000
                                                CalcQZPolyCGYXArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter,
                                            zcHeightQD, maxRuleCol, heightnum,
                                             vQDUpMethod, areaQDUpMethod, vQDMethod,
                                            qdMax, colLJYByVol, dResult, curkey, vCharacteristic)
                                                groupcol.Add(dResult.Copy(), oldstrType)
                                                colqz1.Add(dResult.Copy(), yxcol(i))
                                            End If
                                        Next
                                    End If
                                    resultCol.Add(groupcolQD, curkey)
                                    resultQDCol.Add(groupcol, curkey)
                                End If
                            Else
                                Dim yscol As Collection = Nothing
                                Dim yxcol As Collection = Nothing
                                GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, curkey, PubModule.CalcPoleHeight, yscol, yxcol)
                                Dim colqz As New Collection
                                If yscol.Count > 0 Then
                                    For i As Integer = 1 To yscol.Count Step 2
                                        Dim oldstrType = yscol(i + 1)
                                        If colqz.Contains(yscol(i)) = True Then
                                            dResultQD = colqz(CStr(yscol(i))).Copy()
                                            groupcolQD.Add(dResultQD.Copy(), oldstrType)
                                        Else
                                            Dim heightnum As Double = yscol(i) * 1000
                                            CalcQZPolyCGYXArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter,
                                            zcHeight, minRuleCol, heightnum,
                                            vUpMethod, areaUpMethod, vMethod,
                                            qdMin, colLJYByVol, dResultQD, curkey, vCharacteristic)
                                            groupcolQD.Add(dResultQD.Copy(), oldstrType)
                                            colqz.Add(dResultQD.Copy(), yscol(i))
                                        End If
                                    Next
                                End If

                                Dim colqz1 As New Collection
                                If yxcol.Count > 0 Then
                                    For i As Integer = 1 To yxcol.Count Step 2
                                        Dim oldstrType = yxcol(i + 1)
                                        If colqz1.Contains(yxcol(i)) = True Then
                                            dResult = colqz1(CStr(yxcol(i))).Copy()
                                            groupcol.Add(dResult.Copy(), oldstrType)
                                        Else
                                            Dim heightnum As Double = yxcol(i) * 1000
                                            CalcQZPolyCGYXArea(curEle, unionSolid, listPoleMoudle, graphyPerimeter,
                                          zcHeightQD, maxRuleCol, heightnum,
                                           vQDUpMethod, areaQDUpMethod, vQDMethod,
                                          qdMax, colLJYByVol, dResult, curkey, vCharacteristic)
                                            groupcol.Add(dResult.Copy(), oldstrType)
                                            colqz1.Add(dResult.Copy(), yxcol(i))
                                        End If
                                    Next
                                End If

                                resultCol.Add(groupcolQD, curkey)
                                resultQDCol.Add(groupcol, curkey)
                            End If
                        Else
                            ' When isQDDERule is False and the up-volume mode is CalcModeNone,
                            ' only the plain result is stored, as in CalcLB.
                            If vUpMethod.mode = PubModule.CalcModeNone Then
                                AddResult(resultCol, resultQDCol, dResult, curkey)
                            Else
                                Dim qdHeight As Double = 0
                                Dim qdAddCol As Collection = GetQDAddValue(ElevationLib.MemoryProperDataClass.CurType, curkey, PubModule.CalcPoleHeight)
                                Dim deHeight As Double = 0
                                Dim deAddCol As Collection = GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, curkey, PubModule.CalcPoleHeight)
                                ' The rule list fills interElem and hasInter exactly as in CalcLB,
                                ' including the filtering of CalcZM and CalcZD against curEle.
                                Dim ruleCol As ArrayList = GetUserDefineRule(pjName, curkey)
                                Dim interElem As New PoleAreaInterElem
                                Dim hasInter As Boolean = False
                                Dim ljyCol As Collection = Nothing
                                If ruleCol IsNot Nothing AndAlso ruleCol.Count > 0 Then
                                    If ruleCol.Contains(PubModule.CalcZM) Then
                                        interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                        If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                                            hasInter = True
                                        End If
                                    End If
                                    If ruleCol.Contains(PubModule.CalcZD) Then
                                        interElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                                        If interElem.colInterZD IsNot Nothing AndAlso interElem.colInterZD.Count > 0 Then
                                            hasInter = True
                                        End If
                                    End If
                                    If ruleCol.Contains(PubModule.CalcPole) Then
                                        interElem.colInterPole = colPole
                                        interElem.listInterRFQPole = colRFQPole
                                    End If
                                    If ruleCol.Contains(PubModule.CalcTWall) Then
                                        interElem.colInterTWall = colTwall
                                    End If
                                    If ruleCol.Contains(PubModule.CalcGirder) Then
                                        interElem.colInterGirder = colGirder
                                        interElem.listInterRFQGirder = colRFQGirder
                                    End If
                                    If ruleCol.Contains(PubModule.CalcBoard) Then
                                        interElem.colInterBoard = colFloor
                                    End If
                                    If ruleCol.Contains(PubModule.CalcStairsLanding) Then
                                        interElem.colInterStairsLanding = colStairsLanding
                                    End If
                                    If ruleCol.Contains(PubModule.CalcJCL) Then
                                        interElem.colInterJCL = colJCL
                                    End If
                                    If ruleCol.Contains(PubModule.CalcLJY) Then
                                        ljyCol = colLJYByVol
                                        interElem.colInterLJY = colLJY
                                    End If
                                End If

                                Dim colcg As New Collection
                                If qdAddCol.Count > 0 Then
                                    For i As Integer = 1 To qdAddCol.Count Step 2
                                        If colcg.Contains(qdAddCol(i)) = True Then
                                            dResult = colcg(qdAddCol(i)).Copy()
                                            groupcol.Add(dResult.Copy(), qdAddCol(i + 1))
                                        Else
                                            qdHeight = qdAddCol(i) * 1000
                                            ' Here the gate is zcHeight > CGCondition instead of
                                            ' the configured height, so the decision is the same
                                            ' for every pair in the list. If it fails, neither
                                            ' group receives anything.
                                            If zcHeight > CGCondition Then
                                                dResult.formula = PubModule.CalcFrmCalcPerimeter & CTDbl(graphyPerimeter / 1000)
                                                dResult.result = graphyPerimeter / 1000
                                                ' CalcPoleCGModule1 takes no col argument, unlike
                                                ' CalcPoleCGModule, and as before the qdMin bound
                                                ' and the resultCol-side modes are passed.
                                                CalcPoleCGModule1(curEle, unionSolid, listPoleMoudle, True, hasInter, qdHeight, qdMin,
                                                    areaUpMethod.mode, vMethod.mode, vUpMethod.mode, interElem, ljyCol, curkey, dResult, vCharacteristic)
                                                groupcol.Add(dResult.Copy(), qdAddCol(i + 1))
                                                colcg.Add(dResult.Copy(), qdAddCol(i))
                                            End If
                                        End If
                                    Next
                                End If

                                ' Each deAddCol height is recomputed without a cache, under the
                                ' same CGCondition gate.
                                If deAddCol.Count > 0 Then
                                    For i As Integer = 1 To deAddCol.Count Step 2
                                        deHeight = deAddCol(i) * 1000
                                        If zcHeight > CGCondition Then
                                            dResultQD.formula = PubModule.CalcFrmCalcPerimeter & CTDbl(graphyPerimeter / 1000)
                                            dResultQD.result = graphyPerimeter / 1000
                                            CalcPoleCGModule1(curEle, unionSolid, listPoleMoudle, True, hasInter, deHeight, qdMin,
                                                areaUpMethod.mode, vMethod.mode, vUpMethod.mode, interElem, ljyCol, curkey, dResultQD, vCharacteristic)
                                            groupcolQD.Add(dResultQD.Copy(), deAddCol(i + 1))
                                        End If
                                    Next
                                End If

                                ' Both groups are stored in the same way as in CalcLB.
                                AddResult(resultCol, resultQDCol, groupcolQD, groupcol, curkey)
                            End If
                        End If
                    End If

                ' The board-volume helper takes the plan area instead of the perimeter, takes
                ' boardPly and xgAreaObj, and takes no thickness bound. Sharing one result needs
                ' equal heights and equal area, up-area and volume modes; the up-volume mode is
                ' not compared. This key adds nothing when isQDDERule is False.
                Case PubModule.CalcTiBanVol
                    If isQDDERule = True Then
                        Dim minRuleCol As ArrayList = Nothing
                        Dim maxRuleCol As ArrayList = Nothing

                        If GetUserDefineRule(pjName, curkey, minRuleCol, maxRuleCol) = True Then
                            If zcHeight = zcHeightQD AndAlso vAreaMethod.mode = vQDAreaMethod.mode AndAlso
                                    areaUpMethod.mode = areaQDUpMethod.mode AndAlso vMethod.mode = vQDMethod.mode Then
                                ' The resultCol side uses zcHeight, minRuleCol and the
                                ' GetMethodValue modes; the resultQDCol side uses zcHeightQD,
                                ' maxRuleCol and the GetMethodQDValue modes.
                                CalcQZPolyCGVol(curEle, unionSolid, graphyArea, zcHeight, minRuleCol,
                                             vAreaMethod, areaUpMethod, vMethod, xgAreaObj, boardPly, dResult, curkey, vCharacteristic)
                                resultCol.Add(dResult, curkey)
                                resultQDCol.Add(dResult, curkey)
                            Else
                                CalcQZPolyCGVol(curEle, unionSolid, graphyArea, zcHeight, minRuleCol,
                                             vAreaMethod, areaUpMethod, vMethod, xgAreaObj, boardPly, dResult, curkey, vCharacteristic)

                                CalcQZPolyCGVol(curEle, unionSolid, graphyArea, zcHeightQD, maxRuleCol,
                                              vQDAreaMethod, areaQDUpMethod, vQDMethod, xgAreaObj, boardPly, dResultQD, curkey, vCharacteristic)

                                resultCol.Add(dResult, curkey)
                                resultQDCol.Add(dResultQD, curkey)
                            End If

                        Else
                            ' Without a user rule, both sides are computed separately even when
                            ' their inputs are equal.
                            CalcQZPolyCGVol(curEle, unionSolid, graphyArea, zcHeight, minRuleCol,
                                            vAreaMethod, areaUpMethod, vMethod, xgAreaObj, boardPly, dResult, curkey, vCharacteristic)

                            CalcQZPolyCGVol(curEle, unionSolid, graphyArea, zcHeightQD, maxRuleCol,
                                            vQDAreaMethod, areaQDUpMethod, vQDMethod, xgAreaObj, boardPly, dResultQD, curkey, vCharacteristic)

                            resultCol.Add(dResult, curkey)
                            resultQDCol.Add(dResultQD, curkey)
                        End If
                    End If
                ' An unrecognised key gets an empty formula and a zero result but is not added to
                ' either collection.
                Case Else
                    dResult.formula = ""
                    dResult.result = 0
            End Select

        Next
        ' Post-processing runs only when isQDDERule is True. Each collection is first resolved
        ' under its own mode, then GetQDResult sees both together, and GetEnterpriseResult runs
        ' last on resultQDCol alone. Without the rule, the collections are left as built.
        If isQDDERule = True Then
            GetItemResult(resultCol, Mode.ZDYDE)
            GetItemResult(resultQDCol, Mode.ZDYQD)
            GetQDResult(resultCol, resultQDCol)
            GetEnterpriseResult(resultQDCol)
        End If
    End Sub

End Class
