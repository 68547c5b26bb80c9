' Computes excavation earthwork volumes for three cases, each time deducting the volume of
' elements that overlap the excavation body, and records how it got the number. CalcQDTFVol starts
' from plan area times height, while CalcDEHTTVol and CalcQDHTTVol start from a volume the caller
' has already calculated. All three follow the same path. They append the same four remark lines,
' then fill a FoundationInterElem with elements matched through the rule strings in arrRule.
' GetHTTCrossVolume then returns the overlap volume for each category, and the methods write a
' text formula plus the unclamped result into calcResult and list deducted ids through
' GetDedectionsCheckContent. They share class state (curEle, CurType and the col* element
' collections) and return the volume floored at zero.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Architecture
Imports CPTCalc.PubModule
Imports Autodesk.Revit.Creation
Imports CadLib
Imports CPTCalc.modCommonInfo
Imports Autodesk.Revit.DB.Structure
Imports System.Collections.ObjectModel
Imports System.Text.Encoding
Imports LockClass
Imports System.Runtime.CompilerServices
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports CptLib
Imports RevitGeometryLib
Imports System.Windows
Imports ProjectXmlAndImge
Imports GraphicsMathLib
Imports CPTCalc.TJUtility
Imports CPTCalc.VolumeCalcModuleAuxiliary

Partial Public Class BasicClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 计算坡地后浇缝,凹槽实体与土方创建体实体直接求差集版（2019.4.20）
    ''' </summary>
    Protected Function CalcDEHTTVol(ByVal tfElem As Element, ByVal calculatedDETFVol As Double, ByVal tfSolid As Solid,
                                ByVal tfHeight As Double, ByVal tfDedSet As TFDeductionSetting, ByVal tfInterCat As TFIntersectCategory, arrRule As ArrayList,
                                ByVal isDESubTF As Boolean, ByVal crossTFSolids As Solid(), ByVal coltf3DCheckId As Collection,
                                ByRef calcResult As CalcResult, ByVal countItem As String) As Double
        Dim reVal As Double = 0
        ' Four remark lines are appended in a fixed order, each ended by BNS; the other two
        ' methods repeat this order so all remarks read alike.
        calcResult.remark &= GetKCKWXS() & BNS
        calcResult.remark &= GetWTFHW(tfHeight) & BNS
        calcResult.remark &= GetWTJX() & BNS
        calcResult.remark &= GetTRLB(tfElem) & BNS
        ' crossSolids stays Nothing unless the slope-strip rule or isDESubTF applies, and whatever
        ' it holds is passed on to GetHTTCrossVolume.
        Dim crossSolids As Solid() = Nothing
        Dim tfFoundations As New FoundationInterElem
        Dim isDE As Boolean = False
        Dim qdtfCrossVol As Double = 0
        ' Collects integer ids keyed by their string form; GetTFCrossVolume or the copy loop below
        ' fills it, and both GetHTTCrossVolume and GetDedectionsCheckContent read it.
        Dim col3DCheckId As New Collection

        ' With a Nothing or empty arrRule no category is filled and isDE stays False, yet the
        ' isDESubTF branch further down still copies the earlier ids.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            Dim judgement As New Judgement
            ' isDESubTF alone is enough to reuse the supplied crossTFSolids, even when the rule
            ' string is absent.
            If arrRule.Contains("挖坡地中后浇缝") OrElse isDESubTF = True Then
                crossSolids = crossTFSolids
                isDE = True
            End If

            If arrRule.Contains("桩") = True Then
                ' Each rule string that is present fills one collection on tfFoundations with the
                ' elements FilterHTTIntersectElement keeps from the matching class collection;
                ' categories whose rule is absent are left as FoundationInterElem initialises
                ' them.
                tfFoundations.colInterZJ = FilterHTTIntersectElement(curEle, tfElem, colZJ)
            End If

            If arrRule.Contains("集水坑、电梯井坑") Then
                tfFoundations.colInterMtj = FilterHTTIntersectElement(curEle, tfElem, colMtj)
                ' Besides the filtered elements, curEle itself joins the category when
                ' judgement.IsFBJC accepts CurType; the later blocks apply the same pattern with
                ' their own checks.
                If judgement.IsFBJC(CurType) Then
                    tfFoundations.colInterMtj.Add(curEle)
                End If
            End If

            ' Either of two rule strings fills the same colInterDLJC, so both feed one deduction
            ' term.
            If arrRule.Contains("电梯底及集水坑垫层") OrElse arrRule.Contains("垫层-定型构件不需要扣") Then
                tfFoundations.colInterDLJC = FilterHTTIntersectElement(curEle, tfElem, colDLJC)
                If judgement.IsDLJC(CurType) Then
                    tfFoundations.colInterDLJC.Add(curEle)
                End If
            End If

            If arrRule.Contains("止水帷幕") Then
                tfFoundations.colInterZD = FilterHTTIntersectElement(curEle, tfElem, colZD)
                If judgement.IsZD(CurType) Then
                    tfFoundations.colInterZD.Add(curEle)
                End If
            End If

            If arrRule.Contains("所有构件") Then
                tfFoundations.colInterPole = FilterHTTIntersectElement(curEle, tfElem, colPole)
            End If

            If arrRule.Contains("集水井") = True Then
                tfFoundations.colInterJSJ = FilterHTTIntersectElement(curEle, tfElem, colJSJ)
                tfFoundations.colInterJSJ = FilterHTTIntersectElement(curEle, tfElem, colJSJ)
                If judgement.IsJSJ(CurType) Then
                    tfFoundations.colInterJSJ.Add(curEle)
                End If
            End If

            If arrRule.Contains("基础承台层") = True Then
                tfFoundations.colInterJCL = FilterHTTIntersectElement(curEle, tfElem, colJCL)
                If judgement.IsJCL(CurType) Then
                    tfFoundations.colInterJCL.Add(curEle)
                End If
            End If

            ' Both spellings of the well rule lead to the same colInterTXJC collection.
            If arrRule.Contains("筒形/梯形集水井") = True OrElse arrRule.Contains("筒形/梯形集水井坑") = True Then
                tfFoundations.colInterTXJC = FilterHTTIntersectElement(curEle, tfElem, colTXJC)
                If judgement.IsTXJC(CurType) Then
                    tfFoundations.colInterTXJC.Add(curEle)
                End If
            End If

            If arrRule.Contains("卡槽、砌筑砖胎") Then
                tfFoundations.colInterKJZ = FilterHTTIntersectElement(curEle, tfElem, colKJZ)
            End If

            If arrRule.Contains("桥桩") Then
                tfFoundations.colInterQZ = FilterHTTIntersectElement(curEle, tfElem, colQZ)
            End If

            If arrRule.Contains("挖承台梁") Then
                tfFoundations.colInterGirder = FilterHTTIntersectElement(curEle, tfElem, colGirder)
            End If

            If arrRule.Contains("连梁") = True Then
                tfFoundations.colInterLL = FilterHTTIntersectElement(curEle, tfElem, colLL)
            End If

            If arrRule.Contains("挖地下室墙") = True Then
                tfFoundations.colInterTQ = FilterHTTIntersectElement(curEle, tfElem, colTQ)
                If judgement.IsTWall(CurType) Then
                    tfFoundations.colInterTQ.Add(curEle)
                End If
            End If

            If arrRule.Contains("岩石、大放缩") = True Then
                tfFoundations.colInterXJB = FilterHTTIntersectElement(curEle, tfElem, colXJB)
                If judgement.IsXJB(CurType) Then
                    tfFoundations.colInterXJB.Add(curEle)
                End If
            End If

            If arrRule.Contains("电梯底及集水坑左、右侧壁") = True Then
                tfFoundations.colInterDC1 = FilterHTTIntersectElement(curEle, tfElem, colDc1)
            End If
            If arrRule.Contains("定型组合柱中填充墙") = True Then
                tfFoundations.colInterZM1 = FilterHTTIntersectElement(curEle, tfElem, colZM1)
            End If
        End If
        ' Overlap with the solids is measured here only for a fresh run. When isDESubTF is True,
        ' qdtfCrossVol stays 0 and the earlier run's ids are merged in instead. When both flags
        ' are False, no overlap is measured at all.
        If isDE = True AndAlso isDESubTF = False Then
            qdtfCrossVol = GetTFCrossVolume(PubModule.m_doc, PubModule.m_app, tfSolid, tfInterCat, tfDedSet, False, crossSolids, col3DCheckId)
        ElseIf isDESubTF = True Then
            For Each int3Did As Integer In coltf3DCheckId
                ' The key check stops Collection.Add from throwing on a duplicate key when an id
                ' is already present.
                If col3DCheckId.Contains(int3Did) = False Then col3DCheckId.Add(int3Did, int3Did.ToString)
            Next
        End If
        ' Returns one volume per category, and these are subtracted directly, so they share the
        ' unit of calculatedDETFVol rather than needing the 1000-cubed division applied to
        ' qdtfCrossVol.
        Dim Info As VolumeModuleInfo = GetHTTCrossVolume(tfSolid, crossSolids, tfFoundations, col3DCheckId, countItem)
        ' The formula lists all sixteen category terms one by one; the arithmetic below groups ten
        ' of them in brackets but subtracts the same sixteen, so edits must keep both in step.
        calcResult.formula = "创建体模型体积" & CTDbl(calculatedDETFVol) & "-土方中模型体积（立方米）" & CTDbl(qdtfCrossVol / 1000 / 1000 / 1000) & "-桩" & CTDbl(Info.interZJVol) _
        & "-顶面构件（卡槽、高度要求框架柱）" & CTDbl(Info.interMtjVol) & "-地下室底板附加" & CTDbl(Info.interDlctVol) & "-其它构件（止水帷幕、定型构件）" & CTDbl(Info.interZDVol) _
        & "-所有构件" & CTDbl(Info.interPoleVol) & "-井" & CTDbl(Info.interJsjVol) & "-筒形井" & CTDbl(Info.interTXJCVol) & "-基础承台层" & CTDbl(Info.interJCLVol) _
        & "-砌筑砖胎" & CTDbl(Info.interKJZVol) & "-桥桩" & CTDbl(Info.interQZVol) & "-挖承台梁" & CTDbl(Info.interGirderVol) & "-连梁" & CTDbl(Info.interLLVol) & "-地下室墙" & CTDbl(Info.interTQVol) & "-岩石、大放缩（附加量）" & CTDbl(Info.interXJBVol) _
         & "-电梯底及集水坑左、右侧壁" & CTDbl(Info.interDcVol) & "-定型组合柱中砖墙" & CTDbl(Info.interZMVol)

        ' qdtfCrossVol is divided by 1000 three times to match the cubic-metre label, e.g. 10 -
        ' 1.5e9/1e9 - 0.8 of category volumes gives 7.7.
        reVal = calculatedDETFVol _
            - qdtfCrossVol / 1000 / 1000 / 1000 _
            - Info.interKJZVol _
            - Info.interQZVol - Info.interGirderVol - Info.interLLVol - Info.interTQVol _
            - Info.interXJBVol _
            - (Info.interZJVol + Info.interMtjVol + Info.interDlctVol + Info.interZDVol + Info.interPoleVol + Info.interJsjVol + Info.interJCLVol + Info.interTXJCVol + Info.interDcVol + Info.interZMVol)
        ' calcResult.result keeps the raw value, which may be negative, while the returned value
        ' is floored at zero; a raw -0.3 is stored as -0.3 but returned as 0.
        calcResult.result = reVal
        If reVal < 0 Then reVal = 0

        '挖土方扣减内容
        GetDedectionsCheckContent(tfSolid, col3DCheckId, CurType, countItem, calcResult)
        ' Deduction ids were already written to calcResult, so the caller receives both the
        ' clamped value and the detail.
        Return reVal
    End Function


    ''' <summary>
    ''' 计算 2018-7-26
    ''' </summary>
    ''' <param name="tfElem"></param>
    ''' <param name="qdhttTFSolid"></param>
    ''' <param name="tfHeight"></param>
    ''' <param name="tfInterCat"></param>
    ''' <returns></returns>
    Protected Function CalcQDTFVol(ByVal tfElem As Element, ByVal qdhttTFSolid As Solid, ByVal qdtfAreaGraphy As GraphicsBlock,
                               ByVal tfArea As Double,
                               ByVal tfHeight As Double, ByVal tfInterCat As TFIntersectCategory, ByVal arrRule As ArrayList,
                               ByRef calcResult As CalcResult, ByRef isQDSubTF As Boolean, ByRef crossQDTFSolids As Solid(),
                               ByRef col3DCheckId As Collection, ByVal countItem As String) As Double
        ' Same remark sequence as the other two methods, so the three outputs stay consistent.
        Dim reVal As Double = 0
        calcResult.remark &= GetKCKWXS() & BNS
        calcResult.remark &= GetWTFHW(tfHeight) & BNS
        calcResult.remark &= GetWTJX() & BNS
        calcResult.remark &= GetTRLB(tfElem) & BNS

        ' The caller's collection is replaced, not added to, so ids from any previous call are
        ' discarded before this run fills it.
        col3DCheckId = New Collection
        Dim isDE As Boolean = False
        Dim qdtfCrossVol As Double = 0
        Dim tfFoundations As New FoundationInterElem
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            Dim judgement As New Judgement
            ' Any of the three slope rules sets isQDSubTF to True for the caller; nothing here
            ' sets it back to False, so without these rules the caller's own value is kept.
            If arrRule.Contains("挖坡地中后浇缝") OrElse arrRule.Contains("坡地开挖") = True OrElse arrRule.Contains("整个地下室坡地开挖") = True Then
                isDE = True
                isQDSubTF = True
            End If

            ' Only six categories are taken in this mode, namely the ones the other methods
            ' subtract outside the bracketed group.
            If arrRule.Contains("卡槽、砌筑砖胎") Then
                tfFoundations.colInterKJZ = FilterHTTIntersectElement(curEle, tfElem, colKJZ)
            End If

            If arrRule.Contains("桥桩") Then
                tfFoundations.colInterQZ = FilterHTTIntersectElement(curEle, tfElem, colQZ)
            End If

            If arrRule.Contains("挖承台梁") Then
                tfFoundations.colInterGirder = FilterHTTIntersectElement(curEle, tfElem, colGirder)
            End If

            If arrRule.Contains("连梁") = True Then
                tfFoundations.colInterLL = FilterHTTIntersectElement(curEle, tfElem, colLL)
            End If

            If arrRule.Contains("挖地下室墙") = True Then
                tfFoundations.colInterTQ = FilterHTTIntersectElement(curEle, tfElem, colTQ)
                If judgement.IsTWall(CurType) Then
                    tfFoundations.colInterTQ.Add(curEle)
                End If
            End If

            If arrRule.Contains("岩石、大放缩") = True Then
                tfFoundations.colInterXJB = FilterHTTIntersectElement(curEle, tfElem, colXJB)
                If judgement.IsXJB(CurType) Then
                    tfFoundations.colInterXJB.Add(curEle)
                End If
            End If
        End If

        ' GetQDTFCrossVolume receives the ByRef crossQDTFSolids and the fresh col3DCheckId, so
        ' whatever they hold afterwards goes back to the caller. They match the crossQDTFSolids
        ' and colqdtf3DCheckId inputs of CalcQDHTTVol.
        If isDE = True Then
            qdtfCrossVol = GetQDTFCrossVolume(tfElem, qdtfAreaGraphy, tfInterCat, crossQDTFSolids, col3DCheckId)
        End If
        ' No cross solids are passed here, unlike in the two HTT methods; only the six filled
        ' categories contribute.
        Dim Info As VolumeModuleInfo = GetHTTCrossVolume(qdhttTFSolid, Nothing, tfFoundations, col3DCheckId, countItem)

        ' The formula starts with plain area times height, with millimetre values shown in metres.
        calcResult.formula = "" & CTDbl(tfArea / 1000 / 1000) & "*" & CTDbl(tfHeight / 1000) & "-土方中模型体积（立方米）" & CTDbl(qdtfCrossVol / 1000 / 1000 / 1000) _
        & "-砌筑砖胎" & CTDbl(Info.interKJZVol) & "-桥桩" & CTDbl(Info.interQZVol) & "-挖承台梁" & CTDbl(Info.interGirderVol) & "-连梁" & CTDbl(Info.interLLVol) & "-地下室墙" & CTDbl(Info.interTQVol) & "-岩石、大放缩（附加量）" & CTDbl(Info.interXJBVol)

        ' The base volume converts square millimetres and millimetres to metres, e.g. tfArea
        ' 20,000,000 and tfHeight 1500 give 20 * 1.5 = 30 before deductions.
        reVal = tfArea / 1000 / 1000 * tfHeight / 1000 _
            - qdtfCrossVol / 1000 / 1000 / 1000 _
            - Info.interKJZVol _
            - Info.interQZVol - Info.interGirderVol - Info.interLLVol - Info.interTQVol _
            - Info.interXJBVol
        ' The unclamped value is stored before the deduction content is added; the floor is
        ' applied only to the return value.
        calcResult.result = reVal
        '挖土方扣减内容
        GetDedectionsCheckContent(qdhttTFSolid, col3DCheckId, CurType, countItem, calcResult)
        ' Flooring after GetDedectionsCheckContent has the same effect as before it, because reVal
        ' is not passed to that call.
        If reVal < 0 Then reVal = 0
        Return reVal
    End Function

    ''' <summary>
    ''' 计算模板 2018-7-28
    ''' </summary>
    ''' <param name="tfElem"></param>
    ''' <param name="qdhttTFSolid"></param>
    ''' <param name="tfHeight"></param>
    ''' <param name="tfInterCat"></param>
    ''' <returns></returns>
    Protected Function CalcQDHTTVol(ByVal tfElem As Element, ByVal calculatedQDTFVol As Double,
                                ByVal qdhttTFSolid As Solid, ByVal qdtfAreaGraphy As GraphicsBlock,
                                ByVal tfHeight As Double, ByVal tfInterCat As TFIntersectCategory, arrRule As ArrayList, ByVal isQDSubTF As Boolean,
                                ByVal crossQDTFSolids As Solid(), ByVal colqdtf3DCheckId As Collection,
                                ByRef calcResult As CalcResult, ByVal countItem As String) As Double
        ' Mirrors CalcDEHTTVol, but it measures overlap with GetQDTFCrossVolume on the area
        ' graphic rather than with GetTFCrossVolume on a solid.
        calcResult.remark &= GetKCKWXS() & BNS
        calcResult.remark &= GetWTFHW(tfHeight) & BNS
        calcResult.remark &= GetWTJX() & BNS
        calcResult.remark &= GetTRLB(tfElem) & BNS
        Dim reVal As Double = 0
        ' Holds crossQDTFSolids only when the strip rule or isQDSubTF applies; otherwise Nothing
        ' is passed to GetHTTCrossVolume.
        Dim crossSolids As Solid() = Nothing
        Dim tfFoundations As New FoundationInterElem
        Dim isDE As Boolean = False
        Dim qdtfCrossVol As Double = 0
        Dim col3DCheckId As New Collection

        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            Dim judgement As New Judgement
            ' isQDSubTF by itself selects the supplied solids, matching the flag CalcQDTFVol can
            ' set.
            If arrRule.Contains("挖坡地中后浇缝") OrElse isQDSubTF = True Then
                crossSolids = crossQDTFSolids
                isDE = True
            End If

            ' The sixteen category blocks follow the same rule strings and judgement checks as
            ' CalcDEHTTVol, so a new category has to be added in both methods.
            If arrRule.Contains("桩") = True Then
                tfFoundations.colInterZJ = FilterHTTIntersectElement(curEle, tfElem, colZJ)
            End If

            If arrRule.Contains("集水坑、电梯井坑") Then
                tfFoundations.colInterMtj = FilterHTTIntersectElement(curEle, tfElem, colMtj)
                If judgement.IsFBJC(CurType) Then
                    tfFoundations.colInterMtj.Add(curEle)
                End If
            End If

            If arrRule.Contains("电梯底及集水坑垫层") OrElse arrRule.Contains("垫层-定型构件不需要扣") Then
                tfFoundations.colInterDLJC = FilterHTTIntersectElement(curEle, tfElem, colDLJC)
                If judgement.IsDLJC(CurType) Then
                    tfFoundations.colInterDLJC.Add(curEle)
                End If
            End If

            If arrRule.Contains("止水帷幕") Then
                tfFoundations.colInterZD = FilterHTTIntersectElement(curEle, tfElem, colZD)
                If judgement.IsZD(CurType) Then
                    tfFoundations.colInterZD.Add(curEle)
                End If
            End If

            If arrRule.Contains("所有构件") Then
                tfFoundations.colInterPole = FilterHTTIntersectElement(curEle, tfElem, colPole)
            End If

            If arrRule.Contains("集水井") = True Then
                tfFoundations.colInterJSJ = FilterHTTIntersectElement(curEle, tfElem, colJSJ)
                If judgement.IsJSJ(CurType) Then
                    tfFoundations.colInterJSJ.Add(curEle)
                End If
            End If

            If arrRule.Contains("基础承台层") = True Then
                tfFoundations.colInterJCL = FilterHTTIntersectElement(curEle, tfElem, colJCL)
                If judgement.IsJCL(CurType) Then
                    tfFoundations.colInterJCL.Add(curEle)
                End If
            End If

            If arrRule.Contains("筒形/梯形集水井") = True OrElse arrRule.Contains("筒形/梯形集水井坑") = True Then
                tfFoundations.colInterTXJC = FilterHTTIntersectElement(curEle, tfElem, colTXJC)
                If judgement.IsTXJC(CurType) Then
                    tfFoundations.colInterTXJC.Add(curEle)
                End If
            End If

            If arrRule.Contains("卡槽、砌筑砖胎") Then
                tfFoundations.colInterKJZ = FilterHTTIntersectElement(curEle, tfElem, colKJZ)
            End If

            If arrRule.Contains("桥桩") Then
                tfFoundations.colInterQZ = FilterHTTIntersectElement(curEle, tfElem, colQZ)
            End If

            If arrRule.Contains("挖承台梁") Then
                tfFoundations.colInterGirder = FilterHTTIntersectElement(curEle, tfElem, colGirder)
            End If

            If arrRule.Contains("连梁") = True Then
                tfFoundations.colInterLL = FilterHTTIntersectElement(curEle, tfElem, colLL)
            End If

            If arrRule.Contains("挖地下室墙") = True Then
                tfFoundations.colInterTQ = FilterHTTIntersectElement(curEle, tfElem, colTQ)
                If judgement.IsTWall(CurType) Then
                    tfFoundations.colInterTQ.Add(curEle)
                End If
            End If

            If arrRule.Contains("岩石、大放缩") = True Then
                tfFoundations.colInterXJB = FilterHTTIntersectElement(curEle, tfElem, colXJB)
                If judgement.IsXJB(CurType) Then
                    tfFoundations.colInterXJB.Add(curEle)
                End If
            End If

            If arrRule.Contains("电梯底及集水坑左、右侧壁") = True Then
                tfFoundations.colInterDC1 = FilterHTTIntersectElement(curEle, tfElem, colDc1)
            End If
            If arrRule.Contains("定型组合柱中填充墙") = True Then
                tfFoundations.colInterZM1 = FilterHTTIntersectElement(curEle, tfElem, colZM1)
            End If
        End If

        ' As in CalcDEHTTVol, a fresh overlap volume is computed only when isQDSubTF is False.
        ' When it is True, qdtfCrossVol stays 0 and the ids from the earlier pass are merged in.
        If isDE = True AndAlso isQDSubTF = False Then
            qdtfCrossVol = GetQDTFCrossVolume(tfElem, qdtfAreaGraphy, tfInterCat, crossSolids, col3DCheckId)
        ElseIf isQDSubTF = True Then
            ' Keying by the id string lets Contains skip ids that are already present, which
            ' prevents a duplicate-key error from Collection.Add.
            For Each int3Did As Integer In colqdtf3DCheckId
                If col3DCheckId.Contains(int3Did) = False Then col3DCheckId.Add(int3Did, int3Did.ToString)
            Next
        End If
        ' Uses qdhttTFSolid with whatever crossSolids were chosen above, plus the ids gathered so
        ' far.
        Dim Info As VolumeModuleInfo = GetHTTCrossVolume(qdhttTFSolid, crossSolids, tfFoundations, col3DCheckId, countItem)


        ' The term order must match the subtraction below; each label is followed by its value
        ' through CTDbl.
        calcResult.formula = "创建体模型体积" & CTDbl(calculatedQDTFVol) & "-土方中模型体积（立方米）" & CTDbl(qdtfCrossVol / 1000 / 1000 / 1000) & "-桩" & CTDbl(Info.interZJVol) _
        & "-顶面构件（卡槽、高度要求框架柱）" & CTDbl(Info.interMtjVol) & "-地下室底板附加" & CTDbl(Info.interDlctVol) & "-其它构件（止水帷幕、定型构件）" & CTDbl(Info.interZDVol) _
        & "-所有构件" & CTDbl(Info.interPoleVol) & "-井" & CTDbl(Info.interJsjVol) & "-筒形井" & CTDbl(Info.interTXJCVol) & "-基础承台层" & CTDbl(Info.interJCLVol) _
        & "-砌筑砖胎" & CTDbl(Info.interKJZVol) & "-桥桩" & CTDbl(Info.interQZVol) & "-挖承台梁" & CTDbl(Info.interGirderVol) & "-连梁" & CTDbl(Info.interLLVol) & "-地下室墙" & CTDbl(Info.interTQVol) & "-岩石、大放缩（附加量）" & CTDbl(Info.interXJBVol) _
         & "-电梯底及集水坑左、右侧壁" & CTDbl(Info.interDcVol) & "-定型组合柱中砖墙" & CTDbl(Info.interZMVol)

        ' Example: calculatedQDTFVol 12, qdtfCrossVol 0 because isQDSubTF was set, and category
        ' volumes totalling 2.4 give 9.6.
        reVal = calculatedQDTFVol _
            - qdtfCrossVol / 1000 / 1000 / 1000 _
            - Info.interKJZVol _
            - Info.interQZVol - Info.interGirderVol - Info.interLLVol - Info.interTQVol _
            - Info.interXJBVol _
            - (Info.interZJVol + Info.interMtjVol + Info.interDlctVol + Info.interZDVol + Info.interPoleVol + Info.interJsjVol + Info.interJCLVol + Info.interTXJCVol + Info.interDcVol + Info.interZMVol)
        ' The raw value, including any negative result, is what calcResult reports.
        calcResult.result = reVal
        '挖土方扣减内容
        GetDedectionsCheckContent(qdhttTFSolid, col3DCheckId, CurType, countItem, calcResult)
        ' Only the return value is floored; a negative calcResult.result is left as it is.
        If reVal < 0 Then
            reVal = 0
        End If
        Return reVal
    End Function

End Class
