' Computes quantities for the current wall-finish element. Calc resets position state, clears the
' intersect collections, sorts the elements that Intersect.GetAllIntersectElemInBox returns into
' those collections by component class name, and then runs CalcCBFS. CalcCBFS takes the element's
' solid and side face. For the "墙抹灰" class it builds one or two CalcResult items through
' CalcCBFSArea, which uses rule keywords to choose which collections to deduct from the face area.
' The collections are shared state that is filled once per Calc and read by every CalcCBFSArea
' call, so they must be cleared and filled before any area is computed.
Imports Autodesk.Revit.DB
Imports ElevationLib
Imports CptLib
Imports RevitLib
Public Class CBFSClass
    Inherits BasicClass
    Public Shared MFno As Integer = 815
    Private colCBFS As Collection
    ''' <summary>
    ''' Holds the same 21 class names that the Select Case in GetAllCBFSInterElems sorts into
    ''' collections.
    ''' </summary>
    Public Shared NeedSubClassNames() As String = {"墙装饰面",
                                      "墙",
                                      "面层",
                                      "面砖",
                                      "楼地面",
                                      "楼地面面层",
                                      "麻石",
                                      "墙柱砖抹灰",
                                     "楼地面抹灰",
                                      "抹灰面层",
                                      "墙面喷刷涂料",
                                      "吊顶面",
                                      "吊顶喷刷涂料",
                                      "吊顶面抹灰",
                                      "吊顶面抹灰腻子",
                                      "天棚面层",
                                      "墙抹灰",
                                      "地面结合层",
                                      "地面垫层",
                                      "地面找平层",
                                      "地面面层"}
    ''' <summary>
    ''' The order matters: InitIntersectComponent creates the collections that GetAllCBFSInterElems
    ''' adds to, and CalcCBFS reads them afterwards. Reversing the first two steps would fail on a
    ''' missing collection or would mix in elements from an earlier run.
    ''' </summary>
    Public Overrides Sub Calc()
        SetPosValue(True)
        InitIntersectComponent()
        GetAllCBFSInterElems(curEle.Document, curEle)
        CalcCBFS()
    End Sub

    ''' <summary>
    ''' Every collection is replaced, not appended to, so deductions found for a previous element
    ''' cannot leak into this one.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        colMtj = New Collection
        colSlabEdge = New Collection
        colDLJC = New Collection
        colZD = New Collection
        colJSJ = New Collection
        colJCL = New Collection
        colTXJC = New Collection
        colCBFS = New Collection
        colZD = New Collection
        colZJ = New Collection
        colQZ = New Collection
        colKJZ = New Collection
        colGirder = New Collection
        colLL = New Collection
        colTQ = New Collection
        colXJB = New Collection
        colPole = New Collection
    End Sub

    ''' <summary>
    ''' CInt rounds the height to the nearest integer, with ties going to even; for example, 2.5
    ''' becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Private Function GetCBFSHeight(CBFS As Element) As Integer
        Return CInt(GetWallHeight(m_doc, CBFS))
    End Function

    Private Sub CalcCBFS()
        Dim len As Double = CurGraphy.CalcLen()
        Dim cbfsHeight As Integer = GetCBFSHeight(curEle)
        Dim retValue As New Collection
        Dim secondValue As New Collection
        Dim cbfsSloid As Solid
        ' The solid and the side face are taken once here and reused for every class and rule pass
        ' below.
        cbfsSloid = CalcGeometry3D.ExtraSolid(curEle)
        Dim cbfsFace As Face = CalcGeometry3D.GetWallSideFace(curEle)
        Dim tempModuleInfo As New VolumeModuleInfo
        ' The non-tangent intersection pass runs only when no user-defined rule is active. It
        ' receives the solid, the face and six of the filled collections.
        If Not IsUserDefineRule Then
            GetIntersectModuleNotTangent(cbfsSloid, cbfsFace, colZJ, colMtj, colDLJC, colJSJ, colJCL, colTXJC, Nothing, Nothing)
        End If
        ' applyClass lists the class names that apply to the current big type, and each name
        ' drives one pass of the loop.
        Dim applyClass As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim retItems As Collection = New Collection
        Dim secondItems As Collection = New Collection
        Dim curBigType As String = MemoryProperDataClass.CurType
        Dim type As String = String.Empty
        Dim characteristic As String = ""
        AddCharacteristic(curEle, characteristic)
        AddAnnotation(curEle, characteristic)
        ' Both result items carry the same characteristic text, built from the element's
        ' characteristic and annotation, and the same remark for the class.
        For Each className As String In applyClass
            Dim subitems As Collection = New Collection
            Dim retItem As New CptLib.CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, className)}
            Dim secondItem As New CptLib.CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, className)}
            ' Only "墙抹灰" gets an area, and only under QD/DE rules. Any other class gets an empty
            ' formula and a zero result, but it is never added to retItems or secondItems.
            If className = "墙抹灰" Then
                If isQDDERule Then
                    Dim arrRuleCode As ArrayList = Nothing
                    Dim arrUserRule As ArrayList = Nothing
                    ' When a user-defined rule exists, one calculation with arrRuleCode fills
                    ' retItem, and that same object goes into both collections. Otherwise the
                    ' rule-code list and the user-rule list each produce their own item.
                    If GetUserDefineRule(curBigType, className, arrRuleCode, arrUserRule) Then
                        CalcCBFSArea(curEle, cbfsSloid, cbfsFace, len, cbfsHeight, arrRuleCode, retItem, className)
                        ' The class name is used as the Collection key, so a name repeated in
                        ' applyClass would make Add throw ArgumentException.
                        retItems.Add(retItem, className)
                        secondItems.Add(retItem, className)
                    Else
                        CalcCBFSArea(curEle, cbfsSloid, cbfsFace, len, cbfsHeight, arrRuleCode, retItem, className)
                        CalcCBFSArea(curEle, cbfsSloid, cbfsFace, len, cbfsHeight, arrUserRule, secondItem, className)
                        retItems.Add(retItem, className)
                        secondItems.Add(secondItem, className)
                    End If
                End If
            Else
                retItem.formula = ""
                retItem.result = 0
            End If
        Next
        ' The first collection is finalised in ZDYDE mode and the second in ZDYQD mode. After
        ' that, the two are combined by GetQDResult, and the enterprise result is built from the
        ' second.
        If isQDDERule Then
            GetItemResult(retItems, BaseGraphy.Mode.ZDYDE)
            GetItemResult(secondItems, BaseGraphy.Mode.ZDYQD)
            GetQDResult(retItems, secondItems)
            GetEnterpriseResult(secondItems)
        End If
    End Sub

    ''' <summary>
    ''' Each rule keyword that appears in arrRule attaches one shared intersect collection to
    ''' interElem. If arrRule is Nothing or empty, no collection is attached, and the deductions
    ''' depend only on what GetFSIntersectModule returns for an empty FSInterElem.
    ''' </summary>
    Private Sub CalcCBFSArea(elem As Element, cbfsSolid As Solid, cbfsFace As Face, len As Double, cbfsHeight As Double, arrRule As ArrayList,
               calcResult As CalcResult, countItem As String)
        Dim interElem As New FSInterElem
        Dim arrResult As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' This keyword enables two collections at once: the classified elements in colMtj and
            ' the gutter and eave slab edges in colSlabEdge.
            If arrRule.Contains("墙洞口（留洞）") Then
                interElem.colInterMtj = colMtj
                interElem.colInterSlabEdge = colSlabEdge
            End If

            If arrRule.Contains("墙柱面积") Then
                interElem.colInterZJ = colZJ
            End If

            If arrRule.Contains("带形窗") OrElse arrRule.Contains("带形窗洞口") Then
                interElem.colInterDLJC = colDLJC
            End If

            If arrRule.Contains("踢脚线") Then
                interElem.colInterZD = colZD
            End If

            If arrRule.Contains("台阶") Then
                interElem.colInterJSJ = colJSJ
            End If

            If arrRule.Contains("挑檐沟") Then
                interElem.colInterJCL = colJCL
            End If

            If arrRule.Contains("空间围墙") Then
                interElem.colInterKJZ = colKJZ
            End If

            If arrRule.Contains("桥墩") Then
                interElem.colInterQZ = colQZ
            End If

            If arrRule.Contains("圈梁") Then
                interElem.colInterGirder = colGirder
            End If

            If arrRule.Contains("梁垫") Then
                interElem.colInterLL = colLL
            End If

            If arrRule.Contains("仙人鼓") Then
                interElem.colInterTQ = colTQ
            End If


            If arrRule.Contains("行架柏") Then
                interElem.colInterXJB = colXJB
            End If


            If arrRule.Contains("吊顶内孔洞") OrElse arrRule.Contains("不规则吊顶扣减") Then
                interElem.colInterTXJC = colTXJC
            End If

            ' This keyword lets other "墙抹灰" elements found nearby be deducted from this one.
            If arrRule.Contains("二次装饰面") Then
                interElem.colInterFS = colCBFS
            End If
        End If
        ' arrResult is filled by GetFSIntersectModule and then passed on to the deduction check.
        Dim retInfo As VolumeModuleInfo = GetFSIntersectModule(cbfsSolid, cbfsFace, interElem, arrResult, countItem)
        ' Revit returns face area in square feet, and multiplying by 0.3048 twice converts it to
        ' square metres; for example, 100 sq ft becomes 9.2903 m². The text joins the gross area
        ' and each deduction, each value followed by its label.
        calcResult.formula = CTDbl(cbfsFace.Area * 0.3048 * 0.3048) & "(构件面积)" _
            & CTDbl(retInfo.interZJModule) & "(墙柱面积)" _
            & CTDbl(retInfo.interMtjModule) & "(洞口面积" & ")" _
            & CTDbl(retInfo.interDlctModule) & "(带形窗)" _
            & CTDbl(retInfo.interZDModule) & "(踢脚线)" _
            & CTDbl(retInfo.interJsjModule) & "(台阶)" _
            & CTDbl(retInfo.interJCLModule) & "(挑檐沟)" _
            & CTDbl(retInfo.interTXJCModule) & "(天棚扣除面积)" _
            & CTDbl(retInfo.interKJZModule) & "(空间围墙)" _
            & CTDbl(retInfo.interQZModule) & "(桥墩)" _
            & CTDbl(retInfo.interGirderModule) & "(圈梁)" _
            & CTDbl(retInfo.interLLModule) & "(梁垫)" _
            & CTDbl(retInfo.interTQModule) & "(仙人鼓)" _
            & CTDbl(retInfo.interXJBModule) & "(行架柏)" _
            & CTDbl(retInfo.interFSModule)

        ' The net area is the gross face area minus every deduction. For example, 9.29 gross minus
        ' 1.5 of colMtj openings minus 0.2 of colZD gives 7.59, while all other deductions are 0.
        calcResult.result = cbfsFace.Area * 0.3048 * 0.3048 - retInfo.interZJModule - retInfo.interMtjModule - retInfo.interDlctModule - retInfo.interZDModule - retInfo.interJsjModule - retInfo.interJCLModule - retInfo.interTXJCModule - retInfo.interKJZModule - retInfo.interQZModule - retInfo.interGirderModule - retInfo.interLLModule - retInfo.interTQModule - retInfo.interXJBModule - retInfo.interFSModule

        GetDedectionsCheckContent(cbfsFace, arrResult, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' Sorts the nearby elements into the shared collections according to the class name read from
    ''' their "类型" parameter. A class name not listed in the cases is ignored.
    ''' </summary>
    Private Sub GetAllCBFSInterElems(doc As Document, cbfs As Element)
        Dim intersectElems As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, cbfs, False, False, False)
        ' The intersect query can return Nothing, and in that case every collection stays empty.
        If Not intersectElems Is Nothing Then
            Dim Qt As Element = GetComponentHost(cbfs)
            For Each elem As Element In intersectElems
                ' The element itself is excluded by comparing integer ids.
                If elem.Id.IntegerValue <> cbfs.Id.IntegerValue Then
                    ' Slab edges are kept only when their type is "檐沟" or "挑檐板". Any other slab
                    ' edge, or one with no type, skips the classification below entirely.
                    If TypeOf elem Is SlabEdge Then
                        Dim type As String = RevitLib.RevitDBOClass.GetProperValue(elem, doc, "类型")
                        If type Is Nothing OrElse type <> "檐沟" AndAlso type <> "挑檐板" Then
                            Continue For
                        End If
                        colSlabEdge.Add(elem)
                    End If
                    Dim className As String = MemoryProperDataClass.GetComponentClassName(elem, elem.Document, "类型")
                    Select Case className
                        Case "墙装饰面"
                            ' The host returned by GetComponentHost is skipped only in this case,
                            ' so it can still land in another collection if its class name
                            ' differs.
                            If Not Qt Is Nothing AndAlso (Qt.Id.IntegerValue = elem.Id.IntegerValue) Then
                                '宿主构件本身不参与扣减
                            Else
                                colMtj.Add(elem)
                            End If
                        Case "墙"
                            colDLJC.Add(elem)
                        Case "面层"
                            colJSJ.Add(elem)
                        Case "面砖"
                            colJCL.Add(elem)
                        Case "楼地面"
                            colTXJC.Add(elem)
                        Case "楼地面面层"
                            colZD.Add(elem)
                        Case "麻石", "墙柱砖抹灰", "楼地面抹灰"
                            colGirder.Add(elem)
                        Case "抹灰面层"
                            colLL.Add(elem)
                        Case "墙面喷刷涂料"
                            colXJB.Add(elem)
                        Case "吊顶面"
                            colPole.Add(elem)
                        ' Elements of this class and of "吊顶面抹灰" are added to two collections, so
                        ' one element can be counted in both.
                        Case "吊顶喷刷涂料"
                            colKJZ.Add(elem)
                            colPole.Add(elem)
                        Case "吊顶面抹灰"
                            colQZ.Add(elem)
                            colPole.Add(elem)
                        Case "吊顶面抹灰腻子", "天棚面层"
                            colTQ.Add(elem)
                        Case "墙抹灰"
                            colCBFS.Add(elem)
                        ' All four ground-layer classes go into colZJ, which the "墙柱面积" keyword
                        ' enables.
                        Case "地面结合层", "地面垫层", "地面找平层", "地面面层"
                            colZJ.Add(elem)
                    End Select
                End If
            Next
        End If
    End Sub
End Class
