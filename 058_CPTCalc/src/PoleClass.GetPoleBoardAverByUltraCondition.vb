' Adds up, into the caller's ByRef totals, area times height for each component that crosses one
' pole within that pole's level areas, with a separate total for each kind of component. First it
' builds allList, which holds the vertical sections of crossing poles. Poles that pass the
' Judgement check are split into alternating stacked sections, and the others go in whole. Each
' LevelAreaGraphy in colGZZMYCParam then goes to GetLevelAreaGraphy, and the results are grouped
' by elevation, de-duplicated against the level area and classified by component class name. A
' second pass over the 3D objects subtracts board contributions again. The method relies on the
' instance's upheight, downHeight and curEle, and on PubModule.m_doc.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit
Imports Autodesk.Revit.Creation
Imports ProjectXmlAndImge
Imports Autodesk.Revit.DB.Structure
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System
Imports Microsoft.VisualBasic
Imports System.Reflection.Emit
Imports System.Threading.Thread
Imports CadLib
Imports CadLib.ContourClass
Imports CadLib.CommandClass
Imports CadLib.ContourTree
Imports ElevationLib

Partial Public Class PoleClass
    Inherits BaseGraphy
    ''' <summary>
    ''' The six volume totals and col3DCheckId are in-out accumulators. isUltra and ultraCondition
    ''' clip each level area from below. colCrossPole feeds allList, and the other cross collections
    ''' are passed straight on to GetLevelAreaGraphy.
    ''' </summary>
    Private Sub GetPoleBoardAver(ByVal pole As Element, ByVal poleBodyGraphy As GraphicsBlock, ByVal isHave As Boolean, ByVal colGZZMYCParam As Collection,
                           ByVal colCrossFloor As Collection, ByVal colCrossGirder As Collection, ByVal colCrossRFQGirder As List(Of GirderInfo), ByVal colCrossPole As Collection, ByVal colCrossMCD As Collection, ByVal colCrossQl As Collection,
                           ByVal twallParam As List(Of CptLib.OverObjClass), ByVal isUltra As Boolean, ByVal ultraCondition As Double,
                           ByRef boardVol As Double, ByRef girderVol As Double, ByRef rfqGirderVol As Double, ByRef mcdVol As Double, ByRef poleVol As Double, ByRef qlVol As Double, ByRef col3DCheckId As Collection)
        ' When every cross collection is Nothing or empty, the method does nothing, and even the
        ' ByRef totals keep the caller's values.
        If (Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count <> 0) OrElse (Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0) OrElse (Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count <> 0) OrElse (Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0) OrElse (Not colCrossQl Is Nothing AndAlso colCrossQl.Count <> 0) OrElse (Not colCrossRFQGirder Is Nothing AndAlso colCrossRFQGirder.Count <> 0) Then
            ' Only the board, girder and pole totals are reset. rfqGirderVol, mcdVol, qlVol and
            ' col3DCheckId keep what the caller passed in and are added to.
            boardVol = 0
            girderVol = 0
            poleVol = 0
            ' Holds the height-bounded pole sections that GetLevelAreaGraphy receives as extra
            ' crossing objects for every level area.
            Dim allList As New List(Of CptLib.OverObjClass)
            Dim m_Judgement As New Judgement
            '首先组合立柱
            If Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0 Then
                For Each subPole As Element In colCrossPole
                    ' Poles whose integer Id is lower than curEle's are skipped, so only poles
                    ' with an equal or higher Id enter allList.
                    If subPole.Id.IntegerValue < curEle.Id.IntegerValue Then
                        Continue For
                    End If
                    Dim upheight As Integer = 0
                    Dim downHeight As Integer = 0
                    ' These locals shadow the class fields of the same name. Here they hold the
                    ' crossing pole's range, and Me.upheight and Me.downHeight hold the current
                    ' pole's range.
                    MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, subPole, upheight, downHeight)
                    Dim abc As Integer = 0
                    ' A crossing pole is only used when its vertical range overlaps this pole's
                    ' range. The overlap written to abc is not used here.
                    If Not BaseGraphy.IsCross(Me.upheight, Me.downHeight, upheight, downHeight, abc) Then
                        Continue For
                    End If
                    Dim subPoleGraphy As GraphicsBlock = Nothing
                    ' A pole without area graphics cannot take part in the overlap test, so it is
                    ' dropped.
                    If Not MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, subPole, subPoleGraphy) Then
                        Continue For
                    End If
                    ' Poles that pass IsGZZMYC are broken into stacked sections below. Every other
                    ' pole is added as a single block.
                    If m_Judgement.IsGZZMYC(PubModule.m_doc, subPole, subPoleGraphy) Then
                        ' A parameter that is missing under both keys leaves a Nothing reference,
                        ' so AsDouble throws. The pole is then skipped, but sections added before
                        ' the throw stay in allList.
                        Try
                            ' Each dimension is looked up on the element type by a primary key and
                            ' then a fallback key. The length, width1 and width fallbacks read the
                            ' instance instead of the type.
                            Dim u_uradius As Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(subPole.GetTypeId), LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ps61))
                            If u_uradius Is Nothing Then
                                u_uradius = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(subPole.GetTypeId), LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.jk))
                            End If
                            Dim u_up_uradius As Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(subPole.GetTypeId), LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ForgingParam65))
                            If u_up_uradius Is Nothing Then
                                u_up_uradius = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(subPole.GetTypeId), LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ForgingParam52))
                            End If
                            Dim u_lengthX As Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(subPole.GetTypeId), LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.riverwayParam87))
                            If u_lengthX Is Nothing Then
                                u_lengthX = RevitLib.RevitVersionClass.GetElemParameter(subPole, LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.riverwayParam101))
                            End If
                            Dim u_widthY As Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(subPole.GetTypeId), LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.riverwayParam115))
                            If u_widthY Is Nothing Then
                                u_widthY = RevitLib.RevitVersionClass.GetElemParameter(subPole, LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.riverwayParam115))
                            End If
                            Dim u_width As Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(subPole.GetTypeId), LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.riverwayParam129))
                            If u_width Is Nothing Then
                                u_width = RevitLib.RevitVersionClass.GetElemParameter(subPole, LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.riverwayParam129))
                            End If
                            ' Revit stores lengths in feet, so multiplying by 304.8 gives
                            ' millimetres. CInt then rounds to a whole number, for example 2.0 ft
                            ' gives 609.6, which becomes 610.
                            Dim u_radius As Double = CInt(u_uradius.AsDouble() * 304.8)
                            Dim u_up_radius As Double = CInt(u_up_uradius.AsDouble() * 304.8)
                            Dim u_length As Double = CInt(u_lengthX.AsDouble() * 304.8)
                            Dim u_width1 As Double = CInt(u_widthY.AsDouble() * 304.8)
                            Dim u_width2 As Double = CInt(u_width.AsDouble() * 304.8)
                            Dim areaOverObj As CptLib.OverObjClass
                            ' The lower section shape uses both radii and the length. The upper
                            ' pole shape uses only the two radii.
                            Dim areaGraphy As GraphicsBlock = ConstructGZZMYCAreaObj(PubModule.m_doc, subPole, u_radius, u_up_radius, u_length, 0)
                            Dim poleAreaGraphy As GraphicsBlock = ConstructPoleAreaObj(subPole, u_radius, u_up_radius)
                            ' Stacking starts at the crossing pole's absolute bottom.
                            Dim areaUpheight As Double = downHeight
                            ' Builds stacked sections from the bottom, in turn: a u_width1 section
                            ' with areaGraphy, then a u_width2 section with poleAreaGraphy, until
                            ' upheight is reached. Example: a range of 0 to 2500 with widths 800
                            ' and 600 gives 0-800, 800-1400, 1400-2200, then a 2200-2500 pole
                            ' section cut short at the top. Each pass climbs by u_width1 plus
                            ' u_width2, so no section is added when that sum is not positive.
                            While upheight > areaUpheight AndAlso u_width1 + u_width2 > 0
                                ' The test is strictly greater than. A section that would end
                                ' exactly at upheight goes to the capped branch and ends the loop.
                                If upheight > areaUpheight + u_width1 Then
                                    areaOverObj = New CptLib.OverObjClass
                                    areaOverObj.obj = areaGraphy
                                    areaOverObj.downHeight = areaUpheight
                                    areaOverObj.upHeight = areaUpheight + u_width1
                                    areaOverObj.id = subPole.Id.IntegerValue
                                    allList.Add(areaOverObj)
                                    areaUpheight = areaUpheight + u_width1
                                Else
                                    areaOverObj = New CptLib.OverObjClass
                                    areaOverObj.obj = areaGraphy
                                    areaOverObj.downHeight = areaUpheight
                                    areaOverObj.upHeight = upheight
                                    areaOverObj.id = subPole.Id.IntegerValue
                                    allList.Add(areaOverObj)
                                    Exit While
                                End If
                                '上墩柱
                                If upheight > areaUpheight Then
                                    ' The same capping rule as above applies to the upper pole
                                    ' section.
                                    If upheight > areaUpheight + u_width2 Then
                                        areaOverObj = New CptLib.OverObjClass
                                        areaOverObj.obj = poleAreaGraphy
                                        areaOverObj.downHeight = areaUpheight
                                        areaOverObj.upHeight = areaUpheight + u_width2
                                        areaOverObj.id = subPole.Id.IntegerValue
                                        allList.Add(areaOverObj)
                                        areaUpheight = areaUpheight + u_width2
                                    Else
                                        areaOverObj = New CptLib.OverObjClass
                                        areaOverObj.obj = poleAreaGraphy
                                        areaOverObj.downHeight = areaUpheight
                                        areaOverObj.upHeight = upheight
                                        areaOverObj.id = subPole.Id.IntegerValue
                                        allList.Add(areaOverObj)
                                        Exit While
                                    End If
                                Else
                                    Exit While
                                End If
                            End While
                        Catch ex As Exception
                            Continue For
                        End Try
                    Else '不符合条件的加入到链表
                        ' The whole pole is one section, from its bottom to its top, with its own
                        ' area graphics.
                        Dim subPoleObj As New CptLib.OverObjClass
                        subPoleObj.obj = subPoleGraphy
                        subPoleObj.downHeight = downHeight
                        subPoleObj.upHeight = upheight
                        subPoleObj.id = subPole.Id.IntegerValue
                        allList.Add(subPoleObj)
                    End If
                Next
            End If
            '其次是吊模
            For Each gzobj As Object In colGZZMYCParam
                Dim gzzmycObj As LevelAreaGraphy = gzobj
                Dim tmpAreaGraphy As GraphicsBlock = gzzmycObj.areaGraphy
                Dim targetUpHeight As Double = gzzmycObj.upheight
                Dim targetDownheight As Double = gzzmycObj.downheight
                ' In ultra mode, only the part of the level area above Me.downHeight plus
                ' ultraCondition is counted. With downHeight 0 and ultraCondition 3600, an area
                ' from 3000 to 4000 becomes 3600 to 4000, and an area from 2000 to 3500 is
                ' skipped.
                If isUltra Then
                    If targetUpHeight <= Me.downHeight + ultraCondition Then
                        Continue For
                    End If
                    If targetDownheight <= Me.downHeight + ultraCondition Then
                        targetDownheight = Me.downHeight + ultraCondition
                    End If
                End If

                ' Starts as Nothing and is passed to GetLevelAreaGraphy. It is then grouped for
                ' the subtraction pass after the main pass.
                Dim target3DList As List(Of CptLib.OverObjClass) = Nothing
                Dim AreaCrossObjs As List(Of CptLib.OverObjClass) = GetLevelAreaGraphy(pole, 1, poleBodyGraphy, isHave, tmpAreaGraphy, targetUpHeight, targetDownheight, twallParam, allList, colCrossFloor, colCrossGirder, colCrossRFQGirder, colCrossMCD, colCrossQl, target3DList)
                ' The crossing objects are grouped by elevation. Each group is then de-duplicated
                ' on its own against the level area.
                Dim areaGraphyGroups As List(Of List(Of CptLib.OverObjClass)) = OrderAreaGraphysByElevation(AreaCrossObjs)
                If Not areaGraphyGroups Is Nothing AndAlso areaGraphyGroups.Count > 0 Then
                    ' Stands for the clipped level area of this pole. GetOverObjWithoutRepeat
                    ' measures each group against it.
                    Dim targetObj As New CptLib.OverObjClass
                    targetObj.obj = tmpAreaGraphy
                    targetObj.upHeight = targetUpHeight
                    targetObj.downHeight = targetDownheight
                    targetObj.id = pole.Id.IntegerValue
                    For Each areaGraphyGroup In areaGraphyGroups
                        If areaGraphyGroup.Count = 0 Then
                            Continue For
                        End If
                        Dim resultCrossObjs As List(Of CptLib.OverObjClass) = Nothing
                        GetOverObjWithoutRepeat(targetObj, areaGraphyGroup, resultCrossObjs)
                        If Not resultCrossObjs Is Nothing AndAlso resultCrossObjs.Count > 0 Then
                            For Each subObj As CptLib.OverObjClass In resultCrossObjs
                                ' Entries with id 0 have no element behind them, so they are never
                                ' counted or recorded.
                                If Not IsDBNull(subObj.id) AndAlso subObj.id <> 0 Then '原始数据
                                    Dim bw As Integer = 0
                                    ' bw receives the value IsCross writes to its last argument,
                                    ' and that value is the height each area is multiplied by.
                                    ' Objects outside the clipped range add nothing.
                                    If IsCross(targetUpHeight, targetDownheight, subObj.upHeight, subObj.downHeight, bw) Then
                                        ' The class name is read from the element in the document,
                                        ' and the floor keyword is passed as the fallback class.
                                        Dim subClsName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(subObj.id)), PubModule.m_doc, LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.paramFloor))
                                        If subClsName = LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ScheduleKey13) Then
                                            Dim boardth As Integer = bw
                                            ' Objects taller than 1000 use the board thickness
                                            ' from their type instead of bw. For example, a floor
                                            ' object spanning 0 to 1200 uses the type thickness,
                                            ' and one spanning 0 to 200 uses bw.
                                            If Math.Abs(subObj.upHeight - subObj.downHeight) > 1000 Then '对于梁、板的处理
                                                boardth = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(subObj.id)))
                                            End If
                                            ' Each total is area times height. It therefore
                                            ' carries the units CalcArea returns, multiplied by
                                            ' millimetres.
                                            boardVol += subObj.obj.CalcArea() * boardth
                                        ElseIf subClsName = LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ScheduleKey14) OrElse subClsName = LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ScheduleKey15) OrElse subClsName = LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ScheduleKey16) OrElse subClsName = LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ScheduleKey17) OrElse subClsName = LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ScheduleKey18) Then
                                            girderVol += subObj.obj.CalcArea() * bw
                                        ElseIf subClsName = LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ScheduleKey38) OrElse subClsName = LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ScheduleKey39) OrElse subClsName = LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ScheduleKey40) OrElse subClsName = LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ScheduleKey46) OrElse subClsName = LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ScheduleKey47) OrElse subClsName = LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ScheduleKey48) Then
                                            mcdVol += subObj.obj.CalcArea() * bw
                                        ElseIf subClsName = LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ScheduleKey7) Then
                                            poleVol += subObj.obj.CalcArea() * bw
                                        ElseIf subClsName = LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ScheduleKey3) Then
                                            qlVol += subObj.obj.CalcArea() * bw
                                        Else
                                            ' A class name that matches no list is counted only
                                            ' when the object's priority is 3, and it then goes to
                                            ' rfqGirderVol. Other unmatched objects add nothing,
                                            ' but they are still recorded below.
                                            If subObj.priority = 3 Then
                                                rfqGirderVol += subObj.obj.CalcArea() * bw
                                            End If
                                        End If
                                        ' Collection.Contains looks up by key, and the id is
                                        ' converted to its string key. Each element is therefore
                                        ' recorded once, however many groups or level areas hit
                                        ' it.
                                        If Not col3DCheckId.Contains(subObj.id) Then
                                            col3DCheckId.Add(subObj.id, subObj.id.ToString)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If

                ' This second pass takes the 3D objects found for the level area and only ever
                ' lowers boardVol.
                Dim target3DAreaGroups As List(Of List(Of CptLib.OverObjClass)) = OrderAreaGraphysByElevation(target3DList)
                If Not target3DAreaGroups Is Nothing AndAlso target3DAreaGroups.Count > 0 Then
                    Dim targetObj As New CptLib.OverObjClass
                    targetObj.obj = tmpAreaGraphy
                    targetObj.upHeight = targetUpHeight
                    targetObj.downHeight = targetDownheight
                    targetObj.id = pole.Id.IntegerValue
                    For Each areaGraphyGroup In target3DAreaGroups
                        If areaGraphyGroup.Count = 0 Then
                            Continue For
                        End If
                        Dim resultCrossObjs As List(Of CptLib.OverObjClass) = Nothing
                        GetOverObjWithoutRepeat(targetObj, areaGraphyGroup, resultCrossObjs)
                        If Not resultCrossObjs Is Nothing AndAlso resultCrossObjs.Count > 0 Then '在board里面扣减一下
                            For Each subObj As CptLib.OverObjClass In resultCrossObjs
                                If Not IsDBNull(subObj.id) AndAlso subObj.id <> 0 Then '原始数据
                                    ' Only objects classed as floors are subtracted. Every other
                                    ' class in this list is ignored, and none of them is recorded
                                    ' in col3DCheckId.
                                    If ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(subObj.id)), PubModule.m_doc, LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.paramFloor)) = LanguageTextResourceClass.Instance.GetChineseString(LanguageKeyword.ScheduleKey13) Then '对于板，在board体积里减掉
                                        Dim abc As Integer = 0
                                        If IsCross(targetUpHeight, targetDownheight, subObj.upHeight, subObj.downHeight, abc) Then
                                            Dim boardth As Integer = abc
                                            ' The same thickness rule as the addition is used, so
                                            ' a subtraction matches what a floor of the same shape
                                            ' and range would have added.
                                            If Math.Abs(subObj.upHeight - subObj.downHeight) > 1000 Then '对于梁、板的处理
                                                boardth = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(subObj.id)))
                                            End If
                                            boardVol -= subObj.obj.CalcArea() * boardth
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
End Class
