' Computes the area of the current DBFS element and subtracts the footprint of intersecting
' components from it. Calc runs the steps in a fixed order: InitIntersectComponent resets the
' per-type collections, GetAllDBFSInterElems fills them from elements found in the element's
' bounding box, and CalcDBFS measures the area, takes a face from GetDBFSBottomFace and passes the
' collections picked by the rule list to CalcDBFSArea for deduction. The collections are instance
' fields shared by these steps, so they must be filled before any calculation reads them.
' GetIndependentFoundationCoverArea stands apart: it projects intersecting solids onto a face and
' sums the covered regions by priority.
Imports Autodesk.Revit.DB
Imports BaseGraphy = CptLib.CalcTransform.BasicGraphy
Imports CalcTransform = CptLib.CalcTransform
Imports InterComponent = CptLib.Intersect.InterComponent
Imports FSInterElem = CptLib.Intersect.FSInterElem
Imports ElementId = Autodesk.Revit.DB.ElementId
Imports VolumeModuleInfo = CptLib.CalcTransform.VolumeModuleInfo
Imports MemoryProperDataClass = ElevationLib.MemoryProperDataClass

Public Class DBFSClass
    Inherits BasicClass
    Public Shared MFno As Integer = 813
    ''' <summary>
    ''' Holds other elements of the same DBFS class that GetAllDBFSInterElems keeps under its Id
    ''' ordering rule; CalcDBFSArea deducts them only when the rule list contains interCOLFS.
    ''' </summary>
    Private colDbfs As Collection
    ''' <summary>
    ''' Holds the same 22 class names that the Select Case in GetAllDBFSInterElems sorts into
    ''' collections.
    ''' </summary>
    Public Shared NeedSubClassNames As String() = {ComponentNameMtj, ComponentNameJCL, ComponentNameDLJC, ComponentNameJSJ,
                                                   ComponentNameKZ1, ComponentNameKZ2, ComponentNameKZ3, ComponentNameLL,
                                                   ComponentNameQT, ComponentNameDJ, ComponentNameKJZ, ComponentNameQZ,
                                                   ComponentNameYZJ, ComponentNameTQ, ComponentNameWQJC, ComponentNameZD,
                                                   ComponentNameDG, ComponentNameYX, ComponentNameJGZ, ComponentNameRZGT,
                                                   ComponentNameZJ, ComponentNameDbfs}
    Public Sub New()
    End Sub
    ''' <summary>
    ''' The order matters: InitIntersectComponent must create the collections before
    ''' GetAllDBFSInterElems adds to them, and CalcDBFS reads those filled collections.
    ''' </summary>
    Public Overrides Sub Calc()
        SetPosValue(False)
        InitIntersectComponent()
        Call GetAllDBFSInterElems(curEle.Document, curEle)
        Call CalcDBFS()
    End Sub

    ''' <summary>
    ''' 初始化相交构件
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        ' Every collection is recreated on each run, so elements gathered for a previous element
        ' do not leak into this one's deductions.
        colMtj = New Collection
        colDLJC = New Collection
        colSlabEdge = New Collection
        colJSJ = New Collection
        colJCL = New Collection
        colTXJC = New Collection
        colDbfs = New Collection
        colZD = New Collection
        colDG = New Collection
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
    ''' 计算面积及构件扣减
    ''' </summary>
    Private Sub CalcDBFS()
        Dim formulaArea As Double = 0.0
        Dim dbfsArea As String = ""
        Dim length As Double = 0
        Dim width As Double = 0
        '----计算长宽面积-----
        If BaseGraphy.CalcArea(CurGraphy, length, width, formulaArea) Then
            ' When CalcArea reports a length and width, the text shows both in metres, e.g. length
            ' 3000 and width 2000 give "长:3m*宽:2m".
            dbfsArea = "长:" & CTDbl(length / 1000) & "m*" & "宽:" & CTDbl(width / 1000) & "m"
        Else
            ' Otherwise the text is the plain area scaled down twice by 1000, e.g. 6,000,000 gives
            ' 6; formulaArea itself stays unscaled and is divided later in CalcDBFSArea.
            dbfsArea = CTDbl(formulaArea / 1000 / 1000)
        End If

        ' The solid and the bottom face are computed once and reused for every class name in the
        ' loop below; the face can be Nothing when no planar face is found.
        Dim dbfsSolid As Solid = CalcGeometry3D.ExtraSolid(curEle)
        Dim dbfsFace As Autodesk.Revit.DB.Face = GetDBFSBottomFace(curEle)
        Dim volumeResult As New VolumeModuleInfo
        '-----------------------------------------------------------------
        '碰撞检测，寻找范围内的内含构件
        '-----------------------------------------------------------------
        If IsUserDefineRule = False Then
            ' The not-tangent intersection runs only when no user-defined rule is active.
            volumeResult = GetIntersectModuleNotTangent(dbfsSolid, dbfsFace,
                                                        colZJ, colMtj, colDLJC, colJSJ, colJCL, colTXJC, Nothing, Nothing)
        End If

        ' The class names for the current type drive the loop below; only ComponentNameDbfs
        ' produces a result.
        Dim colClassname As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim colResult As New Collection
        Dim qdResult As New Collection
        Dim currentType As String = MemoryProperDataClass.CurType
        Dim calcItem As String = String.Empty

        '-----增加特征值、标注-----
        Dim characteristic As String = ""
        ' Both calls run before the loop because each CalcResult built inside it stores
        ' characteristic.
        AddCharacteristic(curEle, characteristic) '增加特征值
        AddAnnotation(curEle, characteristic) '增加标注

        For Each countItem As String In colClassname


            ' A fresh, empty collection is made for each class name and handed to
            ' GetDedectionsCheckContent in the non-rule path.
            Dim colCheck3DId As New Collection
            '-----在这获取到计算式和结果-----
            Dim calcres As New CptLib.CalcResult With {
                .characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, countItem)
            }
            ' This second result is filled only when the rule path keeps separate results for
            ' colResult and qdResult.
            Dim calcresDone As New CptLib.CalcResult With {
                .characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, countItem)
            }
            Select Case countItem
                Case ComponentNameDbfs
                    ' In the rule path GetUserDefineRule supplies two rule lists: areaFS for the
                    ' area result and intersectArea for the enterprise result.
                    If isQDDERule Then
                        Dim areaFS As ArrayList = Nothing
                        Dim intersectArea As ArrayList = Nothing
                        If GetUserDefineRule(currentType, countItem, areaFS, intersectArea) Then
                            ' When GetUserDefineRule succeeds, a single result built from areaFS
                            ' is stored in both colResult and qdResult.
                            Call CalcDBFSArea(curEle, dbfsSolid, dbfsFace, formulaArea, dbfsArea, areaFS, calcres, countItem)
                            ' countItem is the collection key, so each class name may appear only
                            ' once in colClassname; a repeated key would make Add throw.
                            colResult.Add(calcres, countItem)
                            qdResult.Add(calcres, countItem)
                        Else                   '从面积里算前的结果，并按照配置中内部算法设置扣除构件，面积里算后的结果
                            ' When GetUserDefineRule fails, the same area is computed twice with
                            ' different deduction lists, calcres from areaFS and calcresDone from
                            ' intersectArea.
                            Call CalcDBFSArea(curEle, dbfsSolid, dbfsFace, formulaArea, dbfsArea, areaFS, calcres, countItem)
                            Call CalcDBFSArea(curEle, dbfsSolid, dbfsFace, formulaArea, dbfsArea, intersectArea, calcresDone, countItem)
                            colResult.Add(calcres, countItem)
                            qdResult.Add(calcresDone, countItem)
                        End If
                    Else
                        ' Without rules, no area deduction is computed here; only the deduction
                        ' check content is written into calcres.
                        Call GetDedectionsCheckContent(dbfsFace, colCheck3DId, MemoryProperDataClass.CurType, countItem, calcres)
                        colResult.Add(calcres, countItem)
                    End If

                Case Else
                    ' Other class names get an empty formula and zero result, and this calcres is
                    ' not added to either collection.
                    calcres.formula = ""
                    calcres.result = 0
            End Select
        Next

        ' GetQDResult runs after both GetItemResult calls, so it sees both collections already
        ' evaluated in their own modes.
        If isQDDERule Then
            '从面积里算出来的结果
            Call GetItemResult(colResult, BaseGraphy.Mode.ZDYDE)
            '按照企业标准算法设置，从面积里算出来的结果
            Call GetItemResult(qdResult, BaseGraphy.Mode.ZDYQD)
            '计算企业设置计算式
            Call GetQDResult(colResult, qdResult)
            '获取企业中间需要的结果
            Call GetEnterpriseResult(qdResult)
        End If
    End Sub

    ''' <summary>
    ''' Fills calcResult with a formula text and a result in scaled area units. Here area is the
    ''' numeric unscaled area and formulaArea is the display text, matching the argument order
    ''' CalcDBFS uses.
    ''' </summary>
    Private Sub CalcDBFSArea(ByVal elem As Element, ByVal dbfsSolid As Solid, ByVal dbfsFace As Autodesk.Revit.DB.Face, ByVal area As Double, ByVal formulaArea As String,
                             ByVal arrRule As ArrayList, ByVal calcResult As CptLib.CalcResult, ByVal countItem As String)
        '从面积里算前的结果，并按照定额算法设置直接扣构件
        Dim interElems As New FSInterElem
        ' GetFSIntersectModule fills this collection, which is then passed to
        ' GetDedectionsCheckContent.
        Dim colErrmsg As Collection = New Collection
        ' A null or empty rule list leaves every collection on interElems unassigned, so the
        ' deduction gets no intersecting components.
        If (Not arrRule Is Nothing) AndAlso (arrRule.Count > 0) Then
            ' The interPDCK token enables two collections at once: colMtj and colSlabEdge.
            If arrRule.Contains(CptLib.Intersect.interPDCK) Then
                interElems.colInterMtj = colMtj
                interElems.colInterSlabEdge = colSlabEdge
            End If
            If arrRule.Contains(CptLib.Intersect.interQZFS) Then
                interElems.colInterZJ = colZJ
            End If
            ' Either of two tokens enables colDLJC; likewise interTQ or interWQJC both enable
            ' colTXJC below.
            If arrRule.Contains(CptLib.Intersect.interDLJC_FS) OrElse arrRule.Contains(CptLib.Intersect.interDLJC_WQJC) Then
                interElems.colInterDLJC = colDLJC
            End If
            If arrRule.Contains(CptLib.Intersect.interZD) Then
                interElems.colInterZD = colZD
            End If
            If arrRule.Contains(CptLib.Intersect.interJsj) Then
                interElems.colInterJSJ = colJSJ
            End If
            If arrRule.Contains(CptLib.Intersect.interJCL) Then
                interElems.colInterJCL = colJCL
            End If
            If arrRule.Contains(CptLib.Intersect.interTQ) OrElse arrRule.Contains(CptLib.Intersect.interWQJC) Then
                interElems.colInterTXJC = colTXJC
            End If
            If arrRule.Contains(CptLib.Intersect.interKJZ) Then
                interElems.colInterKJZ = colKJZ
            End If
            If arrRule.Contains(CptLib.Intersect.interQZ) Then
                interElems.colInterQZ = colQZ
            End If
            If arrRule.Contains(CptLib.Intersect.interGirder) Then
                interElems.colInterGirder = colGirder
            End If
            If arrRule.Contains(CptLib.Intersect.interLL) Then
                interElems.colInterLL = colLL
            End If
            If arrRule.Contains(CptLib.Intersect.interTEQ) Then
                interElems.colInterTQ = colTQ
            End If
            If arrRule.Contains(CptLib.Intersect.interXJB) Then
                interElems.colInterXJB = colXJB
            End If
            If arrRule.Contains(CptLib.Intersect.interDG) Then
                interElems.colInterDG = colDG
            End If
            If arrRule.Contains(CptLib.Intersect.interCOLFS) Then
                interElems.colInterFS = colDbfs
            End If
        End If
        ' All deduction amounts come from this one call; each field of resultFromArea is a
        ' per-type amount already in scaled units.
        Dim resultFromArea As VolumeModuleInfo = GetFSIntersectModule(dbfsSolid, dbfsFace, interElems, colErrmsg, countItem)

        ' The formula lists the fifteen deduction terms in the same order the result subtracts
        ' them, e.g. area 12,000,000 with interZJModule 0.5, interMtjModule 1.2 and the rest 0
        ' gives result 12 - 0.5 - 1.2 = 10.3.
        calcResult.formula = formulaArea & "-构件扣减(" & CTDbl(resultFromArea.interZJModule) & "+" & CTDbl(resultFromArea.interMtjModule) & "+" & CTDbl(resultFromArea.interDlctModule) _
                           & "+" & CTDbl(resultFromArea.interZDModule) & "+" & CTDbl(resultFromArea.interJsjModule) & "+" & CTDbl(resultFromArea.interJCLModule) & "+" & CTDbl(resultFromArea.interDGModule) _
                           & "+" & CTDbl(resultFromArea.interTXJCModule) & "+" & CTDbl(resultFromArea.interKJZModule) & "+" & CTDbl(resultFromArea.interQZModule) & "+" & CTDbl(resultFromArea.interGirderModule) & "+" & CTDbl(resultFromArea.interLLModule) _
                           & "+" & CTDbl(resultFromArea.interTQModule) & "+" & CTDbl(resultFromArea.interXJBModule) & "+" & CTDbl(resultFromArea.interFSModule)
        '面积里算后的结果
        calcResult.result = area / 1000 / 1000 - resultFromArea.interZJModule - resultFromArea.interMtjModule - resultFromArea.interDlctModule - resultFromArea.interZDModule - resultFromArea.interJsjModule - resultFromArea.interJCLModule _
           - resultFromArea.interDGModule - resultFromArea.interTXJCModule - resultFromArea.interKJZModule - resultFromArea.interQZModule - resultFromArea.interGirderModule - resultFromArea.interLLModule _
           - resultFromArea.interTQModule - resultFromArea.interXJBModule - resultFromArea.interFSModule

        ' The error collection from the deduction pass is attached to the same result after the
        ' formula and result are set.
        GetDedectionsCheckContent(dbfsFace, colErrmsg, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' 获取最下面的那个面
    ''' </summary>
    Private Function GetDBFSBottomFace(ByVal dbfs As Element) As Autodesk.Revit.DB.Face
        ' For a Floor the host API supplies the bottom faces directly; any other element falls
        ' back to the lowest planar face.
        If TypeOf dbfs Is Floor Then
            '单板为底面
            Dim botmRefArr As IList(Of Reference) = HostObjectUtils.GetBottomFaces(dbfs)
            ' Only the first bottom-face reference is used.
            Dim botmFace As Autodesk.Revit.DB.Face = dbfs.GetGeometryObjectFromReference(botmRefArr(0))
            Return botmFace
        Else
            ' The fallback returns Nothing when the element has no top or bottom planar faces.
            Dim colFace As Autodesk.Revit.DB.FaceArray = CalcGeometry3D.GetAllTopBottomPlanarFaces(dbfs)
            If colFace Is Nothing OrElse colFace.Size = 0 Then
                Return Nothing
            End If
            Dim dbfsFace As Autodesk.Revit.DB.Face = Nothing
            ' Starting at Integer.MaxValue ensures the first planar face with edges is taken,
            ' after which only strictly lower faces replace it.
            Dim botmHeight As Double = Integer.MaxValue
            For Each face As Autodesk.Revit.DB.Face In colFace
                If TypeOf face Is PlanarFace Then
                    Dim colCurve As CurveArray = CalcGeometry3D.GetFaceEdgesToCurveArray(face)
                    If colCurve Is Nothing OrElse colCurve.Size = 0 Then Continue For
                    ' The height of a face is taken from the start point of its first edge, e.g.
                    ' faces at Z 0.5 and Z 0 leave the Z 0 face selected.
                    Dim pnt As XYZ = colCurve(0).GetEndPoint(0)
                    If botmHeight > pnt.Z Then
                        botmHeight = pnt.Z
                        dbfsFace = face
                    End If
                End If
            Next
            ' Returns Nothing if no face in the array was a PlanarFace with edges.
            Return dbfsFace
        End If
    End Function

    ''' <summary>
    ''' 获取所有内含构件
    ''' </summary>
    ''' <param name="doc">doc</param>
    ''' <param name="dbfs">当前构件</param>
    Private Sub GetAllDBFSInterElems(ByVal doc As Document, ByVal dbfs As Element)
        ' Candidates come from the bounding-box search, so an element that only shares the box
        ' without touching the solid is still sorted here.
        Dim colInter As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, dbfs, False, False, False)
        If Not colInter Is Nothing Then
            Dim dbHost As Element = GetComponentHost(dbfs)
            For Each elem As Element In colInter
                ' Skips the element itself, which the box search can return.
                If elem.Id.IntegerValue <> dbfs.Id.IntegerValue Then
                    ' A SlabEdge is kept only when its slab-thickness property equals one of the
                    ' two accepted constants; a missing value or any other value skips the element
                    ' entirely, including the class-name sorting below.
                    If TypeOf elem Is SlabEdge Then  '如果是楼面斜板
                        Dim slabType As String = RevitLib.RevitDBOClass.GetProperValue(elem, doc, ConstNanmeSlabThickness)
                        If slabType Is Nothing Then
                            Continue For
                        ElseIf slabType <> ConstValueSlabTypeSlanting _
                                AndAlso slabType <> ConstValueSlabTypeElevation Then
                            Continue For
                        Else
                            ' An accepted SlabEdge is also passed on to class-name sorting, so it
                            ' can land in a second collection too.
                            colSlabEdge.Add(elem)
                        End If
                    End If
                    ' The class name decides the collection; names not listed in the cases are
                    ' ignored.
                    Dim elemClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, elem.Document, ConstNanmeSlabThickness)
                    Select Case elemClassName
                        Case ComponentNameMtj
                            ' An Mtj element is kept only when the current host's Id is lower than
                            ' the element's own Id, or when there is no host.
                            If Not dbHost Is Nothing AndAlso dbHost.Id.IntegerValue >= elem.Id.IntegerValue Then
                                Continue For
                            End If
                            colMtj.Add(elem)
                        Case ComponentNameJCL
                            colJCL.Add(elem)
                        Case ComponentNameDLJC
                            colDLJC.Add(elem)
                        Case ComponentNameJSJ
                            colJSJ.Add(elem)
                        ' Three class names share colGirder, so their deductions are summed under
                        ' one term.
                        Case ComponentNameKZ1, ComponentNameKZ2, ComponentNameKZ3
                            colGirder.Add(elem)
                        Case ComponentNameLL
                            colLL.Add(elem)
                        Case ComponentNameQT
                            colXJB.Add(elem)
                        Case ComponentNameDJ
                            colPole.Add(elem)
                        Case ComponentNameKJZ
                            ' KJZ and QZ elements go into two collections each, their own and
                            ' colPole.
                            colKJZ.Add(elem)
                            colPole.Add(elem)
                        Case ComponentNameQZ
                            colQZ.Add(elem)
                            colPole.Add(elem)
                        Case ComponentNameYZJ, ComponentNameTQ
                            colTQ.Add(elem)
                        Case ComponentNameWQJC
                            colTXJC.Add(elem)
                        Case ComponentNameZD
                            colZD.Add(elem)
                        Case ComponentNameDG
                            colDG.Add(elem)
                        ' Four class names feed colZJ.
                        Case ComponentNameYX, ComponentNameJGZ, ComponentNameRZGT, ComponentNameZJ
                            colZJ.Add(elem)
                        Case ComponentNameDbfs
                            ' Two elements of the same class may each find the other, so an Id
                            ' comparison decides which one collects the other.
                            Dim elemHost As Element = GetComponentHost(elem)
                            If (Not dbHost Is Nothing) AndAlso (Not elemHost Is Nothing) Then
                                ' With both hosts known, the element is skipped when the current
                                ' host's Id is greater; with equal hosts each element collects the
                                ' other.
                                If dbHost.Id.IntegerValue > elemHost.Id.IntegerValue Then
                                    Continue For
                                End If
                                colDbfs.Add(elem)
                            Else
                                ' If either host is missing, own Ids decide; since the element
                                ' itself was skipped earlier, e.g. Ids 100 and 200 mean 100
                                ' collects 200 but 200 does not collect 100.
                                If curEle.Id.IntegerValue <= elem.Id.IntegerValue Then
                                    colDbfs.Add(elem)
                                End If
                            End If
                    End Select
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' 独立基础部分的覆盖面积计算
    ''' </summary>
    Public Function GetIndependentFoundationCoverArea(ByVal curSolid As Solid, ByVal curFace As Autodesk.Revit.DB.Face, ByVal colInterMTJ As Collection,
                                                      ByVal colInterDLJC1 As Collection, ByVal colInterKJZ As Collection, ByVal colInterQZ As Collection, ByVal colInterGirder As Collection,
                                                      ByVal colInterLL As Collection, ByVal colInterTQ As Collection, ByVal colInterXJB As Collection, ByVal colInterZJ As Collection, ByVal colInterDLJC2 As Collection,
                                                      ByVal colInterJSJ As Collection, ByVal colInterJCl As Collection, ByVal colInterTXJC As Collection, ByVal colInterDc As Collection,
                                                      ByRef col3DCheckId As Collection, ByVal calcItem As String) As VolumeModuleInfo
        ' Per-type covered areas accumulate in this result; any early return leaves all of them at
        ' zero.
        Dim volumeInfo As New VolumeModuleInfo

        ' A missing solid or face gives an all-zero result.
        If curSolid Is Nothing OrElse curFace Is Nothing Then Return volumeInfo
        '-----------------------------------------------------------------------------------------------------------------
        '拉图数据准备
        If colInterMTJ Is Nothing OrElse colInterMTJ.Count = 0 Then
            ' The nested checks return early only when every collection parameter is null or
            ' empty; one non-empty collection is enough to continue.
            If colInterDLJC1 Is Nothing OrElse colInterDLJC1.Count = 0 Then
                If colInterDLJC2 Is Nothing OrElse colInterDLJC2.Count = 0 Then
                    If colInterJSJ Is Nothing OrElse colInterJSJ.Count = 0 Then
                        If colInterKJZ Is Nothing OrElse colInterKJZ.Count = 0 Then
                            If colInterQZ Is Nothing OrElse colInterQZ.Count = 0 Then
                                If colInterGirder Is Nothing OrElse colInterGirder.Count = 0 Then
                                    If colInterLL Is Nothing OrElse colInterLL.Count = 0 Then
                                        If colInterTQ Is Nothing OrElse colInterTQ.Count = 0 Then
                                            If colInterXJB Is Nothing OrElse colInterXJB.Count = 0 Then
                                                If colInterZJ Is Nothing OrElse colInterZJ.Count = 0 Then
                                                    If colInterJCl Is Nothing OrElse colInterJCl.Count = 0 Then
                                                        If colInterTXJC Is Nothing OrElse colInterTXJC.Count = 0 Then
                                                            If colInterDc Is Nothing OrElse colInterDc.Count = 0 Then Return volumeInfo
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Each type's collection is split against the same solid into intersecting parts and
        ' differing parts, and error Ids from every split gather in colErrId.
        Dim dbfsSolid As Solid = curSolid
        Dim colErrId As New Collection
        Dim colCheck3DId As New Collection

        Dim mtjSolidList As New List(Of CptLib.SolidInfo)
        Dim mtjDiffeSolidList As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(dbfsSolid, colInterMTJ, mtjSolidList, mtjDiffeSolidList, colErrId, False)

        Dim dljcSolidList1 As New List(Of CptLib.SolidInfo)
        Dim dljcDiffeSolidList1 As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(dbfsSolid, colInterDLJC1, dljcSolidList1, dljcDiffeSolidList1, colErrId, False)

        Dim dljcSolidList2 As New List(Of CptLib.SolidInfo)
        Dim dljcDiffeSolidList2 As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(dbfsSolid, colInterDLJC2, dljcSolidList2, dljcDiffeSolidList2, colErrId, False)

        Dim jsjSolidList As New List(Of CptLib.SolidInfo)
        Dim jsjDiffeSolidList As New List(Of CptLib.SolidInfo)
        ' JSJ elements use a dedicated split routine instead of GetInterAndDiffSolid.
        GetInterAndDiffSolidJSJ(dbfsSolid, colInterJSJ, jsjSolidList, jsjDiffeSolidList, colErrId, False)

        Dim jclSolidList As New List(Of CptLib.SolidInfo)
        Dim jclDiffeSolidList As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(dbfsSolid, colInterJCl, jclSolidList, jclDiffeSolidList, colErrId, False)

        Dim txjcSolidList As New List(Of CptLib.SolidInfo)
        Dim txjcDiffeSolidList As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(dbfsSolid, colInterTXJC, txjcSolidList, txjcDiffeSolidList, colErrId, False)

        Dim kjzSolidList As New List(Of CptLib.SolidInfo)
        Dim kjzDiffeSolidList As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(dbfsSolid, colInterKJZ, kjzSolidList, kjzDiffeSolidList, colErrId, False)

        Dim qzSolidList As New List(Of CptLib.SolidInfo)
        Dim qzDiffeSolidList As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(dbfsSolid, colInterQZ, qzSolidList, qzDiffeSolidList, colErrId, False)

        Dim girderSolidList As New List(Of CptLib.SolidInfo)
        Dim girderDiffeSolidList As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(dbfsSolid, colInterGirder, girderSolidList, girderDiffeSolidList, colErrId, False)

        Dim llSolidList As New List(Of CptLib.SolidInfo)
        Dim llDiffeSolidList As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(dbfsSolid, colInterLL, llSolidList, llDiffeSolidList, colErrId, False)

        Dim tqSolidList As New List(Of CptLib.SolidInfo)
        Dim tqDiffeSolidList As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(dbfsSolid, colInterTQ, tqSolidList, tqDiffeSolidList, colErrId, False)

        Dim xjbSolidList As New List(Of CptLib.SolidInfo)
        Dim xjbDiffeSolidList As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(dbfsSolid, colInterXJB, xjbSolidList, xjbDiffeSolidList, colErrId, False)

        Dim yxSolidList As New List(Of CptLib.SolidInfo)
        Dim yxDiffeSolidList As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(dbfsSolid, colInterZJ, yxSolidList, yxDiffeSolidList, colErrId, False)

        Dim dcSolidList As New List(Of CptLib.SolidInfo)
        Dim dcDiffeSolidList As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(dbfsSolid, colInterDc, dcSolidList, dcDiffeSolidList, colErrId, False)

        '-----------------------------求面域计算数据-----------------------------
        Dim lineX As Line = Nothing
        Dim lineY As Line = Nothing
        Dim ptOrigin As XYZ = Nothing
        Dim vecX As XYZ = Nothing
        Dim vecY As XYZ = Nothing
        Dim upZ As Double = 0.0
        Dim xyRef As Double = 0.0
        Dim strXYZRef As String = ConstPointEleTopVer
        Dim axis As New MTJClass.AxisInformation
        Dim isUpDown As Boolean = False '是否为顶面或底面
        ' The normal at the face's mid-parameter point decides whether the face is horizontal,
        ' i.e. its Z component lies within PRECISION of +1 or -1.
        If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
            isUpDown = True
        End If

        ' Without a relative coordinate system there is no way to project the face, so the result
        ' stays zero.
        If Not CalcGeometry3D.GetRelativeCoordinate(curFace, lineX, lineY, ptOrigin, vecX, vecY, strXYZRef) Then Return volumeInfo
        axis.axisX = lineX
        axis.axisY = lineY
        axis.originPt = ptOrigin
        axis.vectorX = vecX
        axis.vectorY = vecY
        ' Both reference offsets stay at 0, since upZ and xyRef are never changed before this
        ' point.
        axis.yRef = xyRef
        axis.xRef = upZ
        axis.xyzRef = strXYZRef
        Dim basicGraphy() As CptLib.GraphicsWithHole = Nothing

        ' Horizontal faces are projected directly, while other faces are projected through the
        ' computed axis.
        If isUpDown Then
            CalcTransform.TransformFaceToAreaGraphy(curFace, basicGraphy)
        Else
            CalcTransform.TransformFaceToAreaGraphy(curFace, axis, basicGraphy)
        End If


        ' No region from the projection means nothing to deduct.
        If basicGraphy Is Nothing Then Return volumeInfo

        ' Each region of the face, holes included, is processed on its own, and covered areas from
        ' every region add up in volumeInfo.
        For Each basicGraph As CptLib.GraphicsWithHole In basicGraphy
            Dim colOverSolid As List(Of CptLib.BasicOverObjClass1) = Nothing '存储相交体实体及求体积优先级的中间数据 存储求体积数据（面域、实体、优先级）

            ' The number passed is the priority that later selects which volumeInfo field receives
            ' the area; both DLJC collections share priority 3, so their areas add into
            ' interDlctModule.
            GetAreaGraphyParam(basicGraph, curFace, isUpDown, yxDiffeSolidList, yxSolidList, axis, 1, colOverSolid)
            GetAreaGraphyParam(basicGraph, curFace, isUpDown, mtjDiffeSolidList, mtjSolidList, axis, 2, colOverSolid)
            GetAreaGraphyParam(basicGraph, curFace, isUpDown, dljcDiffeSolidList1, dljcSolidList1, axis, 3, colOverSolid)
            ' For some types only the differing solids are passed, using the overload without the
            ' intersecting list.
            GetAreaGraphyParam(basicGraph, curFace, isUpDown, dljcDiffeSolidList2, axis, 3, colOverSolid)
            GetAreaGraphyParam(basicGraph, curFace, isUpDown, jsjDiffeSolidList, axis, 4, colOverSolid)
            GetAreaGraphyParam(basicGraph, curFace, isUpDown, jclDiffeSolidList, axis, 5, colOverSolid)
            GetAreaGraphyParam(basicGraph, curFace, isUpDown, txjcDiffeSolidList, axis, 6, colOverSolid)
            GetAreaGraphyParam(basicGraph, curFace, isUpDown, kjzDiffeSolidList, kjzSolidList, axis, 7, colOverSolid)
            GetAreaGraphyParam(basicGraph, curFace, isUpDown, qzDiffeSolidList, qzSolidList, axis, 8, colOverSolid)
            GetAreaGraphyParam(basicGraph, curFace, isUpDown, girderDiffeSolidList, girderSolidList, axis, 9, colOverSolid)
            GetAreaGraphyParam(basicGraph, curFace, isUpDown, llDiffeSolidList, llSolidList, axis, 10, colOverSolid)
            GetAreaGraphyParam(basicGraph, curFace, isUpDown, tqDiffeSolidList, tqSolidList, axis, 11, colOverSolid)
            GetAreaGraphyParam(basicGraph, curFace, isUpDown, xjbDiffeSolidList, xjbSolidList, axis, 12, colOverSolid)
            GetAreaGraphyParam(basicGraph, curFace, isUpDown, dcDiffeSolidList, axis, 13, colOverSolid)
            If colOverSolid Is Nothing OrElse colOverSolid.Count = 0 Then Continue For
            '处理它们之间的关系,得到剩余面域
            Dim basicGraphy1 As New CptLib.BasicOverObjClass1
            ' The face region itself carries priority 0, so in the overlap resolution it stays
            ' separate from component priorities 1 to 13.
            basicGraphy1.priority = 0
            basicGraphy1.obj = basicGraph
            Dim colModule As List(Of CptLib.BasicOverObjClass) = Nothing
            ' GetModuleOverObj resolves overlaps among the projected components and returns the
            ' covered regions, each tagged with its priority and element id.
            GetModuleOverObj(basicGraphy1, colOverSolid, colModule)
            If colModule Is Nothing OrElse colModule.Count = 0 Then Continue For
            For Each curBasicGraph As CptLib.BasicOverObjClass In colModule
                ' Areas are scaled down twice by 1000, e.g. a covered region of 2,500,000 adds 2.5
                ' to its field.
                Dim interVolume As Double = curBasicGraph.obj.CalcArea() / 1000 / 1000
                ' Priorities outside 1 to 13 match no case and add nothing.
                Select Case curBasicGraph.priority
                    Case 1
                        volumeInfo.interZJModule += interVolume
                    Case 2
                        volumeInfo.interMtjModule += interVolume
                    Case 3
                        volumeInfo.interDlctModule += interVolume
                    Case 4
                        volumeInfo.interJsjModule += interVolume
                    Case 5
                        volumeInfo.interJCLModule += interVolume
                    Case 6
                        volumeInfo.interTXJCModule += interVolume
                    Case 7
                        volumeInfo.interKJZModule += interVolume
                    Case 8
                        volumeInfo.interQZModule += interVolume
                    Case 9
                        volumeInfo.interGirderModule += interVolume
                    Case 10
                        volumeInfo.interLLModule += interVolume
                    Case 11
                        volumeInfo.interTQModule += interVolume
                    Case 12
                        volumeInfo.interXJBModule += interVolume
                    Case 13
                        volumeInfo.interDcModule += interVolume
                End Select
                ' The id string is the key, so an element covering several regions is recorded
                ' once; adding the key a second time would throw. col3DCheckId must not be null.
                If col3DCheckId.Contains(curBasicGraph.id.ToString) = False Then
                    col3DCheckId.Add(curBasicGraph.id, curBasicGraph.id.ToString)
                End If
            Next
        Next
        ' Errors from all the solid splits are reported against curEle under calcItem before the
        ' totals are returned.
        AddErrorInfo(curEle, colErrId, calcItem)
        Return volumeInfo
    End Function
End Class
