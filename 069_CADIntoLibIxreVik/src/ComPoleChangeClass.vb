' Turns recognized CAD outlines ("pole" records carrying a graphics block and optional label text)
' into Revit structural column, pile or isolated-foundation types and placed instances. InitData
' must run first: it stores the levels, name prefix, depth, offsets and failure list. ChanglePole
' then loads existing type outlines into CPTProDic and calls Drawpole, which sends each outline to
' the rectangular, circular or other-shape builder. Each builder picks or creates a FamilySymbol,
' places it through GetDrawPoleEle/DrawPoleInRevit, and records checks through AddFailData. The
' field mIsGraphJX carries a "matched only after the 90 variant" flag from IsSameAreaGraphy to
' DrawPoleInRevit and AddFailData, and it is reset after every placement attempt.
Imports RebarChange
Imports RevitLibIxreVik

Imports System.IO
Imports System.Reflection
Imports GraphicsMathLib.ComponentMath
Imports FuncIxreVik.CADConvertClass
Imports CadLib
Imports GraphicsMathLib
Imports GraphicsMathLib.SameGraphyClass
Imports RevitLibIxreVik.RevitClass
Imports CADIntoLibIxreVik.RevitCPUClass
Imports Autodesk.Revit.DB
Imports Graphics2DLib
Imports RevitGeometryLib

Imports FuncIxreVik
Imports System.Text.RegularExpressions

Partial Public Class ComPoleChangeClass
    Inherits BaseComponet
    Implements IModelChangeUpdata

    ''' <summary>
    ''' Maps a type name to the outlines of types with that name. GetColumnData fills it at the
    ''' start of ChanglePole. GetAreaGraphyInfo adds the first outline seen under each new name, so
    ''' later outlines with the same name are matched against it.
    ''' </summary>
    Private CPTProDic As New Dictionary(Of String, List(Of TypePsData))
    ''' <summary>
    ''' Incremented once per element that DrawPoleInRevit places, and read by GetComponentNum.
    ''' InitData does not reset it, so it counts across every run on the same instance.
    ''' </summary>
    Private mConponentSucNum As Integer
    ''' <summary>
    ''' Set by IsSameAreaGraphy when the source only matched the GetJXObj(...,90) variant of a
    ''' stored outline. DrawPoleInRevit then places and mirrors the instance, and AddFailData
    ''' compares against the same variant. Each builder sets it back to False after placement.
    ''' </summary>
    Protected mIsGraphJX As Boolean = False

    ''' <summary>
    ''' Parallel 1-based Collections: NoNameGraphyCol holds unlabelled rectangle outlines and
    ''' NoNameCol holds the generated name at the same index. Unlabelled rectangles with the same
    ''' shape therefore share one type name.
    ''' </summary>
    Dim NoNameCol As New Collection
    Dim NoNameGraphyCol As New Collection

    ''' <summary>
    ''' The caller's list, passed in through InitData. AddFailData and GetDrawPoleEle append to it,
    ''' and GetComponentFailEle returns the same reference.
    ''' </summary>
    Private mReFailList As List(Of InspectClass)

    ''' <summary>
    ''' Prefix put in front of every generated type name. GetAreaGraphyInfo also compares against it
    ''' to spot a name with nothing after the prefix.
    ''' </summary>
    Private beforename As String = ""

    ''' <summary>
    ''' Depth in Revit feet (millimetres / 304.8). It is used as the "厚度" thickness, as the pile
    ''' "桩长度", and as the extra offset when IsTop is False and the type has no H1–H3 parameters.
    ''' </summary>
    Private mDepth As Double

    '楼层标高
    Private mLevelOffset As String

    '修改类型
    Private changeType As String
    ''' <summary>
    ''' Selects the mode: "柱转化" places columns, "桩基转化" places piles, "独立基础转化" places isolated
    ''' foundations. With any other value no rectangular or circular type is created, so placement
    ''' fails and is logged.
    ''' </summary>
    Private typeName As String
    ''' <summary>
    ''' When False, Drawpole skips every pole that has no label text (zBzStr is Nothing).
    ''' </summary>
    Private IsZHNOName As Boolean

    '排序信息
    Private mSortInfo As Dictionary(Of String, String())
    '默认名称
    Private defaultName As String = ""
    ''' <summary>
    ''' Base level (level) and top level (levelup). ChanglePole overwrites both in every mode except
    ''' "柱转化".
    ''' </summary>
    Private level As Level
    Private levelup As Level

    ''' <summary>
    ''' When False, non-column placements add the type's H1+H2+H3 (or mDepth) to the level offset.
    ''' </summary>
    Private IsTop As Boolean = True
    Private IsSetting As Boolean = False
    Private intoDis As Double = 100

    ''' <summary>
    ''' Shared by all instances and replaced by a new list on each InitData call, so it holds only
    ''' the elements placed since the most recent InitData on any instance.
    ''' </summary>
    Public Shared succeedElemList As New List(Of Element)
    ''' <summary>
    ''' Empty override of the base initialiser; all real setup happens in InitData.
    ''' </summary>
    Public Overrides Sub Init()

    End Sub

    '柱子放置成功的对象
    Public PoleFine As New List(Of Element)

    ''' <summary>
    ''' Copies the run settings into fields and must be called before ChanglePole. Optional values
    ''' fall back to no depth, no level offset, top-relative placement, a 100 distance and no sort
    ''' data.
    ''' </summary>
    Public Sub InitData(ByVal mReFailList As List(Of InspectClass),
                        ByVal plevel As Level,
                        ByVal plevelup As Level,
                        ByVal IsZHNOName As Boolean,
                        ByVal beforeName As String,
                        ByVal changeType As String,
                        ByVal typeName As String,
                        Optional ByVal depth As Double = 0,
                        Optional ByVal levelOffset As String = Nothing,
                        Optional ByVal pdefaultName As String = "",
                        Optional ByVal IsTopOffset As Boolean = True,
                        Optional ByVal IsSettingCmd As Boolean = False,
                        Optional ByVal pintoDis As Double = 100,
                        Optional ByVal data As Dictionary(Of String, String()) = Nothing)

        Me.mReFailList = mReFailList
        Me.IsZHNOName = IsZHNOName
        ' Millimetres to Revit internal feet, e.g. depth 1500 becomes 1500 / 304.8 ≈ 4.921 ft.
        mDepth = depth / 304.8
        mLevelOffset = levelOffset

        beforename = beforeName
        Me.changeType = changeType
        Me.typeName = typeName

        mSortInfo = data
        ' A fresh shared list, so succeedElemList only collects elements from this run onward.
        succeedElemList = New List(Of Element)
        defaultName = pdefaultName
        level = plevel
        levelup = plevelup
        IsTop = IsTopOffset
        IsSetting = IsSettingCmd
        intoDis = pintoDis
    End Sub
    ''' <summary>
    ''' Entry point. It loads existing type outlines, resolves the levels, places every pole, and
    ''' then sets the view plan and depth range from the level spacing.
    ''' </summary>
    Public Overridable Sub ChanglePole(ByVal polescol As List(Of RebarChange.pole))
        ' Must come before Drawpole, because GetAreaGraphyInfo matches each outline against this
        ' dictionary.
        CPTProDic = GetColumnData(m_doc, m_app)
        If typeName = "柱转化" Then

        Else
            ' Outside column mode, the caller's levels are replaced by the first floor level and
            ' the level above it. The document must therefore contain at least one floor level.
            Dim levels As List(Of Level) = GetFloorLeves(m_doc)
            level = levels.Item(0)
            levelup = GetNextFloorLevel(m_doc, level)
        End If
        ' Dispatches every pole. Results go to PoleFine, succeedElemList and mReFailList.
        Drawpole(polescol)
        If typeName = "柱转化" Then
            Dim topOffset As Double
            ' Top offset is the level spacing in feet, e.g. levels at 0 and 3600 mm give about
            ' 11.81 ft. With either level missing it falls back to 2100 mm ≈ 6.89 ft.
            If level Is Nothing OrElse levelup Is Nothing Then
                topOffset = 2100 / 304.8
            Else
                topOffset = levelup.Elevation - level.Elevation
            End If
            ' The column branch passes 0 as the last argument, while the other modes pass -3000 mm
            ' ≈ -9.84 ft.
            SetViewPlanAndDepthPlane(4, topOffset, 2100 / 304.8, 0)
        Else
            Dim topOffset As Double
            If level Is Nothing OrElse levelup Is Nothing Then
                topOffset = 2100 / 304.8
            Else
                topOffset = levelup.Elevation - level.Elevation
            End If
            SetViewPlanAndDepthPlane(4, topOffset, 2100 / 304.8, -3000 / 304.8)
        End If

    End Sub
    ''' <summary>
    ''' Returns the list from InitData with all records appended during the run.
    ''' </summary>
    Public Function GetComponentFailEle() As List(Of InspectClass)
        Return mReFailList
    End Function
    ''' <summary>
    ''' Routes each pole by outline type. Closed rectangles go to drawJuXPole, ellipses to
    ''' DrawCirclePole, and other closed shapes to DrawOtherPole, with some shapes skipped per mode.
    ''' </summary>
    Private Sub Drawpole(ByVal polescol As List(Of pole))
        ' An empty input list places nothing.
        If polescol.Count = 0 Then Exit Sub
        For i As Integer = 0 To polescol.Count - 1
            Dim dl As RebarChange.pole = polescol(i)

            ' Unlabelled outlines are processed only when IsZHNOName allows unnamed types.
            If dl.zBzStr Is Nothing Then
                '没有找到文字
                If Not IsZHNOName Then
                    Continue For
                End If

            End If
            Dim obj As GraphicsBlock = dl.graphyObj
            If TypeOf (obj) Is PolyLineBlock Then
                Dim line As PolyLineBlock = obj
                Dim ps() As PointDouble = line.ps
                ' A polyline needs at least 4 points with the last equal to the first. A closed
                ' triangle (4 points) or a rectangle (5 points) passes, while an open 4-point line
                ' is skipped.
                If ps.Length < 4 Then
                    Continue For
                Else
                    If Not ComponentMath.IsSamePoint(ps(0), ps(ps.Length - 1)) Then
                        Continue For
                    End If
                End If
                ' Rectangles take the sized-type path. Any other closed polyline is skipped for
                ' piles and handled as an irregular shape otherwise.
                If GetJMType(obj) = "矩形" Then
                    drawJuXPole(polescol(i))
                ElseIf typeName = "桩基转化" Then
                    Continue For
                Else
                    DrawOtherPole(polescol(i))

                End If
            ElseIf TypeOf (obj) Is EllipseBlock Then
                ' Isolated-foundation mode ignores ellipses; the other modes build round types
                ' from them.
                If typeName = "独立基础转化" Then
                    Continue For
                End If
                DrawCirclePole(dl)
            ElseIf TypeOf (obj) Is UnionBlock Then

                ' Union outlines recognized as "矩形" also take the rectangle path.
                If GetJMType(obj) = "矩形" Then
                    drawJuXPole(polescol(i))
                Else
                    ' In foundation mode, a non-rectangular union containing any arc segment is
                    ' skipped, as the Chinese comment notes for arc-shaped footings.
                    If TypeOf (obj) Is UnionBlock AndAlso typeName = "独立基础转化" Then
                        Dim flg As Boolean = False
                        For Each obj1 In DirectCast(obj, UnionBlock).data
                            If TypeOf (obj1) Is ArcBlock Then
                                flg = True
                                Exit For
                            End If

                        Next
                        '有弧形的设置为异性柱基
                        If flg Then
                            Continue For
                        End If
                    End If
                    ' Piles accept only rectangles and ellipses; other union shapes are skipped.
                    If typeName = "桩基转化" Then
                        Continue For
                    End If
                    DrawOtherPole(polescol(i))

                End If


            End If



        Next
    End Sub
    ''' <summary>
    ''' 判断srcObj是否与defaultObj位置一致
    ''' </summary>
    ''' <param name="defaultObj"></param>
    ''' <param name="srcObj"></param>
    ''' <param name="angle"></param>
    ''' <param name="insertpt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsSameAreaGraphy(ByVal defaultObj As GraphicsBlock,
                                      ByVal srcObj As GraphicsBlock,
                                      ByRef angle As Double,
                                      ByRef insertpt As PointDouble) As Boolean
        ' The begin point from GetBegEndPoint is the reference point that IsSameGraphyBlock uses
        ' to compute angle and insertpt.
        Dim minpt As PointDouble
        srcObj.GetBegEndPoint(minpt)

        Dim srcObj1 As UnionBlock = Nothing

        ' Both sides must be unions for comparison. Polylines are split into segments by
        ' PoleToUnion, and any other source type, such as an ellipse, never matches.
        If TypeOf (srcObj) Is PolyLineBlock Then
            PoleToUnion(srcObj, srcObj1)
        ElseIf TypeOf (srcObj) Is UnionBlock Then
            srcObj1 = srcObj
        Else
            Return False
        End If
        ' Cleared first so a previous call's variant match cannot leak into this result.
        mIsGraphJX = False
        ' Tries the stored outline as it is, then its GetJXObj(...,90) variant. Only a match on
        ' the variant sets mIsGraphJX. angle and insertpt come back through ByRef from whichever
        ' comparison succeeded.
        If TypeOf (defaultObj) Is PolyLineBlock Then
            Dim defaultObj1 As New UnionBlock
            PoleToUnion(defaultObj, defaultObj1)
            If Not IsSameGraphyBlock(defaultObj1, srcObj1, minpt, angle, insertpt) Then
                ' The variant is rebuilt into defaultObj1 with PoleToUnion, so defaultObj1 no
                ' longer holds the plain outline after this point.
                Dim JXObj = GetJXObj(defaultObj, 90)
                PoleToUnion(JXObj, defaultObj1)
                If IsSameGraphyBlock(defaultObj1, srcObj1, minpt, angle, insertpt) Then
                    mIsGraphJX = True
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If
        ElseIf TypeOf (defaultObj) Is UnionBlock Then
            ' A stored outline that is neither a polyline nor a union reaches End Function and
            ' returns False, the Boolean default.
            If Not IsSameGraphyBlock(defaultObj, srcObj1, minpt, angle, insertpt) Then
                Dim JXObj = GetJXObj(defaultObj, 90)
                If Not JXObj Is Nothing AndAlso IsSameGraphyBlock(JXObj, srcObj1, minpt, angle, insertpt) Then
                    mIsGraphJX = True
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If

        End If


    End Function

    ''' <summary>
    ''' 已知这个图形可以作为CX默认轮廓的图形，现在将图形调整为CX默认轮廓
    ''' </summary>
    ''' <param name="Obj"></param>
    ''' <remarks></remarks>
    Private Sub SetDefindAreaObj(ByRef Obj As GraphicsBlock)
        ' Orders the outline's segments and then, where possible, rotates it so a segment with a
        ' perpendicular partner lies along the X axis. Obj is replaced through ByRef.
        GetOrderUnionBlock(Obj)
        Dim lineAngleArr() As Double = Nothing

        ' Keeps the ordered object, because every rotation starts from it and not from a partly
        ' changed Obj.
        Dim orderSrcObj As GraphicsBlock = Obj
        If TypeOf (Obj) Is UnionBlock Then
            Dim orderUnionObj As UnionBlock = Obj
            ' Collection items are 1-based, so the loop runs 1..Count.
            For i As Integer = 1 To orderUnionObj.data.Count
                Dim tmpObj As GraphicsBlock = orderUnionObj.data.Item(i)

                ' Each segment's direction comes from its first two points. Arc segments add no
                ' angle.
                If TypeOf (tmpObj) Is PolyLineBlock Then
                    Dim ps1 As PointDouble = DirectCast(tmpObj, PolyLineBlock).ps(0)
                    Dim ps2 As PointDouble = DirectCast(tmpObj, PolyLineBlock).ps(1)
                    Dim importAngle As Double = ComponentMath.GetLineAngle(ps1, ps2)

                    If lineAngleArr Is Nothing Then
                        ReDim lineAngleArr(0)
                        lineAngleArr(0) = importAngle
                    Else
                        For j As Integer = 0 To lineAngleArr.Length - 1
                            ' Stops at the first segment that is perpendicular to an earlier one.
                            ' For example, an earlier angle of 120 and a current angle of 30 match
                            ' (30 + 90 = 120), so the outline is rotated by -30 about this
                            ' segment's start and its bounding box is recomputed.
                            If ComponentMath.IsSameAngle(lineAngleArr(j), importAngle + 90) Then
                                Obj = GraphicsMathLib.LayerObjectClass.GetRotateObj(orderSrcObj, -importAngle, ps1)
                                GraphicsMathLib.LayerObjectClass.SetUnionDblMbr(DirectCast(Obj, UnionBlock))
                                '已创建完成
                                Return
                            End If
                        Next
                        ' No perpendicular partner yet, so this angle is kept for later segments.
                        ' If none ever matches, Obj stays ordered but unrotated.
                        ReDim Preserve lineAngleArr(lineAngleArr.Length)
                        lineAngleArr(lineAngleArr.Length - 1) = importAngle
                    End If
                ElseIf TypeOf (tmpObj) Is ArcBlock Then

                End If

            Next

        Else

        End If

    End Sub
    ''' <summary>
    ''' 设置桩基信息
    ''' </summary>
    ''' <param name="graphicsObj">创建的桩基图形</param>
    ''' <param name="name"></param>
    ''' <param name="InsertPt"></param>
    ''' <param name="Angle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetAreaGraphyInfo(ByVal graphicsObj As GraphicsBlock, ByRef name As String, ByRef InsertPt As PointDouble, ByRef Angle As Double) As GraphicsBlock
        ' Finds the default outline for a pole: a stored type outline that matches, or otherwise
        ' the pole's own normalized outline. name may be changed through ByRef, and Angle/InsertPt
        ' return the placement.
        Dim boxinfors As New List(Of GraphicsBlock)
        Dim defaultObj As GraphicsBlock = Nothing
        ' Each stored outline under the current name is compared. On a match, that type's outline
        ' is returned and the name is kept.
        Do While CPTProDic.ContainsKey(name)
            Dim dbgraphy_lists As List(Of TypePsData) = CPTProDic(name)
            Dim srcObj As GraphicsBlock = graphicsObj
            For i As Integer = 0 To dbgraphy_lists.Count - 1
                Dim info As TypePsData = dbgraphy_lists.Item(i)
                defaultObj = info.Obj
                If IsSameAreaGraphy(defaultObj, srcObj, Angle, InsertPt) Then
                    '原线段构成的图形就是默认轮廓构成的图形
                    Return defaultObj
                End If
            Next

            ' This count check treats graphicsObj as a UnionBlock. A four-item outline (a
            ' rectangle) stops with its name unchanged.
            If (DirectCast(srcObj, UnionBlock)).data.Count = 4 Then
                Exit Do
            Else
                ' A name taken by a different shape gets a suffix and is tried again, e.g. "KZ1",
                ' then "KZ1(1)", then "KZ1(1)(1)", until the name is free or matches.
                name = name + "(1)"
            End If

        Loop
        ' No stored outline matched, so the pole's own outline becomes the default after it is
        ' turned to its axis-aligned form.
        defaultObj = graphicsObj
        '将原图形集转换为CX默认图形，并将Defaultobj作为默认图形
        SetDefindAreaObj(defaultObj)

        '2.2 记录信息
        IsSameAreaGraphy(defaultObj, graphicsObj, Angle, InsertPt)

        ' Re-runs the comparison against the normalized outline so Angle and InsertPt describe how
        ' to place it. A name equal to the bare prefix is returned without caching.
        If name = beforename Then
            '文字名称对应的当前的默认名称集没有记录对应的图形信息，且文字名称就是当前类型的默认名称本身，必定不用创建新类型
            Return defaultObj
        Else
            '当图元为图名，或者类型与CX默认类型名称信息一致

            If Not CPTProDic.ContainsKey(name) Then
                '对于当前的默认轮廓，只记录该类型的第一个图形信息
                Dim dbgraphy_lists As New List(Of TypePsData)
                ' Only the first outline under a new name is cached, so later poles with this name
                ' are compared against it in the loop above.
                Dim dbgraphyInfor As New TypePsData
                dbgraphyInfor.name = name
                dbgraphyInfor.Obj = defaultObj
                dbgraphy_lists.Add(dbgraphyInfor)
                CPTProDic.Add(name, dbgraphy_lists)
            End If
            Return defaultObj
        End If
    End Function

    ''' <summary>
    ''' Rectangular poles. It works out width, height and type names, creates or reuses a
    ''' FamilySymbol for the mode, places it, and runs the size and name checks. Returns True only
    ''' when an element was placed.
    ''' </summary>
    Private Function drawJuXPole(ByVal dl As RebarChange.pole) As Boolean


        Dim newColumnType As FamilySymbol
        Dim width As Integer
        Dim height As Integer

        Dim defaultObj As GraphicsBlock = Nothing
        '存放矩形最长边对齐坐标轴情况的名称,如C30(400*600)
        Dim name As String = ""

        '存放矩形最短边对齐坐标轴情况的名称,如C30(600*400)
        Dim name1 As String = ""

        '存放矩形柱，默认轮廓
        Dim polygonInfo2 As GraphicsBlock
        '矩形柱的插入点及角度
        Dim insertpt As New PointDouble, angle As Double

        ' Unlabelled rectangles get a generated name from their size. Sizes come from
        ' dl.widh/dl.height when both are non-zero, otherwise from the lengths of union items 2
        ' and 1. Assigning the Double length to an Integer rounds it, e.g. 399.6 becomes 400.
        If dl.zBzStr Is Nothing Then
            If dl.widh <> 0 AndAlso dl.height <> 0 Then
                width = dl.widh
                height = dl.height
            Else
                width = DirectCast(DirectCast(dl.graphyObj, UnionBlock).data.Item(2), GraphicsBlock).CalcLen
                height = DirectCast(DirectCast(dl.graphyObj, UnionBlock).data.Item(1), GraphicsBlock).CalcLen
            End If
            ' The first unlabelled rectangle always gets a new name, e.g. defaultName "KZ" at
            ' 400x600 gives "KZ(400x600)". All three modes use the same format, and any other mode
            ' leaves the name empty.
            If NoNameGraphyCol.Count = 0 Then
                NoNameGraphyCol.Add(dl.graphyObj)
                If typeName = "柱转化" Then
                    name = (defaultName & "(" & width.ToString & "x" & height.ToString & ")")
                ElseIf typeName = "桩基转化" Then
                    name = (defaultName & "(" & width.ToString & "x" & height.ToString & ")")
                ElseIf typeName = "独立基础转化" Then
                    name = (defaultName & "(" & width.ToString & "x" & height.ToString & ")")
                End If
                NoNameCol.Add(name)
            Else

                ' Later unlabelled rectangles reuse the name of the first stored outline that
                ' IsSameAreaGraphy3 reports as the same.
                Dim testls As Integer = 0
                Dim testlscount As Integer = NoNameCol.Count
                For testls = 1 To testlscount
                    Dim Graphyobj As UnionBlock = dl.graphyObj
                    If IsSameAreaGraphy3(Graphyobj, NoNameGraphyCol(testls)) Then
                        name = NoNameCol(testls).ToString
                        Exit For
                    End If
                Next
                ' When the For loop finishes without Exit For, testls ends at Count + 1, which
                ' marks "no match", so a new outline/name pair is stored.
                If testls > NoNameCol.Count Then
                    NoNameGraphyCol.Add(dl.graphyObj)
                    If typeName = "柱转化" Then
                        name = (defaultName & "(" & width.ToString & "x" & height.ToString & ")")
                    ElseIf typeName = "桩基转化" Then
                        name = (defaultName & "(" & width.ToString & "x" & height.ToString & ")")
                    ElseIf typeName = "独立基础转化" Then
                        name = (defaultName & "(" & width.ToString & "x" & height.ToString & ")")
                    End If
                    NoNameCol.Add(name)
                End If
            End If
            ' The prefix goes on last, so the cached names in NoNameCol never include it.
            name = beforename & name

            ' The size is re-read after the lookup, because the returned outline may be a stored
            ' type's outline or a rotated copy.
            polygonInfo2 = GetAreaGraphyInfo(dl.graphyObj, name, insertpt, angle)
            If dl.widh <> 0 AndAlso dl.height <> 0 Then
                width = dl.widh
                height = dl.height
            Else
                width = DirectCast(DirectCast(polygonInfo2, UnionBlock).data.Item(2), GraphicsBlock).CalcLen
                height = DirectCast(DirectCast(polygonInfo2, UnionBlock).data.Item(1), GraphicsBlock).CalcLen
            End If

        Else
            If dl.widh <> 0 AndAlso dl.height <> 0 Then
                width = dl.widh
                height = dl.height
            Else
                width = DirectCast(DirectCast(dl.graphyObj, UnionBlock).data.Item(2), GraphicsBlock).CalcLen
                height = DirectCast(DirectCast(dl.graphyObj, UnionBlock).data.Item(1), GraphicsBlock).CalcLen
            End If

            ' Removes any size written in the label, e.g. "KZ1(400x600)" becomes "KZ1", so the
            ' size in the type name always comes from the geometry.
            Dim DLCName As String = dl.zBzStr.TextStr
            If regexSize1.IsMatch(DLCName) Then
                DLCName = regexSize1.Replace(DLCName, "")
            End If

            '如果有同名的柱子，需要判断是否与它一样尺寸
            If CPTProDic.ContainsKey(beforename & DLCName & "(" & width & "x" & height & ")") Then
                name = beforename & DLCName & "(" & width & "x" & height & ")"
                polygonInfo2 = GetAreaGraphyInfo(dl.graphyObj, name, insertpt, angle)
                name1 = beforename & DLCName & "(" & height & "x" & width & ")"

            ElseIf CPTProDic.ContainsKey(beforename & DLCName & "(" & height & "x" & width & ")") Then
                ' If only the swapped name exists, the lookup uses it. Both names are then rebuilt
                ' so name is width x height and name1 is height x width.
                name = beforename & DLCName & "(" & height & "x" & width & ")"
                polygonInfo2 = GetAreaGraphyInfo(dl.graphyObj, name, insertpt, angle)
                name = (beforename & DLCName & "(" & width & "x" & height & ")")
                name1 = (beforename & DLCName & "(" & height & "x" & width & ")")
            Else
                ' No existing type has either name. Width and height are re-read from the
                ' normalized outline so the name follows its axis-aligned size.
                name = beforename & DLCName & "(" & width & "x" & height & ")"
                polygonInfo2 = GetAreaGraphyInfo(dl.graphyObj, name, insertpt, angle)
                width = DirectCast(DirectCast(polygonInfo2, UnionBlock).data.Item(2), GraphicsBlock).CalcLen
                height = DirectCast(DirectCast(polygonInfo2, UnionBlock).data.Item(1), GraphicsBlock).CalcLen
                name = (beforename & DLCName & "(" & width & "x" & height & ")")
                name1 = (beforename & DLCName & "(" & height & "x" & width & ")")
            End If


        End If

        ' Type selection for labelled poles has three steps. It first reuses an exact name
        ' (isSameName True only returns an existing type), then tries the swapped name with
        ' swapped sizes, and finally duplicates a new type sized in feet.
        newColumnType = Nothing

        If typeName = "柱转化" Then
            If Not dl.zBzStr Is Nothing Then
                ' Sizes are converted from millimetres to feet, e.g. 400 mm ≈ 1.312 ft.
                newColumnType = NewColumnType_JX(m_doc, New List(Of String) From {"CX矩形柱"}, name.Trim(), width / 304.8, height / 304.8, False, True)
                If newColumnType Is Nothing AndAlso Not String.IsNullOrEmpty(name1) Then
                    newColumnType = NewColumnType_JX(m_doc, New List(Of String) From {"CX矩形柱"}, name1.Trim(), height / 304.8, width / 304.8, False, True)
                End If
                If newColumnType Is Nothing Then
                    newColumnType = NewColumnType_JX(m_doc, New List(Of String) From {"CX矩形柱"}, name.Trim(), width / 304.8, height / 304.8, False, False)
                End If
            Else
                ' Unlabelled columns go straight to the CreateDetailElement overload for the
                ' "CX矩形柱" family.
                newColumnType = CreateDetailElement.NewColumnType_JX(m_doc, "CX矩形柱", name.Trim(), width / 304.8, height / 304.8, False)
            End If


        ElseIf typeName = "桩基转化" Then
            ' Same three-step selection for piles, using the "矩形桩" family and NewDLJCType_JX,
            ' which writes "宽度"/"长度" in place of "b"/"h".
            If Not dl.zBzStr Is Nothing Then
                newColumnType = NewDLJCType_JX(m_doc, New List(Of String) From {"矩形桩"}, name.Trim(), width / 304.8, height / 304.8, False, True)
                If newColumnType Is Nothing AndAlso Not String.IsNullOrEmpty(name1) Then
                    newColumnType = NewDLJCType_JX(m_doc, New List(Of String) From {"矩形桩"}, name1.Trim(), height / 304.8, width / 304.8, False, True)
                End If
                If newColumnType Is Nothing Then
                    newColumnType = NewDLJCType_JX(m_doc, New List(Of String) From {"矩形桩"}, name.Trim(), width / 304.8, height / 304.8, False, False)
                End If
            Else
                newColumnType = ComponentFunctionLib.GeometryClass.NewDLJCType_JX(m_doc, "矩形桩", name.Trim(), width / 304.8, height / 304.8, False)
            End If
        ElseIf typeName = "独立基础转化" Then
            '可选独立基础尺寸类型
            Dim typeNames As New List(Of String) From {"CX独基一阶", "CX独基二阶", "CX独基三阶", "CX独基倒棱台", "CX独基坡型", "独立基础-矩形"}
            ' Foundations try every family in the list in turn. If nothing is found they fall back
            ' to a type created in "独立基础-矩形".
            If Not dl.zBzStr Is Nothing Then
                newColumnType = NewDLJCType_JX(m_doc, typeNames, name.Trim(), width / 304.8, height / 304.8, False, True)
                If newColumnType Is Nothing AndAlso Not String.IsNullOrEmpty(name1) Then
                    newColumnType = NewDLJCType_JX(m_doc, typeNames, name1.Trim(), height / 304.8, width / 304.8, False, True)
                End If
                If newColumnType Is Nothing Then
                    newColumnType = ComponentFunctionLib.GeometryClass.NewDLJCType_JX(m_doc, "独立基础-矩形", name.Trim(), width / 304.8, height / 304.8, False)
                End If
            Else
                newColumnType = NewDLJCType_JX(m_doc, typeNames, name.Trim(), width / 304.8, height / 304.8, False, True)
                If newColumnType Is Nothing Then
                    newColumnType = ComponentFunctionLib.GeometryClass.NewDLJCType_JX(m_doc, "独立基础-矩形", name.Trim(), width / 304.8, height / 304.8, False)
                End If
            End If
            ' After the fallback family is removed from the list, any type outside the stepped and
            ' sloped families gets its "厚度" set to mDepth.
            typeNames.Remove("独立基础-矩形")
            If Not typeNames.Contains(newColumnType.Family.Name) Then
                RevitVersionClass.GetElemParameter(newColumnType, "厚度").Set(mDepth)
            End If

        End If


        '添加到Revit中
        Dim pole_ As Element = GetDrawPoleEle(newColumnType, insertpt, angle, DirectCast(dl.graphyObj, UnionBlock), dl.zBzStr Is Nothing, dl.graphyObj)

        '获得当前类型的中心点及角度信息，借助于Revit的接口输出相关的信息
        If Not pole_ Is Nothing Then
            ' The type's own outline, read from Revit, is compared with the source in AddFailData
            ' to detect size mismatches.
            Dim grapy As GraphicsBlock = Nothing
            Graphics2D.GetGraphy(m_doc, m_app, newColumnType, grapy)
            AddFailData(dl, insertpt, angle, grapy, newColumnType, pole_)


            ' Resetting the flag on both paths keeps the next pole from inheriting a variant
            ' match.
            mIsGraphJX = False
            PoleFine.Add(pole_)
            Return True
        End If
        mIsGraphJX = False
        Return False
    End Function

    ''' <summary>
    ''' Matches a size such as "(400x600)", "500*500", "（600×800/700）" or "400X400~500". The
    ''' brackets may be ASCII or full-width and are optional, and the separator may be ×, X, x or *.
    ''' </summary>
    Dim regexSize1 As New Regex("(\(|\（)?\d+(×|X|x|\*)\d+(/\d+|~\d+)?(\)|\）)?")
    ''' <summary>
    ''' Irregular closed outlines. The default outline is turned into a curve profile and a new
    ''' profile-based type is created (column, pile or foundation by mode) and placed. Returns True
    ''' only when an element was placed.
    ''' </summary>
    Private Function DrawOtherPole(ByVal dl As RebarChange.pole) As Boolean

        Dim newColumnType As FamilySymbol = Nothing
        Dim polygonInfo1 As GraphicsBlock = dl.graphyObj
        '存放异型柱，异型桩，异型独基的类型名称
        Dim name As String = ""

        '存放异型柱，异型桩，异型独基的默认轮廓信息
        Dim polygonInfo2 As GraphicsBlock = Nothing
        '异型柱与异型桩，异型独基的默认轮廓的插入点及角度信息
        Dim insertpt As PointDouble, angle As Double

        ' Unlabelled shapes are named with a number from GetFamilyMaxDefaultNum for the mode's
        ' category, e.g. "KZ(异性柱)3" for defaultName "KZ" and number 3.
        If dl.zBzStr Is Nothing Then
            If typeName = "柱转化" Then
                Dim num As Integer = RevitCPUClass.GetFamilyMaxDefaultNum(m_doc, "结构柱", BuiltInCategory.OST_StructuralColumns)
                name = (defaultName & "(异性柱)" & num.ToString)


            ElseIf typeName = "桩基转化" Then
                Dim num As Integer = RevitCPUClass.GetFamilyMaxDefaultNum(m_doc, "结构基础", BuiltInCategory.OST_StructuralFoundation)
                name = (defaultName & "(异性桩基)" & num.ToString)
            ElseIf typeName = "独立基础转化" Then
                Dim num As Integer = RevitCPUClass.GetFamilyMaxDefaultNum(m_doc, "结构基础", BuiltInCategory.OST_StructuralFoundation)
                name = (defaultName & "(异性独立基础)" & num.ToString)
            End If
            name = beforename & name
            ' May add "(1)" suffixes to name when an existing type with that name has a different
            ' shape.
            polygonInfo2 = GetAreaGraphyInfo(polygonInfo1, name, insertpt, angle)
        Else
            name = beforename & dl.zBzStr.TextStr
            polygonInfo2 = GetAreaGraphyInfo(dl.graphyObj, name, insertpt, angle)
        End If

        ' The profile is built around the bounding-box centre of the default outline, so the
        ' type's geometry is centred on its own origin.
        Dim boxcenter As New PointDouble((polygonInfo2.DblMbr.XMax + polygonInfo2.DblMbr.XMin) / 2, (polygonInfo2.DblMbr.YMax + polygonInfo2.DblMbr.YMin) / 2)
        '根据默认轮廓创建异性柱信息
        Dim actpts As CurveArray = FuncIxreVik.CADConvertClass.GraphicsBlockToCurveA(polygonInfo2, boxcenter)

        Dim columntype As FamilySymbol = Nothing
        If typeName = "柱转化" Then
            ' Any "*" in the name is removed before the type is created. If no type results, the
            ' method returns False without adding a failure record.
            columntype = RevitLibIxreVik.CreateDetailElement.NewColumnType_YX(m_doc, m_app, actpts, name.Replace("*", ""), True)
            If columntype Is Nothing Then
                Return False
            End If
            Dim polygonInfo3 As GraphicsBlock = Nothing
            Graphics2D.GetGraphy(m_doc, m_app, columntype, polygonInfo3)

            ' Checks labelled columns against the created type: a reused type whose area differs
            ' from the source by more than 10% triggers a new type.
            If Not dl.zBzStr Is Nothing AndAlso Not polygonInfo3 Is Nothing Then
                ' Area ratio outside 0.9–1.1, e.g. source 240000 against type 200000 gives 1.2.
                ' The name matched a differently sized type, so a new type is built from the
                ' source outline itself.
                If dl.graphyObj.CalcArea / polygonInfo3.CalcArea < 0.9 OrElse dl.graphyObj.CalcArea / polygonInfo3.CalcArea > 1.1 Then
                    Dim sggrp As GraphicsBlock = dl.graphyObj
                    SetDefindAreaObj(sggrp)
                    IsSameAreaGraphy(sggrp, dl.graphyObj, angle, insertpt)

                    ' Collects the distinct names of every structural column type in the document,
                    ' for the unique-name search below.
                    Dim existNames As New List(Of String)
                    Dim familysymbols As IList(Of Element) = (New FilteredElementCollector(m_doc)).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_StructuralColumns).ToElements()
                    For Each tyyp In familysymbols
                        If Not existNames.Contains(tyyp.Name) Then
                            existNames.Add(tyyp.Name)
                        End If
                    Next

                    ' Starting at 1 means the plain name is never reused, e.g. "KZ2" becomes
                    ' "KZ2(1)", or "KZ2(2)" if that is also taken.
                    name = ElementTypeDuplicate(existNames, name, 1)
                    boxcenter = New PointDouble((sggrp.DblMbr.XMax + sggrp.DblMbr.XMin) / 2, (sggrp.DblMbr.YMax + sggrp.DblMbr.YMin) / 2)
                    actpts = CADConvertClass.GraphicsBlockToCurveA(sggrp, boxcenter)
                    columntype = CreateDetailElement.NewColumnType_YX(m_doc, m_app, actpts, name.Replace("*", ""), True)
                End If
            End If
        ElseIf typeName = "桩基转化" Then
            ' Piles and foundations use the same profile-based creation. Thickness is written only
            ' when the type has a "厚度" parameter.
            columntype = RevitLibIxreVik.CreateDetailElement.NewDLJCType_YX(m_doc, m_app, actpts, name.Replace("*", ""), True)
            If Not RevitVersionClass.GetElemParameter(columntype, "厚度") Is Nothing Then
                RevitVersionClass.GetElemParameter(columntype, "厚度").Set(mDepth)
            End If
        ElseIf typeName = "独立基础转化" Then
            columntype = RevitLibIxreVik.CreateDetailElement.NewDLJCType_YX(m_doc, m_app, actpts, name.Replace("*", ""), True)
            If Not RevitVersionClass.GetElemParameter(columntype, "厚度") Is Nothing Then
                RevitVersionClass.GetElemParameter(columntype, "厚度").Set(mDepth)
            End If
        End If


        ' The placement angle and point come from the default-outline comparison, so a rotated
        ' source is placed rotated.
        Dim pole_ As Element = GetDrawPoleEle(columntype, insertpt, angle, dl.graphyObj, dl.zBzStr Is Nothing, dl.graphyObj)

        '获得当前类型的中心点及角度信息，借助于Revit的接口输出相关的信息
        If Not pole_ Is Nothing Then
            Dim grapy As GraphicsBlock = Nothing
            Graphics2D.GetGraphy(m_doc, m_app, columntype, grapy)
            AddFailData(dl, insertpt, angle, grapy, columntype, pole_)
            mIsGraphJX = False
            PoleFine.Add(pole_)
            Return True
        End If
        mIsGraphJX = False
        Return False
    End Function


    ''' <summary>
    ''' Groups curves into chains joined end to end, and removes them from the caller's list. For
    ''' example, A (0,0)-(1,0), B (1,0)-(1,1) and C (5,5)-(6,5) give [[A,B],[C]].
    ''' </summary>
    Public Function SortCurves(ByVal detaCurves As List(Of Curve)) As List(Of List(Of Curve))
        '排序后的曲线集
        Dim curvesCol As New List(Of List(Of Curve))
        ' Each pass seeds a new chain with the first remaining curve, so every curve ends up in
        ' exactly one chain.
        While detaCurves.Count > 0

            Dim firstCurve As Curve = detaCurves.Item(0)
            detaCurves.RemoveAt(0)

            Dim newcurvesubCol As New List(Of Curve)
            newcurvesubCol.Add(firstCurve)
            Dim i As Integer = 0
            ' The loop walks the chain as it grows. Each member adds at most one touching curve
            ' (Exit For), and the chain ends when the walk catches up with its length.
            Do Until i > newcurvesubCol.Count - 1
                Dim tmpCurve1 As Curve = newcurvesubCol(i)

                Dim bl As Curve = tmpCurve1
                ' An unbound curve has no endpoints, so the chain stops growing at it. Unbound
                ' candidates are skipped.
                If Not bl.IsBound Then
                    Exit Do
                End If
                Dim minpt1 As XYZ = bl.GetEndPoint(0)
                Dim maxpt1 As XYZ = bl.GetEndPoint(1)

                For j As Integer = 0 To detaCurves.Count - 1
                    Dim tmpCurve2 As Curve = detaCurves(j)
                    Dim bl1 As Curve = tmpCurve2
                    If Not bl1.IsBound Then
                        Continue For
                    End If
                    Dim minpt2 As XYZ = bl1.GetEndPoint(0)
                    Dim maxpt2 As XYZ = bl1.GetEndPoint(1)


                    ' For the seed alone, only its end point (index 1) is matched. Later members
                    ' are matched at both ends.
                    If newcurvesubCol.Count = 1 Then
                        If Not IsSameXYZ(maxpt1, minpt2) AndAlso Not IsSameXYZ(maxpt1, maxpt2) Then
                            Continue For
                        End If
                    Else
                        If Not IsSameXYZ(maxpt1, minpt2) AndAlso Not IsSameXYZ(maxpt1, maxpt2) AndAlso Not IsSameXYZ(minpt1, minpt2) AndAlso Not IsSameXYZ(minpt1, maxpt2) Then
                            Continue For
                        End If
                    End If

                    ' Removing the item at j is fine here because Exit For follows at once, so the
                    ' shifted indices are never used.
                    newcurvesubCol.Add(tmpCurve2)
                    detaCurves.RemoveAt(j)
                    Exit For
                Next
                i += 1
            Loop
            curvesCol.Add(newcurvesubCol)


        End While
        Return curvesCol
    End Function

    ''' <summary>
    ''' Returns a name that is not in typeNames. With num 0 the plain name is tried first, otherwise
    ''' name(num)dimension. For example, {"A","A(1)"} with "A" and num 0 gives "A(2)".
    ''' </summary>
    Public Function ElementTypeDuplicate(ByVal typeNames As List(Of String), ByVal name As String, Optional ByVal num As Integer = 0, Optional dimension As String = "") As String
        Dim newname As String = name
        If num = 0 Then
        Else
            newname = name & "(" & num & ")" & dimension
        End If


        Dim bl As Boolean = True

        ' Recursion tries the next counter and stops at the first free name.
        If typeNames.Contains(newname) Then
            bl = False
            num += 1
            newname = ElementTypeDuplicate(typeNames, name, num, dimension)
        End If

        '若名称没有重复，返回名称
        Return newname

    End Function

    ''' <summary>
    ''' Adds one InspectClass per placed element, even when its error list stays empty. NonNameErr
    ''' is added for types whose name contains "默认", and SizeErr when the type outline does not
    ''' match the source.
    ''' </summary>
    Private Sub AddFailData(ByVal dl As RebarChange.pole, ByVal insertpt As PointDouble, ByVal Angle As Double, ByVal defaultObj As GraphicsBlock, ByVal newType As FamilySymbol, ByVal elem As Element)

        Dim failedEle As InspectClass = Nothing
        Dim IsSame As Boolean = True
        ' With no type outline (the circular path passes Nothing), the size check is skipped and
        ' IsSame stays True.
        If Not defaultObj Is Nothing Then
            ' For variant-placed elements, the source is compared with the 90 variant of the type
            ' outline. Angle and insertpt are ByVal here, so the overwrite stays local.
            If mIsGraphJX Then
                Dim srcMinPt As New PointDouble
                dl.graphyObj.GetBegEndPoint(srcMinPt)
                Dim graphyJX As GraphicsBlock = GetJXObj(defaultObj, 90)
                If IsSameGraphyBlock(graphyJX, dl.graphyObj, srcMinPt, Angle, insertpt) Then
                    IsSame = True
                Else
                    IsSame = False
                End If
            Else
                ' This calls the SameGraphyClass version, not the private IsSameAreaGraphy above.
                ' A shape match also needs an area ratio strictly between 0.9 and 1.1, e.g. 160000
                ' / 150000 ≈ 1.067 passes.
                If SameGraphyClass.IsSameAreaGraphy(defaultObj, dl.graphyObj) Then
                    If defaultObj.CalcArea / dl.graphyObj.CalcArea > 0.9 AndAlso defaultObj.CalcArea / dl.graphyObj.CalcArea < 1.1 Then
                        IsSame = True
                    Else
                        IsSame = False

                    End If
                Else
                    IsSame = False

                End If

            End If

        End If

        ' The record points at the placed element's Id. Unnamed types are found by the "默认" text
        ' in the type name.
        failedEle = New InspectClass
        If newType.Name.Contains("默认") Then
            failedEle.InsId = elem.Id
            failedEle.ErrList.Add(IssueEnum.NonNameErr)
        Else
            failedEle.InsId = elem.Id

        End If
        If Not IsSame AndAlso Not failedEle Is Nothing Then
            failedEle.ErrList.Add(IssueEnum.SizeErr)

        End If

        If Not failedEle Is Nothing Then
            mReFailList.Add(failedEle)
        End If

    End Sub

    ''' <summary>
    ''' Round outlines. The radius and centre come from the bounding box, a "CX圆柱" or "CX圆桩" type is
    ''' created per mode, and it is placed with no rotation and no source outline.
    ''' </summary>
    Private Function DrawCirclePole(ByVal dl As RebarChange.pole) As Boolean

        ' Math.Round uses banker's rounding, so a radius of 249.5 becomes 250 and 250.5 becomes
        ' 250.
        Dim radius As Double = Math.Round(GetRadiusByMbr(dl.graphyObj.DblMbr))

        Dim polybox As New PointDouble
        ' The centre of the bounding box is the placement point.
        polybox = GetOriginPtByMbr(dl.graphyObj.DblMbr)

        Dim name As String

        Dim newrecType As Element = Nothing
        If typeName = "柱转化" Then
            Dim num As Integer = RevitCPUClass.GetFamilyMaxDefaultNum(m_doc, "结构柱", BuiltInCategory.OST_StructuralColumns)
            ' Labelled names use the radius, e.g. "Z1-R250". Unlabelled columns use the diameter,
            ' e.g. "KZ-D500", while piles and foundations use "-R250".
            If Not dl.zBzStr Is Nothing Then
                name = dl.zBzStr.TextStr + "-R" + radius.ToString
            Else
                name = (defaultName & "-D" & radius * 2)

            End If
            name = (beforename & name)

            ' Radius is passed in feet, e.g. 250 mm ≈ 0.820 ft.
            newrecType = CreateDetailElement.NewColumnType_R(m_doc, "CX圆柱", name, radius / 304.8, False)
        ElseIf typeName = "桩基转化" Then
            If Not dl.zBzStr Is Nothing Then
                name = dl.zBzStr.TextStr + "-R" + radius.ToString
            Else
                name = (defaultName & "-R" & radius.ToString)

            End If
            name = (beforename & name)

            ' Piles use the "CX圆桩" family, and the type's "半径" is also set directly to the feet
            ' value.
            newrecType = CreateDetailElement.NewColumnType_R(m_doc, "CX圆桩", name, radius / 304.8, False)
            RevitVersionClass.GetElemParameter(newrecType, "半径").Set(radius / 304.8)
        ElseIf typeName = "独立基础转化" Then

            If Not dl.zBzStr Is Nothing Then
                name = dl.zBzStr.TextStr + "-R" + radius.ToString
            Else
                name = (defaultName & "-R" & radius.ToString)
            End If
            name = (beforename & name)

            ' Foundations reuse the "CX圆柱" family, and mDepth is written to "厚度".
            newrecType = CreateDetailElement.NewColumnType_R(m_doc, "CX圆柱", name, radius / 304.8, False)
            RevitVersionClass.GetElemParameter(newrecType, "厚度").Set(mDepth)
        End If

        ' Angle 0 and a Nothing source outline mean circular poles are never placed as a mirrored
        ' variant.
        Dim CircletPole As Element = GetDrawPoleEle(newrecType, polybox, 0, Nothing, dl.zBzStr Is Nothing, dl.graphyObj)

        '获得当前类型的中心点及角度信息，借助于Revit的接口输出相关的信息
        If Not CircletPole Is Nothing Then
            ' A Nothing outline makes AddFailData skip the size check, so only the unnamed-type
            ' error can be added.
            AddFailData(dl, Nothing, Nothing, Nothing, newrecType, CircletPole)
            mIsGraphJX = False
            PoleFine.Add(CircletPole)
            Return True
        End If
        mIsGraphJX = False
        Return False
    End Function

    ''' <summary>
    ''' Wraps DrawPoleInRevit. A failed placement (including a Nothing type) is logged with the
    ''' source graphic and NonLineErr.
    ''' </summary>
    Private Function GetDrawPoleEle(ByVal columnType As FamilySymbol, ByVal CenterPt As PointDouble,
                         angle As Double, ByVal SrcObj As GraphicsBlock, ByVal isNonName As Boolean, ByVal graphyObj As GraphicsBlock) As Element
        Dim pole As Element = DrawPoleInRevit(columnType, CenterPt, angle, SrcObj, isNonName)

        ' Failures carry the CAD outline in NoUseObj, because no element Id exists for them.
        If pole Is Nothing Then
            Dim nonUseObj As New InspectClass
            nonUseObj.NoUseObj = graphyObj
            nonUseObj.ErrList.Add(IssueEnum.NonLineErr)
            mReFailList.Add(nonUseObj)
        End If

        Return pole

    End Function

    ''' <summary>
    ''' 将polygonInfo2按角度angle平台到点InsertPt
    ''' </summary>
    ''' <param name="columnType"></param>
    ''' <param name="CenterPt"></param>
    ''' <param name="angle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DrawPoleInRevit(ByVal columnType As FamilySymbol, ByVal CenterPt As PointDouble,
                                    angle As Double, ByVal SrcObj As GraphicsBlock, ByVal isNonName As Boolean) As Element
        '存放绘制返回的对象信息Id
        Dim pole As Element
        ' Places one instance of columnType at CenterPt (mm), rotated by angle (degrees), handling
        ' column and non-column modes. Returns Nothing when no type was given, and GetDrawPoleEle
        ' turns that into a failure record.
        If columnType Is Nothing Then
            Return Nothing
        End If
        ' Revit requires a FamilySymbol to be activated before instances of it are placed.
        If Not columnType.IsActive Then
            columnType.Activate()
        End If

        '放置点
        Dim drawPt As XYZ

        Dim Elevation As Double = 0


        ' Degrees to radians with the sign reversed, e.g. 30° becomes about -0.5236 rad.
        Dim SumTheta As Double = -angle / 180 * Math.PI

        pole = Nothing
        ' Columns are placed between level and levelup. The point's Z is the level spacing, or
        ' 3000 mm ≈ 9.84 ft when a level is missing.
        If typeName = "柱转化" Then
            '柱子的放置点为放置标高到顶部标高距离

            If level Is Nothing Or levelup Is Nothing Then
                Elevation = 3000 / 304.8
            Else
                Elevation = levelup.Elevation - level.Elevation
            End If
            '设置柱定位坐标
            drawPt = New XYZ(CenterPt.X / 304.8, CenterPt.Y / 304.8, Elevation)
            ' On a variant match, the column is created unrotated and mirrored about drawPt. The
            ' original is deleted, the newest instance is taken as the mirror copy, and it is
            ' rotated into place.
            Dim poleid As ElementId = Nothing
            If mIsGraphJX Then
                poleid = CreateDetailElement.NewColumn(m_doc, columnType, drawPt, 0, level, levelup, 0, 0, False)
                pole = m_doc.GetElement(poleid)
                MirrorElement(m_doc, pole, drawPt)
                m_doc.Delete(poleid)
                pole = GetJxElement()
                If Not pole Is Nothing Then
                    ComponentFunctionLib.GeometryClass.RotateElement(m_doc, pole, SumTheta, drawPt)
                    poleid = pole.Id
                End If
            Else
                ' Ordinary columns are created with the rotation applied directly.
                poleid = CreateDetailElement.NewColumn(m_doc, columnType, drawPt, SumTheta, level, levelup, 0, 0, False)
                '添加柱几何信息
                If Not poleid Is Nothing Then
                    pole = m_doc.GetElement(poleid)

                End If

            End If


        Else
            '放置点的高度值为0
            drawPt = New XYZ(CenterPt.X / 304.8, CenterPt.Y / 304.8, 0)
            '放置标高到顶部标高距离
            Elevation = 0
            ' The offset string is in metres, e.g. "-1.5" gives -1500 / 304.8 ≈ -4.92 ft before
            ' the base level elevation is subtracted. VB's implicit conversion needs a numeric
            ' string here.
            If Not String.IsNullOrEmpty(mLevelOffset) Then
                Elevation = mLevelOffset * 1000 / 304.8 - level.Elevation
            End If
            ' Below-top placement raises the offset by the type's H1+H2+H3 when any of them
            ' exists, and otherwise by mDepth.
            If Not IsTop Then
                Dim H1Value As Double = 0, H2value As Double = 0, H3value As Double = 0
                Dim hasParams As Boolean = False
                For Each param As Parameter In columnType.Parameters
                    If param.Definition.Name = "H1" Then
                        hasParams = True
                        H1Value = param.AsDouble
                    End If
                    If param.Definition.Name = "H2" Then
                        hasParams = True
                        H2value = param.AsDouble
                    End If
                    If param.Definition.Name = "H3" Then
                        hasParams = True
                        H3value = param.AsDouble
                    End If
                Next
                If hasParams Then
                    Elevation += H1Value + H2value + H3value
                Else
                    Elevation += mDepth
                End If
            End If


            Dim lan As Level = m_doc.ActiveView.GenLevel
            Dim poleid As ElementId = Nothing

            ' Same mirror, delete and rotate sequence as for columns. Level and offset are set
            ' before mirroring so the copy inherits them.
            If mIsGraphJX Then
                poleid = CreateDetailElement.NewDLJC(m_doc, columnType, drawPt, 0, level)
                If Not poleid Is Nothing Then
                    '添加桩基几何信息
                    pole = m_doc.GetElement(poleid)
                    ' The instance is tied to level. The offset is written only when a level
                    ' offset string was given, so the IsTop adjustment above has no effect without
                    ' one.
                    Dim para1 As Parameter = pole.Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM)
                    Dim para2 As Parameter = pole.Parameter(BuiltInParameter.INSTANCE_FREE_HOST_OFFSET_PARAM)
                    If Not para1 Is Nothing Then
                        para1.Set(level.Id)
                    End If
                    If Not para2 Is Nothing AndAlso Not String.IsNullOrEmpty(mLevelOffset) Then
                        para2.Set(Elevation)
                    End If
                    MirrorElement(m_doc, pole, drawPt)
                    m_doc.Delete(poleid)
                    Dim pe As Element = GetJxElement()
                    ComponentFunctionLib.GeometryClass.RotateElement(m_doc, pe, SumTheta, drawPt)
                    pole = pe
                    poleid = pe.Id
                End If
            Else
                ' Ordinary foundation placement is rotated at creation and gets the same level and
                ' offset settings.
                poleid = CreateDetailElement.NewDLJC(m_doc, columnType, drawPt, SumTheta, level)
                If Not poleid Is Nothing Then
                    '添加桩基几何信息
                    pole = m_doc.GetElement(poleid)
                    Dim para1 As Parameter = pole.Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM)
                    Dim para2 As Parameter = pole.Parameter(BuiltInParameter.INSTANCE_FREE_HOST_OFFSET_PARAM)
                    If Not para1 Is Nothing Then
                        para1.Set(level.Id)
                    End If
                    If Not para2 Is Nothing AndAlso Not String.IsNullOrEmpty(mLevelOffset) Then
                        para2.Set(Elevation)
                    End If
                End If

            End If


        End If

        ' A failed placement returns here before any counting or bookkeeping.
        If pole Is Nothing Then
            Return pole
        End If

        ' Pile instances get "最小预埋件" set to 0 and "桩长度" set to mDepth, where those parameters
        ' exist.
        If typeName = "桩基转化" Then

            For Each param As Parameter In pole.Parameters
                If param.Definition.Name = "最小预埋件" Then
                    param.Set(0)
                End If
                If param.Definition.Name = "桩长度" Then
                    param.Set(mDepth)
                End If
            Next
        ElseIf typeName = "柱转化" Then
        End If


        ' Only successful placements reach this point and are counted.
        succeedElemList.Add(pole)

        mConponentSucNum += 1

        Return pole
    End Function

    ''' <summary>
    ''' Returns the family instance with the largest element Id. After MirrorElement this is taken
    ''' to be the mirrored copy, so any other instance created in between would be picked instead.
    ''' </summary>
    Private Function GetJxElement() As Element
        Dim fc As IList(Of Element) = (New FilteredElementCollector(m_doc)).OfClass(GetType(FamilyInstance)).ToElements()
        Dim id As Integer = -1
        ' Linear scan over every FamilyInstance in the document, keeping the highest IntegerValue.
        For i As Integer = 0 To fc.Count - 1
            Dim d As Integer = fc(i).Id.IntegerValue
            If id < d Then
                id = d
            End If
        Next
        Return m_doc.GetElement(New ElementId(id))
    End Function
    ''' <summary>
    ''' Classifies a type by substring. Its name is checked against mSortInfo lists in the order
    ''' "框架柱", "墙柱", "构造柱", and the first match sets that category. All three keys must exist in
    ''' mSortInfo, or the Dictionary indexer throws.
    ''' </summary>
    Private Sub AddProperty(type As Element)

        Dim tp As String = type.Name
        Dim names As String() = mSortInfo("框架柱")
        For Each v As String In names
            If tp.Contains(v) Then
                SetCptTypeProperty(type, "框架柱")
                Return
            End If
        Next

        names = mSortInfo("墙柱")
        For Each v As String In names
            If tp.Contains(v) Then
                SetCptTypeProperty(type, "墙柱")
                Return
            End If
        Next

        names = mSortInfo("构造柱")
        For Each v As String In names
            If tp.Contains(v) Then
                SetCptTypeProperty(type, "构造柱")
                Return
            End If
        Next

    End Sub
    ''' <summary>
    ''' Number of elements placed so far by this instance.
    ''' </summary>
    Public Function GetComponentNum() As Integer
        Return mConponentSucNum
    End Function

    ''' <summary>
    ''' 将线转化为由线构成的闭环块
    ''' </summary>
    ''' <param name="lineobj"></param>
    ''' <param name="unionObj"></param>
    ''' <remarks></remarks>
    Private Sub PoleToUnion(ByVal lineobj As PolyLineBlock, ByRef unionObj As UnionBlock)
        ' Splits a polyline into two-point segments inside a new union. n points give n-1
        ' segments, e.g. a closed 5-point rectangle gives 4.
        unionObj = New UnionBlock
        For i As Integer = 0 To lineobj.ps.Length - 2
            Dim Pss(1) As PointDouble
            Pss(0) = lineobj.ps(i)
            Pss(1) = lineobj.ps(i + 1)
            Dim agl1 As GraphicsBlock = LayerObjectClass.ConstructGraphy(Pss)
            unionObj.data.Add(agl1)
        Next
        ' The union's bounding box is recomputed after the segments are added.
        LayerObjectClass.SetUnionDblMbr(unionObj)
    End Sub

    ''' <summary>
    ''' Builds the name-to-outline dictionary from existing types: column types in "柱转化" mode,
    ''' foundation types otherwise. Types whose bottom edges or outline cannot be read are left out.
    ''' </summary>
    Public Function GetColumnData(ByVal m_doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application) As Dictionary(Of String, List(Of TypePsData))
        Dim dicData As New Dictionary(Of String, List(Of TypePsData))

        Dim colts As IList(Of Element)
        If typeName = "柱转化" Then
            colts = (New FilteredElementCollector(m_doc)).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_StructuralColumns).ToElements()
        Else
            colts = (New FilteredElementCollector(m_doc)).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_StructuralFoundation).ToElements()
        End If


        For Each col1 As FamilySymbol In colts

            ' Types without bottom edges are skipped.
            Dim coles As Microsoft.VisualBasic.Collection = GeometryGraphy.GetBottomEdgeFromInstance(m_doc, app, col1)
            If coles Is Nothing OrElse coles.Count = 0 Then
                Continue For
            End If

            Dim psArr() As PointDouble = Nothing
            ' Count+1 slots: each curve's start point plus the last curve's end point, converted
            ' from feet to millimetres (×304.8).
            ReDim psArr(coles.Count)
            Dim tmpC As Integer = 0
            For Each bl As Curve In coles
                psArr(tmpC) = New PointDouble(bl.GetEndPoint(0).X * 304.8, bl.GetEndPoint(0).Y * 304.8)
                If tmpC = coles.Count - 1 Then
                    psArr(tmpC + 1) = New PointDouble(bl.GetEndPoint(1).X * 304.8, bl.GetEndPoint(1).Y * 304.8)
                End If
                tmpC += 1
            Next

            Dim typePs As New TypePsData
            typePs.id = col1.Id
            typePs.name = col1.Name

            ' The stored outline comes from Graphics2D.GetGraphy through ByRef, and types where it
            ' stays Nothing are dropped.
            Graphics2D.GetGraphy(m_doc, app, col1, typePs.Obj)
            If typePs.Obj Is Nothing Then
                Continue For
            End If

            ' Types with the same name in different families end up in one list under that name.
            Dim dbgraphy_lists As List(Of TypePsData) = Nothing
            If dicData.ContainsKey(typePs.name) Then
                dbgraphy_lists = dicData.Item(typePs.name)
            Else
                dbgraphy_lists = New List(Of TypePsData)
                dicData.Add(typePs.name, dbgraphy_lists)
            End If
            dbgraphy_lists.Add(typePs)
        Next

        Return dicData
    End Function

    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
    End Sub

    ''' <summary>
    ''' Gets a column type from the named families. It returns an existing type with the exact name
    ''' unchanged, or else duplicates the first symbol under the new name and sets "b"/"h" in feet.
    ''' A Nothing or blank name returns Nothing.
    ''' </summary>
    Public Shared Function NewColumnType_JX(ByVal doc As Document, ByVal familyNames As List(Of String), ByVal typeName As String, ByVal B As Double, ByVal H As Double, Optional ByVal bAddSuffix As Boolean = False, Optional ByVal isSameName As Boolean = False) As FamilySymbol
        If typeName Is Nothing Then
            Return Nothing
        End If
        typeName = Trim(typeName)
        If typeName.Length = 0 Then
            Return Nothing
        End If

        Dim families As List(Of Family) = GetFamily(doc, familyNames)
        Dim symbols As New List(Of Element)
        For Each fam As Family In families
            symbols.AddRange(RevitVersionClass.GetFamilySymbols(fam))
        Next

        ' VB Collection keys are case-insensitive, and only the first symbol seen with each name
        ' is kept.
        Dim typeCol As New Collection
        For Each sym As FamilySymbol In symbols
            If Not typeCol.Contains(sym.Name) Then
                If Not typeCol.Contains(sym.Name) Then
                    typeCol.Add(sym, sym.Name)
                End If
            End If
        Next

        Dim propEntity As ExtensibleStorage.Entity = Nothing
        Dim newType As FamilySymbol = Nothing
        If bAddSuffix Then
            RevitCPUClass.ElementTypeDuplicate(typeCol, Nothing, newType, typeName, 1, "")
        Else
            ' An existing type is returned unchanged: its sizes are not overwritten and its stored
            ' property entity is not cleared.
            If typeCol.Contains(typeName) Then
                newType = typeCol(typeName)
                Return newType
            End If
            ' With isSameName True and no exact match, newType stays Nothing and the function
            ' returns Nothing. Callers use this to test for an existing type first.
            If Not isSameName Then
                Dim firstType As FamilySymbol = typeCol(1)
                newType = firstType.Duplicate(typeName)
            End If
        End If

        If newType Is Nothing Then
            Return Nothing
        End If

        ' Width goes to "b" and height to "h", each only when the parameter exists on the type.
        Dim widthParam As Parameter = RevitVersionClass.GetElemParameter(newType, "b")
        If Not widthParam Is Nothing Then
            widthParam.Set(B)
        End If
        Dim heightParam As Parameter = RevitVersionClass.GetElemParameter(newType, "h")
        If Not heightParam Is Nothing Then
            heightParam.Set(H)
        End If
        ' A duplicated type copies the source type's stored property entity, which is cleared
        ' here.
        propEntity = RevitDBOClass.GetPropertyEntity(newType)
        If Not propEntity Is Nothing Then
            RevitDBOClass.ClearProperty(newType)
        End If
        Return newType
    End Function

    ''' <summary>
    ''' Foundation and pile counterpart of NewColumnType_JX with the same reuse, duplicate and clear
    ''' steps. It writes "宽度"/"长度" and does not check for a blank name.
    ''' </summary>
    Public Shared Function NewDLJCType_JX(ByVal doc As Document, ByVal familyNames As List(Of String), ByVal typeName As String, ByVal B As Double, ByVal H As Double, Optional ByVal bAddSuffix As Boolean = False, Optional ByVal isSameName As Boolean = False) As FamilySymbol
        Dim families As List(Of Family) = GetFamily(doc, familyNames)
        Dim symbols As New List(Of Element)
        For Each fam As Family In families
            symbols.AddRange(RevitVersionClass.GetFamilySymbols(fam))
        Next

        Dim typeCol As New Collection
        For Each sym As FamilySymbol In symbols
            If Not typeCol.Contains(sym.Name) Then
                typeCol.Add(sym, sym.Name)
            End If
        Next

        Dim propEntity As ExtensibleStorage.Entity = Nothing
        Dim newType As FamilySymbol = Nothing
        If bAddSuffix Then
            RevitCPUClass.ElementTypeDuplicate(typeCol, Nothing, newType, typeName, 1, "")
        Else
            If typeCol.Contains(typeName) Then
                newType = typeCol(typeName)
                Return newType
            End If
            If Not isSameName Then
                Dim firstType As FamilySymbol = typeCol(1)
                newType = firstType.Duplicate(typeName)
            End If
        End If

        If newType Is Nothing Then
            Return Nothing
        End If

        Dim widthParam As Parameter = RevitVersionClass.GetElemParameter(newType, "宽度")
        If Not widthParam Is Nothing Then
            widthParam.Set(B)
        End If
        Dim lengthParam As Parameter = RevitVersionClass.GetElemParameter(newType, "长度")
        If Not lengthParam Is Nothing Then
            lengthParam.Set(H)
        End If
        propEntity = RevitDBOClass.GetPropertyEntity(newType)
        If Not propEntity Is Nothing Then
            RevitDBOClass.ClearProperty(newType)
        End If
        Return newType
    End Function

    ''' <summary>
    ''' Finds families by name in the document. Only when none of them are loaded does it load each
    ''' named .rfa found next to the executing assembly.
    ''' </summary>
    Public Shared Function GetFamily(ByVal doc As Document, ByVal familyNames As List(Of String)) As List(Of Family)
        Dim families As New List(Of Family)
        Dim collector As New FilteredElementCollector(doc)
        collector.OfClass(GetType(Family))
        Dim elems As IList(Of Element) = collector.ToElements()
        ' Families whose names are in the list are collected, with no duplicates.
        If Not elems Is Nothing AndAlso elems.Count <> 0 Then
            For Each fam As Family In elems
                If familyNames.Contains(fam.Name) AndAlso Not families.Contains(fam) Then
                    families.Add(fam)
                End If
            Next
        End If

        ' Loading is attempted only when no requested family was found, so a partial match loads
        ' nothing more.
        If families.Count = 0 Then
            For Each familyName As String In familyNames
                Dim loadedFamily As Family = Nothing
                ' Path layout: <assembly folder>\RFA\<Revit version number>\<family name>.rfa.
                Dim rfaPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\RFA\" & doc.Application.VersionNumber & "\" & familyName & ".rfa"
                ' Dir returns an empty string when the file is missing, so such names are skipped.
                If Dir(rfaPath, FileAttribute.Normal) = "" Then
                Else
                    doc.LoadFamily(rfaPath, loadedFamily)
                    families.Add(loadedFamily)
                End If
            Next
        End If
        Return families
    End Function
End Class
