' Measures how much of each crossing column falls inside the current excavation section's height
' band, as a volume (area times overlapping height) or as a length taken from a 2D overlay. Both
' methods read each column's absolute bottom and top height and keep only columns whose range
' overlaps the band between upHeight and downHeight. For each kept column they fetch its outline
' and record one OverObjClass per height slice in poleAreaGraphyParam for the caller. Columns that
' Judgement classifies as GZZ are either cut into alternating slices using dimensions read from
' their parameters (GZZMYC) or taken whole, while all other columns are taken whole. Only the
' non-GZZ columns feed the returned number: GetPoleVol deduplicates them against the current
' element's outline before summing, and GetPoleLength sums the lengths of their overlay pieces.
' Both depend on instance state (m_doc, m_app, curEle, CurGraphy, upHeight, downHeight) being set
' before they are called.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CADLib
Imports CPTCalc.PubModule
Imports ElevationLib
Imports CptLib
Imports GraphicsMathLib
Imports Func
Imports RevitLib
Imports ComponentLib
Imports Graphics2DLib


Partial Public Class QFGGirderClass
        Inherits BaseGraphy

#Region "基坑开挖中 柱类 土石方量"


#Region "基坑开挖（机械开挖）土石方量 横面图（柱的体积）"

    ''' <summary>
    ''' 基坑开挖（机械开挖）土石方量 横面图（柱的体积）
    ''' </summary>
    ''' <param name="colCrossPole">参与土石方计算的立柱集合</param>
    ''' <param name="poleAreaGraphyParam">外包矩或笼构件的轮廓及UD高</param>
    ''' <param name="col3DCheckId">3D校验</param>
    ''' <param name="isDedMYC">是否扣除梁上立柱下面包的梁体积</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPoleVol(ByVal colCrossPole As Collection, ByRef poleAreaGraphyParam As Collection, ByRef col3DCheckId As Collection, Optional ByVal isDedMYC As Boolean = True) As Double
        ' 返回结果
        GetPoleVol = 0

        ' An empty or missing column set, or no current section graphic, returns 0 before
        ' poleAreaGraphyParam is replaced, so in that case the caller's collection is left as it
        ' was; GetPoleLength clears it before its own early return.
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 OrElse CurGraphy Is Nothing Then Return 0

        ' Holds the sum of CalcArea() times overlap span over all deduplicated pieces, so it is an
        ' area multiplied by a height.
        Dim resultArea As Double = 0

        '用来装柱轮廓+ud高
        poleAreaGraphyParam = New Collection

        ' Judgement picks the branch for each column: GZZ and GZZMYC (sliced), GZZ only (whole
        ' outline), or neither (whole outline and also summed).
        Dim jg As New Judgement

        ' Outline of the current element; it becomes the base object passed with each elevation
        ' group to GetOverObjWithoutRepeat.
        Dim girder As GraphicsBlock = ConstructGirderAreaObj(curEle)


        ' Queues only the columns of the last branch (not GZZ); these are the only entries that
        ' reach the volume sum, while GZZ slices go solely to poleAreaGraphyParam.
        Dim lsAux As New List(Of OverObjClass)

        For Each crossPole As Element In colCrossPole
            Dim ud As Integer = 0
            Dim ul As Integer = 0
            ' vu (up) is taken from ud and vd (down) from ul, matching the up-then-down argument
            ' order that IsCross uses with upHeight and downHeight.
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, crossPole, ud, ul)

            Dim vd As Integer = ul
            Dim vu As Integer = ud

            ' Columns whose vertical range does not overlap the section band are skipped entirely
            ' and leave no entry anywhere.
            If IsCross(upHeight, downHeight, vu, vd) Then

                Dim graphyBlock As CADLib.GraphicsBlock = Nothing

                ' Fills graphyBlock with the column's outline; when none is returned the column is
                ' ignored.
                ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, crossPole, graphyBlock)
                If Not graphyBlock Is Nothing Then

                    If jg.IsGZZ(m_doc, crossPole) Then

                        ' For these columns the fetched outline is replaced by outlines rebuilt
                        ' from parameters below, and the height is cut into slices.
                        If jg.IsGZZMYC(m_doc, crossPole, graphyBlock) Then
                            Try

                                Dim modelLength As Double = vu - vd  '构件实际长度，科目一方法

                                Dim girderTypeValue As Double = 0
                                'pole标准构件长
                                Dim poleLen As Double = 0
                                'poleWidth 立柱宽度
                                Dim poleWidth As Double = 0
                                'poleHeight 立柱高度
                                Dim poleHeight As Double = 0
                                Dim girderHeight As Double = 0

                                ' Each dimension is read from the column's type first; if absent,
                                ' girder type and length fall back to other type parameters, while
                                ' width, pole height and girder height fall back to the instance
                                ' itself.
                                Dim girderType As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(crossPole.GetTypeId), ConstStringParam30428)

                                If girderType Is Nothing Then
                                    girderType = RevitVersionClass.GetElemParameter(m_doc.GetElement(crossPole.GetTypeId), ConstStringParam8086)
                                End If

                                Dim pLenPara As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(crossPole.GetTypeId), ConstStringParam30434)

                                If pLenPara Is Nothing Then
                                    pLenPara = RevitVersionClass.GetElemParameter(m_doc.GetElement(crossPole.GetTypeId), ConstStringParam12326)
                                End If

                                Dim poleWidthPara As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(crossPole.GetTypeId), ConstStringParam30440)

                                If poleWidthPara Is Nothing Then
                                    poleWidthPara = RevitVersionClass.GetElemParameter(crossPole, ConstStringParam30454)
                                End If


                                Dim poleHeightPara As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(crossPole.GetTypeId), ConstStringParam30468)

                                If poleHeightPara Is Nothing Then
                                    poleHeightPara = RevitVersionClass.GetElemParameter(crossPole, ConstStringParam30468)
                                End If


                                Dim girderHeightPara As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(crossPole.GetTypeId), ConstStringParam30482)

                                If girderHeightPara Is Nothing Then
                                    girderHeightPara = RevitVersionClass.GetElemParameter(crossPole, ConstStringParam30482)
                                End If


                                ' Revit stores lengths in feet, so multiplying by 304.8 gives
                                ' millimetres, rounded by CInt: 3.2808 ft gives 999.99 and becomes
                                ' 1000. If both lookups for any parameter return Nothing, AsDouble
                                ' throws, the empty Catch swallows it and this column adds no
                                ' entry at all.
                                girderTypeValue = CInt(girderType.AsDouble * 304.8)
                                poleLen = CInt(pLenPara.AsDouble * 304.8)
                                poleWidth = CInt(poleWidthPara.AsDouble * 304.8)
                                poleHeight = CInt(poleHeightPara.AsDouble * 304.8)
                                girderHeight = CInt(girderHeightPara.AsDouble * 304.8)

                                '构建柱上梁的外包矩 柱上梁类的轮廓
                                graphyBlock = ConstructGZZMYCAreaObj(m_doc, crossPole, girderTypeValue, poleLen, poleWidth)
                                ' Two outlines alternate over the height: graphyBlock, rebuilt
                                ' from girder type, length and width, for poleHeight slices, and
                                ' poleGraphy, built from girder type and length, for girderHeight
                                ' slices.
                                Dim poleGraphy As GraphicsBlock = ConstructPoleAreaObj(crossPole, girderTypeValue, poleLen)

                                '立柱在梁上面部分的高度
                                If isDedMYC Then    ' 是否扣梁 上立柱下面包的梁体积

                                    ' Cursor that starts at the column bottom and rises slice by
                                    ' slice; every height below it has already been handled.
                                    Dim upPartHeight As Double = vd
                                    ' Walks up from the column bottom in alternating slices: a
                                    ' poleHeight slice outlined by graphyBlock, then a
                                    ' girderHeight slice outlined by poleGraphy. Example with vd =
                                    ' 0, poleHeight = 1000 and girderHeight = 500: vu = 2500 gives
                                    ' [0,1000], [1000,1500] and [1500,2500]; vu = 1300 gives
                                    ' [0,1000], then the tail block adds [1000,1300]. Each full
                                    ' pass raises upPartHeight by poleHeight + girderHeight; when
                                    ' that sum is not positive, the tail block adds the whole height.
                                    While vu > upPartHeight AndAlso poleHeight + girderHeight > 0
                                        ''柱底面比梁上面高
                                        If vu > upPartHeight + poleHeight Then
                                            ''构件上面部分的高度与土石方断面相交
                                            If IsCross(upHeight, downHeight, upPartHeight + poleHeight, upPartHeight) Then
                                                ' Recorded only when this slice overlaps the section
                                                ' band; the cursor advances either way, so slices
                                                ' outside the band are simply skipped.
                                                Dim jds As New OverObjClass
                                                jds.obj = graphyBlock
                                                jds.downHeight = upPartHeight
                                                jds.upHeight = upPartHeight + poleHeight
                                                ' Every slice carries the column's integer id, so
                                                ' the caller can group several slices under the same
                                                ' column.
                                                jds.id = crossPole.Id.IntegerValue
                                                poleAreaGraphyParam.Add(jds)
                                            End If

                                            '上面部分的高度加上poleHeight
                                            upPartHeight += poleHeight
                                        Else
                                            ' The remaining height fits in one poleHeight slice,
                                            ' so it is recorded with graphyBlock up to vu if it
                                            ' overlaps the band.
                                            If IsCross(upHeight, downHeight, vu, upPartHeight) Then
                                                Dim jds As New OverObjClass
                                                jds.obj = graphyBlock
                                                jds.downHeight = upPartHeight
                                                jds.upHeight = vu
                                                jds.id = crossPole.Id.IntegerValue
                                                poleAreaGraphyParam.Add(jds)
                                            End If

                                            ' Continue For leaves both the While and the tail
                                            ' check and moves to the next column, since the column
                                            ' top has been reached.
                                            Continue For
                                        End If
                                        If vu > upPartHeight Then
                                            ' The test is strict: with the cursor at 1000,
                                            ' girderHeight = 500 and vu = 1500, the slice is not
                                            ' taken here; Exit While hands it to the tail block,
                                            ' which records the same range 1000–1500 with the same
                                            ' outline.
                                            If vu > upPartHeight + girderHeight Then
                                                ''构件上面部分的高度与土石方断面相交
                                                If IsCross(upHeight, downHeight, upPartHeight + girderHeight, upPartHeight) Then
                                                    Dim jds As New OverObjClass
                                                    jds.obj = poleGraphy
                                                    jds.downHeight = upPartHeight
                                                    jds.upHeight = upPartHeight + girderHeight
                                                    jds.id = crossPole.Id.IntegerValue
                                                    poleAreaGraphyParam.Add(jds)

                                                End If
                                                ' Moves past the girder slice so that the next pass
                                                ' starts another poleHeight slice.
                                                upPartHeight += girderHeight

                                            Else

                                                Exit While

                                            End If
                                        End If


                                    End While

                                    ''处理最上端的部分（即梁上 立柱高度与梁相同的部分）
                                    If vu > upPartHeight Then
                                        ' Reached through Exit While, when the remaining
                                        ' height fits inside one girderHeight slice; that
                                        ' remainder is outlined by poleGraphy.
                                        If IsCross(upHeight, downHeight, vu, upPartHeight) Then
                                            Dim jds As New OverObjClass
                                            jds.obj = poleGraphy
                                            jds.downHeight = upPartHeight
                                            jds.upHeight = vu
                                            jds.id = crossPole.Id.IntegerValue
                                            poleAreaGraphyParam.Add(jds)
                                        End If
                                    End If

                                Else  '是否扣构件
                                    ' Without deduction, the whole column range vd–vu is recorded
                                    ' once with poleGraphy and no per-slice band test; the column
                                    ' as a whole already passed the overlap test.
                                    Dim jds As New OverObjClass
                                    jds.obj = poleGraphy
                                    jds.downHeight = vd
                                    jds.upHeight = vu
                                    jds.id = crossPole.Id.IntegerValue
                                    poleAreaGraphyParam.Add(jds)
                                End If

                            Catch ex As Exception

                            End Try
                        Else '构件不是 不扣柱上梁下面部分 的构件

                            ' GZZ columns that are not GZZMYC keep their fetched outline and full
                            ' height; like the other GZZ entries, they go only to
                            ' poleAreaGraphyParam.
                            Dim jsAux As New OverObjClass
                            jsAux.obj = graphyBlock
                            jsAux.upHeight = vu
                            jsAux.downHeight = vd
                            jsAux.id = crossPole.Id.IntegerValue
                            poleAreaGraphyParam.Add(jsAux)

                        End If
                    Else

                        ' Non-GZZ columns are recorded whole with their fetched outline.
                        Dim jds As New OverObjClass
                        jds.obj = graphyBlock
                        jds.upHeight = vu
                        jds.downHeight = vd
                        jds.id = crossPole.Id.IntegerValue
                        poleAreaGraphyParam.Add(jds)

                        ' The same entry is also queued for the volume; only entries in lsAux are
                        ' summed below.
                        lsAux.Add(jds)


                    End If

                End If
            End If
        Next

        '当立柱在横面和宽面显示不相交（即不在一个平面），造成重复，所以先生成正面图，再进行扣除
        Dim lsResult As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(lsAux)

        ' Base object for deduplication: the current element's outline spanning exactly the
        ' section band, tagged with the element's own id.
        Dim curbDs As New OverObjClass
        curbDs.obj = girder
        curbDs.upHeight = upHeight
        curbDs.downHeight = downHeight
        curbDs.id = curEle.Id.IntegerValue

        ' Each elevation group returned by OrderAreaGraphysByElevation is deduplicated on its own;
        ' a Nothing or empty result leaves the total at 0.
        If Not lsResult Is Nothing AndAlso lsResult.Count > 0 Then
            For Each ls As List(Of OverObjClass) In lsResult
                Dim newLs As List(Of OverObjClass) = Nothing
                ' 依据高度递增的顺序，进行运算，将下面的构件扣除上面的构件后，再依次进行计算（上面的高度越来越高）
                GetOverObjWithoutRepeat(curbDs, ls, newLs)
                ' Only the pieces returned by GetOverObjWithoutRepeat are measured; the original
                ' lsAux entries are never summed directly.
                If Not newLs Is Nothing AndAlso newLs.Count > 0 Then

                    For Each ds As OverObjClass In newLs

                        If Not IsDBNull(ds.id) Then
                            ' Pieces with id 0 are skipped, so they add neither volume nor a
                            ' 3D-check id.
                            If ds.id <> 0 Then
                                Dim span As Integer = 0
                                ' IsCross fills span for the piece's height range against the
                                ' section band, and the piece's outline area is multiplied by that
                                ' span.
                                If IsCross(upHeight, downHeight, ds.upHeight, ds.downHeight, span) Then

                                    resultArea += ds.obj.CalcArea() * span

                                    ' A VB Collection throws on a duplicate key, so the Contains
                                    ' test keeps each id once even when a column yields several
                                    ' pieces; col3DCheckId must not be Nothing here.
                                    If Not col3DCheckId.Contains(ds.id) Then
                                        col3DCheckId.Add(ds.id, ds.id)
                                    End If
                                End If
                            End If

                        End If
                    Next


                End If
            Next
        End If

        ' GZZ columns never add to this total; their slices reach the caller only through
        ' poleAreaGraphyParam.
        Return resultArea
    End Function

#End Region

#Region "基坑开挖（机械开挖）挖土石方长度 成孔深度"

    ''' <summary>
    ''' 基坑开挖（机械开挖）挖土石方长度 成孔深度
    ''' </summary>
    ''' <param name="colCrossPole">参与土石方计算的立柱集合</param>
    ''' <param name="poleAreaGraphyParam">外包矩或笼构件的轮廓及UD高</param>
    ''' <param name="col3DCheckId">3D校验</param>
    ''' <param name="isDedMYC">是否扣除梁上立柱下面包的梁体积</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPoleLength(ByVal colCrossPole As Collection, ByRef poleAreaGraphyParam As Collection, ByRef col3DCheckId As Collection, Optional ByVal isDedMYC As Boolean = True) As Double
        ' 返回结果   长度（单位为m）
        poleAreaGraphyParam = New Collection
        ' poleAreaGraphyParam is replaced before the early return, so the caller always receives a
        ' fresh collection, which is empty when nothing qualifies.
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 OrElse CurGraphy Is Nothing Then Return 0

        ' Holds the sum of CalcLen() over the overlay pieces of non-GZZ columns only.
        Dim resultLen As Double = 0

        Dim jg As New Judgement

        Dim girder As GraphicsBlock = ConstructGirderAreaObj(curEle)

        For Each crossPole As Element In colCrossPole
            Dim ud As Integer = 0
            Dim ul As Integer = 0
            ' Same top and bottom lookup as GetPoleVol; the GZZ handling below repeats that
            ' method's, so the two stay consistent only if they are edited together.
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, crossPole, ud, ul)

            Dim vd As Integer = ul
            Dim vu As Integer = ud

            ' The band test only filters columns; the length itself comes from the 2D overlay, not
            ' from vu − vd.
            If IsCross(upHeight, downHeight, vu, vd) Then

                Dim graphyBlock As CADLib.GraphicsBlock = Nothing

                ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, crossPole, graphyBlock)
                If Not graphyBlock Is Nothing Then

                    If jg.IsGZZ(m_doc, crossPole) Then

                        ' GZZMYC columns are sliced exactly as in GetPoleVol and never add to
                        ' resultLen.
                        If jg.IsGZZMYC(m_doc, crossPole, graphyBlock) Then
                            Try

                                Dim modelLength As Double = vu - vd  '构件实际长度，科目一方法

                                Dim girderTypeValue As Double = 0
                                'pole标准构件长
                                Dim poleLen As Double = 0
                                'poleWidth 立柱宽度
                                Dim poleWidth As Double = 0
                                'poleHeight 立柱高度
                                Dim poleHeight As Double = 0
                                Dim girderHeight As Double = 0

                                Dim girderType As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(crossPole.GetTypeId), ConstStringParam30428)

                                If girderType Is Nothing Then
                                    girderType = RevitVersionClass.GetElemParameter(m_doc.GetElement(crossPole.GetTypeId), ConstStringParam8086)
                                End If

                                Dim pLenPara As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(crossPole.GetTypeId), ConstStringParam30434)

                                If pLenPara Is Nothing Then
                                    pLenPara = RevitVersionClass.GetElemParameter(m_doc.GetElement(crossPole.GetTypeId), ConstStringParam12326)
                                End If

                                Dim poleWidthPara As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(crossPole.GetTypeId), ConstStringParam30440)

                                If poleWidthPara Is Nothing Then
                                    poleWidthPara = RevitVersionClass.GetElemParameter(crossPole, ConstStringParam30454)
                                End If


                                Dim poleHeightPara As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(crossPole.GetTypeId), ConstStringParam30468)

                                If poleHeightPara Is Nothing Then
                                    poleHeightPara = RevitVersionClass.GetElemParameter(crossPole, ConstStringParam30468)
                                End If


                                Dim girderHeightPara As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(crossPole.GetTypeId), ConstStringParam30482)

                                If girderHeightPara Is Nothing Then
                                    girderHeightPara = RevitVersionClass.GetElemParameter(crossPole, ConstStringParam30482)
                                End If


                                ' Same feet-to-millimetre conversion; a missing parameter ends
                                ' this column silently through the empty Catch.
                                girderTypeValue = CInt(girderType.AsDouble * 304.8)
                                poleLen = CInt(pLenPara.AsDouble * 304.8)
                                poleWidth = CInt(poleWidthPara.AsDouble * 304.8)
                                poleHeight = CInt(poleHeightPara.AsDouble * 304.8)
                                girderHeight = CInt(girderHeightPara.AsDouble * 304.8)

                                '构建柱上梁的外包矩 柱上梁类的轮廓
                                graphyBlock = ConstructGZZMYCAreaObj(m_doc, crossPole, girderTypeValue, poleLen, poleWidth)
                                Dim poleGraphy As GraphicsBlock = ConstructPoleAreaObj(crossPole, girderTypeValue, poleLen)

                                '立柱在梁上面部分的高度
                                If isDedMYC Then    ' 是否扣梁 上立柱下面包的梁体积

                                    Dim upPartHeight As Double = vd
                                    ' Same slicing as in GetPoleVol: alternating poleHeight and
                                    ' girderHeight slices from vd upward, skipped when their sum
                                    ' is not positive.
                                    While vu > upPartHeight AndAlso poleHeight + girderHeight > 0
                                        ''柱底面比梁上面高
                                        If vu > upPartHeight + poleHeight Then
                                            ''构件上面部分的高度与土石方断面相交
                                            If IsCross(upHeight, downHeight, upPartHeight + poleHeight, upPartHeight) Then
                                                Dim jds As New OverObjClass
                                                jds.obj = graphyBlock
                                                jds.downHeight = upPartHeight
                                                jds.upHeight = upPartHeight + poleHeight
                                                jds.id = crossPole.Id.IntegerValue
                                                poleAreaGraphyParam.Add(jds)
                                            End If

                                            '上面部分的高度加上poleHeight
                                            upPartHeight += poleHeight
                                        Else
                                            If IsCross(upHeight, downHeight, vu, upPartHeight) Then
                                                Dim jds As New OverObjClass
                                                jds.obj = graphyBlock
                                                jds.downHeight = upPartHeight
                                                jds.upHeight = vu
                                                jds.id = crossPole.Id.IntegerValue
                                                poleAreaGraphyParam.Add(jds)
                                            End If

                                            ' Moves to the next column and skips the tail block
                                            ' below.
                                            Continue For
                                        End If
                                        If vu > upPartHeight Then
                                            If vu > upPartHeight + girderHeight Then
                                                ''构件上面部分的高度与土石方断面相交
                                                If IsCross(upHeight, downHeight, upPartHeight + girderHeight, upPartHeight) Then
                                                    Dim jds As New OverObjClass
                                                    jds.obj = poleGraphy
                                                    jds.downHeight = upPartHeight
                                                    jds.upHeight = upPartHeight + girderHeight
                                                    jds.id = crossPole.Id.IntegerValue
                                                    poleAreaGraphyParam.Add(jds)
                                                End If
                                                upPartHeight += girderHeight

                                            Else

                                                ' A remainder no taller than girderHeight is left to
                                                ' the tail block.
                                                Exit While

                                            End If
                                        End If


                                    End While

                                    ''处理最上端的部分（即梁上 立柱高度与梁相同的部分）
                                    If vu > upPartHeight Then
                                        ' Records the last partial girder slice with poleGraphy if
                                        ' it overlaps the band.
                                        If IsCross(upHeight, downHeight, vu, upPartHeight) Then
                                            Dim jds As New OverObjClass
                                            jds.obj = poleGraphy
                                            jds.downHeight = upPartHeight
                                            jds.upHeight = vu
                                            jds.id = crossPole.Id.IntegerValue
                                            poleAreaGraphyParam.Add(jds)
                                        End If
                                    End If

                                Else  '是否扣构件

                                    ' Whole column range with poleGraphy and no slicing.
                                    Dim jds As New OverObjClass
                                    jds.obj = poleGraphy
                                    jds.downHeight = vd
                                    jds.upHeight = vu
                                    jds.id = crossPole.Id.IntegerValue
                                    poleAreaGraphyParam.Add(jds)

                                End If

                            Catch ex As Exception

                            End Try
                        Else  '不扣柱上梁下面部分

                            ' GZZ but not GZZMYC: whole outline and full height, and no length is
                            ' added.
                            Dim jds As New OverObjClass
                            jds.obj = graphyBlock
                            jds.downHeight = vd
                            jds.upHeight = vu
                            jds.id = crossPole.Id.IntegerValue
                            poleAreaGraphyParam.Add(jds)

                        End If

                    Else

                        Dim crossObjs As GraphicsBlock() = Nothing
                        ' Overlays the column outline on the current section graphic CurGraphy
                        ' through the shared CAD object; when crossObjs comes back Nothing, the
                        ' column adds no length and no 3D-check id.
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, graphyBlock, crossObjs)
                        If Not crossObjs Is Nothing Then
                            For Each blk As GraphicsBlock In crossObjs
                                ' Every piece's length counts, so a column that the overlay splits
                                ' into two pieces adds both lengths.
                                resultLen += blk.CalcLen()
                            Next
                            ' The key is the id string and the item is the integer id; the
                            ' Contains test avoids the exception Collection.Add raises on a
                            ' duplicate key.
                            If Not col3DCheckId.Contains(crossPole.Id.IntegerValue.ToString) Then
                                col3DCheckId.Add(crossPole.Id.IntegerValue, crossPole.Id.IntegerValue.ToString)
                            End If
                        End If

                        ' Recorded whether or not the overlay produced pieces, so
                        ' poleAreaGraphyParam lists every overlapping non-GZZ column, even one
                        ' with zero length.
                        Dim jds As New OverObjClass
                        jds.obj = graphyBlock
                        jds.upHeight = vu
                        jds.downHeight = vd
                        jds.id = crossPole.Id.IntegerValue
                        poleAreaGraphyParam.Add(jds)

                    End If

                End If
            End If
        Next

        ' Only non-GZZ overlay lengths are returned; GZZ columns appear solely in
        ' poleAreaGraphyParam.
        Return resultLen

    End Function

#End Region
#End Region
End Class
