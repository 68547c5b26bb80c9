' Turns CAD-recognized girders, both straight ComponentLib.Girder and ComponentLib.ArcGirder, into
' Revit structural framing instances on one level, and records an InspectClass result for each. A
' caller runs InitData, assigns mReFailList (it is never created in this class), then calls
' ChangleGirder. ChangleGirder loads the existing framing types, draws straight girders and then
' arc girders, and finally sets the view range from the highest beam top tracked in viewPlanValue.
' Each straight girder goes through GetAreaGraphyInfo (label sizes, placement line, optional type
' match), then DrawGirderInRevit, which creates or reuses a type, places the beam and calls
' SetBeamOffset. Created ids are grouped by CAD group id and by label name with the size part
' removed, in GirderDataList and GirderGroupIdDic. Sizes arrive in millimeters and are divided by
' 304.8 into Revit's internal feet.
Imports Autodesk.Revit.DB

Public Class GirderChangleClass
    Inherits BaseComponet
    ''' <summary>
    ''' Matches a size pair such as "300x600" inside a framing type name; only x, X or × is accepted
    ''' as the separator.
    ''' </summary>
    Private regularSize As New System.Text.RegularExpressions.Regex("\d+(x|X|×)\d+")
    ''' <summary>
    ''' Filled by GetGirderData with framing types keyed by type name, each entry a Collection of
    ''' TypeGirderData; it is Nothing when loading failed, which turns off type matching in
    ''' GetAreaGraphyInfo.
    ''' </summary>
    Private CPTProCol As New Collection
    ''' <summary>
    ''' Highest elevation in feet seen so far; ChangleGirder seeds it with the storey height and
    ''' DrawGirderInRevit only ever raises it.
    ''' </summary>
    Dim viewPlanValue As Double = Double.MinValue
    ''' <summary>
    ''' Count of beam instances created; InitData does not reset it, so it accumulates over repeated
    ''' runs on one object.
    ''' </summary>
    Private mConponentSucNum As Integer

    Private mSortInfo As Dictionary(Of String, String())
    '部分失败的构件
    Private mDataCol As New Collection
    Dim m_TypeRuleCol As New Collection
    Dim succeedElemList As New List(Of Element)
    ''' <summary>
    ''' Inclusive width range in millimeters. Straight girders outside it are skipped without any
    ''' inspect entry; arc girders are not filtered.
    ''' </summary>
    Public minWidth As Integer
    Public maxWidth As Integer
    Dim mLevelOffset As String
    ''' <summary>
    ''' Prefix added to the names of sized girders, in JCL mode only.
    ''' </summary>
    Public beforeNameStr As String = ""
    ''' <summary>
    ''' Selects JCL mode, which changes the beam family, host level, offset handling and view range.
    ''' </summary>
    Private isJCL As Boolean = False
    ''' <summary>
    ''' Maps a CAD group id to the Revit element ids created for that group, in creation order.
    ''' </summary>
    Private GirderGroupIdDic As New Dictionary(Of Integer, List(Of Integer))
    Private GirderDataList As New List(Of GirderDataClass)

    ''' <summary>
    ''' 图纸失败列表
    ''' </summary>
    Public mReFailList As List(Of InspectClass)
    ''' <summary>
    ''' Level the girders belong to. Its elevation sets the z of every placement curve, and outside
    ''' JCL mode the beams are hosted on the level above it.
    ''' </summary>
    Public UsedLevel As Level = Nothing

    ''' <summary>
    ''' Must run before ChangleGirder. It clears only the created-element list; GirderDataList,
    ''' GirderGroupIdDic and the success count keep earlier results.
    ''' </summary>
    Public Sub InitData(levelOffset As String, plevel As Level, isJCL As Boolean)
        mLevelOffset = levelOffset
        UsedLevel = plevel
        Me.isJCL = isJCL
        succeedElemList = New List(Of Element)
    End Sub

    '转化梁函数
    Public Function ChangleGirder(Linelastcol As List(Of ComponentLib.Girder), noSizeLinecol As List(Of ComponentLib.Girder), arclastcol As List(Of ComponentLib.ArcGirder), NosizeArcCol As List(Of ComponentLib.ArcGirder), isChangleNosize As Boolean,
                                  data As Dictionary(Of String, String())) As List(Of Element)
        ' The storey height is the gap to the next level. If either level is missing it falls back
        ' to 3000 mm, i.e. 3000 / 304.8 ≈ 9.84 ft.
        Dim Level2 As Level = RevitCPUClass.GetNextFloorLevel(PubModule.m_doc, UsedLevel)
        Dim viewPlanValue As Double
        If UsedLevel Is Nothing OrElse Level2 Is Nothing Then
            viewPlanValue = 3000 / 304.8
        Else
            viewPlanValue = Level2.Elevation - UsedLevel.Elevation
        End If
        Me.viewPlanValue = viewPlanValue
        CPTProCol = GetGirderData()
        mSortInfo = data
        '转换Line梁函数
        DrawtoLineGirder(Linelastcol, True)
        DrawtoArcGirder(arclastcol, True)
        If isChangleNosize Then
            DrawtoLineGirder(noSizeLinecol, False)
            DrawtoArcGirder(NosizeArcCol, False)
        End If
        ' Runs after all beams so the tracked viewPlanValue is final. JCL mode passes fixed 2100
        ' mm and -3000 mm values for the last two arguments instead.
        If Not isJCL Then
            RevitCPUClass.SetViewPlanAndDepthPlane(4, Me.viewPlanValue, Me.viewPlanValue, 0)
        Else
            RevitCPUClass.SetViewPlanAndDepthPlane(4, Me.viewPlanValue, 2100 / 304.8, -3000 / 304.8)
        End If
        Return succeedElemList
    End Function

    ''' <summary>
    ''' 获取所有梁类型
    ''' </summary>
    Private Function GetGirderData() As Collection
        ' Any exception returns Nothing instead of a partial collection.
        Try
            Dim collector As New FilteredElementCollector(PubModule.m_doc)
            collector.OfCategory(BuiltInCategory.OST_StructuralFraming).OfClass(GetType(FamilySymbol))
            Dim WindList As List(Of Element) = CType(collector.ToElements, List(Of Element))
            Dim girderCol As New Collection, girdDymbolCol As New Collection
            For i As Integer = 0 To WindList.Count - 1
                Dim girderInfo As New TypeGirderData
                Dim name As String = WindList(i).Name
                girderInfo.name = name
                ' Example: "KL 300x600" matches "300x600", giving width 300 and height 600. Names
                ' without a size pair are skipped.
                If (regularSize.IsMatch(name) = False) Then Continue For
                Dim reValue As String = regularSize.Match(name).Value
                reValue = reValue.Replace("x", "×").Replace("*", "×").Replace("X", "×")
                Dim sizeArray As String() = reValue.Split("×"c)

                If IsNumeric(sizeArray(0)) Then
                    girderInfo.width = CInt(sizeArray(0))
                Else
                    Continue For
                End If
                If sizeArray.Length > 1 AndAlso IsNumeric(sizeArray(1)) Then
                    ' A type whose second number is 10 is skipped. Height 10 is the value the
                    ' girder code treats as a missing height, so such types are never candidates
                    ' in GetAreaGraphyInfo's lookup.
                    If CInt(sizeArray(1)) <> 10 Then
                        girderInfo.Height = CInt(sizeArray(1))
                    Else
                        Continue For
                    End If
                Else
                    Continue For
                End If
                girderInfo.id = WindList(i).Id

                ' Types with the same name share one inner Collection; VB Collection keys compare
                ' case-insensitively.
                Dim key As String = name
                If Not girderCol.Contains(key) Then
                    girdDymbolCol = New Collection
                    girderCol.Add(girdDymbolCol, key)
                Else
                    girdDymbolCol = DirectCast(girderCol.Item(key), Collection)
                End If
                girdDymbolCol.Add(girderInfo)
            Next
            Return girderCol
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Fills the outputs for one straight girder from its label and builds its placement line. When
    ''' the height is unknown, it tries to borrow width, height, name and symbol from an existing
    ''' framing type; reName and type stay untouched when no type matches.
    ''' </summary>
    Private Sub GetAreaGraphyInfo(girder As ComponentLib.Girder, ByRef GirderPsCol As Collection, ByRef reName As String, ByRef Width As Integer, ByRef Height As Integer, ByRef type As FamilySymbol)
        '获取梁CAD标注信息
        Dim Lbz As ComponentLib.Lbz = girder.lbz
        Dim name As String = Lbz.name
        Width = Lbz.width
        Height = Lbz.higth
        ' A label height of 1 is folded into 10, so one value marks a missing height everywhere
        ' below.
        If Height = 1 Then
            Height = 10
        End If
        GetGirderPsCol(girder, GirderPsCol)
        '接处理梁35X60
        If CPTProCol IsNot Nothing AndAlso Height = 10 Then
            Dim checkName As String = name.ToUpper()
            Dim peek As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("[A-Za-z0-9]")

            For k = 1 To CPTProCol.Count
                Dim girderObjCol = CPTProCol.Item(k)
                Dim girderCol As Collection = DirectCast(girderObjCol, Collection)
                For i As Integer = 1 To girderCol.Count
                    Dim girderElement As Element = PubModule.m_doc.GetElement(CType(girderCol(i), TypeGirderData).id)
                    Dim girderEleWidth As Integer = CType(girderCol(i), TypeGirderData).width
                    If (Math.Abs(girderEleWidth - Lbz.width) > 2) Then Continue For

                    Dim ruleGirderName As String = girderElement.Name.ToUpper()
                    If ruleGirderName.Contains(checkName) Then
                        Dim index As Integer = ruleGirderName.IndexOf(checkName)
                        Dim destIndex As Integer = index + checkName.Length
                        If ruleGirderName.Length = destIndex Then
                            Width = girderEleWidth
                            Height = CType(girderCol(i), TypeGirderData).Height
                            reName = girderElement.Name
                            type = CType(girderElement, FamilySymbol)
                            ' Exit For leaves only the inner loop. The check after that loop stops
                            ' the outer loop once a name was found, which relies on reName coming
                            ' in empty.
                            Exit For
                        Else
                            Dim reValue As String = ruleGirderName(destIndex)
                            If (peek.IsMatch(reValue)) Then Continue For
                            Width = girderEleWidth
                            Height = CType(girderCol(i), TypeGirderData).Height
                            reName = girderElement.Name
                            type = CType(girderElement, FamilySymbol)
                            Exit For
                        End If
                    End If
                Next
                If Not String.IsNullOrEmpty(reName) Then Exit For
            Next
        End If
    End Sub
    '转化Line梁函数
    Private Function DrawtoLineGirder(lastcol As List(Of ComponentLib.Girder), ByVal existName As Boolean) As Boolean
        Dim i As Integer = 0
        Dim existNameList As New List(Of String)
        While i <= lastcol.Count - 1
            Dim girder As ComponentLib.Girder = lastcol(i)
            Dim GirderPsCol As Collection = Nothing '梁定位线集合
            Dim newNameStr As String = ""    '获得梁名称
            ' Both edge line lists must have entries, because GetGirderPsCol reads their first and
            ' last items.
            If girder.llist0.Count = 0 OrElse girder.llist1.Count = 0 Then
                i += 1
                Continue While
            End If
            Dim firstElemnt As FamilySymbol = Nothing
            Dim width As Integer
            Dim height As Integer
            GetAreaGraphyInfo(girder, GirderPsCol, newNameStr, width, height, firstElemnt)
            ' Without a matched type, the name becomes the label name plus the spans in
            ' parentheses, e.g. "KL1" with spans "3" gives "KL1(3)".
            If String.IsNullOrEmpty(newNameStr) Then
                newNameStr = girder.lbz.name
                If Not String.IsNullOrEmpty(girder.lbz.SpansStr) Then
                    newNameStr = newNameStr + "(" + girder.lbz.SpansStr + ")"
                End If
            End If
            If isJCL AndAlso existName Then
                newNameStr = beforeNameStr + newNameStr
            End If
            ' Checked after the type lookup, so a matched type's width is the one compared.
            If width < minWidth OrElse width > maxWidth Then
                i += 1
                Continue While
            End If
            ' An exception for one girder is recorded as NotChangeErr, and the loop moves on to the next girder.
            Try
                Dim girderid As ElementId = DrawGirderInRevit(GirderPsCol, newNameStr, width, height, girder.lbz.offsetValue, firstElemnt)
                If girderid IsNot Nothing Then
                    If existName Then
                        AddGirderInsData(girder, girderid)
                    End If
                    ' A named girder with a known height gets an entry with no errors. Otherwise
                    ' NonNameErr and/or HeightErr are listed against the created id.
                    If girder.lbz.NonName = False AndAlso height <> 10 Then
                        Dim changlesuccessfully As New InspectClass
                        changlesuccessfully.InsId = girderid
                        mReFailList.Add(changlesuccessfully)
                    Else
                        Dim changleError As New InspectClass
                        If girder.lbz.NonName = True Then
                            changleError.ErrList.Add(IssueEnum.NonNameErr)
                        End If
                        If height = 10 Then
                            changleError.ErrList.Add(IssueEnum.HeightErr)
                        End If
                        changleError.InsId = girderid
                        mReFailList.Add(changleError)
                    End If
                Else
                    Dim notChangle As New InspectClass
                    Dim girderObj As CadLib.GraphicsBlock = RebarChange.CADCommGraphyClass.GetAreaObj(CType(GirderPsCol(1), CadLib.GraphicsBlock), CInt(width / 2))
                    notChangle.ErrList.Add(IssueEnum.NotChangeErr)
                    notChangle.NoUseObj = girderObj
                    mReFailList.Add(notChangle)
                End If
            Catch ex As Exception
                Dim notChangle As New InspectClass
                notChangle.ErrList.Add(IssueEnum.NotChangeErr)
                mReFailList.Add(notChangle)
            End Try
            i += 1
        End While

        Return True
    End Function
    ''' <summary>
    ''' Links a created element to its CAD girder. The element's integer id is written back to the
    ''' girder. The id then joins the GirderDataList record that has the same group id and the same
    ''' name once PublicMethod.regexSize matches are removed, or starts a new record. Anything that
    ''' is not a Girder is cast as an ArcGirder.
    ''' </summary>
    Private Sub AddGirderInsData(beam As RebarChange.Beam, elementid As ElementId)
        Dim GirderData As New GirderDataClass
        If TypeOf beam Is ComponentLib.Girder Then
            Dim girder As ComponentLib.Girder = CType(beam, ComponentLib.Girder)
            ' Must come before AddGirderData, which keys the support dictionaries by this id.
            girder.id = elementid.IntegerValue
            Dim isSameId As Boolean = False
            For Each mygirder In GirderDataList
                Dim name As String = PublicMethod.regexSize.Replace(mygirder.Name, "")
                Dim beamname As String = PublicMethod.regexSize.Replace(girder.lbz.name, "")
                If mygirder.GroupId <> girder.groupId OrElse name <> beamname Then Continue For
                mygirder.GirderIdList.Add(elementid.IntegerValue)
                AddGirderData(mygirder, girder)
                isSameId = True
                Exit For
            Next

            If isSameId = False Then
                GirderData.GirderIdList.Add(elementid.IntegerValue)
                AddGirderData(GirderData, girder)
                GirderData.GroupId = girder.groupId
                GirderDataList.Add(GirderData)

            End If

            '获取梁组
            Dim girderIdList As List(Of Integer) = Nothing

            If GirderGroupIdDic.TryGetValue(girder.groupId, girderIdList) Then
                girderIdList.Add(girder.id)
            Else
                girderIdList = New List(Of Integer)
                girderIdList.Add(girder.id)
                GirderGroupIdDic.Add(girder.groupId, girderIdList)
            End If

        Else
            Dim arcGirder As ComponentLib.ArcGirder = CType(beam, ComponentLib.ArcGirder)
            arcGirder.id = elementid.IntegerValue
            Dim isSameId As Boolean = False
            For Each mygirder In GirderDataList
                Dim name As String = PublicMethod.regexSize.Replace(mygirder.Name, "")
                Dim beamname As String = PublicMethod.regexSize.Replace(arcGirder.lbz.name, "")
                If mygirder.GroupId <> arcGirder.groupId OrElse name <> beamname Then Continue For
                mygirder.GirderIdList.Add(elementid.IntegerValue)
                AddGirderData(mygirder, arcGirder)
                isSameId = True
                Exit For
            Next

            If isSameId = False Then
                GirderData.GirderIdList.Add(elementid.IntegerValue)
                AddGirderData(GirderData, arcGirder)
                GirderData.GroupId = arcGirder.groupId
                GirderDataList.Add(GirderData)
            End If


            '获取梁组
            Dim girderIdList As List(Of Integer) = Nothing

            If GirderGroupIdDic.TryGetValue(arcGirder.groupId, girderIdList) Then
                girderIdList.Add(arcGirder.id)
            Else
                girderIdList = New List(Of Integer)
                girderIdList.Add(arcGirder.id)
                GirderGroupIdDic.Add(arcGirder.groupId, girderIdList)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Records one girder's supports under its id. Supports with TypeID up to 2 contribute their
    ''' SupportID, the others their groupId, each list without duplicates. Name is overwritten by
    ''' the latest girder's label name. Dictionary.Add throws if the same girder id is recorded
    ''' twice.
    ''' </summary>
    Private Sub AddGirderData(ByRef girderDataClass As GirderDataClass, beam As RebarChange.Beam)
        If TypeOf beam Is ComponentLib.Girder Then
            Dim mygirder As ComponentLib.Girder = CType(beam, ComponentLib.Girder)
            girderDataClass.Name = mygirder.lbz.name
            Dim supportIdList As New List(Of Integer)
            Dim GirderSupportIdList As New List(Of Integer)
            For Each support In mygirder.SupportList
                If support.TypeID <= 2 Then
                    If supportIdList.Contains(support.SupportID) = False Then
                        supportIdList.Add(support.SupportID)
                    End If
                Else
                    If GirderSupportIdList.Contains(support.groupId) = False Then
                        GirderSupportIdList.Add(support.groupId)
                    End If
                End If
            Next
            girderDataClass.SupportIdDic.Add(mygirder.id, supportIdList)
            girderDataClass.GirderSupportIdDic.Add(mygirder.id, GirderSupportIdList)
        ElseIf TypeOf beam Is ComponentLib.ArcGirder Then
            Dim myGirder As ComponentLib.ArcGirder = CType(beam, ComponentLib.ArcGirder)
            girderDataClass.Name = myGirder.lbz.name
            Dim supportIdList As New List(Of Integer)
            Dim GirderSupportIdList As New List(Of Integer)
            For Each support In myGirder.SupportList
                If support.TypeID <= 2 Then
                    If supportIdList.Contains(support.SupportID) = False Then
                        supportIdList.Add(support.SupportID)
                    End If
                Else
                    If GirderSupportIdList.Contains(support.groupId) = False Then
                        GirderSupportIdList.Add(support.groupId)
                    End If
                End If
            Next
            girderDataClass.SupportIdDic.Add(myGirder.id, supportIdList)
            girderDataClass.GirderSupportIdDic.Add(myGirder.id, GirderSupportIdList)
        End If
    End Sub

    '转化ARCLine梁函数 lastcol:ARCLine梁集合
    Private Function DrawtoArcGirder(lastcol As List(Of ComponentLib.ArcGirder), ByVal existName As Boolean) As Boolean
        Dim i As Integer = 0
        Dim existNameList As New List(Of String)
        ' Arc counterpart of the straight-girder loop, with no width filter, no type matching and
        ' no Try block, so exceptions propagate to ChangleGirder.
        While i <= lastcol.Count - 1
            Dim girder As ComponentLib.ArcGirder = lastcol(i)
            Dim GirderPsCol As New Collection '梁定位线集合
            Dim newNameStr As String = girder.lbz.name    '获得梁名称
            ' Only Nothing is tested here, so an empty SpansStr still appends "()".
            If newNameStr Is Nothing Then newNameStr = "默认"
            If girder.lbz.SpansStr IsNot Nothing Then
                newNameStr = newNameStr + "(" + girder.lbz.SpansStr + ")"
            End If
            If isJCL AndAlso existName Then
                newNameStr = beforeNameStr + newNameStr
            End If
            Dim width As Integer = girder.lbz.width '获得梁宽度
            Dim height As Integer = girder.lbz.higth '获得梁高度
            If height = 1 Then height = 10
            ' The arc's angles stay in degrees until DrawGirderInRevit converts them.
            Dim arcPs As New Func.ArcShape
            arcPs.EndAngle = girder.endAng
            arcPs.StartAngle = girder.startang
            arcPs.Radius = girder.radius
            arcPs.OriginPt = girder.originpt
            GirderPsCol.Add(arcPs)
            ' Passing Nothing as the type makes DrawGirderInRevit always go through NewBeamType.
            Dim girderid As ElementId = DrawGirderInRevit(GirderPsCol, newNameStr, width, height, girder.lbz.offsetValue, Nothing)
            If girderid IsNot Nothing Then
                If existName Then
                    AddGirderInsData(girder, girderid)
                End If
                If girder.lbz.NonName = False AndAlso height <> 10 Then
                    Dim changlesuccessfully As New InspectClass
                    changlesuccessfully.InsId = girderid
                    mReFailList.Add(changlesuccessfully)
                Else
                    Dim changleError As New InspectClass
                    If girder.lbz.NonName = True Then
                        changleError.ErrList.Add(IssueEnum.NonNameErr)
                    End If
                    If height = 10 Then
                        changleError.ErrList.Add(IssueEnum.HeightErr)
                    End If
                    changleError.InsId = girderid
                    mReFailList.Add(changleError)
                End If
            Else
                Dim notChangle As New InspectClass
                Dim girderObj As CadLib.GraphicsBlock = RebarChange.CADCommGraphyClass.GetAreaObj(CType(GirderPsCol(1), CadLib.GraphicsBlock), CInt(width / 2))
                notChangle.ErrList.Add(IssueEnum.NotChangeErr)
                notChangle.NoUseObj = girderObj
                mReFailList.Add(notChangle)
            End If
            i += 1
        End While
    End Function

    ''' <summary>
    ''' Places one beam per shape in GirderPsCol and returns the id from the last shape, or Nothing
    ''' if that one failed. With one shape per girder, that is the girder's beam.
    ''' </summary>
    Private Function DrawGirderInRevit(GirderPsCol As Collection, Name As String, Width As Integer, Height As Integer,
                                        offsetValue As String, ByVal type As FamilySymbol) As ElementId
        If GirderPsCol Is Nothing Then Return Nothing
        '找梁类型图元
        If Not isJCL Then
            If type Is Nothing Then
                type = ComponentFunctionLib.GeometryClass.NewBeamType(PubModule.m_doc, "CX矩形梁", Name, Width / 304.8, Height / 304.8, False)
            End If
        Else
            If type Is Nothing Then
                type = ComponentFunctionLib.GeometryClass.NewBeamType(PubModule.m_doc, "CX基础梁", Name, Width / 304.8, Height / 304.8, False)
            End If
            If type Is Nothing Then Return Nothing
        End If

        Dim elevation As Double = UsedLevel.Elevation
        Dim girderElementid As ElementId = Nothing '构件ElementId
        For Each value In GirderPsCol
            Dim crv As Curve = Nothing
            If TypeOf value Is Func.LineShape Then '获得直线
                Dim pt1 As CadLib.PointDouble = CType(value, Func.LineShape).Pt1
                Dim pt2 As CadLib.PointDouble = CType(value, Func.LineShape).pt2
                Dim pst1 As New XYZ(pt1.X / 304.8, pt1.Y / 304.8, elevation)
                Dim pst2 As New XYZ(pt2.X / 304.8, pt2.Y / 304.8, elevation)
                crv = Line.CreateBound(pst1, pst2)
            ElseIf TypeOf value Is Func.ArcShape Then '获得圆弧
                Dim newArc As Func.ArcShape = CType(value, Func.ArcShape)
                Dim tempOriginPt As CadLib.PointDouble = newArc.OriginPt
                Dim originPt As New XYZ(newArc.OriginPt.X / 304.8, newArc.OriginPt.Y / 304.8, elevation)
                Dim Radius As Double = newArc.Radius / 304.8
                ' Degrees to radians; e.g. 0° to 90° gives 0 to π/2, swept counterclockwise in the
                ' plane of BasisX and BasisY.
                Dim BegAng As Double = newArc.StartAngle / 180 * Math.PI
                Dim EndAng As Double = newArc.EndAngle / 180 * Math.PI
                crv = Arc.Create(originPt, Radius, BegAng, EndAng, XYZ.BasisX, XYZ.BasisY)
            End If
            ' Revit requires a symbol to be active before an instance of it is placed.
            If type.IsActive = False Then
                type.Activate()
            End If
            Dim offsetLevel As String = Nothing
            Dim hostLevel As Level = UsedLevel
            ' Outside JCL mode the beam is hosted on the next level up, and no beam is made if
            ' there is none.
            If Not isJCL Then
                hostLevel = RevitCPUClass.GetNextFloorLevel(PubModule.m_doc, UsedLevel)
                If hostLevel Is Nothing Then Return Nothing
            End If
            '创建梁图元
            girderElementid = RevitLibIxreVik.CreateDetailElement.NewBeam(PubModule.m_doc, type, crv, hostLevel)

            If girderElementid IsNot Nothing Then
                succeedElemList.Add(PubModule.m_doc.GetElement(girderElementid))
                offsetLevel = SetBeamOffset(offsetValue, hostLevel, crv, girderElementid)
                mConponentSucNum += 1
                ' offsetLevel is in millimeters, e.g. "-50" with elevation 0 gives -50/304.8 ≈
                ' -0.164 ft. viewPlanValue only moves up.
                If Not String.IsNullOrEmpty(offsetLevel) AndAlso elevation + CDbl(offsetLevel) / 304.8 > viewPlanValue Then
                    viewPlanValue = elevation + CDbl(offsetLevel) / 304.8
                ElseIf elevation > viewPlanValue Then
                    viewPlanValue = elevation
                End If
            End If

        Next
        Return girderElementid
    End Function
    ''' <summary>
    ''' Sets the start and end level offsets of a placed beam and returns the offset in millimeters
    ''' as text, or Nothing when offsetValue gave none. Outside JCL mode both offsets start at 0. In
    ''' JCL mode, mLevelOffset is read as meters, turned into feet relative to the host level and
    ''' added to the current offsets; e.g. "-1.5" on a level at 0 adds -1500/304.8 ≈ -4.92 ft.
    ''' </summary>
    Private Function SetBeamOffset(ByVal offsetValue As String, ByVal level As Level, ByVal curve As Curve, ByVal id As ElementId) As String
        Dim instance As FamilyInstance = CType(PubModule.m_doc.GetElement(id), FamilyInstance)
        Dim offsetLevel As String = Nothing
        If Not isJCL Then
            RevitLibIxreVik.RevitVersionClass.GetElemParameter(instance, "起点标高偏移").Set(0)
            RevitLibIxreVik.RevitVersionClass.GetElemParameter(instance, "终点标高偏移").Set(0)
        Else
            Dim underLevelValue As Double = 0.0
            '单独使用标高偏移文字信息
            If Not String.IsNullOrEmpty(mLevelOffset) Then
                underLevelValue = CDbl(mLevelOffset) * 1000 / 304.8 - level.Elevation
            End If
            If Not String.IsNullOrEmpty(mLevelOffset) Then
                RevitLibIxreVik.RevitVersionClass.GetElemParameter(instance, "起点标高偏移").Set(underLevelValue + RevitLibIxreVik.RevitVersionClass.GetElemParameter(instance, "起点标高偏移").AsDouble())
                RevitLibIxreVik.RevitVersionClass.GetElemParameter(instance, "终点标高偏移").Set(underLevelValue + RevitLibIxreVik.RevitVersionClass.GetElemParameter(instance, "终点标高偏移").AsDouble())
            End If
        End If
        ' Text naming the beam top elevation is read as an absolute height in meters and made
        ' relative to the host level. Example: "梁顶标高-0.050" gives -50 mm, and with the level at
        ' 3000 mm both offsets become -3050. This branch and the next replace any offset set
        ' above; text containing ± is ignored.
        If Not String.IsNullOrEmpty(offsetValue) AndAlso Not offsetValue.Contains("±") AndAlso (offsetValue.Contains("梁面标高") OrElse offsetValue.Contains("梁顶标高")) Then
            Dim reLevel As New System.Text.RegularExpressions.Regex("(\-?\d+(\.\d+)?)")
            offsetLevel = reLevel.Match(offsetValue).Value
            If Not String.IsNullOrEmpty(offsetLevel) Then
                offsetLevel = (CDbl(offsetLevel) * 1000).ToString()
                ' SetValueString parses the text in the parameter's display units.
                RevitLibIxreVik.RevitVersionClass.GetElemParameter(instance, "起点标高偏移").SetValueString(((CDbl(offsetLevel) - level.Elevation * 304.8)).ToString())
                RevitLibIxreVik.RevitVersionClass.GetElemParameter(instance, "终点标高偏移").SetValueString(((CDbl(offsetLevel) - level.Elevation * 304.8)).ToString())
            End If
        ElseIf offsetValue IsNot Nothing AndAlso Not offsetValue.Contains("±") AndAlso offsetValue.Contains(".") AndAlso IsNumeric(offsetValue) AndAlso CDbl(offsetValue) < 100 Then     '偏移信息单位为m时，改变单位为mm
            ' A plain number with a decimal point below 100 is read as a relative offset in
            ' meters, e.g. "-0.05" becomes -50 mm.
            Dim reLevel2 As New System.Text.RegularExpressions.Regex("(\-?\d+(\.\d+)?)")
            offsetLevel = reLevel2.Match(offsetValue).Value
            offsetLevel = (CDbl(offsetLevel) * 1000).ToString()
            RevitLibIxreVik.RevitVersionClass.GetElemParameter(instance, "起点标高偏移").SetValueString(CDbl(offsetLevel).ToString())
            RevitLibIxreVik.RevitVersionClass.GetElemParameter(instance, "终点标高偏移").SetValueString(CDbl(offsetLevel).ToString())
        End If
        Return offsetLevel
    End Function
    ''' <summary>
    ''' Builds the single placement line of a straight girder. It uses the center line's end points
    ''' when one exists, otherwise a line derived from the outer ends of the two sorted edge line
    ''' lists.
    ''' </summary>
    Private Sub GetGirderPsCol(girder As ComponentLib.Girder, ByRef GirderPsCol As Collection)
        GirderPsCol = New Collection
        If girder.CenterLine Is Nothing Then
            Dim j As Integer = 0
            Dim k As Integer = 0
            Dim valueCol As New Collection '梁图元集合
            ComponentLib.OrderClass.GirderLineSort(girder.llist0) '找出梁定位线上的点并排序
            ComponentLib.OrderClass.GirderLineSort(girder.llist1)
            ' outpts(0) and (1) are the first and last points of llist0, and outpts(2) and (3)
            ' those of llist1. After MoveByCross with half the width and PtOrder, outpts(0) to
            ' outpts(3) becomes the line.
            Dim outpts(3) As CadLib.PointDouble
            outpts(0) = CType(girder.llist0(0), RebarChange.PublicClass.GirderLineShape).Pt1
            outpts(1) = CType(girder.llist0(girder.llist0.Count - 1), RebarChange.PublicClass.GirderLineShape).pt2
            outpts(2) = CType(girder.llist1(0), RebarChange.PublicClass.GirderLineShape).Pt1
            outpts(3) = CType(girder.llist1(girder.llist1.Count - 1), RebarChange.PublicClass.GirderLineShape).pt2
            Dim width As Double = girder.lbz.width
            GraphicsMathLib.ComponentMath.MoveByCross(outpts(0), outpts(1), CInt(width / 2), outpts(2))
            GraphicsMathLib.ComponentMath.MoveByCross(outpts(2), outpts(3), CInt(width / 2), outpts(0))
            ComponentLib.OrderClass.PtOrder(outpts, 2)
            Dim lineObj As New Func.LineShape
            lineObj.Pt1 = outpts(0)
            lineObj.pt2 = outpts(3)
            GirderPsCol.Add(lineObj)
        Else
            Dim beg As CadLib.PointDouble = Nothing
            Dim [end] As CadLib.PointDouble = Nothing
            girder.CenterLine.GetBegEndPoint(beg, [end])
            Dim lineObj As New Func.LineShape
            lineObj.Pt1 = beg
            lineObj.pt2 = [end]
            GirderPsCol.Add(lineObj)
        End If
    End Sub

    ''' <summary>
    ''' 获取构件数量(成功)
    ''' </summary>
    Public Function GetComponentNum() As Integer
        Return mConponentSucNum
    End Function

    ''' <summary>
    ''' 获取失败构件
    ''' </summary>
    Public Function GetComponentFailEle() As Collection
        Return mDataCol
    End Function

    ''' <summary>
    ''' Hands back references to the live list and dictionary, not copies, so later runs on this
    ''' object still change what the caller holds.
    ''' </summary>
    Public Sub GetComponentGirderIds(ByRef newGirderDataList As List(Of GirderDataClass), ByRef newGirderGroupIdDic As Dictionary(Of Integer, List(Of Integer)))
        newGirderDataList = GirderDataList
        newGirderGroupIdDic = GirderGroupIdDic
    End Sub
End Class

''' <summary>
''' One framing type found by GetGirderData: its element id, its name, and the width and height in
''' millimeters parsed from that name.
''' </summary>
Public Class TypeGirderData
    Public id As ElementId = Nothing
    Public name As String = ""
    Public width As Integer
    Public Height As Integer
End Class
Public Class GirderDataInfo
    Public name As String = ""
    Public width As Integer
    Public Height As Integer
End Class
