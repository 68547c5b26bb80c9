' Computes engineering quantities floor by floor for the selected component classes.
' CalcIndividualCPT and CalcFloorCPT first set the current floor, load its parameters, build
' listBox and clear the result collections, then call CalcByClassName for each class name or
' caption. CalcByClassName prepares a BaseGraphy through InitBaseGraphy and gathers the floor's
' elements with GetFloorElementsByClassname. It then collects intersecting elements, runs Calc and
' advances the progress bar. GetQDDEType maps an element to a pub id through a chain of fallbacks
' that ends in a database lookup.
Imports Autodesk.Revit.DB
Imports System.Windows.Media.Media3D
Imports CPTCalc.Intersect
Imports CPTCalc.BaseGraphy
Imports CPTCalc.DatabaseHelper
Imports CPTCalc.CalcComponent
Imports SqlDbOperating
Imports Func
Imports RevitLib.RevitClass
Imports RevitLib.RevitDBOClass
Imports RevitLib.GetRevitElementClass

Partial Public Class CalcClass
    '计算的明细框明细表
    '是否是构件标题的计算
    '是否是单个最小单元计算
    ''' <summary>
    ''' Resolves the pub id for an element's type and returns 0 when every lookup fails. Group,
    ''' special category and general lookups run first, then a group-type retry, then a database
    ''' lookup by name.
    ''' </summary>
    Public Function GetQDDEType(elm As Element, typename As String) As Integer
        ' Stays 0 when no step finds an id, and 0 is what callers get back on failure.
        Dim typeId As Integer = 0

        ' Groups take the group-type path unless typename is one of the two names handled in the
        ' next branch.
        If TypeOf (elm) Is Group AndAlso typename <> "项目名称" AndAlso typename <> "建筑面积" Then
            Dim id As ElementId = GetGroupTypeId(m_doc, elm, typename)

            If id IsNot Nothing Then

                ' An IntegerValue of -1 is Revit's invalid element id, so no lookup is attempted
                ' with it.
                If id.IntegerValue <> -1 Then

                    typeId = GetpubIdByRevitId(id.IntegerValue)
                End If

            End If

        ElseIf typename = "项目名称" OrElse typename = "建筑面积" Then
            '这个类别中获不到组的变量值时，可以获取组中的房间的变量值
            If TypeOf (elm) Is Group Then

                ' For a group, the type is taken from an element found inside it.
                Dim hjdElem As Element = GetHjdElemInGroup(m_doc, elm)
                If hjdElem IsNot Nothing Then typeId = GetpubIdByRevitId(hjdElem.GetTypeId().IntegerValue)
            Else
                ' An element with no type (type id -1) is looked up by its own id instead.
                If elm.GetTypeId().IntegerValue = -1 Then
                    typeId = GetpubIdByRevitId(elm.Id.IntegerValue)
                Else

                    typeId = GetpubIdByRevitId(elm.GetTypeId().IntegerValue)
                End If

            End If


        Else

            '有些族的属性为空时，view.get()一直报错
            Try
                ' Any exception from reading the type is swallowed, which leaves typeId at 0 so
                ' the fallbacks below get their turn.
                If TypeOf (elm) Is Architecture.Room AndAlso elm.GetTypeId().IntegerValue = -1 Then
                    typeId = GetpubIdByRevitId(elm.Id.IntegerValue)
                Else
                    typeId = GetpubIdByRevitId(elm.GetTypeId.IntegerValue)
                End If

            Catch ex As Exception
            End Try

        End If

        '组单件构件分类，通过elem.getTypeId() 找不到类型，可通过下面的语句获取构件类型
        If typeId = 0 AndAlso TypeOf (elm) Is Group Then

            Dim id = GetGroupTypeId(m_doc, elm, typename)
            ' A group with no usable group type id returns 0 right away and skips the database
            ' lookup below.
            If id Is Nothing OrElse id.IntegerValue = -1 Then
                Return typeId
            Else

                typeId = GetpubIdByRevitId(id.IntegerValue)
            End If
        End If
        '还找不到构件类型的话，按类别名称和构件类型名去数据库查找构件类型。

        If typeId = 0 Then

            ' Applies to non-group elements as well. The database is queried with the type id of
            ' the element GetHjdElemInGroup returns, plus elm.Name and typename.
            Dim onlyElem As Element
            onlyElem = GetHjdElemInGroup(m_doc, elm)

            If onlyElem IsNot Nothing Then

                typeId = DBOperationClass.GetPub_cpt_ItemId(onlyElem.GetTypeId.IntegerValue, elm.Name, typename)

            End If

        End If
        Return typeId
    End Function
    ''' <summary>
    ''' Returns True when typename is Nothing or empty, so the caller can skip the element. A group
    ''' gets a group-specific prompt, and most other kinds get an "uncategorized" prompt. SlabEdge
    ''' and FilledRegion still return True but show no message.
    ''' </summary>
    Public Function ShowNoClassnameMessage(elm As Element, typename As String) As Boolean
        If typename Is Nothing OrElse typename.Length = 0 Then
            Dim pt As New Prompt
            If TypeOf (elm) Is Group Then
                pt.ShowTypeIsGroupMessage(elm)
            ElseIf TypeOf (elm) Is SlabEdge OrElse TypeOf (elm) Is FilledRegion Then
            Else
                pt.ShowUncategorizedMessage(elm)
            End If
            Return True
        Else
            Return False
        End If
    End Function
    '计算单个构件
    Public Sub CalcIndividualCPT(mainDoc As Document, doc As Document, FloorNum As Integer, calcLevelId As ElementId, strfloor As String)
        ' These fields must be set before GetfloorParam and the class loop, because InitBaseGraphy
        ' and the progress text read curFloorNum and strfloors.
        curFloorNum = FloorNum
        strfloors = strfloor
        colHBLfids = New Collection
        floorParam = New FloorParamClass
        GetfloorParam(curFloorNum)
        ' mainDoc and the linked doc are both handed over, so the custom box is built against the
        ' level in the main document.
        listBox = GetLevelCustomBox(mainDoc, calcLevelId, listProjectLevel, V3D, doc, 0)
        calcResult.Clear()
        calcZDYResult.Clear()
        calcZDYQDResult.Clear()
        calcEnterpriseResult.Clear()
        ' Splits the progress share among the classes. For example, Val 60 with 3 selected classes
        ' becomes 20 added per class by SetProgress.
        Val = Val / Getlayercount()
        For Each ClassName As String In s_selectedClassNames
            ' Stops the calculation once the progress window has been closed.
            If Pro.IsDisposed Then Return
            ' Stops only when all four record counters exceed StudyCount; if any one counter is
            ' still within the limit, the loop continues.
            If IsStudyVersion AndAlso recordNavisworkCount > StudyCount AndAlso recordZdyCount > StudyCount AndAlso recordZdyQDCount > StudyCount AndAlso recordCount > StudyCount Then
                Return
            End If
            CalcByClassName(mainDoc, ClassName, calcLevelId)
        Next
    End Sub
    ''' <summary>
    ''' Works on m_doc alone. Unlike CalcIndividualCPT, it keeps the existing floorParam and
    ''' calcEnterpriseResult instead of resetting them.
    ''' </summary>
    Public Sub CalcFloorCPT(FloorNum As Integer, calcLevelId As ElementId, strfloor As String)
        curFloorNum = FloorNum
        strfloors = strfloor
        colHBLfids = New Collection
        GetfloorParam(curFloorNum)
        listBox = GetLevelCustomBox(m_doc, calcLevelId, listProjectLevel, V3D, Nothing, 0)
        calcResult.Clear()
        calcZDYResult.Clear()
        calcZDYQDResult.Clear()

        Val = Val / Getlayercount()

        ' In caption mode, each caption's class is calculated but restricted to elements whose
        ' type "标题" parameter equals curCaption.gj.
        If IsCaptionCalc Then
            For Each curCaption As Caption In s_selectedCaption
                If Pro.IsDisposed Then Return
                If IsStudyVersion AndAlso recordNavisworkCount > StudyCount AndAlso recordZdyCount > StudyCount AndAlso recordZdyQDCount > StudyCount AndAlso recordCount > StudyCount Then
                    Return
                End If
                CalcByClassName(m_doc, curCaption.ClassName, calcLevelId, curCaption.gj)
            Next

        Else
            For Each ClassName As String In s_selectedClassNames
                If Pro.IsDisposed Then Return
                If IsStudyVersion AndAlso recordNavisworkCount > StudyCount AndAlso recordZdyCount > StudyCount AndAlso recordZdyQDCount > StudyCount AndAlso recordCount > StudyCount Then
                    Return
                End If
                CalcByClassName(m_doc, ClassName, calcLevelId)

            Next
        End If
    End Sub

    ''' <summary>
    ''' Falls back to 2 when no class names are selected, which keeps the division in the callers
    ''' from being a division by zero.
    ''' </summary>
    Private Function Getlayercount()
        Dim lenlayer As Integer = 0
        lenlayer = s_selectedClassNames.Count
        If lenlayer = 0 Then
            lenlayer = 2
        End If
        Return lenlayer
    End Function

    '按分类计算各个楼层的工程量
    Private Sub CalcByClassName(doc As Document, ClassName As String, calcLevelId As ElementId, Optional caption As String = Nothing)
        ' Gets the class number that SetProgress uses to look up the display name in s_colMfno.
        Dim ClassNo As Integer = GetCPTClassByFno(ClassName, Nothing)
        Dim isZS As Boolean = False
        Dim CurObj As BaseGraphy = New BaseGraphy
        GetCPTClass(ClassName, CurObj)
        ' When CurObj is Nothing, the class is skipped entirely and the progress bar is not
        ' advanced.
        If Not CurObj Is Nothing Then
            InitBaseGraphy(CurObj)
            Dim floorElemList = GetFloorElementsByClassname(doc, ClassName, calcLevelId, caption)

            Dim judge As New Judgement
            Dim IsLineDecorate = judge.IsLineDecorate(ClassName)
            Dim IsAreaDecorate = judge.IsAreaDecorate(ClassName)
            Dim IsTP = judge.IsTP(ClassName)
            Dim IsBasics = judge.IsBasics(ClassName)
            Dim IsLDM = judge.IsLDM(ClassName)

            ' listElemall is used only for the intersection search. Calc receives just
            ' floorElemList, so the extra finish classes added below only serve as intersection
            ' candidates.
            Dim listElemall As New List(Of Element)
            If floorElemList IsNot Nothing AndAlso floorElemList.Count > 0 Then listElemall.AddRange(floorElemList)
            ' For IsTP classes the finish-layer classes are added only when the floor has elements
            ' of this class. The IsLDM branch adds its four classes unconditionally.
            If IsTP Then
                If floorElemList IsNot Nothing AndAlso floorElemList.Count > 0 Then
                    ' Collection keys must be unique, so each class name is also its own key.
                    Dim col2 As New Collection
                    col2.Add("基础垫层", "基础垫层")
                    col2.Add("勾缝线", "勾缝线")
                    col2.Add("整体面层", "整体面层")
                    col2.Add("面砖(瓷砖)", "面砖(瓷砖)")
                    col2.Add("块料面层", "块料面层")
                    col2.Add("金属面层", "金属面层")
                    col2.Add("面砖", "面砖")
                    col2.Add("柱装修", "柱装修")
                    col2.Add("成品保护", "成品保护")
                    col2.Add("层间保护", "层间保护")
                    col2.Add("层间保护(可移)", "层间保护(可移)")


                    For Each curClassName As String In col2
                        Dim curListElem As List(Of Element) = GetFloorElementsByClassname(doc, curClassName, calcLevelId)
                        If curListElem Is Nothing OrElse curListElem.Count = 0 Then Continue For
                        listElemall.AddRange(curListElem)
                    Next
                End If
            ElseIf IsLDM Then
                Dim coll As New Collection
                coll.Add("基础垫层", "基础垫层")
                coll.Add("勾缝线", "勾缝线")
                coll.Add("整体面层", "整体面层")
                coll.Add("贴装火山岩(山石)", "贴装火山岩(山石)")
                For Each lower_ClassName As String In coll
                    Dim curListElem As List(Of Element) = GetFloorElementsByClassname(doc, lower_ClassName, calcLevelId)
                    If curListElem Is Nothing OrElse curListElem.Count = 0 Then Continue For
                    listElemall.AddRange(curListElem)
                Next
            End If


            ' Fills colIntersetElems from listElemall inside listBox, with the decoration, basics
            ' and IsTP flags steering the search.
            GetAllInterElems(listBox, V3D, m_doc, listElemall, colIntersetElems, IsLineDecorate, IsAreaDecorate, IsBasics, IsTP)


            ' Runs before the empty check so that a class with no elements still advances the
            ' progress bar. The label uses the caption in caption mode.
            SetProgressByCptClass(floorElemList, ClassNo, isZS, CurObj, IIf(IsCaptionCalc, caption, ClassName))
            If floorElemList Is Nothing OrElse floorElemList.Count = 0 Then
                Return
            End If

            ' Only classes with elements reach this point. Calc runs first, and the progress share
            ' is added afterwards.
            Calc(floorElemList, CurObj, ClassName)
            SetProgress(ClassNo, Val, isZS)

        End If
    End Sub
    '初始化一些参数
    Private Sub InitBaseGraphy(curObj As BaseGraphy)
        ' Hands the graphy object this class's floor parameters and result holders, so Calc writes
        ' its output where CalcIndividualCPT and CalcFloorCPT cleared it.
        curObj.floorParam = floorParam
        curObj.calcResult = calcResult
        curObj.calcZDYResult = calcZDYResult
        curObj.calcZDYQDResult = calcZDYQDResult
        curObj.calcEnterpriseResult = calcEnterpriseResult

        curObj.curValue.floorfrom = curFloorNum

        ' An individual calculation covers a single floor (from equals to). Otherwise the upper
        ' floor comes from parsing strfloors.
        curObj.curValue.floorto = If(IsIndividualCalc, curFloorNum, PaperClass.Getlayerto(strfloors))
        curObj.ObjAxis = ObjAxis
        ' Repeat points are cleared for each class, so points from one class are not treated as
        ' repeats in the next.
        floorParam.repeatPoint.Clear()

    End Sub
    '通过分类名获取图元
    Private Function GetFloorElementsByClassname(doc As Document, classname As String, levelid As ElementId, Optional caption As String = Nothing) As List(Of Element)
        Dim floorElemList As List(Of Element) = New List(Of Element)
        ' colLevelClassnameElem is keyed by level id as a string, then by class name, and each
        ' entry holds a collection of elements. When this cache is empty, the elements are queried
        ' directly at the end of the function.
        If Not colLevelClassnameElem Is Nothing AndAlso colLevelClassnameElem.Count > 0 Then
            Dim curlevelid = levelid
            ' These classes are read from the level above. When the given level is the lowest
            ' floor, elements stored on the given level are added as well, so nothing below the
            ' first floor is lost.
            If classname = "被装可移家具" OrElse classname = "柱装修" OrElse classname = "成品保护" OrElse classname = "层间保护" OrElse classname = "层间保护(可移)" OrElse classname = "固化剂" OrElse classname = "固化剂面积" Then

                Dim upLevel = Elevation.GetNextLevel(doc, doc.GetElement(levelid), listProjectLevel)
                If Not upLevel Is Nothing Then curlevelid = upLevel.Id
                If (curlevelid.IntegerValue <> levelid.IntegerValue) AndAlso Elevation.IsLowestFloorElevation(doc, listProjectFloorLevel, listProjectLevel, levelid) AndAlso colLevelClassnameElem.Contains(levelid.IntegerValue) Then
                    Dim colClassnameElem As Collection = colLevelClassnameElem(CStr(levelid.IntegerValue))
                    If colClassnameElem IsNot Nothing AndAlso colClassnameElem.Count > 0 Then
                        If colClassnameElem.Contains(classname) Then

                            Dim col As Collection = colClassnameElem(classname)

                            If col IsNot Nothing AndAlso col.Count > 0 Then

                                For Each elem As Element In col

                                    ' In VB, caption = Nothing is also true for an empty string,
                                    ' so an empty caption disables the "标题" filter.
                                    If caption = Nothing OrElse caption = GetPropertyValue(m_doc.GetElement(elem.GetTypeId), "标题", m_doc) Then
                                        floorElemList.Add(elem)
                                    End If
                                Next

                            End If

                        End If

                    End If

                End If

            End If
            ' For these classes, elements on the given level are always added when the level above
            ' is the highest floor. The final lookup then moves to that upper level; otherwise
            ' only the given level is read.
            If classname = "挑檐" OrElse classname = "滴水" OrElse classname = "滴水槽反坎" OrElse classname = "滴水槽" Then
                Dim upLevel As Level = Elevation.GetNextLevel(doc, doc.GetElement(levelid), listProjectLevel)
                If Not upLevel Is Nothing AndAlso upLevel.Id.IntegerValue <> levelid.IntegerValue AndAlso Elevation.IsHighestFloorElevation(doc, listProjectFloorLevel, listProjectLevel, upLevel.Id) Then
                    curlevelid = upLevel.Id
                    If colLevelClassnameElem.Contains(levelid.IntegerValue) Then
                        Dim colClassnameElem As Collection = colLevelClassnameElem(CStr(levelid.IntegerValue))
                        If colClassnameElem IsNot Nothing AndAlso colClassnameElem.Count > 0 Then
                            If colClassnameElem.Contains(classname) Then

                                Dim col As Collection = colClassnameElem(classname)

                                If col IsNot Nothing AndAlso col.Count > 0 Then

                                    For Each elem As Element In col

                                        If caption = Nothing OrElse caption = GetPropertyValue(m_doc.GetElement(elem.GetTypeId), "标题", m_doc) Then
                                            floorElemList.Add(elem)
                                        End If
                                    Next

                                End If

                            End If

                        End If

                    End If

                End If

            End If

            ' Reads the level chosen above, which is either the original level or the next one up.
            If colLevelClassnameElem.Contains(curlevelid.IntegerValue) Then
                Dim colClassnameElem As Collection = colLevelClassnameElem(CStr(curlevelid.IntegerValue))
                If colClassnameElem IsNot Nothing AndAlso colClassnameElem.Count > 0 Then
                    If colClassnameElem.Contains(classname) Then

                        Dim col As Collection = colClassnameElem(classname)

                        If col IsNot Nothing AndAlso col.Count > 0 Then

                            For Each elem As Element In col
                                If caption = Nothing OrElse caption = GetPropertyValue(m_doc.GetElement(elem.GetTypeId), "标题", m_doc) Then
                                    floorElemList.Add(elem)
                                End If
                            Next

                        End If

                    End If

                End If

            End If

        Else
            ' The direct query ignores caption, so no title filtering happens on this path.
            floorElemList = GetElementByClassName(doc, classname, doc.GetElement(levelid))

        End If


        Return floorElemList
    End Function

    '根据分类设置进度条
    Private Sub SetProgressByCptClass(listElems As List(Of Element), fno As Integer, IsZS As Boolean, CurObj As BaseGraphy, classname As String)
        ' An empty class adds its full share at once and shows 100 on the component progress. A
        ' non-empty class only updates the label here, and its share is added by SetProgress after
        ' Calc.
        If listElems Is Nothing OrElse listElems.Count = 0 Then
            SetProgress(fno, Val, IsZS)
            Pro.SetProgressCPT("正在计算" & CurObj.curValue.cptClass, 100)
        Else
            Pro.SetProgress("正在计算" & strfloors & If(IsIndividualCalc, "", "的图元明细") & classname & "工程量", Pro.GetCurProgress())
        End If

    End Sub
    Private Sub SetProgress(fno As Integer, progressVal As Double, ByRef IsZS As Boolean)

        ' Class numbers missing from s_colMfno change neither the progress nor ClassType.
        If s_colMfno.Contains(fno) Then

            ' Only class number 601 sets IsZS, and the flag flows back to the caller through
            ' ByRef.
            If fno = 601 Then
                IsZS = True
            End If
            ' ClassType keeps the same text that is shown on the progress bar.
            ClassType = "正在计算" + strfloors + If(IsIndividualCalc, "", "的图元明细") + s_colMfno.Item(CStr(fno)) + "工程量"

            Pro.SetProgress("正在计算" + strfloors + If(IsIndividualCalc, "", "的图元明细") + s_colMfno.Item(CStr(fno)) + "工程量", Pro.GetCurProgress() + progressVal)

        End If


    End Sub

End Class
