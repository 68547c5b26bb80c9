' Sorts the columns that cross the current wall's elevation range into three outcomes: a clipped
' plan length added to the returned total, an overlap volume added to poleVol, or height slices
' recorded in colGZZMYCParam. Each column's top and bottom levels and its plan area graphic come
' from ElevationLib. BaseGraphy.IsCross filters the columns by elevation and fills the overlap
' value that is later compared with the wall height and passed to GetOverlayVolume. Columns that
' Judgement.IsGZZMYC accepts are cut into alternating slices built from their type parameters, and
' those whose sizes cannot be read are listed in colGZZMYC. poleVol, colGZZMYC and colGZZMYCParam
' are reset at entry, and colPoleAreaObj is reset only when there are columns to process. PoleObjs
' and col3DCheckId are appended to, so col3DCheckId must arrive as a usable collection.
Imports System.Windows
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports Graphics2DLib
Imports GraphicsMathLib
Imports RevitLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    '墙立面最高
    '墙立面最低


    Private Function CalcPoleLen(ByVal colCrossPole As Collection, _
                                        ByVal cutObj As GraphicsBlock, ByVal zply As Double, ByVal isUltra As Boolean, _
                                        ByRef PoleObjs() As GraphicsBlock, ByRef poleVol As Double, _
                                        ByRef colPoleAreaObj As Collection, ByRef colGZZMYC As Collection, ByRef colGZZMYCParam As Collection, _
                                        ByRef col3DCheckId As Collection) As Double
        Dim elem As Element
        ' Running total of clipped plan lengths that is returned at the end. It grows only for
        ' non-GZZ columns that have no cut lines to test against or that span the full wall
        ' height.
        Dim len As Double = 0.0#
        poleVol = 0.0#
        ' colSubVolPole is a class field rebuilt on each call. It ends up holding the ids of the
        ' columns whose overlap went into poleVol.
        colSubVolPole = New Collection
        colGZZMYC = New Collection
        colGZZMYCParam = New Collection
        ' With no columns the function returns Nothing, which for a Double is 0. This happens
        ' before colPoleAreaObj is replaced, so the caller's collection is left as it was passed.
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then Return Nothing
        colPoleAreaObj = New Collection
        '剪切范围
        Dim cutObjs() As GraphicsBlock
        ' Lines parallel to the wall at offset zply. Each overlapping column is later tested
        ' against every one of them. When this yields no lines, overlapping non-GZZ columns are
        ' counted by length only.
        cutObjs = GetWallSideParallelMidLine(Me.curEle, zply, False)
        ' Plan outline of the wall at zply, used by every plan-overlap test and volume calculation
        ' below.
        Dim wallGraphy As GraphicsBlock = GetWallGraphy(Me.curEle, zply)

        Dim dwallWidth As Double
        '获得墙的宽度和厚度
        If TypeOf Me.curEle Is Wall Then
            dwallWidth = CType(Me.curEle, Wall).Width

        End If

        ' An exception escaping any column ends the whole loop silently, and the length gathered
        ' so far is still returned. Only the slicing blocks have their own handlers.
        Try
            For Each elem In colCrossPole
                Dim judge As New Judgement()
                Dim dupHeight As Integer = 0
                Dim ddownHeight As Integer = 0
                ' Fills the column's absolute top and bottom levels as whole numbers. The slicing
                ' below and the entries in colPoleAreaObj use these values.
                ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, elem, dupHeight, ddownHeight)
                '柱顶柱底标高
                ddownHeight = CInt(ddownHeight)
                dupHeight = CInt(dupHeight)
                ' Filled by IsCross. It is later compared with the wall height and passed to
                ' GetOverlayVolume, so it carries an overlap measure rather than a plain flag.
                Dim intPostype As Integer = 0
                '判断柱和墙是否相交
                If (BaseGraphy.IsCross(Me.upheight, downHeight, dupHeight, ddownHeight, intPostype) = False) Then Continue For
                '柱的体积
                Dim subPoleVol As Double = 0.0#
                Dim objsPoles As GraphicsBlock() = Nothing
                Dim objPole As GraphicsBlock = Nothing
                Dim bIsOverObj As Boolean
                ' A column whose plan area graphic cannot be built, or whose area is zero or
                ' negative, is skipped and appears in none of the outputs.
                If (Not ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, elem, objPole)) Then Continue For
                If (objPole Is Nothing OrElse objPole.CalcArea <= 0) Then Continue For
                ' GZZ columns are at most sliced or recorded by height. Other columns that overlap
                ' the wall plan are clipped and then sliced, counted by length, or counted by
                ' volume. Columns that overlap nothing are ignored.
                If judge.IsGZZ(m_doc, elem) Then
                    If judge.IsGZZMYC(m_doc, elem, objPole) Then
                        Try

                            Dim polehigh As Double = dupHeight - ddownHeight

                            '柱
                            Dim POLEWidth As Parameter
                            Dim POLEDepth As Parameter
                            Dim FlangeWidth As Parameter
                            Dim FlangeThickness As Parameter
                            Dim WebThickness As Parameter
                            Dim WebWidth As Parameter
                            Dim Diameter As Parameter

                            ' Width comes from type parameter b, falling back to a, and depth from
                            ' h, falling back to H, both read only from the type. The remaining
                            ' sizes try the type first and then the instance.
                            POLEWidth = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "b")
                            If POLEWidth Is Nothing Then
                                POLEWidth = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "a")
                            End If
                            POLEDepth = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "h")
                            If POLEDepth Is Nothing Then
                                POLEDepth = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "H")
                            End If

                            FlangeWidth = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "B")
                            If FlangeWidth Is Nothing Then
                                '柱
                                FlangeWidth = RevitVersionClass.GetElemParameter(elem, "B")
                            End If

                            FlangeThickness = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "tw")
                            If FlangeThickness Is Nothing Then
                                '柱
                                FlangeThickness = RevitVersionClass.GetElemParameter(elem, "tw")
                            End If

                            WebThickness = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "t1")
                            If WebThickness Is Nothing Then
                                WebThickness = RevitVersionClass.GetElemParameter(elem, "t1")
                            End If
                            WebWidth = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "t2")
                            If WebWidth Is Nothing Then
                                WebWidth = RevitVersionClass.GetElemParameter(elem, "t2")
                            End If

                            Diameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "径")
                            If Diameter Is Nothing Then
                                Diameter = RevitVersionClass.GetElemParameter(elem, "径")
                            End If

                            ' Revit stores lengths in feet, so multiplying by 304.8 gives
                            ' millimetres. If a parameter is still Nothing, the member call throws
                            ' and the Catch below lists the element in colGZZMYC, so that element
                            ' gets no slices.
                            Dim dPoleWidth As Double = POLEWidth.AsDouble * 304.8 '毫米
                            Dim dPoleDepth As Double = POLEDepth.AsDouble * 304.8 '毫米
                            Dim dFlangeWidth As Double = FlangeWidth.AsDouble * 304.8
                            Dim dFlangeThickness As Double = FlangeThickness.AsDouble * 304.8
                            Dim dWebWidth As Double = WebWidth.AsDouble * 304.8
                            Dim dWebThickness As Double = WebThickness.AsDouble * 304.8
                            Dim iDiameter As Double = Diameter.AsDouble * 304.8

                            '构造柱截面面积对象
                            Dim areaType As Integer = 0
                            ' AreaGraphy is the section used for slices of height iDiameter, and
                            ' pAreaGraphy the section used for slices of height dFlangeThickness.
                            Dim AreaGraphy As GraphicsBlock = ConstructGZZMYCAreaObj(PubModule.m_doc, elem, dPoleWidth, dPoleDepth, dFlangeWidth, areaType)
                            Dim pAreaGraphy As GraphicsBlock = ConstructPoleAreaObj(elem, dPoleWidth, dPoleDepth)

                            ' Slices the column from bottom to top, alternating an iDiameter-high
                            ' slice using AreaGraphy with a dFlangeThickness-high slice using
                            ' pAreaGraphy, and cuts the last slice off at the top. Example: bottom
                            ' 0, top 1000, iDiameter 300 and dFlangeThickness 200 give 0-300,
                            ' 300-500, 500-800 and 800-1000; the last ends at the top because 1000
                            ' is not greater than 800+200.
                            Dim h As Double = ddownHeight
                            Do
                                ' A column whose top is at or below its bottom gets no slices.
                                If dupHeight <= h Then Exit Do
                                If dupHeight > h + iDiameter Then
                                    Dim colData As New LevelAreaGraphy
                                    colData.areaGraphy = AreaGraphy
                                    colData.downheight = h
                                    colData.upheight = h + iDiameter
                                    colData.elem = elem
                                    ' Each LevelAreaGraphy holds one slice with its own bottom,
                                    ' top, section and element, so a single column yields several
                                    ' entries.
                                    colGZZMYCParam.Add(colData)

                                    h += iDiameter
                                Else
                                    Dim colData1 As New LevelAreaGraphy
                                    colData1.areaGraphy = AreaGraphy
                                    colData1.downheight = h
                                    colData1.upheight = dupHeight
                                    colData1.elem = elem
                                    colGZZMYCParam.Add(colData1)
                                    Exit Do
                                End If

                                If dupHeight <= h Then Exit Do
                                If dupHeight > h + dFlangeThickness Then
                                    Dim colData As New LevelAreaGraphy
                                    colData.areaGraphy = pAreaGraphy
                                    colData.downheight = h
                                    colData.upheight = h + dFlangeThickness
                                    colData.elem = elem
                                    colGZZMYCParam.Add(colData)

                                    h += dFlangeThickness
                                Else
                                    Dim colData1 As New LevelAreaGraphy
                                    colData1.areaGraphy = pAreaGraphy
                                    colData1.downheight = h
                                    colData1.upheight = dupHeight
                                    colData1.elem = elem
                                    colGZZMYCParam.Add(colData1)

                                    Exit Do
                                End If

                            Loop Until dupHeight <= h
                        Catch ex As Exception
                            ' Any failure while reading sizes or building sections lists the
                            ' element here instead of slicing it.
                            colGZZMYC.Add(elem)
                        End Try
                    ElseIf GraphicsMathLib.OverlayClass.IsOverGraphy1(objPole, wallGraphy) Then

                        ' A GZZ column that is not IsGZZMYC but overlaps the wall plan becomes one
                        ' entry spanning its full height, using its own plan graphic.
                        Dim colData1 As New LevelAreaGraphy
                        colData1.areaGraphy = objPole
                        colData1.downheight = ddownHeight
                        colData1.upheight = dupHeight
                        colData1.elem = elem
                        colGZZMYCParam.Add(colData1)
                    End If
                ElseIf GraphicsMathLib.OverlayClass.IsOverGraphy1(objPole, wallGraphy) Then
                    ' Clips the column graphic with cutObj and sums the lengths of the pieces into
                    ' subPoleVol. Despite its name that value is a length, and it is what gets
                    ' added to len.
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, cutObj, objPole, objsPoles)
                    If Not objsPoles Is Nothing Then
                        For Each gr As GraphicsBlock In objsPoles
                            subPoleVol = subPoleVol + gr.CalcLen()
                        Next
                    End If
                    ' Turns True only where an overlap volume is added, and then decides whether
                    ' the id goes into colSubVolPole.
                    bIsOverObj = False

                    ' Non-GZZ columns that are IsGZZMYC are sliced exactly as above. They still
                    ' reach the PoleObjs and colPoleAreaObj updates at the end, but they add
                    ' nothing to len or poleVol.
                    If judge.IsGZZMYC(m_doc, elem, objPole) Then
                        Try
                            Dim polehigh As Double = dupHeight - ddownHeight

                            '柱
                            Dim POLEWidth As Parameter
                            Dim POLEDepth As Parameter
                            Dim FlangeWidth As Parameter
                            Dim FlangeThickness As Parameter
                            Dim WebThickness As Parameter
                            Dim WebWidth As Parameter
                            Dim Diameter As Parameter

                            POLEWidth = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "b")
                            If POLEWidth Is Nothing Then
                                POLEWidth = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "a")
                            End If
                            POLEDepth = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "h")
                            If POLEDepth Is Nothing Then
                                POLEDepth = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "H")
                            End If

                            FlangeWidth = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "B")
                            If FlangeWidth Is Nothing Then
                                '柱
                                FlangeWidth = RevitVersionClass.GetElemParameter(elem, "B")
                            End If

                            FlangeThickness = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "tw")
                            If FlangeThickness Is Nothing Then
                                '柱
                                FlangeThickness = RevitVersionClass.GetElemParameter(elem, "tw")
                            End If

                            WebThickness = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "t1")
                            If WebThickness Is Nothing Then
                                WebThickness = RevitVersionClass.GetElemParameter(elem, "t1")
                            End If
                            WebWidth = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "t2")
                            If WebWidth Is Nothing Then
                                WebWidth = RevitVersionClass.GetElemParameter(elem, "t2")
                            End If

                            Diameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(elem.GetTypeId), "径")
                            If Diameter Is Nothing Then
                                Diameter = RevitVersionClass.GetElemParameter(elem, "径")
                            End If

                            Dim dPoleWidth As Double = POLEWidth.AsDouble * 304.8 '毫米
                            Dim dPoleDepth As Double = POLEDepth.AsDouble * 304.8 '毫米
                            Dim dFlangeWidth As Double = FlangeWidth.AsDouble * 304.8
                            Dim dFlangeThickness As Double = FlangeThickness.AsDouble * 304.8
                            Dim dWebWidth As Double = WebWidth.AsDouble * 304.8
                            Dim dWebThickness As Double = WebThickness.AsDouble * 304.8
                            Dim iDiameter As Double = Diameter.AsDouble * 304.8

                            '构造柱截面面积对象
                            Dim areaType As Integer = 0
                            Dim AreaGraphy As GraphicsBlock = ConstructGZZMYCAreaObj(PubModule.m_doc, elem, dPoleWidth, dPoleDepth, dFlangeWidth, areaType)
                            Dim pAreaGraphy As GraphicsBlock = ConstructPoleAreaObj(elem, dPoleWidth, dPoleDepth)

                            Dim h As Double = ddownHeight
                            Do
                                If dupHeight <= h Then Exit Do
                                If dupHeight > h + iDiameter Then
                                    Dim colData As New LevelAreaGraphy
                                    colData.areaGraphy = AreaGraphy
                                    colData.downheight = h
                                    colData.upheight = h + iDiameter
                                    colData.elem = elem
                                    colGZZMYCParam.Add(colData)

                                    h += iDiameter
                                Else
                                    Dim colData1 As New LevelAreaGraphy
                                    colData1.areaGraphy = AreaGraphy
                                    colData1.downheight = h
                                    colData1.upheight = dupHeight
                                    colData1.elem = elem
                                    colGZZMYCParam.Add(colData1)
                                    Exit Do
                                End If

                                If dupHeight <= h Then Exit Do
                                If dupHeight > h + dFlangeThickness Then
                                    Dim colData As New LevelAreaGraphy
                                    colData.areaGraphy = pAreaGraphy
                                    colData.downheight = h
                                    colData.upheight = h + dFlangeThickness
                                    colData.elem = elem
                                    colGZZMYCParam.Add(colData)

                                    h += dFlangeThickness
                                Else
                                    Dim colData1 As New LevelAreaGraphy
                                    colData1.areaGraphy = pAreaGraphy
                                    colData1.downheight = h
                                    colData1.upheight = dupHeight
                                    colData1.elem = elem
                                    colGZZMYCParam.Add(colData1)
                                    Exit Do
                                End If

                            Loop Until dupHeight <= h
                        Catch ex As Exception
                            colGZZMYC.Add(elem)
                        End Try

                    ElseIf (cutObjs Is Nothing OrElse cutObjs.Length = 0) Then
                        ' With no cut lines there is nothing to test the column against, so its
                        ' clipped length is counted and its id recorded.
                        len += subPoleVol
                        ' The Contains guard keeps the keys unique, because Collection.Add throws
                        ' on a repeated key and the outer Catch would then end the loop.
                        If Not col3DCheckId.Contains(elem.Id.IntegerValue.ToString) Then col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                    Else
                        ' Becomes True as soon as one cut line fails to overlap the column's plan
                        ' area.
                        Dim bNotIn As Boolean = False
                        For Each cutObj1 As GraphicsBlock In cutObjs
                            If Not GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(cutObj1, objPole) Then
                                bNotIn = True
                                Exit For
                            End If
                        Next

                        ' A structural column (area type 结构柱) flagged by the line test gets a
                        ' second, distance-based test that can clear the flag.
                        If bNotIn = True AndAlso PoleBase.GetElemAreaType(m_doc, elem) = "结构柱" Then
                            Dim elemObj As GraphicsBlock = Nothing
                            Graphics2D.GetGraphy(m_doc, m_app, elem, elemObj)
                            Dim radius As Double = 0
                            If Not elemObj Is Nothing Then
                                radius = ElevationLib.MemoryProperDataClass.GetPoleRadius(elem, elemObj.CalcArea) '长度，厘米，墙边线到柱子圆心长度
                            End If
                            ' The location point is converted from feet to millimetres. When the
                            ' element has no point location, cen stays a default PointDouble, and
                            ' IsPtDblNothing decides whether the distance test runs.
                            Dim cen As New PointDouble()
                            '中心点获取
                            If TypeOf elem.Location Is LocationPoint Then
                                Dim xyz As XYZ = CType(elem.Location, LocationPoint).Point
                                If Not xyz Is Nothing Then
                                    cen = New PointDouble(xyz.X * 304.8, xyz.Y * 304.8)
                                End If
                            End If
                            If Not ComponentMath.IsPtDblNothing(cen) Then
                                ' Stays True only if every cut line with valid end points lies
                                ' within radius of the centre, with a tolerance below 1. With
                                ' radius 250, a distance of 250.6 passes and 251 fails. Lines
                                ' lacking end points are ignored.
                                Dim bpd As Boolean = True
                                For Each centerCutObj As GraphicsBlock In cutObjs
                                    Dim st As New PointDouble()
                                    Dim en As New PointDouble()
                                    centerCutObj.GetBegEndPoint(st, en)
                                    If ComponentMath.IsPtDblNothing(st) OrElse ComponentMath.IsPtDblNothing(en) Then Continue For
                                    Dim leng As Double = ComponentMath.GetPtToLine(st, en, cen)
                                    If leng > radius AndAlso Math.Abs(leng - radius) >= 1 Then
                                        bpd = False
                                        Exit For

                                    End If
                                Next
                                ' Every line close enough means the column is treated as lying
                                ' inside the wall after all.
                                If bpd = True Then
                                    bNotIn = False
                                End If
                            End If
                        End If

                        If bNotIn Then
                            ' In ultra mode the column bottom is first raised by CGCondition. A
                            ' column no taller than that is dropped from every later output, and
                            ' IsCross is rerun so intPostype matches the shortened column.
                            ' Example: bottom 0, top 3000 and CGCondition 1000 leave 1000-3000.
                            If isUltra Then
                                If (dupHeight <= ddownHeight + CGCondition) Then Continue For
                                ddownHeight = CInt(ddownHeight + CGCondition)
                                If Not BaseGraphy.IsCross(upheight, downHeight, dupHeight, ddownHeight, intPostype) Then Continue For
                            End If
                            ' The overlap of the column with the wall plan, taken over intPostype,
                            ' goes into poleVol rather than len.
                            poleVol += Me.GetOverlayVolume(objPole, wallGraphy, intPostype)
                            bIsOverObj = True
                            If Not col3DCheckId.Contains(elem.Id.IntegerValue.ToString) Then col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                        Else
                            ' A column found inside is counted by length only when its overlap
                            ' matches the wall height within 1. Otherwise it takes the same volume
                            ' path as a column outside.
                            Dim wallH As Double = GetWallHeight(m_doc, CurEle)
                            If Math.Abs(intPostype - wallH) < 1 Then
                                '在墙标高起来一直到墙底标高都有绘制柱子
                                len += subPoleVol
                                If Not col3DCheckId.Contains(elem.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                                End If
                            Else
                                ' Same ultra-mode raise and recheck as above, applied before the
                                ' volume is taken.
                                If isUltra Then
                                    If (dupHeight <= ddownHeight + CGCondition) Then Continue For
                                    ddownHeight = CInt(ddownHeight + CGCondition)
                                    If Not BaseGraphy.IsCross(upheight, downHeight, dupHeight, ddownHeight, intPostype) Then Continue For
                                End If
                                poleVol += Me.GetOverlayVolume(objPole, wallGraphy, intPostype)
                                bIsOverObj = True
                                '将类型为钢柱的列加入到三维集合中
                                If Not col3DCheckId.Contains(elem.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                                End If
                            End If
                        End If

                    End If

                    If bIsOverObj Then
                        ' colSubVolPole is keyed by element id, so each column can be added only
                        ' once per call.
                        Me.colSubVolPole.Add(elem.Id.IntegerValue, elem.Id.IntegerValue)
                    End If

                    ' Grows PoleObjs by one and appends the plan graphic: Nothing becomes a
                    ' one-element array, and an array of 3 is resized to 4 with index 3 set. Only
                    ' non-GZZ columns that overlap the wall plan and were not dropped reach this
                    ' point.
                    If PoleObjs Is Nothing Then
                        ReDim PoleObjs(0)
                    Else
                        ReDim Preserve PoleObjs(PoleObjs.Length)
                    End If
                    PoleObjs(PoleObjs.Length - 1) = objPole
                    ' The stored bottom height is the one in effect after any ultra-mode raise.
                    Dim newobj As New OverObjClass
                    newobj.obj = objPole
                    newobj.id = elem.Id.IntegerValue
                    newobj.upHeight = dupHeight
                    newobj.downHeight = ddownHeight
                    colPoleAreaObj.Add(newobj)
                End If
            Next
        Catch ex As System.Exception
        End Try
        ' Only the summed clipped lengths are returned. Volume, slices and the collected graphics
        ' reach the caller through the ByRef parameters.
        Return len

    End Function
End Class
