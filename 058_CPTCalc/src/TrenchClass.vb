' Computes quantity results for one element by splitting its geometry into a body solid, a top
' solid group and a lowest solid group, then producing a length, volume, area or formula result
' for each class name configured for the element's type. Calc resets colDG and colTXJC, fills them
' from nearby elements and sets position data. It then runs CalcTrench, which gathers size
' parameters, the solids, a path curve and face lists before dispatching on each class name.
' Volume and area items subtract what the body shares with the filtered neighbours through
' GetIntersectVolume and GetIntersectArea. Every item stores its results in col and colRound,
' which go to GetItemResult with Mode.ZDYDE and Mode.ZDYQD when isQDDERule is set.
Imports Autodesk.Revit.DB
Imports GraphicsMathLib
Imports CadLib
Imports RevitLib
Imports CptLib
Imports GraphicsMathLib.CalcTransform
Imports ElevationLib.MemoryProperDataClass
Imports CptLib.CptPublicFunctionClass1
''' <summary>
''' Calc rebuilds colDG and colTXJC at its start, so each run sees only the neighbours of the
''' element held in curEle at that time.
''' </summary>
Public Class TrenchClass
    Inherits BaseGraphy
    '壕沟自动生成底模、侧模工程量
    Public Shared MFno As Integer = 900
    ''' <summary>
    ''' Filled by GetAllDGInterElems with neighbouring elements whose class name is ClassNameOfDg
    ''' and whose Id is not larger than the current element's. The calc methods read it through
    ''' FilterIntersectElement, or directly in CalcTrenchLenght, when a rule names ClassNameDG.
    ''' </summary>
    Public colDG As Collection
    ''' <summary>
    ''' Filled with neighbouring elements of class ClassNameTXJC, with no Id limit, and used when a
    ''' rule names ClassNameOfDg or ClassNameTXJC. Both collection fields are Nothing until
    ''' InitIntersectComponent runs.
    ''' </summary>
    Public colTXJC As Collection
    ''' <summary>
    ''' The two class names that GetAllDGInterElems matches when sorting neighbours into the
    ''' collections above.
    ''' </summary>
    Public Shared NeedSubClassNames() As String = {ClassNameOfDg, ClassNameTXJC}
    ''' <summary>
    ''' Fills calcResult with the body volume in cubic metres minus the volume it shares with the
    ''' selected neighbours. The neighbour groups are chosen from arrRule, and a Nothing or empty
    ''' rule list selects neither group. Example: a 2.0 m³ body overlapping 0.3 m³ of colTXJC
    ''' elements and 0.1 m³ of colDG elements gives result 1.6, and the formula is built from +2,
    ''' -0.3 and -0.1 as CTDbl formats them.
    ''' </summary>
    Private Sub CalcTrenchVol(ByVal bodySolid As Solid, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        '1.获取特展基础相交管道
        Dim colTXJC As Collection = Nothing
        ' These locals hide the fields of the same name. Each one stays Nothing unless the rule
        ' names its class, so GetIntersectVolume receives Nothing for a group that was not
        ' requested.
        Dim colDG As Collection = Nothing
        ' Ids of intersecting elements gathered during the deduction. They are passed to
        ' GetDedectionsCheckContent so that the check view of this item can show them.
        Dim col3DCheckId As New Collection
        ' The colTXJC group is taken when the rule lists either ClassNameOfDg or ClassNameTXJC.
        ' The colDG group below needs ClassNameDG, and the two tests are independent.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 AndAlso (arrRule.Contains(ClassNameOfDg) OrElse arrRule.Contains(ClassNameTXJC)) Then
            ' FilterIntersectElement receives curEle and the whole field collection. Its returned
            ' collection, not the field, is what the volume deduction uses.
            colTXJC = FilterIntersectElement(curEle, Me.colTXJC, True)
        End If

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 AndAlso arrRule.Contains(ClassNameDG) Then
            colDG = FilterIntersectElement(curEle, Me.colDG, True)
        End If

        ' Both deductions come back in one VolumeModuleInfo, already scaled by GetIntersectVolume
        ' so they can be subtracted from the cubic-metre body volume.
        Dim intersectElemInfo As VolumeModuleInfo = GetIntersectVolume(bodySolid, colTXJC, colDG, col3DCheckId, countItem)

        Dim srcBodyVol As Double = 0
        If bodySolid IsNot Nothing Then
            ' The platform reports volume in cubic feet, and multiplying by 0.3048 three times
            ' gives cubic metres, so 100 ft³ becomes about 2.832 m³. A Nothing body leaves the
            ' start volume at 0.
            srcBodyVol = bodySolid.Volume * 0.3048 * 0.3048 * 0.3048 '初始壕沟体积
        End If

        '结果记录
        calcResult.formula = "+" & CTDbl(srcBodyVol) & "-" & CTDbl(intersectElemInfo.interTXJCVol) & "-" & CTDbl(intersectElemInfo.interDGVol)
        '扣减相交体积后的体积
        calcResult.result = srcBodyVol - (intersectElemInfo.interTXJCVol + intersectElemInfo.interDGVol)

        '检查对象添加
        GetDedectionsCheckContent(bodySolid, col3DCheckId, CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Adds the lengths of all path curves in metres and subtracts each priority-1 overlap found
    ''' against colDG. Example: one 10 m path with two priority-1 overlaps of 0.4 m each gives 9.2.
    ''' arrRule is read here without a Nothing check, so it must hold a list. The whole colDG field
    ''' is used without FilterIntersectElement.
    ''' </summary>
    Private Sub CalcTrenchLenght(ByVal listCurve As List(Of Curve), ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        '3.获取相交桩基，相交底面的检查对象
        Dim col3DCheckId As New Collection
        Dim colDG As Collection = Nothing
        ' When the rule does not name ClassNameDG, GetLineParam receives Nothing as its element
        ' collection.
        If arrRule.Contains(ClassNameDG) Then colDG = Me.colDG

        ' Running total in metres. Every curve adds its full length before its own overlaps are
        ' taken off.
        Dim curDxcjSumLen As Double = 0
        For Each crv As Curve In listCurve
            ' Curve length is in feet, and 0.3048 turns it into metres, so a 32.8 ft curve counts
            ' as about 10 m.
            Dim comCurveLen As Double = crv.Length * 0.3048
            curDxcjSumLen += comCurveLen

            '计算盘勾的重叠长度
            Dim getLines As New List(Of LineOverLineInfo3D)
            ' GetLineParam fills getLines with overlap records for this curve and passes 1 as the
            ' priority. GetOrderObjParamWithoutRepeat turns them into getResLines, and only that
            ' second list is used below.
            Me.GetLineParam(crv, 1, colDG, getLines)
            Dim getResLines As List(Of LineOverLineInfo3D) = Nothing
            Me.GetOrderObjParamWithoutRepeat(crv, getLines, getResLines)

            If getResLines IsNot Nothing AndAlso getResLines.Count > 0 Then
                For Each olInfo As LineOverLineInfo3D In getResLines
                    ' Only records with priority 1 shorten the total. Records with any other
                    ' priority still add their element to the check list.
                    Select Case olInfo.priority
                        Case 1
                            '盘勾,减去相交长度
                            curDxcjSumLen -= (olInfo.curve.Length * 0.3048)
                    End Select
                    ' Collection.Add throws when a key is already present, so the Id string is
                    ' tested first. An element that overlaps several curves is therefore recorded
                    ' once.
                    If col3DCheckId.Contains(olInfo.elem.Id.IntegerValue.ToString) = False Then
                        col3DCheckId.Add(olInfo.elem.Id.IntegerValue, olInfo.elem.Id.IntegerValue.ToString)
                    End If

                Next
            End If
        Next

        '结果记录
        calcResult.formula = CTDbl(curDxcjSumLen)
        ' The formula holds only the final total, so the per-curve terms and deductions do not
        ' appear in it.
        calcResult.result = curDxcjSumLen

        '检查对象添加
        GetDedectionsCheckContent(listCurve, col3DCheckId, CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Area result in square metres. It is the template face area, plus the end-face area when the
    ''' rule lists ClassNameInternalExterior, minus the face areas shared with the selected
    ''' neighbours. Example: template 12, end faces 1.5 with ClassNameInternalExterior, and
    ''' deductions 0.8 and 0.2 give 12.5. Without that class, the end faces are neither added nor
    ''' searched for overlaps.
    ''' </summary>
    Private Sub CalcTrenchArea(ByVal bodySolid As Solid, ByVal listTemplateFace As List(Of Face), ByVal listSideFace As List(Of PlanarFace), _
                               ByVal templateArea As Double, ByVal len As Double, ByVal height As Double, ByVal sideArea As Double, _
                               ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        '3.获取相交桩基，相交底面的检查对象
        Dim colTXJC As Collection = Nothing
        Dim colDG As Collection = Nothing
        Dim isReduceSide As Boolean = False
        Dim reduceSideArea As Double = 0
        Dim col3DCheckId As New Collection
        ' With a Nothing or empty rule, both neighbour groups stay Nothing and reduceSideArea
        ' stays 0.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ClassNameOfDg) OrElse arrRule.Contains(ClassNameTXJC) Then colTXJC = FilterIntersectElement(curEle, Me.colTXJC, True)
            If arrRule.Contains(ClassNameDG) Then colDG = FilterIntersectElement(curEle, Me.colDG, True)

            '侧面扣减,1.3.4）如果图元与项目构件相交，应扣减相交的侧面面积
            If arrRule.Contains(ClassNameInternalExterior) Then
                isReduceSide = True
                reduceSideArea = sideArea
            End If
        End If
        ' The searched face list mirrors the added terms. Template faces are always included, and
        ' end faces are included only together with their area.
        Dim ListAllFace As New List(Of Face)
        If listTemplateFace IsNot Nothing Then ListAllFace.AddRange(listTemplateFace)
        If (isReduceSide = True) And (listSideFace IsNot Nothing) Then ListAllFace.AddRange(listSideFace)
        Dim intersectElemInfo As VolumeModuleInfo = GetIntersectArea(bodySolid, ListAllFace, colTXJC, colDG, col3DCheckId, countItem)
        ' &= appends to whatever formula calcResult already carries, while CalcTrenchVol replaces
        ' its formula. A fresh CalcResult from CalcTrench starts from its default formula.
        calcResult.formula &= "+" & CTDbl(templateArea) & "+" & CTDbl(reduceSideArea) & "-" & CTDbl(intersectElemInfo.interTXJCModule) & "-" & _
            CTDbl(intersectElemInfo.interDGModule)
        ' GetIntersectArea puts priority-1 overlap areas in interTXJCModule and priority-2 areas
        ' in interDGModule, both in square metres.
        calcResult.result = templateArea + reduceSideArea - (intersectElemInfo.interTXJCModule + intersectElemInfo.interDGModule)

        '检查对象
        GetDedectionsCheckContent(ListAllFace, col3DCheckId, CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Same scheme as CalcTrenchArea, but the base term is burshArea and the searched faces are the
    ''' brush faces from GetTrenchInfo. End faces are added when ClassNameInternalExterior is
    ''' listed. Example: brush area 3.0, end faces 1.5 counted, and deductions 0.4 and 0 give 4.1.
    ''' </summary>
    Private Sub CalcTrenchBrushArea(ByVal bodySolid As Solid, ByVal listBurshFace As List(Of Face), ByVal listSideFace As List(Of PlanarFace), _
                               ByVal burshArea As Double, ByVal len As Double, ByVal gDeep As Double, ByVal height As Double, ByVal sideArea As Double, _
                               ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        '3.获取相交桩基，相交底面的检查对象
        Dim colTXJC As Collection = Nothing
        Dim colDG As Collection = Nothing
        Dim isReduceSide As Boolean = False
        Dim reduceSideArea As Double = 0
        Dim col3DCheckId As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ClassNameOfDg) OrElse arrRule.Contains(ClassNameTXJC) Then colTXJC = FilterIntersectElement(curEle, Me.colTXJC, True)
            If arrRule.Contains(ClassNameDG) Then colDG = FilterIntersectElement(curEle, Me.colDG, True)

            '侧面扣减,1.3.4）如果图元与项目构件相交，应扣减相交的侧面面积
            If arrRule.Contains(ClassNameInternalExterior) Then
                isReduceSide = True
                reduceSideArea = sideArea
            End If
        End If
        ' Brush faces come first, then end faces. GetIntersectArea walks this list in order and
        ' adds each face's overlaps to the two group totals.
        Dim ListAllFace As New List(Of Face)
        If listBurshFace IsNot Nothing Then ListAllFace.AddRange(listBurshFace)
        If (isReduceSide = True) And (listSideFace IsNot Nothing) Then ListAllFace.AddRange(listSideFace)
        Dim intersectElemInfo As VolumeModuleInfo = GetIntersectArea(bodySolid, ListAllFace, colTXJC, colDG, col3DCheckId, countItem)
        calcResult.formula &= "+" & CTDbl(burshArea) & "+" & CTDbl(reduceSideArea) & "-" & CTDbl(intersectElemInfo.interTXJCModule) & "-" & _
            CTDbl(intersectElemInfo.interDGModule)
        calcResult.result = burshArea + reduceSideArea - (intersectElemInfo.interTXJCModule + intersectElemInfo.interDGModule)

        '检查对象
        GetDedectionsCheckContent(ListAllFace, col3DCheckId, CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Order matters. InitIntersectComponent must create the two collections before
    ''' GetAllDGInterElems adds to them. The neighbours must be gathered before CalcTrench filters
    ''' them for each item.
    ''' </summary>
    Public Overrides Sub Calc()
        InitIntersectComponent()

        ' Scans the document around curEle and sorts the elements found into colDG and colTXJC.
        GetAllDGInterElems(curEle.Document, curEle)
        '取得当前图纸和实体的坐标数据
        SetPosValue(True)

        CalcTrench()
    End Sub

    ''' <summary>
    ''' New collections on each run discard the neighbours of any element computed before. Without
    ''' this call, the Add calls in GetAllDGInterElems would find Nothing.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        colDG = New Collection
        colTXJC = New Collection
    End Sub

    ''' <summary>
    ''' Works in stages. It reads size parameters of the element type, splits the geometry with
    ''' GetTrenchSolid, and finds a path and face lists with GetTrenchInfo. It then builds the
    ''' shared characteristic text and loops over the class names for CurType, putting each item's
    ''' results into col and colRound. Finally it passes both to the rule evaluators.
    ''' </summary>
    Private Sub CalcTrench()
        '获取周长
        Dim dblLen As Double = CurGraphy.CalcLen
        ' maxAllAreaLen ends as the length of the last line object in the largest-area outline
        ' that is not parallel to CurGraphy. For example, with non-parallel lines of 800 and then
        ' 600, it becomes 600. It stays 0 when no outline is found, and the WATU, ZHIHU and
        ' HUITIAN formulas then keep only the added-width terms.
        Dim maxAreaObjs As Collection = TransAreaobjToLineObj(CalcGeometry2D.GetMaxAreaGraphy(m_doc, m_app, curEle))
        Dim maxAllAreaLen As Double = 0
        If maxAreaObjs IsNot Nothing AndAlso maxAreaObjs.Count > 0 Then
            For Each areaLineObj As CadLib.GraphicsBlock In maxAreaObjs
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(areaLineObj, CurGraphy) = False Then maxAllAreaLen = areaLineObj.CalcLen
            Next
        End If

        ' The sizes below are converted from feet to millimetres (× 304.8) and stay 0 when the
        ' parameter is absent.
        Dim dblhouduSize As Double = 0      '深 
        Dim dblchangduSize As Double = 0    '长 
        Dim dblmohouSize As Double = 0      '垫层
        Dim dblgaodufangweiSize As Double = 0 '高度方向
        Dim dblJXHD As Double = 0

        ' Any exception in this block is swallowed. A failure part way leaves the later sizes at
        ' 0, and the calculation continues.
        Try
            Dim tzParamPara As Autodesk.Revit.DB.Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), ElevationLib.ModelParamNames.TRENCH_HOUDU)
            ' CInt rounds to a whole millimetre using banker's rounding. For example, 0.5 ft gives
            ' 152.4, which is stored as 152, and an exact 152.5 would also give 152.
            If tzParamPara IsNot Nothing Then dblhouduSize = CInt(tzParamPara.AsDouble * 304.8)


            Dim tzParamLen As Autodesk.Revit.DB.Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), ElevationLib.ModelParamNames.TRENCH_CHANGDU)
            ' Same rounding as the depth above. dblchangduSize is later passed into the area and
            ' brush calculations.
            If tzParamLen IsNot Nothing Then dblchangduSize = CInt(tzParamLen.AsDouble * 304.8)

            Dim tzFramParamMh As Autodesk.Revit.DB.Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), ElevationLib.ModelParamNames.FRAME_MOHOU)
            ' dblmohouSize keeps its fractional part, unlike the two rounded sizes above.
            If tzFramParamMh IsNot Nothing Then dblmohouSize = (tzFramParamMh.AsDouble * 304.8)

            ' Looked up by name on the type. FRAME_GAODUFANGXIANG1 is tried as a second name when
            ' the first one is not found.
            Dim trenchElemFrom As Autodesk.Revit.DB.Parameter = m_doc.GetElement(curEle.GetTypeId()).LookupParameter(ElevationLib.ModelParamNames.FRAME_GAODUFANGXIANG)
            If trenchElemFrom Is Nothing Then
                trenchElemFrom = m_doc.GetElement(curEle.GetTypeId()).LookupParameter(ElevationLib.ModelParamNames.FRAME_GAODUFANGXIANG1)
            End If

            If trenchElemFrom IsNot Nothing Then
                dblgaodufangweiSize = trenchElemFrom.AsDouble * 304.8
            End If

            ' strName ends as the value string of the last non-null OBJNAME parameter on the
            ' instance. An error while reading one parameter is ignored, and the scan moves on.
            Dim nameColl = curEle.GetParameters(ElevationLib.ModelParamNames.OBJNAME)
            Dim strName As String = Nothing
            For Each param As Autodesk.Revit.DB.Parameter In nameColl
                If nameColl IsNot Nothing Then
                    For Each p As Autodesk.Revit.DB.Parameter In nameColl
                        Try
                            '取消排序之后找不到这个参数
                            If p IsNot Nothing Then
                                strName = p.AsValueString()
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If
            Next

            ' A usable instance value (not empty and not "0") wins. Otherwise the type's OBJNAME
            ' parameter is read as a length in feet and converted to millimetres. dblJXHD later
            ' selects the BANCHAPLANK formula.
            If strName <> Nothing AndAlso strName <> "" AndAlso strName <> "0" Then
                dblJXHD = CTDbl(strName)
            Else
                Dim djheight As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), ElevationLib.ModelParamNames.OBJNAME)

                If djheight IsNot Nothing Then
                    dblJXHD = (djheight.AsDouble * 304.8)
                End If
            End If

        Catch ex As Exception
        End Try

        ' GetTrenchSolid fills these three: bodySolid is everything below the top height group,
        ' gbSolid is the top group, and dbSolid is the lowest group. Any of them can be Nothing.
        Dim bodySolid As Solid = Nothing
        Dim gbSolid As Solid = Nothing
        Dim dbSolid As Solid = Nothing

        ' GetTrenchInfo fills listTempFace with the end faces and curSideArea with their area,
        ' along with the template and brush lists and totals. All areas are in square metres and
        ' build up from these zeros.
        Dim listTempFace As New List(Of PlanarFace)
        Dim curSideArea As Double = 0
        Dim curTemplateArea As Double = 0
        Dim ListTemplateFace As New List(Of Face)
        Dim burshArea As Double = 0
        Dim ListBrushFace As New List(Of Face)
        Dim listSidePath As New List(Of Curve)
        Dim listGBPath As New List(Of Curve)

        '1.获取当前底模所在层实体、轨道所在层实体、底模实体
        GetTrenchSolid(curEle, bodySolid, gbSolid, dbSolid)

        '2.获取壕沟中线以及相关模板面积数据
        If TypeOf curEle.Location Is LocationCurve Then
            ' A line-based element uses its location curve as the path. Other elements get a path
            ' from GetMidLine1 on the body, or an empty list when there is no body.
            listSidePath.Add(CType(curEle.Location, LocationCurve).Curve)
        Else
            If bodySolid IsNot Nothing Then listSidePath = GetMidLine1(bodySolid, listGBPath, 0)
        End If
        ' dblLen is passed ByRef. When GetTrenchInfo finds a path, it overwrites dblLen with the
        ' path length in millimetres, replacing CurGraphy.CalcLen for every formula below.
        GetTrenchInfo(curEle, dblLen, bodySolid, gbSolid, listTempFace, curSideArea, curTemplateArea, ListTemplateFace, burshArea, ListBrushFace) '壕沟轮廓底面图形数据

        ' These start at -1 before GetTQD fills them. Together with curMs and channel_name, they
        ' feed the characteristic text and the DE_VOL remark.
        Dim TqDValue As Integer = -1
        Dim TqQValue As Integer = -1
        Dim curMs As String = String.Empty
        Dim IsGb As Boolean
        Dim channel_name As String = ""
        GetTQD(curEle, "", TqDValue, TqQValue, curMs, channel_name)
        IsGb = IsMs(curMs)

        '不同类型
        Dim colClassnames As Collection = GetClassnameCount(CurType)
        '获取子目及单位(含明细子目)
        Dim col As New Collection
        ' col and colRound are keyed by class name, and Collection.Add throws on a repeated key.
        ' So each name may appear only once in colClassnames.
        Dim colRound As New Collection
        Dim ChoiceType As String = CurType
        Dim ItemInfo As String = String.Empty
        Dim cptCharacteristic As String = ""

        ' The characteristic string is built once and shared by every result created in the loop.
        AddCharacteristic(curEle, cptCharacteristic)
        AddTQDCharacteristic(TqDValue, TqQValue, IsGb, channel_name, cptCharacteristic)

        ' The type's SMARTFRAME_STANDARD value is added to the same characteristic text under its
        ' parameter name.
        Dim sCurStandard As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId()), ElevationLib.ModelParamNames.SMARTFRAME_STANDARD, m_doc)
        AddCharacteristic(ElevationLib.ModelParamNames.SMARTFRAME_STANDARD, sCurStandard, cptCharacteristic)

        AddAnnotation(curEle, cptCharacteristic)
        For Each name As String In colClassnames
            ' Each class name gets two fresh results. CalcResult1 goes to col, and CalcResult2
            ' goes to colRound only when the two sides are computed separately.
            Dim CalcResult1 As New CalcResult With {.characteristic = cptCharacteristic, .remark = GetRemark(curEle, curValue.cptClass, name)}
            Dim CalcResult2 As New CalcResult With {.characteristic = cptCharacteristic, .remark = GetRemark(curEle, curValue.cptClass, name)}
            Dim col3DCheckId As Collection = New Collection
            Select Case name
                ' Length item. It is computed only when IsUserDefineRule is set; otherwise nothing
                ' is added for this name.
                Case ElevationLib.ModelParamNames.SMARTFRAME_CLASSNAME_MUSHUO
                    If IsUserDefineRule Then
                        '自定义规则
                        Dim arrRule As ArrayList = Nothing
                        Dim arrRuleExt As ArrayList = Nothing

                        ' A False return means the two sides have separate rule lists. The path is
                        ' then measured twice: once with arrRule into col and once with arrRuleExt
                        ' into colRound. A True return uses arrRule alone and puts the same
                        ' CalcResult1 object in both collections, so a later change to it shows in
                        ' both.
                        If GetUserDefineRule(ChoiceType, name, arrRule, arrRuleExt) = False Then
                            '底面->本节点面信息，侧面->只按灌筑量
                            CalcTrenchLenght(listSidePath, arrRule, CalcResult1, name)
                            col.Add(CalcResult1, name)

                            CalcTrenchLenght(listSidePath, arrRuleExt, CalcResult2, name)
                            colRound.Add(CalcResult2, name)
                        Else
                            '底面,侧面->按统一规则
                            CalcTrenchLenght(listSidePath, arrRule, CalcResult1, name)
                            col.Add(CalcResult1, name)
                            colRound.Add(CalcResult1, name)
                        End If
                    End If
                ' Volume of the top solid group in cubic metres, with no deductions. It is 0 when
                ' gbSolid is Nothing.
                Case ElevationLib.ModelParamNames.SMARTFRAME_CLASSNAME_DIMUO
                    If IsUserDefineRule Then
                        Dim solidVol As Double = 0
                        If gbSolid IsNot Nothing Then solidVol = (gbSolid.Volume * 0.3048 * 0.3048 * 0.3048)   '每个底面实体都需要进行求体积
                        CalcResult1.formula = "+" & CTDbl(solidVol)
                        CalcResult1.result = solidVol
                        col.Add(CalcResult1, name)
                        colRound.Add(CalcResult1, name)
                    End If
                ' Volume of the lowest solid group, the one that GetTrenchSolid picks by exact
                ' centroid height.
                Case ElevationLib.ModelParamNames.SMARTFRAME_CLASSNAME_DIANCENG
                    If IsUserDefineRule Then
                        Dim solidVol As Double = 0
                        If dbSolid IsNot Nothing Then solidVol = (dbSolid.Volume * 0.3048 * 0.3048 * 0.3048)
                        CalcResult1.formula = "+" & CTDbl(solidVol)
                        CalcResult1.result = solidVol
                        col.Add(CalcResult1, name)
                        colRound.Add(CalcResult1, name)
                    End If
                ' AddTQDRemark runs before the rule check. Both results therefore carry the
                ' remark, even on paths where only CalcResult1 is stored.
                Case ElevationLib.ModelParamNames.DE_VOL
                    AddTQDRemark(TqDValue, TqQValue, IsGb, channel_name, CalcResult1, CalcResult2)
                    ' isQDDERule chooses between separate rule lists per side and a single rule
                    ' list for CurType. The single list fills one result that both collections
                    ' share.
                    If isQDDERule Then
                        '自定义->分段
                        Dim arrRule As ArrayList = Nothing
                        Dim arrRuleExt As ArrayList = Nothing

                        If GetUserDefineRule(ChoiceType, name, arrRule, arrRuleExt) = False Then
                            '底面->本节点计算[底模实体]，侧面->只按灌筑量
                            CalcTrenchVol(bodySolid, arrRule, CalcResult1, name)
                            col.Add(CalcResult1, name)

                            CalcTrenchVol(bodySolid, arrRuleExt, CalcResult2, name)
                            colRound.Add(CalcResult2, name)
                        Else
                            '底面,侧面->按统一规则
                            CalcTrenchVol(bodySolid, arrRule, CalcResult1, name)
                            col.Add(CalcResult1, name)
                            colRound.Add(CalcResult1, name)
                        End If
                    Else
                        '分类
                        Dim arrRule As ArrayList = GetUserDefineRule(CurType, name)

                        ' This branch repeats the steps of CalcTrenchVol with the single rule
                        ' list. The same CalcResult1 object is stored on both sides.
                        Dim colTXJC As Collection = Nothing
                        Dim colDG As Collection = Nothing
                        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                            If arrRule.Contains(ClassNameOfDg) OrElse arrRule.Contains(ClassNameTXJC) Then colTXJC = FilterIntersectElement(curEle, Me.colTXJC, True)
                            If arrRule.Contains(ClassNameDG) Then colDG = FilterIntersectElement(curEle, Me.colDG, True)
                        End If

                        Dim intersectElemInfo As VolumeModuleInfo = GetIntersectVolume(bodySolid, colTXJC, colDG, col3DCheckId, name)
                        Dim srcBodyVol As Double = 0
                        If bodySolid IsNot Nothing Then
                            srcBodyVol = bodySolid.Volume * 0.3048 * 0.3048 * 0.3048 '初始壕沟体积
                        End If

                        '结果记录
                        CalcResult1.formula = "+" & CTDbl(srcBodyVol) & "-" & CTDbl(intersectElemInfo.interTXJCVol) & "-" & CTDbl(intersectElemInfo.interDGVol)
                        CalcResult1.result = srcBodyVol - (intersectElemInfo.interTXJCVol + intersectElemInfo.interDGVol)

                        ' Check content is built from the whole body solid and the Ids collected
                        ' during the deduction.
                        GetDedectionsCheckContent(bodySolid, col3DCheckId, CurType, name, CalcResult1)
                        col.Add(CalcResult1, name)
                        colRound.Add(CalcResult1, name)
                    End If
                ' Same steps as DE_VOL, without the remark.
                Case ElevationLib.ModelParamNames.QD_VOL
                    If isQDDERule Then
                        '自定义->分段
                        Dim arrRule As ArrayList = Nothing
                        Dim arrRuleExt As ArrayList = Nothing

                        If GetUserDefineRule(ChoiceType, name, arrRule, arrRuleExt) = False Then
                            CalcTrenchVol(bodySolid, arrRule, CalcResult1, name)
                            col.Add(CalcResult1, name)

                            CalcTrenchVol(bodySolid, arrRuleExt, CalcResult2, name)
                            colRound.Add(CalcResult2, name)
                        Else
                            '底面,侧面->按统一规则
                            CalcTrenchVol(bodySolid, arrRule, CalcResult1, name)
                            col.Add(CalcResult1, name)
                            colRound.Add(CalcResult1, name)
                        End If
                    Else
                        '分类
                        Dim arrRule As ArrayList = GetUserDefineRule(CurType, name)

                        Dim colTXJC As Collection = Nothing
                        Dim colDG As Collection = Nothing
                        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                            If arrRule.Contains(ClassNameOfDg) OrElse arrRule.Contains(ClassNameTXJC) Then colTXJC = FilterIntersectElement(curEle, Me.colTXJC, True)
                            If arrRule.Contains(ClassNameDG) Then colDG = FilterIntersectElement(curEle, Me.colDG, True)
                        End If

                        Dim intersectElemInfo As VolumeModuleInfo = GetIntersectVolume(bodySolid, colTXJC, colDG, col3DCheckId, name)
                        Dim srcBodyVol As Double = 0
                        If bodySolid IsNot Nothing Then
                            srcBodyVol = bodySolid.Volume * 0.3048 * 0.3048 * 0.3048 '初始壕沟体积
                        End If

                        '结果记录
                        CalcResult1.formula = "+" & CTDbl(srcBodyVol) & "-" & CTDbl(intersectElemInfo.interTXJCVol) & "-" & CTDbl(intersectElemInfo.interDGVol)
                        CalcResult1.result = srcBodyVol - (intersectElemInfo.interTXJCVol + intersectElemInfo.interDGVol)

                        GetDedectionsCheckContent(bodySolid, col3DCheckId, CurType, name, CalcResult1)
                        col.Add(CalcResult1, name)
                        colRound.Add(CalcResult1, name)
                    End If
                ' Template-area item. It uses CalcTrenchArea under isQDDERule, or the written-out
                ' steps below otherwise.
                Case ElevationLib.ModelParamNames.DE_AREA
                    If isQDDERule Then
                        '自定义
                        Dim arrRule As ArrayList = Nothing
                        Dim arrRuleExt As ArrayList = Nothing

                        If GetUserDefineRule(ChoiceType, name, arrRule, arrRuleExt) = False Then
                            '底面->本节点面信息，侧面->按侧面灌筑量
                            CalcTrenchArea(bodySolid, ListTemplateFace, listTempFace, curTemplateArea, dblLen, dblchangduSize, curSideArea, arrRule, CalcResult1, name)
                            col.Add(CalcResult1, name)

                            CalcTrenchArea(bodySolid, ListTemplateFace, listTempFace, curTemplateArea, dblLen, dblchangduSize, curSideArea, arrRuleExt, CalcResult2, name)
                            colRound.Add(CalcResult2, name)
                        Else
                            '底面,侧面->按统一规则
                            CalcTrenchArea(bodySolid, ListTemplateFace, listTempFace, curTemplateArea, dblLen, dblchangduSize, curSideArea, arrRule, CalcResult1, name)
                            col.Add(CalcResult1, name)
                            colRound.Add(CalcResult1, name)
                        End If
                    Else
                        '分类
                        Dim arrRule As ArrayList = GetUserDefineRule(CurType, name)
                        Dim colTXJC As Collection = Nothing
                        Dim colDG As Collection = Nothing

                        Dim isReduceSide As Boolean = False
                        Dim reduceSideArea As Double = 0

                        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                            If arrRule.Contains(ClassNameOfDg) OrElse arrRule.Contains(ClassNameTXJC) Then colTXJC = FilterIntersectElement(curEle, Me.colTXJC, True)
                            If arrRule.Contains(ClassNameDG) Then colDG = FilterIntersectElement(curEle, Me.colDG, True)

                            ' In this branch, end faces are added when the rule names ClassNameDG.
                            ' CalcTrenchArea adds them for ClassNameInternalExterior, so the same
                            ' rule list can give different areas in the two branches.
                            If arrRule.Contains(ClassNameDG) Then
                                '有底面，就是分类下各自计算，这样侧面，底面不会出现重复
                                isReduceSide = True
                                reduceSideArea = curSideArea
                            End If
                        End If

                        Dim ListAllFace As New List(Of Face)
                        If ListTemplateFace IsNot Nothing Then ListAllFace.AddRange(ListTemplateFace)
                        If (isReduceSide = True) And (listTempFace IsNot Nothing) Then ListAllFace.AddRange(listTempFace)
                        Dim intersectElemInfo As VolumeModuleInfo = GetIntersectArea(bodySolid, ListAllFace, colTXJC, colDG, col3DCheckId, name)

                        ' Appends to the formula of a fresh result, as CalcTrenchArea does.
                        CalcResult1.formula &= "+" & CTDbl(curTemplateArea) & "+" & CTDbl(reduceSideArea) & "-" & CTDbl(intersectElemInfo.interTXJCModule) & "-" & CTDbl(intersectElemInfo.interDGModule)
                        CalcResult1.result = curTemplateArea + reduceSideArea - (intersectElemInfo.interTXJCModule + intersectElemInfo.interDGModule)

                        '检查对象
                        GetDedectionsCheckContent(ListAllFace, col3DCheckId, CurType, name, CalcResult1)
                        col.Add(CalcResult1, name)
                        colRound.Add(CalcResult1, name)
                    End If
                ' col receives colDeResult and colRound receives colQdResult. Each is a nested
                ' collection whose keys come from the depth collections.
                Case ElevationLib.ModelParamNames.SMARTFRAME_CLASSNAME_WATU
                    Dim colQdResult As New Collection
                    Dim colDeResult As New Collection
                    If isQDDERule Then
                        Dim colDeDepth As Collection = Nothing
                        Dim colQdDepth As Collection = Nothing
                        ' GetItemAddValue fills both sides in one call. Each depth collection
                        ' holds pairs: an odd position holds a depth value, and the next position
                        ' holds the key for its result. Widths are read at the same odd positions,
                        ' so width collections must be at least as long.
                        GetItemAddValue(CurType, name, ElevationLib.ModelParamNames.ADD_DEPTH, colDeDepth, colQdDepth)
                        Dim colDeWidth As Collection = Nothing
                        Dim colQdWidth As Collection = Nothing
                        GetItemAddValue(CurType, name, ElevationLib.ModelParamNames.ADD_WORKFACE_WIDTH, colDeWidth, colQdWidth)
                        ' colCalced caches one result per depth value, keyed on the depth alone. A
                        ' depth already computed on either side is copied, not recomputed, even if
                        ' its width differs. The DE loop runs first, so the QD loop can reuse its
                        ' values.
                        Dim colCalced As New Collection
                        If colDeDepth.Count > 0 Then
                            For i As Integer = 1 To colDeDepth.Count Step 2
                                If colCalced.Contains(CStr(colDeDepth(i))) Then
                                    ' The cached object is copied into CalcResult2 and copied
                                    ' again into colDeResult, so the cache entry itself is not
                                    ' changed.
                                    CalcResult2 = CType(colCalced(colDeDepth(i)), CalcResult).Copy
                                    colDeResult.Add(CalcResult2.Copy, CStr(colDeDepth(i + 1)))
                                Else
                                    Dim addDepth As Double = CDbl(colDeDepth(i))
                                    Dim addWidth As Double = CDbl(colDeWidth(i))
                                    CalcResult2.formula = "" & CTDbl(maxAllAreaLen / 1000) & "" & CTDbl(addWidth / 1000) & "" & CTDbl(addDepth / 1000) & "×" & CTDbl(dblLen / 1000)
                                    ' Example in millimetres: outline 800, added width 300, depth
                                    ' 1500 and length 10000 give (0.8 + 0.6) × 1.5 × 10 = 21. The
                                    ' added width is doubled before being added to the outline
                                    ' length.
                                    CalcResult2.result = (maxAllAreaLen / 1000 + addWidth / 1000 * 2) * addDepth / 1000 * dblLen / 1000
                                    ' A zero or negative product is stored as 0 with an empty
                                    ' formula.
                                    If CalcResult2.result <= 0 Then
                                        CalcResult2.formula = ""
                                        CalcResult2.result = 0
                                    End If
                                    ' Copies are stored, so the next pass of the loop can
                                    ' overwrite CalcResult2 without changing results already kept.
                                    colDeResult.Add(CalcResult2.Copy, CStr(colDeDepth(i + 1)))
                                    colCalced.Add(CalcResult2.Copy, CStr(colDeDepth(i)))
                                End If
                            Next
                        End If
                        If colQdDepth.Count > 0 Then
                            For i As Integer = 1 To colQdDepth.Count Step 2
                                ' Checks depths computed on either side. A hit copies the cached
                                ' result and skips the formula.
                                If colCalced.Contains(CStr(colQdDepth(i))) Then
                                    CalcResult1 = CType(colCalced(colQdDepth(i)), CalcResult).Copy
                                    colQdResult.Add(CalcResult1.Copy, CStr(colQdDepth(i + 1)))
                                Else
                                    Dim addDepth As Double = CDbl(colQdDepth(i))
                                    Dim addWidth As Double = CDbl(colQdWidth(i))
                                    CalcResult1.formula = "" & CTDbl(maxAllAreaLen / 1000) & "" & CTDbl(addWidth / 1000) & "" & CTDbl(addDepth / 1000) & "×" & CTDbl(dblLen / 1000)
                                    CalcResult1.result = (maxAllAreaLen / 1000 + addWidth / 1000 * 2) * addDepth / 1000 * dblLen / 1000
                                    If CalcResult1.result <= 0 Then
                                        CalcResult1.formula = ""
                                        CalcResult1.result = 0
                                    End If
                                    colQdResult.Add(CalcResult1.Copy, CStr(colQdDepth(i + 1)))
                                    colCalced.Add(CalcResult1.Copy, CStr(colQdDepth(i)))
                                End If
                            Next
                        End If
                    Else
                        ' Without isQDDERule, the two sides are read separately through
                        ' GetQDAddValue and GetItemAddValue. Each depth pair is computed anew,
                        ' with no cache.
                        Dim qdWidth As Double = 0
                        Dim colQdWidth As Collection = GetQDAddValue(CurType, name, ElevationLib.ModelParamNames.ADD_WORKFACE_WIDTH)
                        Dim qdDepth As Double = 0
                        Dim colQdDepth As Collection = GetQDAddValue(CurType, name, ElevationLib.ModelParamNames.ADD_DEPTH)
                        Dim deWidth As Double = 0
                        Dim colDeWidth As Collection = GetItemAddValue(CurType, name, ElevationLib.ModelParamNames.ADD_WORKFACE_WIDTH)
                        Dim deDepth As Double = 0
                        Dim colDeDepth As Collection = GetItemAddValue(CurType, name, ElevationLib.ModelParamNames.ADD_DEPTH)
                        ' colQdWidth(i) is read for every odd i of the depth collection, so the
                        ' width collection needs at least as many entries as the depth collection.
                        If colQdDepth.Count > 0 Then
                            For i As Integer = 1 To colQdDepth.Count Step 2
                                qdDepth = CDbl(colQdDepth(i))
                                qdWidth = CDbl(colQdWidth(i))
                                CalcResult1.formula = ""
                                CalcResult1.result = 0
                                CalcResult1.formula = "" & CTDbl(maxAllAreaLen / 1000) & "" & CTDbl(qdWidth / 1000) & "" & CTDbl(qdDepth / 1000) & "×" & CTDbl(dblLen / 1000)
                                CalcResult1.result = (maxAllAreaLen / 1000 + qdWidth / 1000 * 2) * qdDepth / 1000 * dblLen / 1000
                                If CalcResult1.result <= 0 Then
                                    CalcResult1.formula = ""
                                    CalcResult1.result = 0
                                End If
                                colQdResult.Add(CalcResult1.Copy, CStr(colQdDepth(i + 1)))
                            Next
                        End If
                        If colDeDepth.Count > 0 Then
                            For i As Integer = 1 To colDeDepth.Count Step 2
                                deDepth = CDbl(colDeDepth(i))
                                deWidth = CDbl(colDeWidth(i))
                                CalcResult2.formula = ""
                                CalcResult2.result = 0
                                CalcResult2.formula = "" & CTDbl(maxAllAreaLen / 1000) & "" & CTDbl(deWidth / 1000) & "" & CTDbl(deDepth / 1000) & "×" & CTDbl(dblLen / 1000)
                                CalcResult2.result = (maxAllAreaLen / 1000 + deWidth / 1000 * 2) * deDepth / 1000 * dblLen / 1000
                                If CalcResult2.result <= 0 Then
                                    CalcResult2.formula = ""
                                    CalcResult2.result = 0
                                End If
                                ' Each stored copy keeps its own depth's values, because the same
                                ' CalcResult2 is reused across passes.
                                colDeResult.Add(CalcResult2.Copy, CStr(colDeDepth(i + 1)))
                            Next
                        End If
                    End If
                    col.Add(colDeResult, name)
                    colRound.Add(colQdResult, name)
                Case ElevationLib.ModelParamNames.SMARTFRAME_CLASSNAME_ZHIHU
                    Dim colQdResult As New Collection
                    Dim colDeResult As New Collection
                    If isQDDERule Then
                        Dim colDeDepth As Collection = Nothing
                        Dim colQdDepth As Collection = Nothing
                        GetItemAddValue(CurType, name, ElevationLib.ModelParamNames.ADD_DEPTH, colDeDepth, colQdDepth)
                        Dim colDeWidth As Collection = Nothing
                        Dim colQdWidth As Collection = Nothing
                        GetItemAddValue(CurType, name, ElevationLib.ModelParamNames.ADD_WORKFACE_WIDTH, colDeWidth, colQdWidth)
                        Dim colCalced As New Collection
                        If colDeDepth.Count > 0 Then
                            For i As Integer = 1 To colDeDepth.Count Step 2
                                If colCalced.Contains(CStr(colDeDepth(i))) Then
                                    CalcResult2 = CType(colCalced(colDeDepth(i)), CalcResult).Copy
                                    colDeResult.Add(CalcResult2.Copy, CStr(colDeDepth(i + 1)))
                                Else
                                    Dim addDepth As Double = CDbl(colDeDepth(i))
                                    Dim addWidth As Double = CDbl(colDeWidth(i))
                                    CalcResult2.formula = "" & CTDbl(addDepth / 1000) & "" & CTDbl(dblLen / 1000) & "" & CTDbl(maxAllAreaLen / 1000) & "" & CTDbl(addWidth / 1000) & ""
                                    ' Example: depth 1500, length 10000, outline 800 and added
                                    ' width 300 give 1.5 × 2 × (10 + 0.8 + 0.6) = 34.2. The depth
                                    ' is doubled and multiplied by the length plus the outline
                                    ' plus twice the added width.
                                    CalcResult2.result = addDepth / 1000 * 2 * (dblLen / 1000 + maxAllAreaLen / 1000 + 2 * addWidth / 1000)
                                    If CalcResult2.result <= 0 Then
                                        CalcResult2.formula = ""
                                        CalcResult2.result = 0
                                    End If
                                    colDeResult.Add(CalcResult2.Copy, CStr(colDeDepth(i + 1)))
                                    colCalced.Add(CalcResult2.Copy, CStr(colDeDepth(i)))
                                End If
                            Next
                        End If
                        If colQdDepth.Count > 0 Then
                            For i As Integer = 1 To colQdDepth.Count Step 2
                                If colCalced.Contains(CStr(colQdDepth(i))) Then
                                    CalcResult1 = CType(colCalced(colQdDepth(i)), CalcResult).Copy
                                    colQdResult.Add(CalcResult1.Copy, CStr(colQdDepth(i + 1)))
                                Else
                                    Dim addDepth As Double = CDbl(colQdDepth(i))
                                    Dim addWidth As Double = CDbl(colQdWidth(i))
                                    CalcResult1.formula = "" & CTDbl(addDepth / 1000) & "" & CTDbl(dblLen / 1000) & "" & CTDbl(maxAllAreaLen / 1000) & "" & CTDbl(addWidth / 1000) & ""
                                    ' Same formula on the QD side. A depth cached by the DE loop
                                    ' above is copied instead.
                                    CalcResult1.result = addDepth / 1000 * 2 * (dblLen / 1000 + maxAllAreaLen / 1000 + 2 * addWidth / 1000)
                                    If CalcResult1.result <= 0 Then
                                        CalcResult1.formula = ""
                                        CalcResult1.result = 0
                                    End If
                                    colQdResult.Add(CalcResult1.Copy, CStr(colQdDepth(i + 1)))
                                    colCalced.Add(CalcResult1.Copy, CStr(colQdDepth(i)))
                                End If
                            Next
                        End If
                    Else
                        Dim qdWidth As Double = 0
                        Dim colQdWidth As Collection = GetQDAddValue(CurType, name, ElevationLib.ModelParamNames.ADD_WORKFACE_WIDTH)
                        Dim qdDepth As Double = 0
                        Dim colQdDepth As Collection = GetQDAddValue(CurType, name, ElevationLib.ModelParamNames.ADD_DEPTH)
                        Dim deWidth As Double = 0
                        Dim colDeWidth As Collection = GetItemAddValue(CurType, name, ElevationLib.ModelParamNames.ADD_WORKFACE_WIDTH)
                        Dim deDepth As Double = 0
                        Dim colDeDepth As Collection = GetItemAddValue(CurType, name, ElevationLib.ModelParamNames.ADD_DEPTH)
                        If colQdDepth.Count > 0 Then
                            For i As Integer = 1 To colQdDepth.Count Step 2
                                qdDepth = CDbl(colQdDepth(i))
                                qdWidth = CDbl(colQdWidth(i))
                                CalcResult1.formula = ""
                                CalcResult1.result = 0
                                CalcResult1.formula = "" & CTDbl(qdDepth / 1000) & "" & CTDbl(dblLen / 1000) & "" & CTDbl(maxAllAreaLen / 1000) & "" & CTDbl(qdWidth / 1000) & ""
                                CalcResult1.result = qdDepth / 1000 * 2 * (dblLen / 1000 + maxAllAreaLen / 1000 + 2 * qdWidth / 1000)
                                If CalcResult1.result <= 0 Then
                                    CalcResult1.formula = ""
                                    CalcResult1.result = 0
                                End If
                                ' In this branch, each depth also passes curEle to the check
                                ' content. The cached branch above does not do this.
                                GetDedectionsCheckContent(curEle, col3DCheckId, CurType, name, CalcResult1)
                                colQdResult.Add(CalcResult1.Copy, CStr(colQdDepth(i + 1)))
                            Next
                        End If
                        If colDeDepth.Count > 0 Then
                            For i As Integer = 1 To colDeDepth.Count Step 2
                                deDepth = CDbl(colDeDepth(i))
                                deWidth = CDbl(colDeWidth(i))
                                CalcResult2.formula = ""
                                CalcResult2.result = 0
                                CalcResult2.formula = "" & CTDbl(deDepth / 1000) & "" & CTDbl(dblLen / 1000) & "" & CTDbl(maxAllAreaLen / 1000) & "" & CTDbl(deWidth / 1000) & ""
                                CalcResult2.result = deDepth / 1000 * 2 * (dblLen / 1000 + maxAllAreaLen / 1000 + 2 * deWidth / 1000)
                                If CalcResult2.result <= 0 Then
                                    CalcResult2.formula = ""
                                    CalcResult2.result = 0
                                End If
                                GetDedectionsCheckContent(curEle, col3DCheckId, CurType, name, CalcResult2)
                                colDeResult.Add(CalcResult2.Copy, CStr(colDeDepth(i + 1)))
                            Next
                        End If
                    End If
                    col.Add(colDeResult, name)
                    colRound.Add(colQdResult, name)
                ' Depths come from this item's ADD_HUITIAN_DEPTH. Widths come from the ZHIHU
                ' item's ADD_WORKFACE_WIDTH, so changing ZHIHU settings changes this result. The
                ' formula matches WATU.
                Case ElevationLib.ModelParamNames.SMARTFRAME_CLASSNAME_HUITIAN
                    Dim colQdResult As New Collection
                    Dim colDeResult As New Collection
                    If isQDDERule Then
                        Dim colDeDepth As Collection = Nothing
                        Dim colQdDepth As Collection = Nothing
                        GetItemAddValue(CurType, name, ElevationLib.ModelParamNames.ADD_HUITIAN_DEPTH, colDeDepth, colQdDepth)
                        Dim colDeWidth As Collection = Nothing
                        Dim colQdWidth As Collection = Nothing
                        GetItemAddValue(CurType, ElevationLib.ModelParamNames.SMARTFRAME_CLASSNAME_ZHIHU, ElevationLib.ModelParamNames.ADD_WORKFACE_WIDTH, colDeWidth, colQdWidth)
                        Dim colCalced As New Collection
                        If colDeDepth.Count > 0 Then
                            For i As Integer = 1 To colDeDepth.Count Step 2
                                If colCalced.Contains(CStr(colDeDepth(i))) Then
                                    CalcResult2 = CType(colCalced(colDeDepth(i)), CalcResult).Copy
                                    colDeResult.Add(CalcResult2.Copy, CStr(colDeDepth(i + 1)))
                                Else
                                    Dim addDepth As Double = CDbl(colDeDepth(i))
                                    Dim addWidth As Double = CDbl(colDeWidth(i))
                                    CalcResult2.formula = "" & CTDbl(maxAllAreaLen / 1000) & "" & CTDbl(addWidth / 1000) & "" & CTDbl(addDepth / 1000) & "×" & CTDbl(dblLen / 1000)
                                    CalcResult2.result = (maxAllAreaLen / 1000 + addWidth / 1000 * 2) * addDepth / 1000 * dblLen / 1000
                                    If CalcResult2.result <= 0 Then
                                        CalcResult2.formula = ""
                                        CalcResult2.result = 0
                                    End If
                                    colDeResult.Add(CalcResult2.Copy, CStr(colDeDepth(i + 1)))
                                    colCalced.Add(CalcResult2.Copy, CStr(colDeDepth(i)))
                                End If
                            Next
                        End If
                        If colQdDepth.Count > 0 Then
                            For i As Integer = 1 To colQdDepth.Count Step 2
                                If colCalced.Contains(CStr(colQdDepth(i))) Then
                                    CalcResult1 = CType(colCalced(colQdDepth(i)), CalcResult).Copy
                                    colQdResult.Add(CalcResult1.Copy, CStr(colQdDepth(i + 1)))
                                Else
                                    Dim addDepth As Double = CDbl(colQdDepth(i))
                                    Dim addWidth As Double = CDbl(colQdWidth(i))
                                    CalcResult1.formula = "" & CTDbl(maxAllAreaLen / 1000) & "" & CTDbl(addWidth / 1000) & "" & CTDbl(addDepth / 1000) & "×" & CTDbl(dblLen / 1000)
                                    CalcResult1.result = (maxAllAreaLen / 1000 + addWidth / 1000 * 2) * addDepth / 1000 * dblLen / 1000
                                    If CalcResult1.result <= 0 Then
                                        CalcResult1.formula = ""
                                        CalcResult1.result = 0
                                    End If
                                    colQdResult.Add(CalcResult1.Copy, CStr(colQdDepth(i + 1)))
                                    colCalced.Add(CalcResult1.Copy, CStr(colQdDepth(i)))
                                End If
                            Next
                        End If
                    Else
                        Dim qdDepth As Double = 0
                        Dim qdWidth As Double = 0
                        Dim colQdDepth As Collection = GetQDAddValue(CurType, name, ElevationLib.ModelParamNames.ADD_HUITIAN_DEPTH)
                        Dim colQdWidth As Collection = GetQDAddValue(CurType, ElevationLib.ModelParamNames.SMARTFRAME_CLASSNAME_ZHIHU, ElevationLib.ModelParamNames.ADD_WORKFACE_WIDTH)
                        Dim deDepth As Double = 0
                        Dim deWidth As Double = 0
                        Dim colDeDepth As Collection = GetItemAddValue(CurType, name, ElevationLib.ModelParamNames.ADD_HUITIAN_DEPTH)
                        Dim colDeWidth As Collection = GetItemAddValue(CurType, ElevationLib.ModelParamNames.SMARTFRAME_CLASSNAME_ZHIHU, ElevationLib.ModelParamNames.ADD_WORKFACE_WIDTH)
                        ' Here both the depth and the width collections must be non-empty before
                        ' the loop runs.
                        If colQdDepth.Count > 0 AndAlso colQdWidth.Count > 0 Then
                            For i As Integer = 1 To colQdDepth.Count Step 2
                                qdDepth = CDbl(colQdDepth(i))
                                qdWidth = CDbl(colQdWidth(i))
                                CalcResult1.formula = ""
                                CalcResult1.result = 0
                                CalcResult1.formula = "" & CTDbl(maxAllAreaLen / 1000) & "" & CTDbl(qdWidth / 1000) & "" & CTDbl(qdDepth / 1000) & "×" & CTDbl(dblLen / 1000)
                                CalcResult1.result = (maxAllAreaLen / 1000 + qdWidth / 1000 * 2) * qdDepth / 1000 * dblLen / 1000
                                If CalcResult1.result <= 0 Then
                                    CalcResult1.formula = ""
                                    CalcResult1.result = 0
                                End If
                                GetDedectionsCheckContent(curEle, col3DCheckId, CurType, name, CalcResult1)
                                colQdResult.Add(CalcResult1.Copy, CStr(colQdDepth(i + 1)))
                            Next
                        End If
                        If colDeDepth.Count > 0 AndAlso colDeWidth.Count > 0 Then
                            For i As Integer = 1 To colDeDepth.Count Step 2
                                deDepth = CDbl(colDeDepth(i))
                                deWidth = CDbl(colDeWidth(i))
                                CalcResult2.formula = ""
                                CalcResult2.result = 0
                                CalcResult2.formula = "" & CTDbl(maxAllAreaLen / 1000) & "" & CTDbl(deWidth / 1000) & "" & CTDbl(deDepth / 1000) & "×" & CTDbl(dblLen / 1000)
                                CalcResult2.result = (maxAllAreaLen / 1000 + deWidth / 1000 * 2) * deDepth / 1000 * dblLen / 1000
                                If CalcResult2.result <= 0 Then
                                    CalcResult2.formula = ""
                                    CalcResult2.result = 0
                                End If
                                GetDedectionsCheckContent(curEle, col3DCheckId, CurType, name, CalcResult2)
                                colDeResult.Add(CalcResult2.Copy, CStr(colDeDepth(i + 1)))
                            Next
                        End If
                    End If
                    col.Add(colDeResult, name)
                    colRound.Add(colQdResult, name)
                ' Brush-area item. It follows the same branch layout as DE_AREA, with brush faces
                ' in place of template faces.
                Case ElevationLib.ModelParamNames.SMARTFRAME_CLASSNAME_BRUSHAREA
                    If isQDDERule Then
                        '自定义
                        Dim arrRule As ArrayList = Nothing
                        Dim arrRuleExt As ArrayList = Nothing

                        If GetUserDefineRule(ChoiceType, name, arrRule, arrRuleExt) = False Then
                            '底面->本节点面信息，侧面->按侧面灌筑量
                            CalcTrenchBrushArea(bodySolid, ListBrushFace, listTempFace, burshArea, dblLen, dblchangduSize, dblgaodufangweiSize, curSideArea, arrRule, CalcResult1, name)
                            col.Add(CalcResult1, name)

                            CalcTrenchBrushArea(bodySolid, ListBrushFace, listTempFace, burshArea, dblLen, dblchangduSize, dblgaodufangweiSize, curSideArea, arrRuleExt, CalcResult2, name)
                            colRound.Add(CalcResult2, name)
                        Else
                            '底面,侧面->按统一规则
                            CalcTrenchBrushArea(bodySolid, ListBrushFace, listTempFace, burshArea, dblLen, dblchangduSize, dblgaodufangweiSize, curSideArea, arrRule, CalcResult1, name)
                            col.Add(CalcResult1, name)
                            colRound.Add(CalcResult1, name)
                        End If
                    Else
                        '分类
                        Dim arrRule As ArrayList = GetUserDefineRule(CurType, name)
                        Dim colTXJC As Collection = Nothing
                        Dim colDG As Collection = Nothing

                        Dim isReduceSide As Boolean = False
                        Dim reduceSideArea As Double = 0

                        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                            If arrRule.Contains(ClassNameOfDg) OrElse arrRule.Contains(ClassNameTXJC) Then colTXJC = FilterIntersectElement(curEle, Me.colTXJC, True)
                            If arrRule.Contains(ClassNameDG) Then colDG = FilterIntersectElement(curEle, Me.colDG, True)

                            ' As in DE_AREA, end faces join here on ClassNameDG rather than
                            ' ClassNameInternalExterior.
                            If arrRule.Contains(ClassNameDG) Then
                                '有底面，就是分类下各自计算，这样侧面，底面不会出现重复
                                isReduceSide = True
                                reduceSideArea = curSideArea
                            End If
                        End If

                        Dim ListAllFace As New List(Of Face)
                        If ListBrushFace IsNot Nothing Then ListAllFace.AddRange(ListBrushFace)
                        If (isReduceSide = True) And (listTempFace IsNot Nothing) Then ListAllFace.AddRange(listTempFace)
                        Dim intersectElemInfo As VolumeModuleInfo = GetIntersectArea(bodySolid, ListAllFace, colTXJC, colDG, col3DCheckId, name)

                        CalcResult1.formula &= "+" & CTDbl(burshArea) & "+" & CTDbl(reduceSideArea) & "-" & CTDbl(intersectElemInfo.interTXJCModule) & "-" & CTDbl(intersectElemInfo.interDGModule)
                        CalcResult1.result = burshArea + reduceSideArea - (intersectElemInfo.interTXJCModule + intersectElemInfo.interDGModule)

                        '检查对象
                        GetDedectionsCheckContent(ListAllFace, col3DCheckId, CurType, name, CalcResult1)
                        col.Add(CalcResult1, name)
                        colRound.Add(CalcResult1, name)
                    End If
                Case ElevationLib.ModelParamNames.SMARTFRAME_CLASSNAME_BANCHAPLANK
                    ' Example: dblJXHD of 200 mm and a length of 5000 mm give 0.2 × 5 = 1.0. With
                    ' IsUserDefineRule set and dblJXHD at 0, the rounded dblhouduSize takes its
                    ' place. If neither case holds, the result keeps its defaults but is still
                    ' stored on both sides.
                    If IsUserDefineRule AndAlso dblJXHD = 0 Then
                        '自定义规则
                        CalcResult1.formula = "+" & CTDbl(dblhouduSize / 1000) & "×" & CTDbl(dblLen / 1000)
                        CalcResult1.result = dblhouduSize / 1000 * dblLen / 1000
                    ElseIf dblJXHD > 0 Then
                        CalcResult1.formula = "+" & CTDbl(dblJXHD / 1000) & "×" & CTDbl(dblLen / 1000)
                        CalcResult1.result = dblJXHD / 1000 * dblLen / 1000
                    End If

                    ' The check content is built from gbSolid, the top solid group, whichever
                    ' formula branch ran.
                    GetDedectionsCheckContent(gbSolid, col3DCheckId, CurType, name, CalcResult1)
                    col.Add(CalcResult1, name)
                    colRound.Add(CalcResult1, name)
                ' Names without a case get a zeroed CalcResult1, which is not added to either
                ' collection.
                Case Else
                    CalcResult1.formula = ""
                    CalcResult1.result = 0
            End Select
        Next

        ' col and colRound are passed to the rule evaluators only when isQDDERule is set. Both go
        ' to GetItemResult, then GetQDResult, and colRound also goes to GetEnterpriseResult.
        If isQDDERule Then
            '自定义清单定额规则
            GetItemResult(col, Mode.ZDYDE)
            GetItemResult(colRound, Mode.ZDYQD)
            '获取企业规则
            GetQDResult(col, colRound)
            GetEnterpriseResult(colRound)
        End If
    End Sub
    '******************************************灌筑量碰撞米***********************************************************
    '******************************************盘勾米数*********************************************************
    Private Function GetIntersectVolume(ByVal curSolid As Solid, ByVal colInterTXJC As Collection, ByVal colInterDG As Collection, ByRef col3DCheckId As Collection, ByVal CalcItem As String) As VolumeModuleInfo
        ' Measures how much of curSolid each neighbour group occupies. colCheckElemIds is shared
        ' by both Intersect.GetIntersectVolume calls and then passed to AddErrorInfo for this
        ' item, while col3DCheckId goes back to the caller. Each total is divided by 1000 three
        ' times before the caller subtracts it from the cubic-metre body volume.
        Dim volumeModule As New VolumeModuleInfo

        Dim modlueSolid As Solid = curSolid
        Dim colCheckElemIds As New Collection
        volumeModule.interTXJCVol = Intersect.GetIntersectVolume(colInterTXJC, modlueSolid, colCheckElemIds, col3DCheckId, False) / 1000 / 1000 / 1000
        volumeModule.interDGVol = Intersect.GetIntersectVolume(colInterDG, modlueSolid, colCheckElemIds, col3DCheckId, False) / 1000 / 1000 / 1000
        Me.AddErrorInfo(curEle, colCheckElemIds, CalcItem)
        Return volumeModule
    End Function

    ''' <summary>
    ''' Sums, per neighbour group, the parts of the given faces that the group covers, in square
    ''' metres. A Nothing curSolid returns zeros. Planar faces are flattened into 2D regions and
    ''' overlapped with the inside and outside parts of each group. Other faces go through
    ''' GetNeedSubArea against the intersection solids.
    ''' </summary>
    Private Function GetIntersectArea(ByVal curSolid As Solid, ByVal listFace As List(Of Face), ByVal colInterTXJC As Collection, ByVal colInterDG As Collection, ByRef col3DCheckId As Collection, ByVal CalcItem As String) As VolumeModuleInfo
        Dim volumeModule As New VolumeModuleInfo
        If curSolid Is Nothing Then Return volumeModule

        '1.获取相交实体
        Dim modlueSolid As Solid = curSolid
        Dim colCheckElemIds As New Collection
        Dim colIgnoreCheckId As New Collection
        Dim listTXJCSolid As New List(Of SolidInfo)
        Dim listTXJCDeltaSolid As New List(Of SolidInfo)
        Dim listInteTXJCModule As New List(Of SolidInfo)
        ' GetInterAndDiffSolid splits each group into solids inside and outside the body. Both
        ' lists are passed to GetAreaGraphyParam for every planar face.
        GetInterAndDiffSolid(modlueSolid, colInterTXJC, listTXJCSolid, listTXJCDeltaSolid, colCheckElemIds, False)
        Dim listDGSolid As New List(Of SolidInfo)
        Dim listDGDeltaSolid As New List(Of SolidInfo)
        Dim listInteDGModule As New List(Of SolidInfo)
        GetInterAndDiffSolid(modlueSolid, colInterDG, listDGSolid, listDGDeltaSolid, colCheckElemIds, False)

        '开始遍历面
        Dim curLine As Line = Nothing
        Dim curAxisY As Line = Nothing
        Dim ptAxisOrg As XYZ = Nothing
        Dim axisYVector As XYZ = Nothing
        Dim zAxisVector As XYZ = Nothing
        Dim returnX As Double = 0
        Dim returnY As Double = 0
        Dim rfString As String = "Z"
        ' One AxisInfo is reused for all faces. Its fields are overwritten before each face is
        ' projected, and xRef and yRef stay 0.
        Dim AxisInfo = New MTJClass.AxisInformation()
        ' bGetInter delays building the intersection solids until the first non-planar face, and
        ' then builds them once for the rest of the list.
        Dim bGetInter As Boolean = True
        For Each oFace As Face In listFace
            If TypeOf oFace Is PlanarFace Then
                '1.获取每个实体的面图形数据
                Dim isUseNorNormal As Boolean = False
                ' A planar face has the same normal everywhere, so sampling at UV (0.5, 0.5) is
                ' enough. A normal along ±Z marks a horizontal face, which is converted without
                ' the local axis; other faces use the axis from GetRelativeCoordinate.
                If Math.Abs(oFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(oFace.ComputeNormal(New UV(0.5, 0.5)).Z - (-1)) < PRECISION Then
                    isUseNorNormal = True
                End If
                Dim gModuleInfos() As CptLib.GraphicsWithHole = Nothing
                ' When GetRelativeCoordinate returns False, the face is skipped and adds nothing.
                If CalcGeometry3D.GetRelativeCoordinate(oFace, curLine, curAxisY, ptAxisOrg, axisYVector, zAxisVector, rfString) Then

                    AxisInfo.axisX = curLine
                    AxisInfo.axisY = curAxisY
                    AxisInfo.originPt = ptAxisOrg
                    AxisInfo.vectorX = axisYVector
                    AxisInfo.vectorY = zAxisVector
                    AxisInfo.yRef = returnY
                    AxisInfo.xRef = returnX
                    AxisInfo.xyzRef = rfString

                    If isUseNorNormal Then
                        TransformFaceToAreaGraphy(oFace, gModuleInfos)
                    Else
                        TransformFaceToAreaGraphy(oFace, AxisInfo, gModuleInfos)
                    End If

                    If gModuleInfos IsNot Nothing Then
                        For Each gModuleInfo As CptLib.GraphicsWithHole In gModuleInfos
                            '该实体扣减相交的所有实体
                            Dim olParams As List(Of CptLib.BasicOverObjClass1) = Nothing
                            '实体相交的子面积
                            GetAreaGraphyParam(gModuleInfo, oFace, isUseNorNormal, listTXJCDeltaSolid, listTXJCSolid, AxisInfo, 1, olParams)
                            ' Priority 1 marks overlaps with colTXJC solids and priority 2 marks
                            ' overlaps with colDG solids. Both go into the same olParams list, so
                            ' GetModuleOverObj sees both groups against the region, which has
                            ' priority 0.
                            GetAreaGraphyParam(gModuleInfo, oFace, isUseNorNormal, listDGDeltaSolid, listDGSolid, AxisInfo, 2, olParams)

                            If olParams Is Nothing OrElse olParams.Count = 0 Then Continue For
                            '一、计算柱子的可扣减扣减模版面积
                            Dim curBasOverObj As New CptLib.BasicOverObjClass1
                            curBasOverObj.priority = 0
                            curBasOverObj.obj = gModuleInfo
                            Dim getResOl As List(Of CptLib.BasicOverObjClass) = Nothing
                            GetModuleOverObj(curBasOverObj, olParams, getResOl)
                            If getResOl Is Nothing OrElse getResOl.Count = 0 Then Continue For

                            For Each olObj As CptLib.BasicOverObjClass In getResOl
                                ' CalcArea is divided by 1000 twice before being added to the
                                ' group total, which the priority selects.
                                Dim dblArea As Double = olObj.obj.CalcArea / 1000 / 1000
                                Select Case olObj.priority
                                    Case 1
                                        volumeModule.interTXJCModule += dblArea
                                    Case 2
                                        volumeModule.interDGModule += dblArea
                                End Select
                            Next
                        Next
                    End If
                End If
            Else
                '2.后期扣减四个圆柱面
                If bGetInter = True Then
                    listInteTXJCModule = GetInterSolid(colInterTXJC, modlueSolid, colCheckElemIds, False)
                    listInteDGModule = GetInterSolid(colInterDG, modlueSolid, colCheckElemIds, False)
                    bGetInter = False
                End If
                ' Curved faces never go through the 2D projection. GetNeedSubArea supplies their
                ' covered area for each group.
                volumeModule.interTXJCModule += GetNeedSubArea(oFace, listInteTXJCModule, True)
                volumeModule.interDGModule += GetNeedSubArea(oFace, listInteDGModule, True)
            End If
        Next
        ' Ids gathered while splitting and intersecting are reported for this item before the
        ' totals are returned.
        Me.AddErrorInfo(curEle, colCheckElemIds, CalcItem)
        Return volumeModule
    End Function
    '**********************获取底模中线，长，高信息********************************
    Private Sub GetTrenchInfo(ByVal elem As Element, ByRef lenght As Double, ByVal bodySolid As Solid, ByVal gbSolid As Solid, ByRef ListSideFace As List(Of PlanarFace), ByRef sideArea As Double, ByRef templateArea As Double, ByRef listTemplateFace As List(Of Face), ByRef burshArea As Double, ByRef listBurshFace As List(Of Face))
        '1.获取底模线路中线以及底模面积数据
        Dim listLinePath As New List(Of Curve)
        ' Builds one path curve and uses it to find the body's end faces, template faces and brush
        ' faces. Their lists and summed areas are returned in square metres, and lenght in
        ' millimetres. The path is the location curve for line-based elements; otherwise it is a
        ' line between the centres of the two smallest planar faces. Areas are added to the
        ' caller's values, not reset.
        If TypeOf elem.Location Is LocationCurve Then
            Dim locCurve As LocationCurve = elem.Location
            '12.29 考虑长度方向垂直的情况下，不取location线是否有问题
            Dim locCrv As Curve = locCurve.Curve
            listLinePath.Add(locCrv)
        Else
            '2015 12 17 变截面增加方法，以体素算法取中线路径
            Dim sPlanarFace1 As PlanarFace = Nothing
            Dim sPlanarFace2 As PlanarFace = Nothing

            ' sPlanarFace1 ends as the smallest planar face and sPlanarFace2 as the second
            ' smallest; for example, areas 5, 2, 8 and 3 leave 2 and 3. The body needs at least
            ' two planar faces, because both faces are read below.
            For Each bodyFace As Face In bodySolid.Faces
                If TypeOf bodyFace Is PlanarFace Then
                    If sPlanarFace1 Is Nothing Then
                        sPlanarFace1 = bodyFace
                    Else
                        If sPlanarFace1.Area > bodyFace.Area Then
                            sPlanarFace2 = sPlanarFace1
                            sPlanarFace1 = bodyFace
                        Else
                            If sPlanarFace2 Is Nothing Then
                                sPlanarFace2 = bodyFace
                            ElseIf sPlanarFace2.Area > bodyFace.Area Then
                                sPlanarFace2 = bodyFace
                            End If
                        End If
                    End If
                End If
            Next

            '通过获取面心
            Dim wt1 As XYZ = sPlanarFace1.Evaluate((sPlanarFace1.GetBoundingBox.Max + sPlanarFace1.GetBoundingBox.Min) / 2.0)
            ' Each face is evaluated at the centre of its UV bounding box, giving a point on that
            ' face. The two points must differ for Line.CreateBound.
            Dim wt2 As XYZ = sPlanarFace2.Evaluate((sPlanarFace2.GetBoundingBox.Max + sPlanarFace2.GetBoundingBox.Min) / 2.0)

            Dim line1 As Line = Line.CreateBound(wt1, wt2)
            listLinePath.Add(line1)
        End If

        '2.获取底模长度，得出端头方向，遍历实体面，获取与端头平行的面，相加面积
        If listLinePath IsNot Nothing AndAlso listLinePath(0) IsNot Nothing Then
            Dim pathCurve As Curve = listLinePath(0)
            ' Length in millimetres, converted from feet. Only the first path curve is used.
            lenght = pathCurve.Length * 304.8

            Dim pt1 As XYZ = pathCurve.GetEndPoint(0)
            Dim pt2 As XYZ = pathCurve.GetEndPoint(1)
            ' The cross product with the Z axis is zero only for a vertical path. In that case the
            ' method stops with only the length set and no faces found.
            Dim v1 As XYZ = (pt1 - pt2).CrossProduct(XYZ.BasisZ)

            '如果求出来的侧方向是z轴(全部平行z轴的方向)
            If v1.GetLength < PRECISION Then Exit Sub

            '2015 12 17 增加自己的侧面面积算法，根据侧面是否和端头平行提取，不是根据面积大小提取，传入的端头线必定与水平面平行
            For Each bodyFace As Face In bodySolid.Faces
                ' End faces are planar faces whose normal lies along the path (angle 0 or π) and
                ' that are within 1 unit of either path end, as measured by
                ' CalcPointToFaceDistance. Their area goes to sideArea and the faces go to
                ' ListSideFace.
                If TypeOf bodyFace Is PlanarFace Then
                    '侧面必定与端头平行，且侧面的面法向在长度方向上
                    If Math.Abs(bodyFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo((pt2 - pt1).Normalize)) < PRECISION OrElse Math.Abs(bodyFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo((pt2 - pt1).Normalize) - Math.PI) < PRECISION Then
                        If CalcGeometry3D.CalcPointToFaceDistance(bodyFace, pt1) < 1 OrElse CalcGeometry3D.CalcPointToFaceDistance(bodyFace, pt2) < 1 Then
                            sideArea += bodyFace.Area * 0.3048 * 0.3048
                            ListSideFace.Add(bodyFace)
                        End If
                    End If
                End If
            Next

            '2.如果侧面为长方形，获取长方形
            If ListSideFace.Count = 0 Then Exit Sub
            ' Only the first end face is used to pick the edges that select template and brush
            ' faces.
            Dim planeFace As PlanarFace = ListSideFace.Item(0)

            '获取长方形边的四条线，按面线获取，如果有一个闭合必定是矩形
            Dim faceLineArry As New CurveArray
            ' Every edge of every loop goes into faceLineArry in order, and i tracks its index.
            ' indexZ keeps the index of the lowest horizontal straight edge, or 0 when there is
            ' none.
            Dim i As Integer = 0
            Dim indexZ As Integer = 0
            Dim minValue As Double = Integer.MaxValue
            Dim bHasVerLine As Boolean = False

            For Each erArr1 As EdgeArray In planeFace.EdgeLoops
                For Each erArr2 As Edge In erArr1
                    If TypeOf erArr2.AsCurve Is Line Then
                        Dim oLine As Line = erArr2.AsCurve
                        Dim startPoint As XYZ = oLine.GetEndPoint(0)
                        ' A Direction.Z below 0.00001 in magnitude counts as horizontal. minValue
                        ' starts at Integer.MaxValue, so the first horizontal edge always replaces
                        ' it.
                        If Math.Abs(oLine.Direction.Z) < 0.00001 Then
                            If startPoint.Z < minValue Then
                                indexZ = i
                                minValue = startPoint.Z
                            End If
                        End If
                        ' Set for any straight edge, horizontal or not. A face with only curved
                        ' edges takes the Else branch, where every edge is used.
                        bHasVerLine = True
                    End If

                    faceLineArry.Append(erArr2.AsCurve)
                    i += 1
                Next
            Next

            Dim findListCurve As New List(Of Curve)
            Dim startList As List(Of Curve) = Nothing
            Dim listSide As New List(Of Curve)
            If bHasVerLine Then
                ' zDireToStart becomes the sign of the Z direction of the first sloped straight
                ' edge after the bottom edge. The walk wraps around the loop through Mod.
                Dim zDireToStart As Integer = 1
                For z As Integer = indexZ + 1 To indexZ + faceLineArry.Size - 1
                    Dim checkLine As Line = TryCast(faceLineArry(z Mod faceLineArry.Size), Line)
                    If checkLine IsNot Nothing AndAlso checkLine.Direction.Z <> 0 Then
                        zDireToStart = Math.Sign(checkLine.Direction.Z)
                        Exit For
                    End If
                Next
                '获取一个高平面
                For z As Integer = indexZ + 1 To indexZ + faceLineArry.Size - 1
                    ' Walking forward, the last edge that climbs with zDireToStart before the
                    ' first edge going the other way is kept. Example: a rectangle with edges
                    ' bottom (index 0), right going up, top, and left going down gives
                    ' zDireToStart +1 and keeps the right edge. The backward walk below keeps the
                    ' left edge, so findListCurve holds both upright edges.
                    Dim oLine As Line = TryCast(faceLineArry(z Mod faceLineArry.Size), Line)
                    ' oLine?. yields Nothing for a non-line edge, and a comparison with Nothing is
                    ' not True, so curved edges fall through both branches.
                    If oLine?.Direction.Z * zDireToStart > 0 Then
                        startList = New List(Of Curve)
                        startList.Add(oLine)
                    ElseIf oLine?.Direction.Z * zDireToStart < 0 Then
                        findListCurve.AddRange(startList)
                        startList = Nothing
                        Exit For
                    End If
                Next

                ' Walking backward from the edge before the bottom one, the last edge running
                ' against zDireToStart before a matching edge is kept. startList must be set
                ' before it is used.
                For z As Integer = indexZ - 1 + faceLineArry.Size To indexZ Step -1
                    Dim oLine As Line = TryCast(faceLineArry(z Mod faceLineArry.Size), Line)

                    If oLine?.Direction.Z * zDireToStart < 0 Then
                        startList = New List(Of Curve)
                        startList.Add(oLine)
                    ElseIf oLine?.Direction.Z * zDireToStart > 0 AndAlso startList IsNot Nothing Then
                        If startList.Count > 0 Then
                            findListCurve.AddRange(startList)
                            startList = Nothing
                            Exit For
                        End If
                    End If
                Next
                '如果超大，转折处的侧面不取
                If faceLineArry.Size > 7 Then
                    ' For faces with more than seven edges, a notch floor is looked for from
                    ' indexZ + 2: the first horizontal edge whose previous edge goes down and next
                    ' edge goes up. That edge and both neighbours go to listSide, and the
                    ' neighbours also go to findListCurve.
                    For z As Integer = indexZ + 2 To indexZ + faceLineArry.Size - 1
                        If TypeOf (faceLineArry(z Mod faceLineArry.Size)) Is Line Then
                            Dim oLine As Line = faceLineArry(z Mod faceLineArry.Size)
                            If oLine.Direction.Z = 0 Then
                                Dim oLine1 As Line = TryCast(faceLineArry(((z - 1) Mod faceLineArry.Size)), Line)
                                Dim oLine2 As Line = TryCast(faceLineArry(((z + 1) Mod faceLineArry.Size)), Line)
                                If oLine1 IsNot Nothing AndAlso oLine2 IsNot Nothing AndAlso oLine1.Direction.Z < 0 AndAlso oLine2.Direction.Z > 0 Then
                                    listSide.Add(oLine)
                                    listSide.Add(oLine1)
                                    findListCurve.Add(oLine1)
                                    listSide.Add(oLine2)
                                    findListCurve.Add(oLine2)
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If
            Else
                '都是斜边的情况下
                For Each oLine As Curve In faceLineArry
                    ' Without any straight edge, all edges select template faces and listSide
                    ' stays empty, so no brush faces are found.
                    findListCurve.Add(oLine)
                Next
            End If

            '3.获取是底面的面积，通过中线方向取面，相加面积
            For Each oFace As Face In bodySolid.Faces
                '计算过个圆弧边线的面
                If oFace.EdgeLoops.Size > 1 AndAlso TypeOf oFace Is PlanarFace Then

                    ' Faces with several loops are handled loop by loop. A loop that holds a
                    ' listSide curve is rebuilt as its own face by extruding it 1 ft against the
                    ' face normal. The extrusion's cap with the original normal lies in the
                    ' original plane and has only that loop's area. It is added to both the brush
                    ' list and the template list.
                    For Each cvLoop As CurveLoop In oFace.GetEdgesAsCurveLoops
                        Dim findInSide As Boolean = False
                        Dim findInSideDe As Boolean = False
                        For Each oMidCure As Curve In listSide
                            If UnregularGirder.IsCurveOnFacePath(oMidCure, cvLoop) Then
                                findInSide = True
                                findInSideDe = True
                                Exit For
                            End If
                        Next
                        For Each oLine As Curve In findListCurve
                            If findInSideDe Then Exit For
                            If UnregularGirder.IsCurveOnFacePath(oLine, cvLoop) Then
                                findInSideDe = True
                                Exit For
                            End If
                        Next

                        If findInSide Then
                            If findInSideDe Then
                                Dim oSolid As Solid = Nothing
                                Try
                                    ' When the extrusion fails, oSolid stays Nothing. The loop is
                                    ' skipped whenever GetSolidFace returns Nothing.
                                    oSolid = GeometryCreationUtilities.CreateExtrusionGeometry(New List(Of CurveLoop) From {cvLoop}, -(oFace.ComputeNormal(New UV(0.5, 0.5))), 1)
                                Catch ex As Exception
                                    '有一条边和面在一个平面的不能建实体
                                End Try

                                Dim oResFace As Face = CalcGeometry3D.GetSolidFace(oSolid, oFace.ComputeNormal(New UV(0.5, 0.5)))
                                If oResFace Is Nothing Then Continue For
                                If findInSide Then
                                    listBurshFace.Add(oResFace)
                                    burshArea += (oResFace.Area * 0.3048 * 0.3048)
                                End If

                                If findInSideDe Then
                                    listTemplateFace.Add(oResFace)
                                    templateArea += (oResFace.Area * 0.3048 * 0.3048)
                                End If
                            End If
                        End If
                    Next
                    ' Multi-loop planar faces are never tested as whole faces below.
                    Continue For
                End If

                '正常模板面
                If TypeOf oFace Is PlanarFace Then
                    '侧面必定与端头平行，且侧面的面法向在长度方向上
                    If (Math.Abs(oFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo((pt2 - pt1).Normalize)) < PRECISION OrElse Math.Abs(oFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo((pt2 - pt1).Normalize) - Math.PI) < PRECISION) AndAlso (CalcGeometry3D.CalcPointToFaceDistance(oFace, pt1) < 1 OrElse CalcGeometry3D.CalcPointToFaceDistance(oFace, pt2) < 1) Then
                        ' End faces found earlier are kept out of the template and brush totals.
                        Continue For
                    End If
                End If

                '斜面在层上，不补斜面
                For Each oMidCure As Curve In listSide
                    ' A face can match both a listSide curve and a findListCurve curve, and then
                    ' it counts in both totals. Exit For keeps each list from adding the same face
                    ' twice.
                    If UnregularGirder.IsCurveOnFacePath(oMidCure, oFace) Then
                        listBurshFace.Add(oFace)
                        burshArea += (oFace.Area * 0.3048 * 0.3048)
                        Exit For
                    End If
                Next

                For Each oLine As Curve In findListCurve
                    If UnregularGirder.IsCurveOnFacePath(oLine, oFace) Then
                        listTemplateFace.Add(oFace)
                        templateArea += (oFace.Area * 0.3048 * 0.3048)
                        Exit For
                    End If
                Next
            Next
        End If
    End Sub
    '**********************获取壕沟实体********************************
    Private Sub GetTrenchSolid(ByVal elem As Element, ByRef bodySolid As Solid, ByRef gbSolid As Solid, ByRef dbSolid As Solid)
        '1.获取底模图元和模板标高最高的实体
        Dim solids As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)

        ' Groups the element's fine-detail solids by centroid height. gbSolid unites the top group
        ' (within PRECISION of the highest centroid), and bodySolid unites all the rest. dbSolid
        ' unites the solids at exactly the lowest centroid height, which are also part of
        ' bodySolid. Example: centroids at 0, 1 and 2 give dbSolid from the first, bodySolid from
        ' the first two, and gbSolid from the third.
        If solids IsNot Nothing Then
            Dim maxo As New List(Of Solid)
            Dim curo As New List(Of Solid)
            '有可能软件生成的垫层和管体不与管子在一起，
            Dim curDBo As New List(Of Solid)
            '2016 4 5 gblist会有相同的value值，不能用value为key，1（没垫层的）空白图元跑不进去轨枕实体
            '壕沟也存在同样的问题，用相同z值的solid作为保底判断
            '第二次改bug升级 需要取值时候最低标高
            Dim maxZ As Double = Integer.MinValue
            Dim minZ As Double = Integer.MaxValue
            For Each o As Solid In solids
                If minZ > o.ComputeCentroid.Z Then minZ = o.ComputeCentroid.Z
            Next
            For Each o As Solid In solids
                ' Exact equality is used for the lowest group. Two bottoms that differ only by
                ' rounding are therefore not grouped together.
                If minZ = o.ComputeCentroid.Z Then
                    curDBo.Add(o)
                End If
            Next

            ' A new highest centroid moves everything gathered so far in maxo into curo. Ties
            ' within PRECISION join maxo.
            For Each o As Solid In solids
                If maxo.Count = 0 Then
                    maxo.Add(o)
                    maxZ = o.ComputeCentroid.Z
                ElseIf Math.Abs(maxZ - o.ComputeCentroid.Z) < PRECISION Then
                    maxo.Add(o)
                ElseIf maxZ < o.ComputeCentroid.Z Then
                    curo.AddRange(maxo)
                    maxo = New List(Of Solid)
                    maxo.Add(o)
                    maxZ = o.ComputeCentroid.Z
                Else
                    curo.Add(o)
                End If
            Next

            ' When every solid shares the top height, all of them become the body and maxo is set
            ' to Nothing, so gbSolid is built from Nothing.
            If curo.Count = 0 Then
                curo.AddRange(maxo)
                maxo = Nothing
            End If

            bodySolid = Intersect.GetUnionSolid(curo)
            gbSolid = Intersect.GetUnionSolid(maxo)

            '存在0厚度实体
            dbSolid = Intersect.GetUnionSolid(curDBo)
        End If
    End Sub

    ''' <summary>
    ''' Sorts the elements that Intersect.GetAllIntersectElemInBox returns for ljy by their
    ''' SMARTFRAME_CLASSNAME value, skipping ljy itself and ignoring other class names.
    ''' ClassNameOfDg elements with an Id above ljy's are left out. So of two such elements, only
    ''' the one with the larger Id lists the other, and their shared part is deducted on one side
    ''' only.
    ''' </summary>
    Private Sub GetAllDGInterElems(ByVal doc As Document, ByVal ljy As Element)
        Dim listInterElem As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, ljy, False, False, False)

        If listInterElem IsNot Nothing Then
            For Each oElement As Element In listInterElem
                If oElement.Id.IntegerValue = ljy.Id.IntegerValue Then Continue For
                Dim tempName As String = GetComponentClassName(oElement, oElement.Document, ElevationLib.ModelParamNames.SMARTFRAME_CLASSNAME)
                Select Case tempName
                    Case ClassNameOfDg
                        '实体ID比当前大的不记录
                        If oElement.Id.IntegerValue > ljy.Id.IntegerValue Then Continue For
                        colDG.Add(oElement)
                    Case ClassNameTXJC
                        colTXJC.Add(oElement)
                End Select
            Next
        End If
    End Sub
End Class
