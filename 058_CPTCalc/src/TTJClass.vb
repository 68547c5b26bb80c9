' Computes a quantity result for the current element (a length, a volume or an area) by taking a
' gross value and subtracting the amounts shared with intersecting elements. Each method reads the
' rule keys in arrRule to choose which inherited element collections take part in deductions. A
' helper (GetInterLen, GetSubVol or GetIndependentFoundationCoverArea) then measures each overlap.
' The method writes a readable formula and its numeric value into calcResult. Last, it hands the
' same faceDedectInfo collection the helper received to GetDedectionsCheckContent, so the check
' content describes the deductions just made.
Imports Autodesk.Revit.DB
Imports ElevationLib
Imports Autodesk.Revit.DB.Structure
Imports GeometryType = System.UInt32
Imports VertexIndexPair = System.UInt32

Partial Public Class TTJClass
    Inherits BasicClass
    Public Shared MFno As Integer = 801
    Dim upHeight As Integer = 0
    Dim downheight As Integer = 0
    Dim Height As Integer = 0
    Dim ply As Integer
    Private CenPt As New CadLib.PointDouble
    ''' <summary>
    ''' Read only by CalcTxjcArea, and only when one of the two related rule keys is present. Both
    ''' start as Nothing and are not filled anywhere in this file.
    ''' </summary>
    Dim colTXJC1 As Microsoft.VisualBasic.Collection = Nothing
    Dim colTXJC2 As Microsoft.VisualBasic.Collection = Nothing
    Dim temptfHeight As Double = 0
    Public Shared NeedSubClassNames As String() = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}

    ''' <summary>
    ''' Net length equals len minus the overlap lengths GetInterLen reports for ZJ, DLJC, JSJ and
    ''' TXJC elements. curve is the path along which those overlaps are measured.
    ''' </summary>
    Public Sub CalcTxjcLen(ByVal curve As Autodesk.Revit.DB.Curve, ByVal len As Double, ByVal arrRule As ArrayList, ByVal colVolCrossTXJC As Microsoft.VisualBasic.Collection, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        Dim curTXJCInterElem As New TXJCInterElem()
        Dim faceDedectInfo As New Microsoft.VisualBasic.Collection()
        ' A Nothing or empty rule list leaves every collection in curTXJCInterElem unassigned, so
        ' no element type is selected for deduction.
        If Not (arrRule Is Nothing OrElse arrRule.Count <= 0) Then
            If arrRule.Contains("相交主筋") Then curTXJCInterElem.colInterMtj = Me.colMtj
            If arrRule.Contains("相交梯柱") Then curTXJCInterElem.colInterZJ = Me.colZJ
            If arrRule.Contains("相交构件") OrElse arrRule.Contains("相交单立基础") Then curTXJCInterElem.colInterDLJC = Me.colDLJC
            If arrRule.Contains("相交集水井") Then curTXJCInterElem.colInterJSJ = Me.colJSJ
            If arrRule.Contains("相交角窗墙") Then curTXJCInterElem.colInterJCL = Me.colJCL
            ' Either of these two keys makes the caller's colVolCrossTXJC the TXJC set, rather
            ' than an inherited collection.
            If arrRule.Contains("减水板") OrElse arrRule.Contains("相交梯井") Then curTXJCInterElem.colInterTXJC = colVolCrossTXJC
        End If

        ' faceDedectInfo is a reference-type collection, so GetInterLen and the later
        ' GetDedectionsCheckContent call work on the same instance.
        Dim curTXJCLenInfo = GetInterLen(Me.curEle, curve, curTXJCInterElem, faceDedectInfo)
        '得到杯芯的长度
        calcResult.formula = "" + CTDbl(len) + "-" + CTDbl(curTXJCLenInfo.interZJLen) + "-" + CTDbl(curTXJCLenInfo.interDLJCLen) + "-" + CTDbl(curTXJCLenInfo.interJSJLen) + "-" + CTDbl(curTXJCLenInfo.interTXJCLen)
        calcResult.result = len - (curTXJCLenInfo.interZJLen + curTXJCLenInfo.interDLJCLen + curTXJCLenInfo.interJSJLen + curTXJCLenInfo.interTXJCLen)
        GetDedectionsCheckContent(curEle, faceDedectInfo, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    Public Sub CalcTxjcVol(ByVal txjcSolid As Autodesk.Revit.DB.Solid, ByVal txjcVol As Double, ByVal cuttingArea As Double, ByVal len As Double, ByVal arrRule As ArrayList, ByVal colVolCrossTXJC As Microsoft.VisualBasic.Collection, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        Dim colInterMtj As Microsoft.VisualBasic.Collection = Nothing
        Dim colInterJSJ As Microsoft.VisualBasic.Collection = Nothing
        Dim colInterJCL As Microsoft.VisualBasic.Collection = Nothing
        Dim colInterZJ As Microsoft.VisualBasic.Collection = Nothing
        Dim colInterDLJC As Microsoft.VisualBasic.Collection = Nothing
        Dim colInterHJD As Microsoft.VisualBasic.Collection = Nothing   '增加汇集点抵扣
        Dim colInterKJZ As Microsoft.VisualBasic.Collection = Nothing
        Dim colInterQZ As Microsoft.VisualBasic.Collection = Nothing
        Dim colInterGirder As Microsoft.VisualBasic.Collection = Nothing
        Dim colInterLL As Microsoft.VisualBasic.Collection = Nothing
        Dim colInterTQ As Microsoft.VisualBasic.Collection = Nothing
        Dim colInterXJB As Microsoft.VisualBasic.Collection = Nothing
        Dim colInterTXJC As Microsoft.VisualBasic.Collection = Nothing
        Dim faceDedectInfo As New Microsoft.VisualBasic.Collection()
        If Not (arrRule Is Nothing OrElse arrRule.Count <= 0) Then
            If arrRule.Contains("相交梯柱") Then colInterZJ = Me.colZJ
            ' When this key is present, the slab-edge collection is combined with the colMtj
            ' collection through AddTwoCollection, so slab edges are deducted together with the
            ' Mtj elements.
            If arrRule.Contains("相交主筋") Then
                colInterMtj = Me.colMtj
                AddTwoCollection(Nothing, Me.colSlabEdge, colInterMtj)
            End If
            If arrRule.Contains("相交构件") OrElse arrRule.Contains("相交单立基础") Then colInterDLJC = Me.colDLJC
            If arrRule.Contains("相交空间组") Then colInterKJZ = Me.colKJZ
            If arrRule.Contains("相交圈柱") Then colInterQZ = Me.colQZ
            If arrRule.Contains("相交梁") Then colInterGirder = Me.colGirder
            If arrRule.Contains("相交楼梯井") Then colInterLL = Me.colLL
            If arrRule.Contains("相交墙") Then colInterTQ = Me.colTQ
            If arrRule.Contains("相交洗衣池") Then colInterXJB = Me.colXJB
            If arrRule.Contains("相交集水井") Then colInterJSJ = Me.colJSJ
            If arrRule.Contains("相交角窗墙") Then colInterJCL = Me.colJCL
            If arrRule.Contains("汇集点") Then colInterHJD = Me.colHJD      '增加汇集点抵扣
            '为减水板添加相交梯井
            If arrRule.Contains("减水板") OrElse arrRule.Contains("相交梯井") Then colInterTXJC = colVolCrossTXJC
        End If

        ' Every selected collection is narrowed to the elements that actually intersect curEle
        ' before volumes are taken. A collection left as Nothing because its rule key was absent
        ' is still passed through here.
        Dim inerZJEles1 = FilterIntersectElement(Me.curEle, colInterZJ, True)
        Dim inerDLJCEles1 = FilterIntersectElement(Me.curEle, colInterDLJC, True)
        Dim inerJSJEles1 = FilterIntersectElement(Me.curEle, colInterJSJ, True)
        Dim inerJCLEles1 = FilterIntersectElement(Me.curEle, colInterJCL, True)
        Dim inerMtjEles1 = FilterIntersectElement(Me.curEle, colInterMtj, True)
        Dim inerKJZEles1 = FilterIntersectElement(Me.curEle, colInterKJZ, True)
        Dim inerQZEles1 = FilterIntersectElement(Me.curEle, colInterQZ, True)
        Dim inerGirderElems1 = FilterIntersectElement(Me.curEle, colInterGirder, True)
        Dim inerLLEles1 = FilterIntersectElement(Me.curEle, colInterLL, True)
        Dim inerTQEles1 = FilterIntersectElement(Me.curEle, colInterTQ, True)
        Dim inerXJBEles1 = FilterIntersectElement(Me.curEle, colInterXJB, True)
        Dim interHJDEles1 = FilterIntersectElement(Me.curEle, colInterHJD, True)   '增加汇集点抵扣


        ' colInterTXJC goes to GetSubVol unfiltered, unlike the other sets. The argument order
        ' must match GetSubVol's parameters exactly, including the two Nothing slots.
        Dim subVolInfo = GetSubVol(txjcSolid, inerZJEles1, inerMtjEles1, inerDLJCEles1, inerJSJEles1, inerJCLEles1, colInterTXJC, inerKJZEles1, inerQZEles1, inerGirderElems1, inerLLEles1, inerTQEles1, inerXJBEles1, Nothing, Nothing, interHJDEles1, faceDedectInfo, countItem)
        ' A zero cuttingArea means the solid volume txjcVol is the gross value. Otherwise the
        ' gross value is a prism, e.g. cuttingArea 0.2 times len 5 gives 1.0; with ZJ 0.1 and
        ' Girder 0.05 deducted, the result is 0.85.
        If cuttingArea = 0 Then
            calcResult.formula = "" + CTDbl(txjcVol) + "-" + CTDbl(subVolInfo.interZJVol) + "-" + CTDbl(subVolInfo.interHJDVol) + "-" + CTDbl(subVolInfo.interMtjVol) + "-" + CTDbl(subVolInfo.interDlctVol) + "-" + CTDbl(subVolInfo.interJsjVol) + "-" + CTDbl(subVolInfo.interJCLVol) + "-" + CTDbl(subVolInfo.interTXJCVol) + "-" + CTDbl(subVolInfo.interKJZVol) + "-" + CTDbl(subVolInfo.interQZVol) + "-" + CTDbl(subVolInfo.interGirderVol) + "-" + CTDbl(subVolInfo.interLLVol) + "-" + CTDbl(subVolInfo.interTQVol) + "-" + CTDbl(subVolInfo.interXJBVol)
            calcResult.result = txjcVol - subVolInfo.interZJVol - subVolInfo.interHJDVol - subVolInfo.interMtjVol - subVolInfo.interDlctVol - subVolInfo.interJsjVol - subVolInfo.interJCLVol - subVolInfo.interTXJCVol - subVolInfo.interKJZVol - subVolInfo.interQZVol - subVolInfo.interGirderVol - subVolInfo.interLLVol - subVolInfo.interTQVol - subVolInfo.interXJBVol
        Else
            calcResult.formula = "" + CTDbl(cuttingArea) + "*" + CTDbl(len) + "-" + CTDbl(subVolInfo.interZJVol) + "-" + CTDbl(subVolInfo.interHJDVol) + "-" + CTDbl(subVolInfo.interMtjVol) + "-" + CTDbl(subVolInfo.interDlctVol) + "-" + CTDbl(subVolInfo.interJsjVol) + "-" + CTDbl(subVolInfo.interJCLVol) + "-" + CTDbl(subVolInfo.interTXJCVol) + "-" + CTDbl(subVolInfo.interKJZVol) + "-" + CTDbl(subVolInfo.interQZVol) + "-" + CTDbl(subVolInfo.interGirderVol) + "-" + CTDbl(subVolInfo.interLLVol) + "-" + CTDbl(subVolInfo.interTQVol) + "-" + CTDbl(subVolInfo.interXJBVol)
            calcResult.result = cuttingArea * len - subVolInfo.interZJVol - subVolInfo.interHJDVol - subVolInfo.interMtjVol - subVolInfo.interDlctVol - subVolInfo.interJsjVol - subVolInfo.interJCLVol - subVolInfo.interTXJCVol - subVolInfo.interKJZVol - subVolInfo.interQZVol - subVolInfo.interGirderVol - subVolInfo.interLLVol - subVolInfo.interTQVol - subVolInfo.interXJBVol
        End If
        ' Both branches end here, so the check content is produced whichever gross value was used.
        GetDedectionsCheckContent(curEle, faceDedectInfo, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Net area is moduleArea plus any cover area, minus the areas shared with selected elements.
    ''' Unlike the other two methods, each collection is filtered against curEle at the moment it is
    ''' assigned.
    ''' </summary>
    Public Sub CalcTxjcArea(ByVal txjcSolid As Autodesk.Revit.DB.Solid, ByVal txjcModuleFaceArr As Autodesk.Revit.DB.FaceArray, ByVal dtFaceArr As Autodesk.Revit.DB.FaceArray, ByVal moduleArea As Double, ByVal arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        Dim curTXJCInterElem As New TXJCInterElem
        Dim isFoundationCover As Boolean = False '是否是基础覆盖范围，用于做判断算筏板的防水
        Dim faceDedectInfo As New Microsoft.VisualBasic.Collection()
        If Not (arrRule Is Nothing OrElse arrRule.Count <= 0) Then
            If arrRule.Contains("相交梯柱") Then curTXJCInterElem.colInterZJ = FilterIntersectElement(Me.curEle, Me.colZJ, True)
            If arrRule.Contains("相交主筋") Then
                '筏板 防水面积 不排除主筋集合和筏板板边相交部分的面积，主筋集合和筏板板边构件没有区分墙柱
                curTXJCInterElem.colInterMtj = FilterIntersectElement(Me.curEle, Me.colMtj, True)
                ' The slab-edge set is kept separate here, rather than merged into the Mtj set as
                ' in CalcTxjcVol.
                curTXJCInterElem.colInterSlabEdge = FilterIntersectElement(Me.curEle, Me.colSlabEdge, True)
            End If
            If arrRule.Contains("相交构件") OrElse arrRule.Contains("相交单立基础") Then curTXJCInterElem.colInterDLJC = FilterIntersectElement(Me.curEle, Me.colDLJC, True)
            If arrRule.Contains("相交柱帽") Then curTXJCInterElem.colInterZD = FilterIntersectElement(Me.curEle, Me.colZD, True)
            If arrRule.Contains("相交集水井") Then curTXJCInterElem.colInterJSJ = FilterIntersectElement(Me.curEle, Me.colJSJ, True)
            If arrRule.Contains("相交角窗墙") Then curTXJCInterElem.colInterJCL = FilterIntersectElement(Me.curEle, Me.colJCL, True)

            If arrRule.Contains("减水板") OrElse arrRule.Contains("相交梯井") Then
                ' Both TXJC sets are filtered from this class's own fields, not taken from a
                ' caller-supplied collection.
                curTXJCInterElem.colInterTXJC1 = FilterIntersectElement(Me.curEle, Me.colTXJC1, True)
                curTXJCInterElem.colInterTXJC2 = FilterIntersectElement(Me.curEle, Me.colTXJC2, True)
            End If
            If arrRule.Contains("相交空间组") Then curTXJCInterElem.colInterKJZ = FilterIntersectElement(Me.curEle, Me.colKJZ, True)
            If arrRule.Contains("相交圈柱") Then curTXJCInterElem.colInterQZ = FilterIntersectElement(Me.curEle, Me.colQZ, True)
            If arrRule.Contains("相交梁") Then curTXJCInterElem.colInterGirder = FilterIntersectElement(Me.curEle, Me.colGirder, True)
            If arrRule.Contains("相交楼梯井") Then curTXJCInterElem.colInterLL = FilterIntersectElement(Me.curEle, Me.colLL, True)
            If arrRule.Contains("相交墙") Then curTXJCInterElem.colInterTQ = FilterIntersectElement(Me.curEle, Me.colTQ, True)
            If arrRule.Contains("相交洗衣池") Then curTXJCInterElem.colInterXJB = FilterIntersectElement(Me.curEle, Me.colXJB, True)
            ' This key does not select a collection; it only sets the flag that
            ' GetIndependentFoundationCoverArea receives.
            If arrRule.Contains("相交独立基础覆盖面积") Then isFoundationCover = True
            If arrRule.Contains("相交垫层") Then curTXJCInterElem.colInterDC = FilterIntersectElement(Me.curEle, Me.colDc1, True)
            If arrRule.Contains("相交找坡") Then curTXJCInterElem.colInterZM = FilterIntersectElement(Me.curEle, Me.colZM1, True)
        End If
        ' Starts at 0 and is handed to GetIndependentFoundationCoverArea along with the flag. Its
        ' value afterwards is added to moduleArea as part of the gross area.
        Dim independentFoundationCoverArea As Double = 0 '独立基础板的覆盖面积
        Dim subVolInfo = GetIndependentFoundationCoverArea(txjcSolid, txjcModuleFaceArr, dtFaceArr, isFoundationCover, curTXJCInterElem, independentFoundationCoverArea, faceDedectInfo, countItem)
        ' The formula text must keep the same fifteen deduction terms as the result on the next
        ' line. For moduleArea 20, cover 2, Girder 1.5 and TQ 0.5, with every other term 0, the
        ' result is 20.
        calcResult.formula = "" + CTDbl(moduleArea) + "+" + CTDbl(independentFoundationCoverArea) + "-" + CTDbl(subVolInfo.interZJModule) + "-" + CTDbl(subVolInfo.interMtjModule) + "-" + CTDbl(subVolInfo.interDlctModule) + "-" + CTDbl(subVolInfo.interZDModule) + "-" + CTDbl(subVolInfo.interJsjModule) + "-" + CTDbl(subVolInfo.interJCLModule) + "-" + CTDbl(subVolInfo.interTXJCModule) + "-" + CTDbl(subVolInfo.interKJZModule) + "-" + CTDbl(subVolInfo.interQZModule) + "-" + CTDbl(subVolInfo.interGirderModule) + "-" + CTDbl(subVolInfo.interLLModule) + "-" + CTDbl(subVolInfo.interTQModule) + "-" + CTDbl(subVolInfo.interXJBModule) + "-" + CTDbl(subVolInfo.interDcModule) + "-" + CTDbl(subVolInfo.interZMModule)
        calcResult.result = moduleArea + independentFoundationCoverArea - (subVolInfo.interZJModule + subVolInfo.interMtjModule + subVolInfo.interDlctModule + subVolInfo.interZDModule + subVolInfo.interJsjModule + subVolInfo.interJCLModule + subVolInfo.interTXJCModule + subVolInfo.interKJZModule + subVolInfo.interQZModule + subVolInfo.interGirderModule + subVolInfo.interLLModule + subVolInfo.interTQModule + subVolInfo.interXJBModule + subVolInfo.interDcModule + subVolInfo.interZMModule)
        ' The check content here is built from the face array rather than from curEle, as the
        ' other two methods do.
        GetDedectionsCheckContent(txjcModuleFaceArr, faceDedectInfo, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
