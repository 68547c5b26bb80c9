' Computes an area quantity for a host element, the Revit case for the CAT_BFSZMJZJZW item. Gross
' area is the element's top face; deductions are the areas of neighbouring elements the rule lets
' in. Calc runs in a fixed order: reset the per-category collections, fill them from bounding-box
' neighbours, then compute. CalcSKFS passes the union solid, the top face and a rule list to
' CalcSkfsArea. CalcSkfsArea copies only the allowed collections into an FSInterElem before asking
' GetFSIntersectModule for deductions. MTJClass adds nested data holders for host info,
' per-category deduction areas and axis references.
Imports Autodesk.Revit.DB
Imports CPTCalc.WallClass
Imports Autodesk.Revit.DB.Architecture
Imports System.Collections.ObjectModel
Imports CptLib
Imports CommonLib
Imports Func
Imports ElevationLib

Public Class SKFSClass
    Inherits BasicClass
    Public Shared MFno As Integer = 817
    ''' <summary>
    ''' Each name here is one of the category labels that GetAllDBFSInterElems sorts into a
    ''' collection.
    ''' </summary>
    Public Shared NeedSubClassNames() As String =
        {CAT_BFSMTJ, CAT_BFSJCL, CAT_BFSDLJC, CAT_BFSJSJ,
         CAT_BFSTXJC, CAT_BFSZD, CAT_GIRDER,
         CAT_ALIGNGIRDER, CAT_ALIGNBEAM, CAT_BFSLL, CAT_BFSXJB, CAT_TZ_CONCOLUMN,
         CAT_ALIGNCC,
         CAT_ALIGNRC, CAT_TZ_STAIR,
         CAT_STAIR_Revit2014, CAT_TZ_BEAM, CAT_WALLMDMF, CAT_WALLNMWY, CAT_WALLZM, CAT_WALLQTQT}
    ''' <summary>
    ''' The order is required: CalcSKFS reads the collections, which must first be emptied by
    ''' InitIntersectComponent and then filled by GetAllDBFSInterElems; an element flagged by
    ''' ClassifyError is skipped entirely.
    ''' </summary>
    Public Overrides Sub Calc()
        If ClassifyError(curEle, curValue.cptClass) = True Then Exit Sub
        SetPosValue(True)
        InitIntersectComponent()
        GetAllDBFSInterElems(curEle.Document, curEle)
        CalcSKFS()
    End Sub

    ''' <summary>
    ''' Gives each category a new empty Collection, so neighbours gathered for a previously
    ''' calculated element are not deducted again.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        colMtj = New Collection
        colDLJC = New Collection
        colPole = New Collection
        colJSJ = New Collection
        colJCL = New Collection
        colTXJC = New Collection
        colZD = New Collection
        colDG = New Collection
        colZJ = New Collection
        colQZ = New Collection
        colKJZ = New Collection
        colGirder = New Collection
        colLL = New Collection
        colTQ = New Collection
        colXJB = New Collection
    End Sub

    Private Sub CalcSKFS()
        Dim dbZMJZJZW As Double = 0
        Dim ddName As String = ""
        CalcArea(CurGraphy, ddName, dbZMJZJZW)

        ' Gross area is this face's Area in square feet; every result multiplies it by 0.3048
        ' twice to get square metres, e.g. 100 sq ft gives 9.290304 m².
        Dim topFace As Face = CalcGeometry3D.GetHostObjectTopFace(curEle)
        Dim listCountitem As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim resCol As New Collection
        Dim resFinalCol As New Collection

        Dim unionSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        Dim type = MemoryProperDataClass.CurType
        Dim countItem As String = ""


        Dim strChrc As String = ""
        AddCharacteristic(curEle, strChrc)
        AddAnnotation(curEle, strChrc)

        ' Only the CAT_BFSZMJZJZW item is computed and stored; for any other class the results are
        ' zeroed but added to neither collection.
        For Each klass As String In listCountitem
            Dim detailRes As New CptLib.CalcResult With {.characteristic = strChrc, .remark = GetRemark(curEle, curValue.cptClass, klass)}
            Dim detailResQd As New CptLib.CalcResult With {.characteristic = strChrc, .remark = GetRemark(curEle, curValue.cptClass, klass)}
            If klass = CAT_BFSZMJZJZW Then
                If isQDDERule = True Then
                    Dim arrDERule As ArrayList = Nothing
                    Dim arrQDRule As ArrayList = Nothing
                    ' When GetUserDefineRule returns True, only the DE rule list is applied, and
                    ' the same CalcResult object is stored in both collections.
                    If GetUserDefineRule(type, klass, arrDERule, arrQDRule) Then
                        CalcSkfsArea(curEle, unionSolid, topFace, arrDERule, detailRes, klass)
                        ' Collection.Add with a key throws if the key is already present, so a
                        ' class name repeated in listCountitem would fail here.
                        resCol.Add(detailRes, klass)
                        resFinalCol.Add(detailRes, klass)
                    Else
                        CalcSkfsArea(curEle, unionSolid, topFace, arrDERule, detailRes, klass)
                        CalcSkfsArea(curEle, unionSolid, topFace, arrQDRule, detailResQd, klass)
                        resCol.Add(detailRes, klass)
                        resFinalCol.Add(detailResQd, klass)
                    End If
                Else
                    ' Without the rule mode no deductions are made: the formula and result are
                    ' just the top-face area in m², and nothing is posted after the loop.
                    detailRes.formula = CTDbl(topFace.Area * 0.3048 * 0.3048)
                    detailRes.result = topFace.Area * 0.3048 * 0.3048
                    resCol.Add(detailRes, klass)
                End If
            Else
                detailRes.formula = ""
                detailRes.result = 0
            End If

        Next
        ' Both collections are reported only in rule mode: first separately as the ZDYDE and ZDYQD
        ' modes, then compared by GetQDResult, and the final collection goes on to
        ' GetEnterpriseResult.
        If isQDDERule Then
            Me.GetItemResult(resCol, BaseGraphy.Mode.ZDYDE)
            Me.GetItemResult(resFinalCol, BaseGraphy.Mode.ZDYQD)
            Me.GetQDResult(resCol, resFinalCol)
            GetEnterpriseResult(resFinalCol)
        End If

    End Sub
    ''' <summary>
    ''' 计算指定规则下的面积：
    ''' </summary>
    Private Sub CalcSkfsArea(elem As Element, skfsSolid As Solid, skfsFace As Face, arrRule As ArrayList, calcRes As CalcResult, countItem As String)
        Dim objFS As New FSInterElem
        Dim namedic As New Collection
        ' An FSInterElem gets a neighbour collection only if the rule names it. A Nothing or empty
        ' rule hands over no collections, so only what GetFSIntersectModule finds on its own is
        ' deducted.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            ' The MTJ rule also brings in the filtered slab edges, since these are collected
            ' alongside MTJ neighbours.
            If arrRule.Contains(FS_INTER_MTJ) Then
                objFS.colInterMtj = colMtj
                objFS.colInterSlabEdge = colSlabEdge
            End If
            If arrRule.Contains(FS_INTER_ZJ) Then
                objFS.colInterZJ = colZJ
            End If
            ' DLJC, and TXJC below, each accept either of two rule tokens for the same collection.
            If arrRule.Contains(FS_INTER_DLJC) OrElse arrRule.Contains(FS_INTER_DLJC_LG) Then
                objFS.colInterDLJC = colDLJC
            End If
            If arrRule.Contains(FS_INTER_ZD) Then
                objFS.colInterZD = colZD
            End If
            If arrRule.Contains(FS_INTER_JSJ) Then
                objFS.colInterJSJ = colJSJ
            End If
            If arrRule.Contains(FS_INTER_JCL) Then
                objFS.colInterJCL = colJCL
            End If
            If arrRule.Contains(FS_INTER_KJZ) Then
                objFS.colInterKJZ = colKJZ
            End If
            If arrRule.Contains(FS_INTER_QZ) Then
                objFS.colInterQZ = colQZ
            End If
            If arrRule.Contains(FS_INTER_Girder) Then
                objFS.colInterGirder = colGirder
            End If
            If arrRule.Contains(FS_INTER_LL) Then
                objFS.colInterLL = colLL
            End If
            If arrRule.Contains(FS_INTER_TQ) Then
                objFS.colInterTQ = colTQ
            End If
            If arrRule.Contains(FS_INTER_XJB) Then
                objFS.colInterXJB = colXJB
            End If
            If arrRule.Contains(FS_INTER_TXJC) OrElse arrRule.Contains(FS_INTER_TXJC_LG) Then
                objFS.colInterTXJC = colTXJC
            End If
        End If

        ' namedic starts empty and the same instance goes to GetFSIntersectModule and then
        ' GetDedectionsCheckContent, so both see the same name collection.
        Dim moduleinfo = GetFSIntersectModule(skfsSolid, skfsFace, objFS, namedic, countItem)
        ' The formula text lists the gross m² area followed by every deduction term, joined by
        ' full-width minus signs, in the same order as the numeric result below.
        calcRes.formula = CTDbl(skfsFace.Area * 0.3048 * 0.3048) & "－" & CTDbl(moduleinfo.interZJModule) & "－" & CTDbl(moduleinfo.interMtjModule) & "－" & CTDbl(moduleinfo.interDlctModule) & "－" & CTDbl(moduleinfo.interZDModule) & "－" & CTDbl(moduleinfo.interJsjModule) & "－" & CTDbl(moduleinfo.interJCLModule) & "－" & CTDbl(moduleinfo.interDGModule) & "－" & CTDbl(moduleinfo.interTXJCModule) & "－" & CTDbl(moduleinfo.interKJZModule) & "－" & CTDbl(moduleinfo.interQZModule) & "－" & CTDbl(moduleinfo.interGirderModule) & "－" & CTDbl(moduleinfo.interLLModule) & "－" & CTDbl(moduleinfo.interTQModule) & "－" & CTDbl(moduleinfo.interXJBModule) & "－" & CTDbl(moduleinfo.interFSModule)

        ' Net area is the gross area minus all fifteen deduction terms. For example, 9.29 m² with
        ' a 1.2 m² ZJ term and all others zero gives 8.09; nothing here stops the result going
        ' below zero.
        calcRes.result = skfsFace.Area * 0.3048 * 0.3048 - moduleinfo.interZJModule - moduleinfo.interMtjModule - moduleinfo.interDlctModule - moduleinfo.interZDModule - moduleinfo.interJsjModule - moduleinfo.interJCLModule - moduleinfo.interDGModule - moduleinfo.interTXJCModule - moduleinfo.interKJZModule - moduleinfo.interQZModule - moduleinfo.interGirderModule - moduleinfo.interLLModule - moduleinfo.interTQModule - moduleinfo.interXJBModule - moduleinfo.interFSModule


        ' Called after the result is set, so the check content is built against the final net
        ' value.
        GetDedectionsCheckContent(skfsFace, namedic, MemoryProperDataClass.CurType, countItem, calcRes)
    End Sub
    ''' <summary>
    ''' 获取所有的扣减项构建：
    ''' </summary>
    Private Sub GetAllDBFSInterElems(doc As Document, dbfs As Element)
        ' Candidates are elements whose bounding boxes meet the host's; a Nothing list leaves
        ' every collection empty.
        Dim elList = Intersect.GetAllIntersectElemInBox(doc, dbfs, False, False, False)
        If elList Is Nothing Then Exit Sub
        ' The component host is used only to filter MTJ neighbours below.
        Dim curHost As Element = GetComponentHost(dbfs)
        For Each e As Element In elList
            ' The element's own id is also returned by the box search, so it is skipped to avoid
            ' deducting it from itself.
            If e.Id.IntegerValue = dbfs.Id.IntegerValue Then Continue For

            If TypeOf e Is SlabEdge Then
                Dim flag As String = RevitLib.RevitDBOClass.GetProperValue(e, doc, REVIT_TYPEMARK)
                ' AndAlso binds tighter than OrElse, so a slab edge is kept only when its type
                ' mark equals LAYER_SLAB or LAYER_BJTJTY. Kept edges still go on to the class-name
                ' match below.
                If flag Is Nothing OrElse flag <> LAYER_SLAB AndAlso flag <> LAYER_BJTJTY Then Continue For
                colSlabEdge.Add(e)
            End If

            Dim className As String = MemoryProperDataClass.GetComponentClassName(e, e.Document, REVIT_TYPEMARK)
            Select Case className
                Case CAT_BFSMTJ
                    ' An MTJ neighbour is kept only if its id is greater than the host's, e.g.
                    ' with host id 500, id 480 is skipped and 520 is added; without a host every
                    ' MTJ is kept.
                    If curHost IsNot Nothing Then
                        If curHost.Id.IntegerValue >= e.Id.IntegerValue Then Continue For
                    End If
                    colMtj.Add(e)
                Case CAT_BFSJCL
                    colJCL.Add(e)
                Case CAT_BFSDLJC
                    colDLJC.Add(e)
                Case CAT_BFSJSJ
                    colJSJ.Add(e)
                Case CAT_BFSTXJC
                    colTXJC.Add(e)
                Case CAT_BFSZD
                    colZD.Add(e)
                Case CAT_GIRDER, CAT_ALIGNGIRDER, CAT_ALIGNBEAM
                    colGirder.Add(e)
                Case CAT_BFSLL
                    colLL.Add(e)
                Case CAT_BFSXJB
                    colXJB.Add(e)
                Case CAT_TZ_CONCOLUMN
                    colPole.Add(e)
                ' CAT_ALIGNCC and CAT_ALIGNRC elements go both into their own deduction collection
                ' and into colPole, which CalcSkfsArea never passes to FSInterElem.
                Case CAT_ALIGNCC
                    colKJZ.Add(e)
                    colPole.Add(e)
                Case CAT_ALIGNRC
                    colQZ.Add(e)
                    colPole.Add(e)
                Case CAT_TZ_STAIR, CAT_STAIR_Revit2014
                    colTQ.Add(e)
                Case CAT_TZ_BEAM
                    colDG.Add(e)
                ' All four wall categories share colZJ, which the FS_INTER_ZJ rule turns on;
                ' unmatched class names are ignored.
                Case CAT_WALLMDMF, CAT_WALLNMWY, CAT_WALLZM, CAT_WALLQTQT
                    colZJ.Add(e)
            End Select
        Next
    End Sub
End Class

Partial Public Class MTJClass
    Inherits BasicClass

    Partial Private Class CBFSInfo

    End Class

    ''' <summary>
    ''' Holds one host element with its thickness, its upper and lower heights, and its area graphic
    ''' as a CadLib block.
    ''' </summary>
    Private Class MTJInfo
        Public mtj As Element
        Public mtjPly As Double
        Public mtjUpheight As Double
        Public mtjDownheight As Double
        Public mtjAreaObj As CadLib.GraphicsBlock
    End Class

    ''' <summary>
    ''' One double per deduction category, named in parallel with the interXXXModule terms
    ''' subtracted in SKFSClass.
    ''' </summary>
    Private Class ModuleDeductionInfo
        Public DljcArea As Double
        Public ZDArea As Double
        Public JSJArea As Double
        Public TXJCArea As Double
        Public ZMArea As Double
        Public DCArea As Double
        Public JclArea As Double
        Public MtjArea As Double
        Public HjdArea As Double
        Public DGArea As Double
        Public ZjArea As Double
        Public KJZArea As Double
        Public QZArea As Double
        Public GirderArea As Double
        Public LLArea As Double
        Public TQArea As Double
        Public XJBArea As Double
    End Class

    ''' <summary>
    ''' Local axis frame: two axis lines, an origin and unit directions, plus X/Y offsets from a
    ''' reference. xyzRef defaults to text meaning "no reference".
    ''' </summary>
    Public Class AxisInformation
        Public axisX As Line = Nothing
        Public axisY As Line = Nothing
        Public originPt As XYZ
        Public vectorX As XYZ
        Public vectorY As XYZ

        Public xRef As Double = 0
        Public yRef As Double = 0
        Public xyzRef As String = "无参考"
    End Class
End Class
