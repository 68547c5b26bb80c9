' Computes, for one pole, how much of the volume of crossing components falls within each level
' area slice of that pole, and adds it to per-category ByRef totals. Crossing poles are first
' turned into height-banded area objects, alternating two section shapes when the judgement test
' passes. Each LevelAreaGraphy in colGZZMYCParam is then clipped to the pole's height range and
' passed with all crossing components to GetLevelAreaGraphy. Its results are grouped by elevation,
' stripped of parts repeated by the slice itself, sorted by class name, and multiplied as area
' times overlap height into the totals. A second pass subtracts matching volumes from the second
' list returned by GetLevelAreaGraphy.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9
Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "计算柱体积"
    ''' <summary>
    ''' 装修做法汇总表(新增木地板体积3D的计算)
    ''' </summary>
    Private Sub GetPoleBoardAver(pole As Element, poleBodyGraphy As GraphicsBlock, isHave As Boolean, ByVal colGZZMYCParam As Collection, poleUpheight As Double, poleDownheight As Double, colCrossFloor As Collection, colCrossGirder As Collection, colCrossRFQGirder As List(Of GirderInfo), ByVal colCrossPole As Collection, colCrossMCD As Collection, ByVal colCrossQl As Collection, ByVal twallParam As List(Of OverObjClass), ByRef boardVol As Double, ByRef girderVol As Double, ByRef rfqGirderVol As Double, ByRef mcdVol As Double, ByRef poleVol As Double, ByRef qlVol As Double, ByRef col3DCheckId As Collection)
        ' Nothing is computed, and no ByRef output is touched, unless at least one of the six
        ' crossing collections is non-null and non-empty.
        If (Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count <> 0) OrElse (Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0) OrElse (Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count <> 0) OrElse (Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0) OrElse (Not colCrossQl Is Nothing AndAlso colCrossQl.Count <> 0) OrElse (Not colCrossRFQGirder Is Nothing AndAlso colCrossRFQGirder.Count <> 0) Then
            ' Only boardVol, girderVol and poleVol are reset here, while rfqGirderVol, mcdVol and
            ' qlVol keep the caller's incoming value and are added to.
            boardVol = 0
            girderVol = 0
            poleVol = 0

            ' Collects the height-banded area objects of crossing poles, which GetLevelAreaGraphy
            ' later receives for every slice.
            Dim poleOverList As New List(Of OverObjClass)
            Dim judge As New Judgement
            If Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0 Then
                '生成柱子的图元
                For Each ovPole As Element In colCrossPole
                    ' Only crossing poles whose element id is not lower than curEle's id are
                    ' turned into area objects.
                    If ovPole.Id.IntegerValue >= curEle.Id.IntegerValue Then
                        Dim tmpup As Integer = 0
                        Dim tmpdown As Integer = 0
                        ' tmpup and tmpdown receive the crossing pole's absolute top and bottom
                        ' elevations, and they bound every band built below.
                        ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, ovPole, tmpup, tmpdown)
                        '计算柱子上标高的相交情况
                        Dim cgPref As Integer = 0
                        '计算柱子上标高的相交情况
                        If IsCross(upheight, downHeight, tmpup, tmpdown, cgPref) Then
                            Dim overPole As GraphicsBlock = Nothing
                            ' A pole whose area graphics cannot be built is skipped entirely.
                            If ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, ovPole, overPole) Then
                                ' Poles that pass IsGZZMYC are split into stacked bands of two
                                ' shapes, and all others become a single band spanning tmpdown to
                                ' tmpup with their plain area graphics.
                                If (judge.IsGZZMYC(m_doc, ovPole, overPole) = True) Then
                                    Try
                                        Dim polehight As Double = tmpup - tmpdown
                                        Dim wallParm1, wallParm2, wallParm3, wallParm4, wallParm5 As Parameter
                                        ' Each of the five parameters is looked up on the pole's
                                        ' type element first. The first two fall back to a second
                                        ' name on the type, and the last three fall back to the
                                        ' instance itself.
                                        wallParm1 = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(ovPole.GetTypeId()), ol99ukmDA(30428))
                                        If wallParm1 Is Nothing Then
                                            wallParm1 = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(ovPole.GetTypeId()), ol99ukmDA(8086))
                                        End If
                                        wallParm2 = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(ovPole.GetTypeId()), ol99ukmDA(30434))
                                        If wallParm2 Is Nothing Then
                                            wallParm2 = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(ovPole.GetTypeId()), ol99ukmDA(12326))
                                        End If

                                        wallParm3 = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(ovPole.GetTypeId()), ol99ukmDA(30440))
                                        If wallParm3 Is Nothing Then
                                            wallParm3 = RevitLib.RevitVersionClass.GetElemParameter(ovPole, ol99ukmDA(30454))
                                        End If

                                        wallParm4 = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(ovPole.GetTypeId()), ol99ukmDA(30468))
                                        If wallParm4 Is Nothing Then
                                            wallParm4 = RevitLib.RevitVersionClass.GetElemParameter(ovPole, ol99ukmDA(30468))
                                        End If

                                        wallParm5 = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(ovPole.GetTypeId()), ol99ukmDA(30482))
                                        If wallParm5 Is Nothing Then
                                            wallParm5 = RevitLib.RevitVersionClass.GetElemParameter(ovPole, ol99ukmDA(30482))
                                        End If

                                        ' Revit stores lengths in feet, so multiplying by 304.8
                                        ' gives millimetres, and CInt rounds the result to a whole
                                        ' number. If any parameter is still Nothing, AsDouble
                                        ' throws, the empty Catch swallows it, and the pole adds
                                        ' no bands.
                                        Dim thickness As Double = CInt(wallParm1.AsDouble * 304.8)
                                        Dim offset As Double = CInt(wallParm2.AsDouble * 304.8)
                                        Dim offsets As Double = CInt(wallParm3.AsDouble * 304.8)
                                        Dim offsetm As Double = CInt(wallParm4.AsDouble * 304.8)
                                        Dim offsetl As Double = CInt(wallParm5.AsDouble * 304.8)


                                        Dim gzzmycObj As GraphicsBlock

                                        Dim cgMirrPref As Integer = 0 '是否对构件的外轮廓进行了镜像，如果有镜像，应通过参数进行其构件弯折方向的控制

                                        ' gzzmycObj is the section used for the offsetm-high
                                        ' bands.
                                        gzzmycObj = ConstructGZZMYCAreaObj(m_doc, ovPole, thickness, offset, offsets, cgMirrPref)

                                        ' curHeight is the section used for the offsetl-high
                                        ' bands.
                                        Dim curHeight = ConstructPoleAreaObj(ovPole, thickness, offset)
                                        ' tmpUpHeight is the running bottom of the next band,
                                        ' starting at the pole's base.
                                        Dim tmpUpHeight As Double = tmpdown

                                        ' Bands alternate between offsetm of gzzmycObj and offsetl
                                        ' of curHeight until the pole top is reached, and the last
                                        ' band is cut at tmpup. For example, with a base of 0, a
                                        ' top of 2500, offsetm 1000 and offsetl 500, the bands are
                                        ' 0–1000, 1000–1500 and 1500–2500. A positive sum is
                                        ' required, or the loop would never advance.
                                        While (tmpup > tmpUpHeight) AndAlso offsetm + offsetl > 0

                                            ' A full band fits only if it ends strictly below
                                            ' tmpup. Otherwise the remainder up to tmpup becomes
                                            ' the final band and the loop exits.
                                            If (tmpup > tmpUpHeight + offsetm) Then
                                                Dim overObjS As New OverObjClass
                                                overObjS.obj = gzzmycObj
                                                overObjS.downHeight = tmpUpHeight
                                                overObjS.upHeight = tmpUpHeight + offsetm
                                                overObjS.id = ovPole.Id.IntegerValue
                                                poleOverList.Add(overObjS)
                                                tmpUpHeight += offsetm
                                            Else

                                                Dim overObjS As New OverObjClass
                                                overObjS.obj = gzzmycObj
                                                overObjS.downHeight = tmpUpHeight
                                                overObjS.upHeight = tmpup
                                                overObjS.id = ovPole.Id.IntegerValue
                                                poleOverList.Add(overObjS)
                                                Exit While
                                            End If

                                            ' This check is needed because the first band may have
                                            ' reached tmpup exactly, and then no second band is
                                            ' added.
                                            If tmpup > tmpUpHeight Then
                                                If (tmpup > tmpUpHeight + offsetl) Then
                                                    Dim overObjS1 As New OverObjClass
                                                    overObjS1.obj = curHeight
                                                    overObjS1.downHeight = tmpUpHeight
                                                    overObjS1.upHeight = tmpUpHeight + offsetl
                                                    overObjS1.id = ovPole.Id.IntegerValue
                                                    poleOverList.Add(overObjS1)
                                                    tmpUpHeight += offsetl
                                                Else
                                                    Dim overObjS1 As New OverObjClass
                                                    overObjS1.obj = curHeight
                                                    overObjS1.downHeight = tmpUpHeight
                                                    overObjS1.upHeight = tmpup
                                                    overObjS1.id = ovPole.Id.IntegerValue
                                                    poleOverList.Add(overObjS1)
                                                    Exit While
                                                End If

                                            End If

                                        End While

                                    Catch ex As Exception

                                    End Try

                                Else
                                    ' Poles that fail IsGZZMYC contribute one object covering
                                    ' their whole height.
                                    Dim overObj As New OverObjClass
                                    overObj.obj = overPole
                                    overObj.downHeight = tmpdown
                                    overObj.upHeight = tmpup
                                    overObj.id = ovPole.Id.IntegerValue
                                    poleOverList.Add(overObj)
                                End If
                            End If
                        End If
                    End If
                Next
            End If


            '合成幕墙
            For Each levelAreaObj As LevelAreaGraphy In colGZZMYCParam

                ' Each level area supplies its own section shape and height range, which are
                ' processed independently.
                Dim curY As GraphicsBlock = levelAreaObj.areaGraphy
                Dim curUpheight As Double = levelAreaObj.upheight
                Dim curDownheight As Double = levelAreaObj.downheight

                '不计算不处于柱子区域之外的物体的体积
                '如果顶标高<墙身的底标高 不用判断
                If (curUpheight < poleDownheight) OrElse (poleUpheight < curDownheight) Then
                    Continue For
                Else
                    If (curDownheight < poleDownheight) Then
                        curDownheight = poleDownheight
                    End If

                    If (curUpheight > poleUpheight) Then
                        curUpheight = poleUpheight
                    End If

                End If
                '地面
                Dim fColumns As New Collection
                fColumns.Add(ol99ukmDA(11712), ol99ukmDA(11712))
                fColumns.Add(ol99ukmDA(11722), ol99ukmDA(11722)) '厚度
                fColumns.Add(ol99ukmDA(4468), ol99ukmDA(4468)) '标高
                fColumns.Add(ol99ukmDA(4478), ol99ukmDA(4478)) '截面面积

                '天花板面层
                Dim ceilingColumns As New Collection
                ceilingColumns.Add(ol99ukmDA(3206), ol99ukmDA(3206)) '类型
                ceilingColumns.Add(ol99ukmDA(6780), ol99ukmDA(6780)) '底标高
                ceilingColumns.Add(ol99ukmDA(6788), ol99ukmDA(6788)) '顶标高
                ceilingColumns.Add(ol99ukmDA(6798), ol99ukmDA(6798)) '底截面面积
                ceilingColumns.Add(ol99ukmDA(6806), ol99ukmDA(6806)) '顶截面面积


                '不判断其上的构件
                Dim colTopOver As New Collection
                colTopOver.Add(ol99ukmDA(3796))

                '装饰面
                Dim decorationColumns As New Collection
                decorationColumns.Add(ol99ukmDA(3334), ol99ukmDA(3334)) '构件类型名称

                Dim poleAreaObjOver As List(Of OverObjClass) = Nothing
                ' The second output, poleAreaObjOver, is filled ByRef and is only used in the
                ' subtraction pass further down.
                Dim otherObjOver As List(Of OverObjClass) = GetLevelAreaGraphy(pole, 1, poleBodyGraphy, isHave, curY, curUpheight, curDownheight, twallParam, poleOverList, colCrossFloor, colCrossGirder, colCrossRFQGirder, colCrossMCD, colCrossQl, poleAreaObjOver)
                ' The crossing objects are grouped into lists by elevation, and each group is
                ' handled separately below.
                Dim areaOverObjs As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(otherObjOver)

                If Not areaOverObjs Is Nothing AndAlso areaOverObjs.Count > 0 Then
                    ' This object represents the clipped slice itself, so GetOverObjWithoutRepeat
                    ' can drop the parts of each group that repeat it.
                    Dim topCurOverObj As New OverObjClass
                    topCurOverObj.obj = curY
                    topCurOverObj.upHeight = curUpheight
                    topCurOverObj.downHeight = curDownheight
                    topCurOverObj.id = pole.Id.IntegerValue
                    '判断面积体是否有相交构件
                    For Each areaOverObj As List(Of OverObjClass) In areaOverObjs
                        If areaOverObj.Count = 0 Then
                            Continue For
                        End If

                        Dim noRepeatOverObj As List(Of OverObjClass) = Nothing

                        '去除上表面面积体后的物体
                        GetOverObjWithoutRepeat(topCurOverObj, areaOverObj, noRepeatOverObj)

                        If Not noRepeatOverObj Is Nothing AndAlso noRepeatOverObj.Count > 0 Then
                            For Each tmpOverObj As OverObjClass In noRepeatOverObj
                                ' Objects with id 0 are skipped because their id cannot be
                                ' resolved to an element for the class lookup.
                                If ((IsDBNull(tmpOverObj.id) = False) AndAlso (tmpOverObj.id <> 0)) Then
                                    Dim cgPref As Integer = 0
                                    ' IsCross fills cgPref with a value that then serves as the
                                    ' height multiplier for area. Objects that do not cross the
                                    ' clipped slice add nothing.
                                    If (IsCross(curUpheight, curDownheight, tmpOverObj.upHeight, tmpOverObj.downHeight, cgPref)) Then
                                        Dim tmpClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(tmpOverObj.id)), m_doc, ol99ukmDA(4326))

                                        ' The class name decides the bucket. It is compared
                                        ' against the keys 3796, then 3206/6780/6788/6798/6806,
                                        ' then the six mcd keys, then 3334 and 3178, with priority
                                        ' 3 as the last fallback. Only the first match counts, and
                                        ' an unmatched object adds no volume but is still
                                        ' recorded.
                                        If tmpClassName = ol99ukmDA(3796) Then '墙
                                            ' For an object of this class taller than 1000, cgPref
                                            ' is replaced by the board ply from GetBoardPlyByType.
                                            ' Shorter objects keep the overlap returned by
                                            ' IsCross.
                                            If (Math.Abs(tmpOverObj.upHeight - tmpOverObj.downHeight) > 1000) Then
                                                cgPref = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(tmpOverObj.id)))
                                            End If
                                            boardVol += (tmpOverObj.obj.CalcArea() * cgPref)
                                        ElseIf tmpClassName = ol99ukmDA(3206) OrElse tmpClassName = ol99ukmDA(6780) OrElse tmpClassName = ol99ukmDA(6788) OrElse tmpClassName = ol99ukmDA(6798) OrElse tmpClassName = ol99ukmDA(6806) Then '梁（包括按梁计算的次龙骨、楼板)
                                            girderVol += (tmpOverObj.obj.CalcArea() * cgPref)
                                        ElseIf (tmpClassName = ol99ukmDA(6828)) OrElse (tmpClassName = ol99ukmDA(6718)) OrElse (tmpClassName = ol99ukmDA(6876)) OrElse (tmpClassName = ol99ukmDA(6884)) OrElse (tmpClassName = ol99ukmDA(6840)) OrElse (tmpClassName = ol99ukmDA(6724)) Then
                                            mcdVol += (tmpOverObj.obj.CalcArea() * cgPref)
                                        ElseIf tmpClassName = ol99ukmDA(3334) Then '柱
                                            poleVol += (tmpOverObj.obj.CalcArea() * cgPref)
                                        ElseIf tmpClassName = ol99ukmDA(3178) Then 'Ql
                                            qlVol += (tmpOverObj.obj.CalcArea() * cgPref)
                                        ElseIf tmpOverObj.priority = 3 Then '次龙骨  
                                            rfqGirderVol += (tmpOverObj.obj.CalcArea() * cgPref)
                                        End If

                                        ' The Collection is keyed by the id string, and this guard
                                        ' keeps a second Add of the same id from throwing.
                                        If Not col3DCheckId.Contains(tmpOverObj.id) Then

                                            col3DCheckId.Add(tmpOverObj.id, tmpOverObj.id.ToString)
                                        End If

                                    End If

                                End If

                            Next
                        End If

                    Next
                End If


                ' poleAreaObjOver can be Nothing, in which case OrderAreaGraphysByElevation's
                ' result is checked before use.
                Dim notCrossOverObj As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(poleAreaObjOver)

                '减去柱子面积体内的梁板体积
                If Not notCrossOverObj Is Nothing AndAlso notCrossOverObj.Count > 0 Then
                    ' This mirrors the accumulation pass, but here volume is only removed from
                    ' boardVol.
                    Dim topCurOverObj As New OverObjClass
                    topCurOverObj.obj = curY
                    topCurOverObj.upHeight = curUpheight
                    topCurOverObj.downHeight = curDownheight
                    topCurOverObj.id = pole.Id.IntegerValue
                    '判断面积体是否有相交构件
                    For Each areaOverObj As List(Of OverObjClass) In notCrossOverObj
                        If areaOverObj.Count = 0 Then
                            Continue For
                        End If

                        Dim noRepeatOverObj As List(Of OverObjClass) = Nothing
                        '上表面面积体面积体上无相交的物体
                        GetOverObjWithoutRepeat(topCurOverObj, areaOverObj, noRepeatOverObj)

                        If Not noRepeatOverObj Is Nothing AndAlso noRepeatOverObj.Count > 0 Then
                            For Each tmpOverObj As OverObjClass In noRepeatOverObj

                                If ((IsDBNull(tmpOverObj.id) = False) AndAlso (tmpOverObj.id <> 0)) Then
                                    Dim tmpClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(tmpOverObj.id)), m_doc, ol99ukmDA(4326))

                                    If tmpClassName = ol99ukmDA(3796) Then '墙
                                        Dim cgPref As Integer = 0
                                        ' Only objects of class 3796 that cross the slice are
                                        ' subtracted, using the same 1000 height rule and ply
                                        ' substitution as when the volume was added.
                                        If (IsCross(curUpheight, curDownheight, tmpOverObj.upHeight, tmpOverObj.downHeight, cgPref)) Then
                                            If Math.Abs(tmpOverObj.upHeight - tmpOverObj.downHeight) > 1000 Then
                                                cgPref = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(tmpOverObj.id)))
                                            End If
                                            boardVol -= (tmpOverObj.obj.CalcArea() * cgPref)
                                        End If
                                    End If

                                End If

                            Next
                        End If

                    Next
                End If
            Next


        End If

    End Sub
#End Region


End Class
