' Works out quantities for one board-type element. Calc checks the element, clears the
' intersection collections, collects the floors and hollow-board regions it meets, and derives its
' thickness and support heights. It then hands off to a routine chosen by the element's class.
' CalcHJDArea1 and CalcGirderArea are helpers that return areas to deduct. Both use curEle, m_doc
' and the board's bounding-box Z range in millimetres. They pass their overlap objects back
' through ByRef collections so the caller can reuse them.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports CADLib
Imports GraphicsMathLib
Imports ElevationLib
Imports ComponentLib
Imports Autodesk.Revit.UI
Imports Func
Imports LockClass
Imports CptLib

Partial Public Class BoardClass
    Inherits BaseGraphy

    '当前板的厚度

    '相交组件集合
    '墩柱相交 因为需要统计圆柱的下面部分，所以一开始相交要保存下来
    '板和交叉梁(钢筋的用法)
    ''板和主梁的相交，大梁直接减不管有没有交叉现象，次梁相交才算

    'cpt模具才用
    '又考虑到部分梁参与板的扣减，所以将相交的主梁和次梁分开放

    '墩柱分开放

    '模具的相交，因为要统计底模，所以必须是组件的相交，区别于钢筋

    '记录主体构件斜侧边相交的梁的结合集合

    '记录与千斤杆相交的梁

    Public Overrides Sub Calc()
        ' When ClassifyError reports the element or its class as invalid, nothing is computed and
        ' no field is touched.
        If ClassifyError(curEle, curValue.cptClass) = True Then
            Exit Sub '合法性检查
        End If


        '设置板扣减相关参数
        SetPosBoardValue(True)

        '初始化相交组件
        InitIntersectComponent()

        '获取板和楼板的相交 
        GetAllFloorInterElems(curEle.Document, curEle)

        '获取板和空心板的相交 
        GetFilledRegionHJD(colHJD, False)

        '当前板的厚度
        Ply = GetBoardPlyByType(m_doc, curEle)
        ' boardPly keeps the unrounded thickness, while Ply is rounded to 4 decimals away from
        ' zero, e.g. 0.12345 becomes 0.1235.
        boardPly = Ply
        Ply = Math.Round(Ply, 4, MidpointRounding.AwayFromZero)

        ' Only 板/模板 and 翻圈底模 assign the heights here; for any other class the height fields keep
        ' whatever values they held before this call.
        If curValue.cptClass = ModelTypeString.板 OrElse curValue.cptClass = ModelTypeString.模板 Then
            GetBoardAbsoluteUDHeight(m_doc, curEle, UpHeight, DownHeight)
            zcDownHeight = GetFloorSupportingPointElevation(m_doc, curEle, listProjectLevel)
            zcUpHeight = GetZcUpHeight(curEle, listProjectLevel)
            zcUpHeightQD = GetZcUpHeightQD(curEle, listProjectLevel)
            ' zcHeight and zcHeightQD share the same lower support point and differ only in their
            ' top elevation.
            zcHeight = zcUpHeight - zcDownHeight
            zcHeightQD = zcUpHeightQD - zcDownHeight
        ElseIf curValue.cptClass = ModelTypeString.翻圈底模 Then
            ' GetQFAbsoluteUDHeight takes the down height before the up height, the reverse of
            ' GetBoardAbsoluteUDHeight above.
            GetQFAbsoluteUDHeight(m_doc, m_app, curEle, DownHeight, UpHeight)
            ' For this class the lower support comes from GetFJYSupportingPointElevation rather
            ' than the floor support point.
            zcDownHeight = GetFJYSupportingPointElevation(m_doc, curEle, listProjectLevel)
            zcUpHeight = GetZcUpHeight(curEle, listProjectLevel)
            zcUpHeightQD = GetZcUpHeightQD(curEle, listProjectLevel)
            zcHeight = zcUpHeight - zcDownHeight
            zcHeightQD = zcUpHeightQD - zcDownHeight
        End If

        ' Convert.ToInt32 rounds a .5 remainder to the even integer, so 3000.5 gives 3000 and
        ' 3001.5 gives 3002; the fractional part is dropped.
        zcHeight = Convert.ToInt32(Math.Round(zcHeight, 4, MidpointRounding.AwayFromZero))
        zcHeightQD = Convert.ToInt32(Math.Round(zcHeightQD, 4, MidpointRounding.AwayFromZero))

        ' Whether the mould amount follows brace height is decided after the heights are set, so
        ' the branch routines can read both.
        isBoardAmountByHeight = IsMajorComponentMouldAmountByBraceHeight(
            curEle.Document, curEle)

        ' A class not listed here runs none of the calculation routines.
        Select Case curValue.cptClass
            Case ModelTypeString.板
                CalcPB()

            Case ModelTypeString.翻圈底模
                '直接调用现有函数，不要细化
                CalcBJY()

            Case ModelTypeString.异形梁
                CalcYZB()

            Case ModelTypeString.暗井圆, ModelTypeString.模板
                CalcYZKTB()


        End Select

    End Sub

    ''' <summary>
    ''' Every call replaces each collection with a new empty one, so results from a previous element
    ''' do not carry over. Calc runs this before GetAllFloorInterElems and GetFilledRegionHJD, which
    ''' fill these collections (colHJD is passed in directly). Running it later would wipe what they
    ''' found.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        colYZZ = New Collection
        colYZL = New Collection
        colYZQ = New Collection
        colYZNEQ = New Collection
        colYZB = New Collection
        colYZYTB = New Collection
        colYZKTB = New Collection
        colYZLT = New Collection

        colPole = New Collection
        colFloor = New Collection

        colCrossBoard1 = New Collection

        colTwall = New Collection
        colLGirder = New Collection
        colHJD = New Collection

        colGirder = New Collection
        colCGirder = New Collection
        colKGirder = New Collection
        colDGirder = New Collection

        colKPole = New Collection
        colQPole = New Collection

        colLJY = New Collection
        colBJY = New Collection
        colJSJ = New Collection

        colDG = New Collection
        colZM = New Collection
        colZD = New Collection
        colMTJ = New Collection
        colTXJC = New Collection
        colDLJC = New Collection
        colSBJC = New Collection
        colJCL = New Collection

        colXG = New Collection

        '初始化与千斤杆相交的构件
        colRFQPole = New List(Of PoleInfo)
        ' These two hold typed info objects, unlike the untyped Collections around them.
        colRFQGirder = New List(Of GirderInfo)

        colSlabEdge1 = New Collection
        colSlabEdge2 = New Collection
        colSlabEdge3 = New Collection
    End Sub


    '空心板和梁的相交的 单独放置 炸皮测试用的，等到处理结束，留给炸皮那块处理
    '一跟空心板相交的其他部位要扣减
    '其他梁和空心板相交，另一个空心板相交，都不需要扣减
    '重写方法，追加参数col3DCheckId 与3D查量获得的id比  以修复板3D工程量大于2d工程量的问题
    Function CalcHJDArea1(colCrossHJD As Collection, baordAreaGrapy As GraphicsBlock, addrObjs() As GraphicsBlock, ByRef volPoleAreaParam As Collection, ByRef mouldPoleAreaParam As Collection, ByRef col3DCheckId As Collection) As Double
        ' Returns the area where hollow-board outlines meet the addrObjs outlines, plus the area
        ' of 空心板 pieces found when the board outline is overlapped with the collected objects.
        ' With empty input it returns 0 and leaves the ByRef collections as passed, not even
        ' created.
        If colCrossHJD Is Nothing OrElse colCrossHJD.Count = 0 Then Return 0

        ' Caller collections are appended to, not replaced, so entries already in volPoleAreaParam
        ' also take part in the overlap step at the end.
        If volPoleAreaParam Is Nothing Then volPoleAreaParam = New Collection
        If mouldPoleAreaParam Is Nothing Then mouldPoleAreaParam = New Collection

        Dim boardUpHeight As Double = 0
        Dim boardDownHeight As Double = 0
        ' These board heights are used only for FilledRegion elements, which get the board's own
        ' elevation.
        GetBoardAbsoluteUDHeight(m_doc, curEle, boardUpHeight, boardDownHeight)


        Dim hjdArea As Double = 0

        For Each cpotEle As Element In colCrossHJD
            '如果存在DirectShape 则一定是跟梁相交的空心板
            If TypeOf cpotEle Is DirectShape Then
                ' A DirectShape can yield several outlines; each is tested against the board
                ' outline on its own.
                Dim hjdAreaGraps = GetDirectShapeHJDAreaObj(cpotEle)
                For Each hjdAreaGrap As GraphicsBlock In hjdAreaGraps
                    If OverlayClass.IsOverGraphy1(baordAreaGrapy, hjdAreaGrap) Then

                        Dim p_up_height As Double = 0
                        Dim p_down_height As Double = 0
                        ' The elevation belongs to the whole element, so every outline from one
                        ' DirectShape gets the same up and down heights.
                        GetComponentElevation(m_doc, cpotEle, p_up_height, p_down_height)
                        Dim obj As New OverObjClass
                        obj.obj = hjdAreaGrap
                        obj.id = cpotEle.Id.IntegerValue
                        obj.upHeight = p_up_height
                        obj.downHeight = p_down_height
                        ' 这个值固定  此函数是调用函数，如果是从宽度函数调用过来的，悬挂是单独处理的，函数参数不会传入悬挂集合，故添加默认集合，外面不接受使用
                        volPoleAreaParam.Add(obj)
                        mouldPoleAreaParam.Add(obj)
                        '要将dirct的外轮廓算到体积里面，排除，例如吊模
                        If addrObjs IsNot Nothing Then
                            For Each addrObj As GraphicsBlock In addrObjs
                                Dim interObj() As GraphicsBlock = Nothing
                                ' Each addrObj is intersected with the hollow outline
                                ' independently, and every resulting piece's area is summed.
                                OverlayClass.GetOverGraphy(CadObj, addrObj, hjdAreaGrap, interObj)
                                If interObj IsNot Nothing Then
                                    For Each bas2 As GraphicsBlock In interObj
                                        hjdArea += bas2.CalcArea()
                                    Next
                                End If
                            Next
                        End If

                    End If
                Next
            Else
                '将和空心板相交的空心板找到，进行扣减
                Dim bas As GraphicsBlock = Nothing
                ' If no outline is produced, bas stays Nothing and the element is skipped.
                GetHjdAreaGraphy(m_doc, m_app, cpotEle, bas)
                If bas IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(baordAreaGrapy, bas) Then

                    Dim p_up_height As Double = 0
                    Dim p_down_height As Double = 0
                    If TypeOf cpotEle Is Autodesk.Revit.DB.FilledRegion Then
                        p_up_height = boardUpHeight
                        p_down_height = boardDownHeight
                    Else
                        GetComponentElevation(m_doc, cpotEle, p_up_height, p_down_height)
                    End If
                    Dim obj As New OverObjClass
                    obj.obj = bas
                    obj.id = cpotEle.Id.IntegerValue
                    obj.upHeight = p_up_height
                    obj.downHeight = p_down_height
                    volPoleAreaParam.Add(obj)
                    mouldPoleAreaParam.Add(obj) ' 这个值固定  此函数是调用函数，如果是从宽度函数调用过来的，悬挂是单独处理的，函数参数不会传入悬挂集合，故添加默认集合，外面不接受使用

                    '要将dirct的外轮廓算到体积里面，排除，例如吊模
                    If addrObjs IsNot Nothing Then
                        For Each addrObj As GraphicsBlock In addrObjs
                            Dim interObj() As GraphicsBlock = Nothing
                            OverlayClass.GetOverGraphy(CadObj, addrObj, bas, interObj)
                            If interObj IsNot Nothing Then
                                For Each bas2 As GraphicsBlock In interObj
                                    hjdArea += bas2.CalcArea()
                                Next
                            End If
                        Next
                    End If

                End If
            End If

        Next

        '将板两端形成的x两边和空心板相交的轮廓算上
        Dim maxZ As Double = curEle.BoundingBox(m_doc.GetElement(curEle.OwnerViewId)).Max.Z * 304.8
        ' BoundingBox values are in feet; multiplying by 304.8 gives millimetres, e.g. 10 ft
        ' becomes 3048 mm.
        Dim minZ As Double = curEle.BoundingBox(m_doc.GetElement(curEle.OwnerViewId)).Min.Z * 304.8

        Dim Obj1 As OverObjClass = New OverObjClass
        Obj1.obj = baordAreaGrapy
        Obj1.id = curEle.Id.IntegerValue
        Obj1.upHeight = maxZ
        Obj1.downHeight = minZ
        Dim newHJDAreaobjs As Collection = Nothing
        ' The board object is overlapped against everything now in volPoleAreaParam, including
        ' outlines added in the loop above.
        GetOverObj(Obj1, volPoleAreaParam, newHJDAreaobjs)
        If newHJDAreaobjs IsNot Nothing AndAlso newHJDAreaobjs.Count > 0 Then
            For i As Integer = 1 To newHJDAreaobjs.Count
                Dim comolapObj As OverObjClass = newHJDAreaobjs(i)
                ' Entries without a usable id cannot be looked up in the document, so they are
                ' skipped.
                If IsDBNull(comolapObj.id) Then Continue For
                If comolapObj.id = 0 Then Continue For

                ' Only pieces whose element main type is 空心板 add area; pieces of any other type
                ' are still recorded in col3DCheckId below.
                If GetComponentClassName(
                    m_doc.GetElement(New ElementId(comolapObj.id)), m_doc, SysDefineClass.Main_Type) = ModelTypeString.空心板 Then
                    hjdArea += comolapObj.obj.CalcArea()
                End If

                '增加到Id集合中
                If Not col3DCheckId.Contains(comolapObj.id.ToString()) Then
                    col3DCheckId.Add(comolapObj.id, comolapObj.id.ToString())
                End If
            Next
        End If

        Return hjdArea

    End Function


    ''' <summary>
    ''' Builds outlines of girders that cross the board both in height and in plan, then adds the
    ''' pole and wall objects. It overlaps these with the board outline and returns the area of the
    ''' outer-gutter pieces that also cross the board's height range. LGirderObjParam is replaced
    ''' with the girder, pole and wall objects whenever colCrossGirder is non-empty.
    ''' </summary>
    Function CalcGirderArea(colCrossGirder As Collection, objPoleParam As Collection, objTwallParam As Collection, xs As Double, colEndCrossGirder As Collection, ByRef LGirderObjParam As Collection) As Double
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Return 0

        Dim LGirderArea As Double = 0

        ' The three name sets are keyed by the class name itself, so GetOverObjWithoutRepeat can
        ' test membership by name.
        Dim colJQP As New Collection '矩形胶泥槽
        colJQP.Add(ModelTypeString.方形梁, ModelTypeString.方形梁)
        colJQP.Add(ModelTypeString.边梁, ModelTypeString.边梁)
        colJQP.Add(ModelTypeString.边次梁, ModelTypeString.边次梁)
        colJQP.Add(ModelTypeString.三边梁, ModelTypeString.三边梁)
        colJQP.Add(ModelTypeString.异形梁, ModelTypeString.异形梁)
        colJQP.Add(ModelTypeString.过圆坡, ModelTypeString.过圆坡)
        colJQP.Add(ModelTypeString.圆形柱帽, ModelTypeString.圆形柱帽)
        colJQP.Add(ModelTypeString.方形柱帽, ModelTypeString.方形柱帽)
        colJQP.Add(ModelTypeString.异形柱帽, ModelTypeString.异形柱帽)
        colJQP.Add(ModelTypeString.梁上柱帽, ModelTypeString.梁上柱帽)

        Dim colDG As New Collection '螺丝道沟 扣减
        colDG.Add(ModelTypeString.马道圆梁, ModelTypeString.马道圆梁)
        colDG.Add(ModelTypeString.方形落水孔道沟, ModelTypeString.方形落水孔道沟)


        Dim colWG As New Collection '外沟
        colWG.Add(ModelTypeString.外L角砖, ModelTypeString.外L角砖)
        colWG.Add(ModelTypeString.外浇, ModelTypeString.外浇)
        colWG.Add(ModelTypeString.外沟, ModelTypeString.外沟)
        colWG.Add(ModelTypeString.外弧沟, ModelTypeString.外弧沟)
        colWG.Add(ModelTypeString.外方沟, ModelTypeString.外方沟)

        '出现梁和板的高度是0的情况，属于数据错误
        Dim maxZ As Double = curEle.BoundingBox(m_doc.GetElement(curEle.OwnerViewId)).Max.Z * 304.8
        ' Same millimetre Z range as in CalcHJDArea1; it is used for the vertical crossing tests
        ' below.
        Dim minZ As Double = curEle.BoundingBox(m_doc.GetElement(curEle.OwnerViewId)).Min.Z * 304.8

        Dim Obj1 As OverObjClass = New OverObjClass
        Obj1.obj = CurGraphy
        Obj1.id = curEle.Id.IntegerValue
        Obj1.upHeight = maxZ
        Obj1.downHeight = minZ

        ' A fresh collection is assigned each call, so anything the caller passed in is discarded.
        LGirderObjParam = New Collection
        For Each pCrossEle As Element In colCrossGirder
            Dim cUpHeight As Integer = 0
            Dim cDownHeight As Integer = 0
            ' The heights land in Integer locals, and the down height comes before the up height.
            GetQFAbsoluteUDHeight(m_doc, m_app, pCrossEle, cDownHeight, cUpHeight)
            Dim crossFlag As Integer = 0
            ' Both the vertical overlap and the slanted-board test must pass; a girder failing
            ' either is ignored entirely, not just left undeducted.
            If IsCross(maxZ, minZ, cUpHeight, cDownHeight, crossFlag) = True AndAlso
                    IsSlantedBoardSubstractGirder(curEle, xs, pCrossEle) Then '斜侧板，梁不扣减参量，则只是相交，不扣减
                Dim BasGrapy As GraphicsBlock = Nothing
                ' Girders listed in colEndCrossGirder are looked up by their id as a string key,
                ' and that entry drives the extended outline.
                If Not colEndCrossGirder Is Nothing AndAlso colEndCrossGirder.Count > 0 AndAlso
                    colEndCrossGirder.Contains(pCrossEle.Id.IntegerValue) Then '这种主梁要延长 一头延长50  一头延长刨梁去的长度
                    Dim grapy As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, pCrossEle)
                    BasGrapy = ConstructExtensionGirderAreaObj(pCrossEle, grapy, colEndCrossGirder(CStr(pCrossEle.Id.IntegerValue)), Nothing)
                Else
                    BasGrapy = ConstructGirderAreaObj(pCrossEle)
                End If
                ' Besides the height check, the girder outline must overlap the board outline in
                ' plan to be kept.
                If Not BasGrapy Is Nothing AndAlso OverlayClass.IsOverGraphy1(CurGraphy, BasGrapy) Then
                    Dim Obj As OverObjClass = New OverObjClass
                    Obj.obj = BasGrapy
                    Obj.id = pCrossEle.Id.IntegerValue
                    Obj.upHeight = cUpHeight
                    Obj.downHeight = cDownHeight
                    LGirderObjParam.Add(Obj)
                End If
            End If
        Next

        ' If no girder qualifies, the method returns before poles and walls are added, leaving
        ' LGirderObjParam empty.
        If LGirderObjParam.Count = 0 Then Return 0

        ' Poles and walls are appended after the girders so the overlap step treats them together;
        ' they are also returned to the caller in LGirderObjParam.
        If Not objPoleParam Is Nothing AndAlso objPoleParam.Count > 0 Then
            For Each Obj As OverObjClass In objPoleParam
                LGirderObjParam.Add(Obj)
            Next
        End If

        If Not objTwallParam Is Nothing AndAlso objTwallParam.Count > 0 Then
            For Each Obj As OverObjClass In objTwallParam
                LGirderObjParam.Add(Obj)
            Next
        End If

        '将板两端形成的x两边和主梁轮廓相交的部分加上
        Dim newLGirderareaobjs As Collection = Nothing
        ' The name sets decide how overlapping pieces of those classes are resolved, so a region
        ' is not produced twice.
        GetOverObjWithoutRepeat(Obj1, colJQP, colDG, colWG, Nothing, Nothing, LGirderObjParam, newLGirderareaobjs)
        If newLGirderareaobjs IsNot Nothing AndAlso newLGirderareaobjs.Count > 0 Then
            For i As Integer = 1 To newLGirderareaobjs.Count
                Dim comolapObj As OverObjClass = newLGirderareaobjs(i)
                If IsDBNull(comolapObj.id) Then Continue For
                If comolapObj.id = 0 Then Continue For
                Dim className As String = GetComponentClassName(
                    m_doc.GetElement(New ElementId(comolapObj.id)), m_doc, SysDefineClass.Main_Type)
                ' Only these four outer-gutter classes add area, and only when the piece's own
                ' heights cross the board's Z range.
                If className = ModelTypeString.外弧沟 OrElse
                    className = ModelTypeString.外L角砖 OrElse
                    className = ModelTypeString.外浇 OrElse
                    className = ModelTypeString.外沟 Then
                    Dim flag As Integer = 0
                    If IsCross(maxZ, minZ, comolapObj.upHeight, comolapObj.downHeight, flag) Then
                        LGirderArea += comolapObj.obj.CalcArea()
                    End If
                End If
            Next
        End If


        Return LGirderArea
    End Function

End Class
