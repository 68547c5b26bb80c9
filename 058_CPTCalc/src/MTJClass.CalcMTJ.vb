' Builds the quantity results for the current element curEle for each count item of its current
' type, and fills two keyed collections: colResultN, which is finished in Mode.ZDYDE, and
' colResultS, which is finished in Mode.ZDYQD. Geometry is gathered once at the start: plan area
' and length, thickness, cushion solids and faces, ZM children and their union, edge volumes, the
' TF element with its solids and intersections, and level-dependent volumes. A Select on each item
' name then picks a calculator, or falls back to GetDedectionsCheckContent when isQDDERule is off.
' Several items read volumes that earlier items stored in this same loop, so item order matters.
' When isQDDERule is set, both collections are aggregated at the end.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Selection
Imports CptLib
Imports System.Math
Imports CadLib
Imports RevitLib

Partial Public Class MTJClass
    Inherits BasicClass


    ''' <summary>
    ''' Works on the members curEle, colDc1, colZM2, colSlabEdge2, colJSJ, colDBHJD and Ply. The
    ''' keyed collections colResultN and colResultS get at most one entry per item, because
    ''' Collection.Add throws on a duplicate key. Each item name in nclasscol must therefore be
    ''' unique.
    ''' </summary>
    Private Sub CalcMTJ()
        '地梁面积
        Dim dlArea As Double = 0
        ' dlKd and dlGd are filled by BaseGraphy.CalcArea together with dlArea. They are read only
        ' when that call returns True.
        Dim dlKd As Double = 0
        ' Like dlKd, this value stays 0 unless CalcArea succeeds and writes it.
        Dim dlGd As Double = 0
        ' Holds the area expression that later goes into formula strings. It is either the
        ' dimensions in metres joined by looked-up separators, or the area in square metres.
        Dim strMTJDl As String = ""

        '地梁长度
        Dim dlLen As Integer = CurGraphy.CalcLen

        ' On success the formula shows both dimensions divided by 1000 instead of a single area.
        ' For example, dlKd 3000 and dlGd 2000 put 3 and 2 into the string.
        If BaseGraphy.CalcArea(CurGraphy, dlKd, dlGd, dlArea) = True Then
            strMTJDl = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6744) & CTDbl(dlKd / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6730) & CTDbl(dlGd / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
        Else
            ' dlArea is divided by 1000 twice, so 2,500,000 becomes 2.5.
            strMTJDl = CTDbl(dlArea / 1000 / 1000)
        End If

        ' A fresh CreationClass is created only to read the hole edge arrays of curEle.
        Dim creation As New CreationClass
        ' The True argument is passed straight to GetBoardFloorHoleEdgeArray. The list it returns
        ' decides below whether area and length are recomputed.
        Dim lstHole As List(Of CreationClass.FloorHoleEdgeArray) = creation.GetBoardFloorHoleEdgeArray(PubModule.m_doc, PubModule.m_app, curEle, True)
        ' Only when more than one edge array comes back are the CalcArea and CalcLen values thrown
        ' away and rebuilt as sums over each face. With a single array, the values from
        ' BaseGraphy.CalcArea stay.
        If lstHole.Count > 1 Then
            ' Both totals are reset before summing so the earlier whole-element values are not
            ' counted twice.
            dlArea = 0
            dlLen = 0
            For Each hole In lstHole
                ' Each face is turned into a GraphicsBlock. Faces that give Nothing are skipped,
                ' so they add nothing to length or area.
                Dim grap As GraphicsBlock = CalcTransform.TransformFaceToAreaGraphy(hole.floor)
                If grap Is Nothing Then
                    Continue For
                End If
                ' dlLen is an Integer, so each fractional CalcLen is converted to Integer when it
                ' is added.
                dlLen += grap.CalcLen
                dlArea += grap.CalcArea
            Next

            ' After summing, the formula becomes the plain area in square metres. This replaces
            ' any width and height form built above.
            strMTJDl = CTDbl(dlArea / 1000 / 1000)
        End If

        '板厚
        Dim dlBarEleHeight As Double = BoardClass.GetBoardXS(PubModule.m_doc, PubModule.m_app, curEle, False)

        ' Ply is read by type and later shown divided by 1000, so 400 appears as 0.4.
        Ply = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, curEle)
        '垫层------------------------------------------------------------------------
        Dim intDCBz As Integer = 0
        ' colDc holds cushion elements; exactly one of them switches the QD solid and bottom area
        ' to that element.
        Dim colDc As Collection = Nothing
        ' colDcSolid is 1-based like any VB Collection, which is why later code reads
        ' colDcSolid(1).
        Dim colDcSolid As Collection = Nothing
        ' colDc1 is the member input; the three ByRef outputs decide which cushion branches below
        ' can run.
        GetMTJFoundationDcParam(curEle, colDc1, intDCBz, colDc, colDcSolid)

        '筏板面上的垫层模数--------------------------------------------------
        Dim facesDcModule As FaceArray = Nothing
        ' nDCSolid is the union of all cushion solids and feeds the cushion volume items.
        Dim nDCSolid As Solid = Nothing
        ' nDcCalcSolid is the solid used for the cushion area item. It is either a solid built for
        ' a single cushion or the union.
        Dim nDcCalcSolid As Solid = Nothing
        ' Filled only by GetDCModuleFace on the single-cushion path; otherwise it stays 0 when
        ' passed to CalcMTJDCArea.
        Dim dcModuleArea As Double = 0
        Dim dcArea As Double = 0
        ' The whole cushion setup is skipped when there are no cushion solids. nDCSolid,
        ' nDcCalcSolid and facesDcModule then stay Nothing.
        If IsNothing(colDcSolid) = False AndAlso colDcSolid.Count > 0 Then
            ' The first solid is used as the seed and united with the whole collection, which
            ' includes that first solid again.
            nDCSolid = Intersect.GetUnionSolid(colDcSolid(1), colDcSolid)
            dcArea = GetDcArea(colDcSolid)
            ' Only a single cushion gets its own calc solid from CreateDCSolid. Several cushions
            ' share the union.
            If colDcSolid.Count = 1 Then
                nDcCalcSolid = CreateDCSolid(PubModule.m_doc, PubModule.m_app, colDcSolid(1), intDCBz)
                ' If CreateDCSolid fails, the union is used instead and the module faces come from
                ' the union rather than from GetDCModuleFace.
                If nDcCalcSolid Is Nothing Then
                    nDcCalcSolid = nDCSolid
                    facesDcModule = GetNeedMTJCalcModuleFace(curEle, nDCSolid)
                Else
                    ' This call also writes dcModuleArea, which CalcMTJDCArea uses later.
                    facesDcModule = GetDCModuleFace(colDcSolid(1), nDcCalcSolid, dcArea, dcModuleArea)
                End If
            Else
                nDcCalcSolid = nDCSolid
                facesDcModule = GetNeedMTJCalcModuleFace(curEle, nDCSolid)
            End If
        End If

        Dim collIntersectDcSolid As Collection = Nothing
        ' Called even when colDcSolid is Nothing; the intersecting cushion solids it fills are
        ' passed to CalcMTJDCVol.
        GetIntersectDc(colDcSolid, collIntersectDcSolid)

        '支墩======================================================================================================================================
        Dim intZMBz As Integer = 0
        ' nZMHeight is filled by GetFoundationZMParam and passed to CalcMTJZMVol.
        Dim nZMHeight As Double = 0
        Dim CollZMChilds As Collection = Nothing
        ' intZMBz = 0 sends two ZM-related items to the plain deduction path inside the loop.
        GetFoundationZMParam(curEle, intZMBz, nZMHeight, Nothing, CollZMChilds)
        Dim nZMSolid As Solid = Nothing
        ' Same seed-and-union pattern as the cushion solids; with no ZM children, nZMSolid stays
        ' Nothing.
        If IsNothing(CollZMChilds) = False AndAlso CollZMChilds.Count > 0 Then
            nZMSolid = Intersect.GetUnionSolid(CollZMChilds(1), CollZMChilds)
        End If

        Dim collIntersectZmSolid As Collection = Nothing
        ' The colZM2 member is the input; collIntersectZmSolid feeds CalcMTJZMVol.
        GetIntersectZm(curEle, colZM2, collIntersectZmSolid)

        Dim facesMTJModule As FaceArray = Nothing
        ' Returns mtjMaxArea, used by the area items, and fills facesMTJModule, used by the
        ' plain-formula items.
        Dim mtjMaxArea As FaceArray = GetMTJModuleFaces(curEle, facesMTJModule)
        '边沟侧沟===========================================
        Dim ngExtraVolume As Solid = CalcGeometry3D.ExtraSolid(curEle)
        Dim dSlabEdgeVol As Double = 0
        Dim strSlabEdgeForumla As String = ""
        ' Fills both the edge volume and its formula text from the colSlabEdge2 and colJSJ
        ' members. Both go into every CalcMTJVol call.
        GetSlabEdgeVolume(curEle, colSlabEdge2, colJSJ, strSlabEdgeForumla, dSlabEdgeVol)
        '筏板坡度梁--------------------------------------------------
        Dim dTFHeight As Single = 0
        Dim nTFElem As Element = Nothing
        Dim nTFEleType As Integer = 0
        ' nTFElem stays Nothing when there is no TF element; every TF item then takes its Nothing
        ' branch in the loop.
        GetFoundationTfParam(curEle, dTFHeight, nTFEleType, nTFElem)

        ' dHeight is an Integer, so the component height is whole units by the time it reaches the
        ' TF calculators.
        Dim dHeight As Integer = 0
        Dim nHeightType As Integer = 0
        If IsNothing(nTFElem) = False Then
            ' Read only when a TF element exists; otherwise dHeight stays 0 for QDSolid and all TF
            ' calculators.
            ElevationLib.MemoryProperDataClass.GetComponentHeight(PubModule.m_doc, nTFElem, dHeight)
            ' IsVarySlopTF is a member, so its value is shared with the other calculators of this
            ' class.
            IsVarySlopTF = IsArrangeFromUpperSurface(nTFElem)
        End If

        '基础-筏板相交的交点
        Dim nTFIntIsectCategory As TFIntersectCategory = Nothing
        ' Called even when nTFElem is Nothing; the category it fills goes into every TF volume
        ' call.
        GetIntersectTF(nTFElem, nTFIntIsectCategory)

        Dim QDSolid As Solid = Nothing
        ' With exactly one cushion element, the QD solid is built from that cushion; otherwise it
        ' is built from curEle itself.
        If IsNothing(colDc) = False AndAlso colDc.Count = 1 Then
            QDSolid = CreateQDhttTFSolid(PubModule.m_doc, PubModule.m_app, colDc(1), dHeight)
        Else
            QDSolid = CreateQDhttTFSolid(PubModule.m_doc, PubModule.m_app, curEle, dHeight)
        End If

        ' TFSolid is the TF element's own solid, used by the DE volume and TF calculators.
        Dim TFSolid As Solid = CreateTFSolid(PubModule.m_doc, PubModule.m_app, nTFElem)  '筏板本身
        ' solidArrs and allSolids are written by the first TF volume item and read again by the TF
        ' volume item that comes after it. The three other pairs declared here work the same way.
        Dim solidArrs As Solid() = Nothing
        Dim solidArrsIntoQD As Solid() = Nothing
        Dim solidArrsDH As Solid() = Nothing
        Dim solidArrsDHIntoQD As Solid() = Nothing
        Dim dtfdh As Solid() = Nothing
        Dim dtfdhIntoQD As Solid() = Nothing
        Dim fixNoPrecisionValue As TFDeductionSetting = Nothing
        ' Fills the TF deduction settings passed to CalcDETFVol and CalcDEHTTVol.
        SetTFDeduction(fixNoPrecisionValue)

        Dim allSolids As New Collection
        Dim allSolidsDe As New Collection
        Dim allSolidsIntoQD As New Collection
        Dim allSolidsDHIntoQD As New Collection
        Dim isStanderType As Boolean = False
        Dim tfAreaForDeepthCal As Double = 0
        ' Also writes tfAreaForDeepthCal, which goes with isStanderType into each CalcDETFVol
        ' call.
        isStanderType = IsStander(TFSolid, tfAreaForDeepthCal)

        '坑及承台------------------------------------------
        Dim fixNoPrecisionValueHtt As HTTDeductionSetting = Nothing
        ' Fills the HTT deduction settings, which this routine does not read again.
        SetHTTDeduction(fixNoPrecisionValueHtt)

        '筏板表面积
        Dim FirstLevel As Integer = -1
        Dim SecondLevel As Integer = -1
        Dim FirstMinus As String = String.Empty
        Dim SecondMinus As String = ""
        GetTQD(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(98776), FirstLevel, SecondLevel, FirstMinus, SecondMinus)
        ' bIsMs is derived from the first minus text and goes into the TQD characteristic and
        ' remark.
        Dim bIsMs As Boolean = IsMs(FirstMinus)
        Dim FirstUpLevel As Double = 0
        Dim SecondUpLevel As Double = 0
        Dim CHName As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(100740)
        ' Reads the two level values of one named condition. Each non-negative level produces its
        ' own volume below.
        GetConditionValue(CHName, FirstUpLevel, SecondUpLevel)
        Dim NdcVolume As Double = 0
        Dim SdcVolume As Double = 0
        ' A negative level skips the calculation and leaves the volume at 0. The same rule applies
        ' to the three checks that follow.
        If FirstUpLevel >= 0 Then
            NdcVolume = GetMTJVolumeHoleArea(PubModule.m_doc, PubModule.m_app, curEle, FirstUpLevel)
        End If
        If SecondUpLevel >= 0 Then
            SdcVolume = GetMTJVolumeHoleArea(PubModule.m_doc, PubModule.m_app, curEle, SecondUpLevel)
        End If

        '筏板体积
        Dim FirstLevel2 As Double = 0
        Dim SecondLevel2 As Double = 0
        Dim CHName2 As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(100760)
        ' A second condition name gives the levels used by the volume and area items further down.
        GetConditionValue(CHName2, FirstLevel2, SecondLevel2)
        Dim ntjVolume As Double = 0
        Dim stjVolume As Double = 0
        If FirstLevel2 >= 0 Then
            ntjVolume = GetMTJVolumeHoleArea(PubModule.m_doc, PubModule.m_app, curEle, FirstLevel2)
        End If
        If SecondLevel2 >= 0 Then
            stjVolume = GetMTJVolumeHoleArea(PubModule.m_doc, PubModule.m_app, curEle, SecondLevel2)
        End If

        Dim nclasscol As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        ' Reorders the item names in place. The loop depends on the order, because later items
        ' read volumes set by earlier ones.
        OrderCountItem(nclasscol)

        ' These variables carry results from one loop pass to the next. ntf* values come from the
        ' first TF volume item, stf* values from the second. The Hj and TFDHZE values come from
        ' the HTT items and are used by the last two item groups.
        Dim ntfVolume As Double = 0
        Dim stfVolume As Double = 0
        Dim IsN As Boolean = False
        Dim IsS As Boolean = False
        Dim ntfHj As Double = 0
        Dim stfHj As Double = 0
        Dim ntfdhVolume As Double = 0
        Dim stfdhVolume As Double = 0
        Dim IsStanderN As Boolean = False
        Dim IsStanderS As Boolean = False
        Dim TFDHZEVolume1 As Double = 0
        Dim TFDHZEVolume2 As Double = 0
        ' colResultN receives the first-rule results and colResultS the second-rule results. When
        ' both come from one rule, the same result object is added to both.
        Dim colResultN As New Collection
        Dim colResultS As New Collection

        Dim curName As String = ElevationLib.MemoryProperDataClass.CurType
        Dim curZbb As String = String.Empty
        ' Items that check codeCol are skipped entirely when not applied, so no entry is added for
        ' them.
        Dim codeCol As Collection = Me.GetAppliedCountItem

        Dim charaCommon As String = ""
        ' charaCommon is built once from curEle, the TQD levels, the thickness and the annotation.
        ' It is then shared by every result object in the loop.
        Me.AddCharacteristic(curEle, charaCommon)
        Me.AddTQDCharacteristic(FirstLevel, SecondLevel, bIsMs, SecondMinus, charaCommon)

        ' The thickness is added in metres, using the same Ply/1000 value as the thickness item.
        Me.AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11994), CTDbl(Ply / 1000), charaCommon)
        Me.AddAnnotation(curEle, charaCommon)

        ' Two result objects are prepared per item, one per collection. They are the same until a
        ' two-rule branch fills them differently.
        For Each aItem As String In nclasscol
            Dim d_col As New Collection
            Dim tmpCalRes As New CalcResult
            tmpCalRes.characteristic = charaCommon
            tmpCalRes.remark = GetRemark(curEle, Me.curValue.cptClass, aItem)
            Dim tmpCalRes2 As New CalcResult
            tmpCalRes2.characteristic = charaCommon
            tmpCalRes2.remark = GetRemark(curEle, Me.curValue.cptClass, aItem)

            Select Case aItem
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4548)
                    ' Thickness item: formula and result are both Ply/1000, so 250 gives 0.25.
                    tmpCalRes.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(100856) & CTDbl(Ply / 1000)
                    tmpCalRes.result = CTDbl(Ply / 1000)
                    GetDedectionsCheckContent(curEle, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                    colResultN.Add(tmpCalRes, aItem)
                    colResultS.Add(tmpCalRes, aItem)
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8094)
                    ' Adds the TQD levels to both remarks before the volume is computed.
                    AddTQDRemark(FirstLevel, SecondLevel, bIsMs, SecondMinus, tmpCalRes, tmpCalRes2)
                    Dim Dhdbdh As String = ""
                    Dim Dhdbdhhj As Double = 0
                    ' Gets the volume and formula text from the colDBHJD member; both go into
                    ' CalcMTJVol.
                    GetMTJSinkingHJDVolume(curEle, colDBHJD, Dhdbdh, Dhdbdhhj)

                    If isQDDERule Then
                        Dim FirstCountClass As ArrayList = Nothing
                        Dim FirstMinusValue As ArrayList = Nothing
                        ' A single result serves both collections only when a user rule is found
                        ' and both condition levels match. Otherwise two results are computed,
                        ' each with its own rule list and level volume.
                        If GetUserDefineRule(curName, aItem, FirstCountClass, FirstMinusValue) AndAlso FirstUpLevel = SecondUpLevel Then
                            CalcMTJVol(curEle, ngExtraVolume, dlArea, strMTJDl, Ply, dlBarEleHeight, FirstCountClass, NdcVolume, Dhdbdhhj, Dhdbdh, dSlabEdgeVol, strSlabEdgeForumla, tmpCalRes, aItem)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes, aItem)
                        Else
                            ' This branch also runs when GetUserDefineRule returns False. In that
                            ' case the two lists hold whatever that call left in them.
                            CalcMTJVol(curEle, ngExtraVolume, dlArea, strMTJDl, Ply, dlBarEleHeight, FirstCountClass, NdcVolume, Dhdbdhhj, Dhdbdh, dSlabEdgeVol, strSlabEdgeForumla, tmpCalRes, aItem)
                            CalcMTJVol(curEle, ngExtraVolume, dlArea, strMTJDl, Ply, dlBarEleHeight, FirstMinusValue, SdcVolume, Dhdbdhhj, Dhdbdh, dSlabEdgeVol, strSlabEdgeForumla, tmpCalRes2, aItem)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes2, aItem)
                        End If
                    Else
                        ' Without isQDDERule, only the deduction check content is filled for
                        ' curEle, and the same object goes to both collections.
                        GetDedectionsCheckContent(curEle, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8106)
                    Dim Dhdbdh As String = ""
                    Dim Dhdbdhhj As Double = 0
                    GetMTJSinkingHJDVolume(curEle, colDBHJD, Dhdbdh, Dhdbdhhj)
                    If isQDDERule Then
                        Dim FirstCountClass As ArrayList = Nothing
                        Dim FirstMinusValue As ArrayList = Nothing
                        ' Same pattern as the previous volume item, but it uses the second
                        ' condition's levels and volumes.
                        If GetUserDefineRule(curName, aItem, FirstCountClass, FirstMinusValue) AndAlso FirstLevel2 = SecondLevel2 Then
                            CalcMTJVol(curEle, ngExtraVolume, dlArea, strMTJDl, Ply, dlBarEleHeight, FirstCountClass, ntjVolume, Dhdbdhhj, Dhdbdh, dSlabEdgeVol, strSlabEdgeForumla, tmpCalRes, aItem)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes, aItem)
                        Else
                            CalcMTJVol(curEle, ngExtraVolume, dlArea, strMTJDl, Ply, dlBarEleHeight, FirstCountClass, ntjVolume, Dhdbdhhj, Dhdbdh, dSlabEdgeVol, strSlabEdgeForumla, tmpCalRes, aItem)
                            CalcMTJVol(curEle, ngExtraVolume, dlArea, strMTJDl, Ply, dlBarEleHeight, FirstMinusValue, stjVolume, Dhdbdhhj, Dhdbdh, dSlabEdgeVol, strSlabEdgeForumla, tmpCalRes2, aItem)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes2, aItem)
                        End If
                    Else
                        GetDedectionsCheckContent(curEle, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                    End If
                ' Three area items share this branch. Each is skipped unless applied, and one of
                ' them has a ZM precondition.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8122), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7958), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8766)
                    If codeCol.Contains(aItem) = False Then
                        Continue For
                    End If

                    If aItem = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7958) Then
                        ' When intZMBz is 0, this item gets only the check content and no area
                        ' calculation.
                        If intZMBz = 0 Then
                            GetDedectionsCheckContent(curEle, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes, aItem)
                            Continue For
                        End If
                    End If

                    If isQDDERule Then
                        Dim FirstCountClass As ArrayList = Nothing
                        Dim FirstMinusValue As ArrayList = Nothing
                        If GetUserDefineRule(curName, aItem, FirstCountClass, FirstMinusValue) AndAlso FirstLevel2 = SecondLevel2 Then
                            ' The area uses the largest module faces, the summed length and the
                            ' first-level volume.
                            CalcMTJArea(curEle, mtjMaxArea, dlLen, dlBarEleHeight, Ply, FirstCountClass, tmpCalRes, aItem, FirstLevel2, ntjVolume)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes, aItem)
                        Else
                            CalcMTJArea(curEle, mtjMaxArea, dlLen, dlBarEleHeight, Ply, FirstCountClass, tmpCalRes, aItem, FirstLevel2, ntjVolume)
                            CalcMTJArea(curEle, mtjMaxArea, dlLen, dlBarEleHeight, Ply, FirstMinusValue, tmpCalRes2, aItem, SecondLevel2, stjVolume)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes2, aItem)
                        End If
                    Else
                        ' The plain path checks deductions against mtjMaxArea rather than curEle.
                        GetDedectionsCheckContent(mtjMaxArea, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(100666)
                    Dim firstd1 As Integer = -1
                    Dim secondd1 As Integer = -1
                    Dim firstm1 As Boolean = False
                    Dim secondm1 As String = ""
                    ' TQD levels for the cushion item are read from the first cushion solid. With
                    ' no cushion, the item gets only the check content.
                    If IsNothing(colDcSolid) = False AndAlso colDcSolid.Count > 0 Then
                        Dim strMinus As String = String.Empty
                        GetTQD(colDcSolid(1), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7424), firstd1, secondd1, strMinus, secondm1)
                        firstm1 = IsMs(strMinus)
                    Else
                        GetDedectionsCheckContent(curEle, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                        Continue For
                    End If

                    AddTQDRemark(firstd1, secondd1, firstm1, secondm1, tmpCalRes, tmpCalRes2)
                    If isQDDERule Then
                        Dim FirstCountClass As ArrayList = Nothing
                        Dim FirstMinusValue As ArrayList = Nothing
                        ' The cushion volume is computed from the union, the module faces, dcArea
                        ' and the intersecting cushions.
                        If GetUserDefineRule(curName, aItem, FirstCountClass, FirstMinusValue) Then
                            CalcMTJDCVol(colDcSolid, nDCSolid, facesDcModule, dcArea, intDCBz, FirstCountClass, collIntersectDcSolid, tmpCalRes, aItem)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes, aItem)
                        Else
                            CalcMTJDCVol(colDcSolid, nDCSolid, facesDcModule, dcArea, intDCBz, FirstCountClass, collIntersectDcSolid, tmpCalRes, aItem)
                            CalcMTJDCVol(colDcSolid, nDCSolid, facesDcModule, dcArea, intDCBz, FirstMinusValue, collIntersectDcSolid, tmpCalRes2, aItem)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes2, aItem)
                        End If
                    Else
                        ' The plain path checks deductions against the cushion union, which is
                        ' Nothing only if the set-up above was skipped.
                        GetDedectionsCheckContent(nDCSolid, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(100780)
                    ' With no cushion solids, this item gets only the check content and skips the
                    ' volume.
                    If IsNothing(colDcSolid) = True OrElse colDcSolid.Count <= 0 Then
                        GetDedectionsCheckContent(curEle, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                        Continue For
                    End If
                    If isQDDERule Then
                        Dim FirstCountClass As ArrayList = Nothing
                        Dim FirstMinusValue As ArrayList = Nothing
                        If GetUserDefineRule(curName, aItem, FirstCountClass, FirstMinusValue) Then
                            CalcMTJDCVol(colDcSolid, nDCSolid, facesDcModule, dcArea, intDCBz, FirstCountClass, collIntersectDcSolid, tmpCalRes, aItem)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes, aItem)
                        Else
                            CalcMTJDCVol(colDcSolid, nDCSolid, facesDcModule, dcArea, intDCBz, FirstCountClass, collIntersectDcSolid, tmpCalRes, aItem)
                            CalcMTJDCVol(colDcSolid, nDCSolid, facesDcModule, dcArea, intDCBz, FirstMinusValue, collIntersectDcSolid, tmpCalRes2, aItem)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes2, aItem)
                        End If
                    Else
                        GetDedectionsCheckContent(nDCSolid, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(100800)
                    If codeCol.Contains(aItem) = False Then
                        Continue For
                    End If
                    ' The cushion area item needs both the applied code and at least one cushion
                    ' solid.
                    If IsNothing(colDcSolid) = True OrElse colDcSolid.Count = 0 Then
                        GetDedectionsCheckContent(curEle, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                        Continue For
                    End If
                    If isQDDERule Then
                        Dim FirstCountClass As ArrayList = Nothing
                        Dim FirstMinusValue As ArrayList = Nothing
                        If GetUserDefineRule(curName, aItem, FirstCountClass, FirstMinusValue) Then
                            ' This uses nDcCalcSolid and dcModuleArea, so a single cushion with a
                            ' built calc solid differs from the union case.
                            CalcMTJDCArea(colDcSolid, nDcCalcSolid, facesDcModule, dcModuleArea, intDCBz, FirstCountClass, tmpCalRes, aItem)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes, aItem)
                        Else
                            CalcMTJDCArea(colDcSolid, nDcCalcSolid, facesDcModule, dcModuleArea, intDCBz, FirstCountClass, tmpCalRes, aItem)
                            CalcMTJDCArea(colDcSolid, nDcCalcSolid, facesDcModule, dcModuleArea, intDCBz, FirstMinusValue, tmpCalRes2, aItem)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes2, aItem)
                        End If
                    Else
                        GetDedectionsCheckContent(facesDcModule, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(100654)
                    ' A zero ZM flag gives only the check content for this item.
                    If intZMBz = 0 Then
                        GetDedectionsCheckContent(curEle, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                        Continue For
                    End If
                    Dim CollLowHeight As Double = 0
                    If IsNothing(CollZMChilds) = False AndAlso CollZMChilds.Count > 0 Then
                        For Each zmBeam As Element In CollZMChilds
                            If TypeOf (zmBeam.Location) Is LocationCurve Then
                                ' Revit curve length is in feet, and 0.3048 converts it to metres,
                                ' so a 10 ft child adds 3.048.
                                CollLowHeight += CType(zmBeam.Location, LocationCurve).Curve.Length * 0.3048
                            End If
                        Next zmBeam
                    End If

                    If isQDDERule Then
                        Dim FirstCountClass As ArrayList = Nothing
                        Dim FirstMinusValue As ArrayList = Nothing
                        If GetUserDefineRule(curName, aItem, FirstCountClass, FirstMinusValue) Then
                            ' The ZM volume is computed from the children, their union, nZMHeight
                            ' and the intersecting ZM solids.
                            CalcMTJZMVol(CollZMChilds, nZMSolid, nZMHeight, FirstCountClass, collIntersectZmSolid, tmpCalRes, aItem)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes, aItem)
                        Else
                            CalcMTJZMVol(CollZMChilds, nZMSolid, nZMHeight, FirstCountClass, collIntersectZmSolid, tmpCalRes, aItem)
                            CalcMTJZMVol(CollZMChilds, nZMSolid, nZMHeight, FirstMinusValue, collIntersectZmSolid, tmpCalRes2, aItem)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes2, aItem)
                        End If
                    Else
                        GetDedectionsCheckContent(nZMSolid, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17694)
                    If codeCol.Contains(aItem) = False Then
                        Continue For
                    End If
                    ' The formula is written only under PubModule.IsUserDefineRule. For example,
                    ' area 6,000,000 and height 0.5 give 3. The check content is filled either
                    ' way.
                    If PubModule.IsUserDefineRule Then
                        tmpCalRes.formula = strMTJDl & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(100866) & CTDbl(dlBarEleHeight)
                        tmpCalRes.result = (dlArea * dlBarEleHeight) / 1000 / 1000 '结果
                    End If
                    GetDedectionsCheckContent(facesMTJModule, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                    colResultN.Add(tmpCalRes, aItem)
                    colResultS.Add(tmpCalRes, aItem)
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(2200)
                    If codeCol.Contains(aItem) = False Then
                        Continue For
                    End If
                    If PubModule.IsUserDefineRule Then
                        ' A height factor within PRECISION of 1 drops the multiplier from the
                        ' formula; the result still multiplies by it. For example, 4,000,000 × 1 /
                        ' 1e6 gives 4.
                        If Math.Abs(dlBarEleHeight - 1) < PRECISION Then
                            tmpCalRes.formula = strMTJDl
                            tmpCalRes.result = (dlArea * dlBarEleHeight) / 1000 / 1000 '结果
                        Else
                            tmpCalRes.formula = strMTJDl & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(100866) & CTDbl(dlBarEleHeight)
                            tmpCalRes.result = (dlArea * dlBarEleHeight) / 1000 / 1000 '结果
                        End If
                    End If

                    GetDedectionsCheckContent(facesMTJModule, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                    colResultN.Add(tmpCalRes, aItem)
                    colResultS.Add(tmpCalRes, aItem)
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12062)
                    If codeCol.Contains(aItem) = False Then
                        Continue For
                    End If
                    If PubModule.IsUserDefineRule Then
                        tmpCalRes.formula = strMTJDl
                        ' Plain area in square metres with no height factor.
                        tmpCalRes.result = dlArea / 1000 / 1000 '结果
                    End If
                    GetDedectionsCheckContent(facesMTJModule, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                    colResultN.Add(tmpCalRes, aItem)
                    colResultS.Add(tmpCalRes, aItem)
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8752)
                    If codeCol.Contains(aItem) = False Then
                        Continue For
                    End If
                    If isQDDERule Then
                        Dim FirstCountClass As ArrayList = Nothing
                        Dim FirstMinusValue As ArrayList = Nothing
                        If GetUserDefineRule(curName, aItem, FirstCountClass, FirstMinusValue) Then
                            ' The area is computed from curEle and the cushion module faces.
                            CalcMTJCBFSArea(curEle, facesDcModule, FirstCountClass, tmpCalRes, aItem)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes, aItem)
                        Else
                            CalcMTJCBFSArea(curEle, facesDcModule, FirstCountClass, tmpCalRes, aItem)
                            CalcMTJCBFSArea(curEle, facesDcModule, FirstMinusValue, tmpCalRes2, aItem)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes2, aItem)
                        End If
                    Else
                        GetDedectionsCheckContent(facesDcModule, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(100816), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(100682)
                    ' With no TF element, the item gets only the check content for curEle.
                    If IsNothing(nTFElem) Then
                        GetDedectionsCheckContent(curEle, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                        Continue For
                    End If

                    ' Without isQDDERule, this item is dropped: nothing is added and the shared TF
                    ' variables keep their initial values.
                    If isQDDERule = False Then Continue For
                    Dim FirstCountClass As ArrayList = Nothing
                    Dim FirstMinusValue As ArrayList = Nothing
                    If GetUserDefineRule(curName, aItem, FirstCountClass, FirstMinusValue) Then
                        ntfVolume = CalcDETFVol(TFSolid, tfAreaForDeepthCal, dHeight, isStanderType, fixNoPrecisionValue, nTFIntIsectCategory, FirstCountClass, tmpCalRes, IsN, solidArrs, allSolids, aItem)
                        ' With one rule, the second-rule copies point to the first results. The
                        ' later HTT item then sees the same inputs in both of its calls.
                        ntfdhVolume = ntfVolume
                        solidArrsDH = solidArrs
                        allSolidsIntoQD = allSolids
                        IsStanderN = IsN
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                    Else
                        ntfVolume = CalcDETFVol(TFSolid, tfAreaForDeepthCal, dHeight, isStanderType, fixNoPrecisionValue, nTFIntIsectCategory, FirstCountClass, tmpCalRes, IsN, solidArrs, allSolids, aItem)
                        ' Two separate runs fill separate solid arrays and collections. Each HTT
                        ' call later reads the array and collection from its own run.
                        ntfdhVolume = CalcDETFVol(TFSolid, tfAreaForDeepthCal, dHeight, isStanderType, fixNoPrecisionValue, nTFIntIsectCategory, FirstMinusValue, tmpCalRes2, IsStanderN, solidArrsDH, allSolidsIntoQD, aItem)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes2, aItem)
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(100836), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(100710)
                    If IsNothing(nTFElem) Then
                        GetDedectionsCheckContent(curEle, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                        Continue For
                    End If
                    '基于筏板底边长(有筏板垫层时取筏板垫层边长)制作面
                    Dim tfBottomArea As GraphicsBlock = Nothing
                    ' The bottom area comes from the single cushion when there is exactly one,
                    ' otherwise from curEle. This matches how QDSolid was chosen.
                    If IsNothing(colDc) = False AndAlso colDc.Count = 1 Then
                        tfBottomArea = GetBoardBottomAreaObj(colDc(1))
                    Else
                        tfBottomArea = GetBoardBottomAreaObj(curEle)
                    End If
                    ' With no bottom area, or without isQDDERule, the item adds nothing and
                    ' stfVolume stays 0.
                    If IsNothing(tfBottomArea) = True Then Continue For
                    Dim tfBottomAreaSize As Double = tfBottomArea.CalcArea
                    If isQDDERule = False Then Continue For
                    Dim FirstCountClass As ArrayList = Nothing
                    Dim FirstMinusValue As ArrayList = Nothing
                    If GetUserDefineRule(curName, aItem, FirstCountClass, FirstMinusValue) Then
                        ' If QDSolid was built, its own calculator uses the bottom area; otherwise
                        ' this falls back to the DE calculation on TFSolid.
                        If IsNothing(QDSolid) = False Then
                            stfVolume = CalcQDTFVol(nTFElem, QDSolid, tfBottomArea, tfBottomAreaSize, dHeight, nTFIntIsectCategory, FirstCountClass, tmpCalRes, IsS, solidArrsIntoQD, allSolidsDe, aItem)
                        Else
                            stfVolume = CalcDETFVol(TFSolid, tfAreaForDeepthCal, dHeight, isStanderType, fixNoPrecisionValue, nTFIntIsectCategory, FirstCountClass, tmpCalRes, IsS, solidArrsIntoQD, allSolidsDe, aItem)
                        End If

                        ' As in the first TF item, one rule makes the second-rule inputs identical
                        ' to the first.
                        stfdhVolume = stfVolume
                        IsStanderS = IsS
                        solidArrsDHIntoQD = solidArrsIntoQD
                        allSolidsDHIntoQD = allSolidsDe
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                    Else
                        If IsNothing(QDSolid) = False Then
                            stfVolume = CalcQDTFVol(nTFElem, QDSolid, tfBottomArea, tfBottomAreaSize, dHeight, nTFIntIsectCategory, FirstCountClass, tmpCalRes, IsS, solidArrsIntoQD, allSolidsDe, aItem)
                            stfdhVolume = CalcQDTFVol(nTFElem, QDSolid, tfBottomArea, tfBottomAreaSize, dHeight, nTFIntIsectCategory, FirstMinusValue, tmpCalRes2, IsStanderS, solidArrsDHIntoQD, allSolidsDHIntoQD, aItem)
                        Else
                            stfVolume = CalcDETFVol(TFSolid, tfAreaForDeepthCal, dHeight, isStanderType, fixNoPrecisionValue, nTFIntIsectCategory, FirstCountClass, tmpCalRes, IsS, solidArrsIntoQD, allSolidsDe, aItem)
                            stfdhVolume = CalcDETFVol(TFSolid, tfAreaForDeepthCal, dHeight, isStanderType, fixNoPrecisionValue, nTFIntIsectCategory, FirstMinusValue, tmpCalRes2, IsStanderS, solidArrsDHIntoQD, allSolidsDHIntoQD, aItem)
                        End If
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes2, aItem)
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(25188), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8602)
                    ' This HTT item builds on stfVolume and the solids from the second TF item. If
                    ' that item has not run yet, it reads zeros and empty collections.
                    If codeCol.Contains(aItem) = False Then Continue For
                    If IsNothing(nTFElem) Then
                        GetDedectionsCheckContent(curEle, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                        Continue For
                    End If
                    '基于筏板底边长(有筏板垫层时取筏板垫层边长)制作面
                    Dim tfBottomArea As GraphicsBlock = Nothing
                    If IsNothing(colDc) = False AndAlso colDc.Count = 1 Then
                        tfBottomArea = GetBoardBottomAreaObj(colDc(1))
                    Else
                        tfBottomArea = GetBoardBottomAreaObj(curEle)
                    End If
                    If IsNothing(tfBottomArea) = True Then Continue For
                    If isQDDERule Then
                        Dim FirstCountClass As ArrayList = Nothing
                        Dim FirstMinusValue As ArrayList = Nothing
                        If GetUserDefineRule(curName, aItem, FirstCountClass, FirstMinusValue) Then
                            If IsNothing(QDSolid) = False Then
                                ' stfHj is the first-rule HTT volume; TFDHZEVolume2 holds the
                                ' second-rule one for the last item group.
                                stfHj = CalcQDHTTVol(nTFElem, stfVolume, QDSolid, tfBottomArea, dHeight, nTFIntIsectCategory, FirstCountClass, IsS, solidArrsIntoQD, allSolidsDe, tmpCalRes, aItem)
                            Else
                                stfHj = CalcDEHTTVol(nTFElem, stfVolume, TFSolid, dHeight, fixNoPrecisionValue, nTFIntIsectCategory, FirstCountClass, IsS, solidArrsIntoQD, allSolidsDe, tmpCalRes, aItem)
                            End If

                            TFDHZEVolume2 = stfHj
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes, aItem)
                        Else
                            If IsNothing(QDSolid) = False Then
                                stfHj = CalcQDHTTVol(nTFElem, stfVolume, QDSolid, tfBottomArea, dHeight, nTFIntIsectCategory, FirstCountClass, IsS, solidArrsIntoQD, allSolidsDe, tmpCalRes, aItem)
                                TFDHZEVolume2 = CalcQDHTTVol(nTFElem, stfdhVolume, QDSolid, tfBottomArea, dHeight, nTFIntIsectCategory, FirstMinusValue, IsStanderS, solidArrsDHIntoQD, allSolidsDHIntoQD, tmpCalRes2, aItem)
                            Else
                                stfHj = CalcDEHTTVol(nTFElem, stfVolume, TFSolid, dHeight, fixNoPrecisionValue, nTFIntIsectCategory, FirstCountClass, IsS, solidArrsIntoQD, allSolidsDe, tmpCalRes, aItem)
                                TFDHZEVolume2 = CalcDEHTTVol(nTFElem, stfdhVolume, TFSolid, dHeight, fixNoPrecisionValue, nTFIntIsectCategory, FirstMinusValue, IsStanderS, solidArrsDHIntoQD, allSolidsDHIntoQD, tmpCalRes2, aItem)
                            End If

                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes2, aItem)
                        End If
                    Else
                        ' The plain path only floors stfHj at zero. The result objects are added
                        ' as they are, carrying just the common characteristic and remark.
                        If stfHj < 0 Then
                            stfHj = 0
                        End If
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(25204), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8580)
                    ' This HTT item reads ntfVolume and the solids from the first TF volume item.
                    If codeCol.Contains(aItem) = False Then Continue For
                    If IsNothing(nTFElem) Then
                        GetDedectionsCheckContent(curEle, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                        Continue For
                    End If

                    If isQDDERule Then
                        Dim FirstCountClass As ArrayList = Nothing
                        Dim FirstMinusValue As ArrayList = Nothing
                        If GetUserDefineRule(curName, aItem, FirstCountClass, FirstMinusValue) Then
                            ' With one rule, TFDHZEVolume1 equals ntfHj, so both offset
                            ' collections use the same HTT value.
                            ntfHj = CalcDEHTTVol(nTFElem, ntfVolume, TFSolid, dHeight, fixNoPrecisionValue, nTFIntIsectCategory, FirstCountClass, IsN, solidArrs, allSolids, tmpCalRes, aItem)
                            TFDHZEVolume1 = ntfHj
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes, aItem)
                        Else
                            ntfHj = CalcDEHTTVol(nTFElem, ntfVolume, TFSolid, dHeight, fixNoPrecisionValue, nTFIntIsectCategory, FirstCountClass, IsN, solidArrs, allSolids, tmpCalRes, aItem)
                            TFDHZEVolume1 = CalcDEHTTVol(nTFElem, ntfdhVolume, TFSolid, dHeight, fixNoPrecisionValue, nTFIntIsectCategory, FirstMinusValue, IsStanderN, solidArrsDH, allSolidsIntoQD, tmpCalRes2, aItem)
                            colResultN.Add(tmpCalRes, aItem)
                            colResultS.Add(tmpCalRes2, aItem)
                        End If
                    Else
                        ' ntfHj is floored at zero, and deductions are checked against TFSolid
                        ' before both collections get the same object.
                        If ntfHj < 0 Then
                            ntfHj = 0
                        End If
                        GetDedectionsCheckContent(TFSolid, d_col, ElevationLib.MemoryProperDataClass.CurType, aItem, tmpCalRes)
                        colResultN.Add(tmpCalRes, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8910), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8626)
                    If codeCol.Contains(aItem) = False Then
                        Continue For
                    End If
                    If IsNothing(nTFElem) Then
                        ' With no TF element, the two result objects are added crosswise. At this
                        ' point both hold only the common characteristic and remark.
                        colResultN.Add(tmpCalRes2, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                        Continue For
                    End If
                    Dim col = New Collection
                    Dim col2 = New Collection
                    ' Each remark part is followed by the same looked-up string. The TRLB part is
                    ' taken from the TF element.
                    tmpCalRes.remark = tmpCalRes.remark & GetKCKWXS() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    tmpCalRes2.remark = tmpCalRes2.remark & GetKCKWXS() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)

                    tmpCalRes.remark += GetWTFHW(dHeight) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    tmpCalRes2.remark += GetWTFHW(dHeight) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    tmpCalRes.remark += GetWTJX() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    tmpCalRes.remark += GetTRLB(nTFElem) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    tmpCalRes2.remark += GetWTJX() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    tmpCalRes2.remark += GetTRLB(nTFElem) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)

                    If PubModule.isQDDERule Then
                        Dim FirstCountClass As ArrayList = Nothing
                        Dim FirstMinusValue As ArrayList = Nothing
                        ' The return value is ignored here; the offsets come from GetItemAddValue.
                        GetUserDefineRule(curName, aItem, FirstCountClass, FirstMinusValue)
                        Dim FirstAddResults2 As Collection = Nothing
                        Dim FirstAddResults As Collection = Nothing
                        ' Both returned collections hold pairs: an offset value at each odd
                        ' position and the key for it at the next position. An odd count would
                        ' index past the end.
                        GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, aItem, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8956), FirstAddResults2, FirstAddResults)

                        Dim col1 = New Collection
                        If FirstAddResults2.Count > 0 Then
                            ' col1 caches one result per offset value. For example, the pairs
                            ' (0.3, A) and (0.3, B) run CalcTFWY once, and B gets a copy of A's
                            ' result.
                            For I = 1 To FirstAddResults2.Count Step 2
                                If col1.Contains(CStr(FirstAddResults2(I))) Then
                                    tmpCalRes2 = col1(FirstAddResults2(I)).Copy
                                    col2.Add(tmpCalRes2.Copy, CStr(FirstAddResults2(I + 1)))
                                Else
                                    Dim nAddValue As Double = FirstAddResults2(I)
                                    ' First-rule offsets use ntfVolume and ntfHj and go into col2,
                                    ' which is added to colResultN.
                                    CalcTFWY(ntfVolume, ntfHj, nAddValue, tmpCalRes2)
                                    col2.Add(tmpCalRes2.Copy, CStr(FirstAddResults2(I + 1)))
                                    col1.Add(tmpCalRes2.Copy, CStr(FirstAddResults2(I)))
                                End If
                            Next
                        End If

                        Dim col_1 = New Collection
                        If FirstAddResults.Count > 0 Then
                            For I = 1 To FirstAddResults.Count Step 2
                                If col_1.Contains(CStr(FirstAddResults(I))) Then
                                    tmpCalRes = col_1(FirstAddResults(I)).Copy
                                    col.Add(tmpCalRes.Copy, CStr(FirstAddResults(I + 1)))
                                Else
                                    Dim nAddValue As Double = FirstAddResults(I)
                                    ' Second-rule offsets use ntfdhVolume and TFDHZEVolume1 and go
                                    ' into col, which is added to colResultS.
                                    CalcTFWY(ntfdhVolume, TFDHZEVolume1, nAddValue, tmpCalRes)
                                    col.Add(tmpCalRes.Copy, CStr(FirstAddResults(I + 1)))
                                    col_1.Add(tmpCalRes.Copy, CStr(FirstAddResults(I)))
                                End If
                            Next
                        End If
                        AddResult(colResultN, colResultS, col2, col, aItem)
                    Else
                        ' Without isQDDERule, both empty collections are added under the item key.
                        colResultN.Add(col2, aItem)
                        colResultS.Add(col, aItem)
                    End If
                ' Same offset process as the previous group, but using the volumes from the second
                ' TF item.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8650)
                    If codeCol.Contains(aItem) = False Then
                        Continue For
                    End If
                    If IsNothing(nTFElem) Then
                        colResultN.Add(tmpCalRes2, aItem)
                        colResultS.Add(tmpCalRes, aItem)
                        Continue For
                    End If
                    Dim col = New Collection
                    Dim col2 = New Collection

                    tmpCalRes.remark = tmpCalRes.remark & GetKCKWXS() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    tmpCalRes2.remark = tmpCalRes2.remark & GetKCKWXS() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)

                    tmpCalRes.remark += GetWTFHW(dHeight) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    tmpCalRes2.remark += GetWTFHW(dHeight) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)

                    tmpCalRes.remark += GetWTJX() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    tmpCalRes.remark += GetTRLB(nTFElem) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)

                    tmpCalRes2.remark += GetWTJX() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    tmpCalRes2.remark += GetTRLB(nTFElem) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)

                    If PubModule.isQDDERule Then
                        Dim FirstCountClass As ArrayList = Nothing
                        Dim FirstMinusValue As ArrayList = Nothing
                        GetUserDefineRule(curName, aItem, FirstCountClass, FirstMinusValue)
                        Dim FirstAddResults2 As Collection = Nothing
                        Dim FirstAddResults As Collection = Nothing
                        GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, aItem, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8956), FirstAddResults2, FirstAddResults)

                        Dim col1 = New Collection
                        If FirstAddResults2.Count > 0 Then
                            For I = 1 To FirstAddResults2.Count Step 2
                                If col1.Contains(CStr(FirstAddResults2(I))) Then
                                    tmpCalRes2 = col1(FirstAddResults2(I)).Copy
                                    col2.Add(tmpCalRes2.Copy, CStr(FirstAddResults2(I + 1)))
                                Else
                                    Dim nAddValue As Double = FirstAddResults2(I)
                                    ' First-rule offsets use stfVolume and stfHj.
                                    CalcTFWY(stfVolume, stfHj, nAddValue, tmpCalRes2)
                                    col2.Add(tmpCalRes2.Copy, CStr(FirstAddResults2(I + 1)))
                                    col1.Add(tmpCalRes2.Copy, CStr(FirstAddResults2(I)))
                                End If
                            Next
                        End If

                        Dim col_1 = New Collection
                        If FirstAddResults.Count > 0 Then
                            For I = 1 To FirstAddResults.Count Step 2
                                If col_1.Contains(CStr(FirstAddResults(I))) Then
                                    tmpCalRes = col_1(FirstAddResults(I)).Copy
                                    col.Add(tmpCalRes.Copy, CStr(FirstAddResults(I + 1)))
                                Else
                                    Dim nAddValue As Double = FirstAddResults(I)
                                    ' Second-rule offsets use stfdhVolume and TFDHZEVolume2.
                                    CalcTFWY(stfdhVolume, TFDHZEVolume2, nAddValue, tmpCalRes)
                                    col.Add(tmpCalRes.Copy, CStr(FirstAddResults(I + 1)))
                                    col_1.Add(tmpCalRes.Copy, CStr(FirstAddResults(I)))
                                End If
                            Next
                        End If
                        AddResult(colResultN, colResultS, col2, col, aItem)
                    Else
                        colResultN.Add(col2, aItem)
                        colResultS.Add(col, aItem)
                    End If
                Case Else
                    ' Unmatched items are cleared but never added to either collection.
                    tmpCalRes.formula = "" '默认直接置空
                    tmpCalRes.result = 0
            End Select
        Next

        ' Both collections are aggregated only under isQDDERule: each in its own mode, then the N
        ' and S results together, then the enterprise result from colResultS.
        If isQDDERule Then
            GetItemResult(colResultN, Mode.ZDYDE)
            GetItemResult(colResultS, Mode.ZDYQD)
            GetQDResult(colResultN, colResultS)
            GetEnterpriseResult(colResultS)
        End If

    End Sub

End Class
