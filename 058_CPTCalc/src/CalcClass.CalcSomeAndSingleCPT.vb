' Computes quantity results for a batch of Revit elements (CalcSomeCPT) or for a single element
' (CalcSingleCPT), and loads lookup tables into floorParam from the t_Feature table and from two
' XML files in the config folder next to the running assembly. Both calculation paths follow the
' same steps. They resolve a type name from the 实体类型 property and get a calculator from
' BaseGraphy.GetCPTClass. They hand it floorParam, the current element and this class's
' calcResult, calcZDYResult, calcZDYQDResult and calcEnterpriseResult, then call LoadValue and,
' only if it succeeds, Calc. Afterwards the three result collections are copied into the ByRef
' outputs and passed through ClearZeroClass. The batch path also runs ClearSomeCalcResult and a
' per-floor formula merge. State shared across calls includes curFloorNum, floorParam,
' Intersect.s_curCalcElem and the PubModule counters.
Imports System.Xml
Imports Autodesk.Revit.DB
Imports Func
Imports SqlDbOperating
Imports CptLib
Imports ProjectXmlAndImge
Imports ElevationLib
Imports RevitLib
Imports Autodesk.Revit.DB.Architecture

Partial Public Class CalcClass

    ''' <summary>
    ''' Outputs are left exactly as passed when listElem is Nothing or empty, because the method
    ''' returns before any assignment. isRoom and isStage are only forwarded to ClearZeroSome, and
    ''' stageId is used only when isStage is True.
    ''' </summary>
    Public Sub CalcSomeCPT(ByVal listElem As List(Of Element), ByVal isRoom As Boolean, ByVal isStage As Boolean, ByVal stageId As Integer, ByRef Result As Collection, ByRef ZDYResult As Collection, ByRef ZDYQDResult As Collection)
        If listElem Is Nothing OrElse listElem.Count = 0 Then
            Return
        End If
        ' Floor parameters are loaded for floor 1. Inside the loop curFloorNum is overwritten only
        ' when an element resolves to a level with a 楼层 value, so an element that does not resolve
        ' keeps the previous element's floor.
        curFloorNum = 1
        Dim axis As New AxisClass
        axis.Init(m_doc)
        ' Failures are collected per call, keyed by element id, and the success counter starts
        ' from zero each time.
        PubModule.someCalcErrorComponent = New Collection
        PubModule.someCalcComponentCount = 0

        GetSomefloorParam(curFloorNum)
        Dim arrayCalcClass As New Collection
        Dim arrayfloorParam As New ArrayList

        Dim eTest As Element = Nothing
        Dim pSngFrmPrg As New FrmSingleProgress
        pSngFrmPrg.Text = "正在计算..."
        pSngFrmPrg.Show()
        If listElem.Count > 0 Then
            Try
                Dim typename = String.Empty
                Dim listNewElem = New List(Of Element)
                Dim listDelElem = New List(Of Element)
                ' The listed floor types are rebuilt by CreateFloorByEdgeArray into merge.
                ' Originals that produced replacements are queued rather than removed here,
                ' because changing a List while a For Each runs over it throws
                ' InvalidOperationException.
                For Each item In listElem
                    If TypeOf item Is Floor Then
                        typename = MemoryProperDataClass.GetComponentClassName(item, m_doc, "实体类型")

                        If typename = "板" OrElse typename = "地面" OrElse typename = "板桩" OrElse typename = "散水" OrElse typename = "地坪" Then
                            Dim clac = New CreationClass
                            Dim merge = New List(Of Element)
                            clac.CreateFloorByEdgeArray(m_doc, m_doc.Application, item, merge)
                            If merge IsNot Nothing AndAlso merge.Count > 0 Then
                                listNewElem.AddRange(merge)
                                listDelElem.Add(item)
                            End If
                        End If
                    End If
                Next
                ' The caller's list is changed in place, so after the call it holds the
                ' replacement floors instead of the originals.
                If listNewElem.Count > 0 Then
                    For Each del In listDelElem
                        If listElem.Contains(del) Then
                            listElem.Remove(del)
                        End If
                    Next
                    listElem.AddRange(listNewElem)
                End If
            Catch ex As Exception

            End Try
            ' Each element advances the bar by 100. For example, 3 elements give Maximum 300 and
            ' the steps 100, 200, 300. The guard on the next lines keeps Value from passing
            ' Maximum, which a ProgressBar rejects with an exception.
            pSngFrmPrg.pSngBar.Maximum = listElem.Count * 100
        End If

        Dim objGraphy As New BaseGraphy
        For i As Integer = 0 To listElem.Count - 1

            Try
                If pSngFrmPrg.pSngBar.Value + 100 <= pSngFrmPrg.pSngBar.Maximum Then
                    pSngFrmPrg.pSngBar.Value += 100
                End If
                eTest = listElem(i)
                ' This check applies only when IsStudyVersion is True. Once all three record
                ' counts exceed StudySomeCount, the rest of the list is skipped, but the result
                ' assembly below still runs.
                If PubModule.recordSomeCount > PubModule.StudySomeCount _
                AndAlso PubModule.recordSomeZdyCount > PubModule.StudySomeCount _
                AndAlso PubModule.recordSomeZdyQDCount > PubModule.StudySomeCount _
                AndAlso PubModule.IsStudyVersion = True Then
                    Exit For
                End If
                Dim mainElem As Element = Nothing
                ' An attached element is replaced by its main element, so several attachments of
                ' one host lead to a single calculation of that host.
                Dim JudgeIsAttachElem = BaseGraphy.IsAttachElem(eTest, mainElem)
                If JudgeIsAttachElem Then
                    eTest = mainElem
                End If
                If eTest Is Nothing Then
                    Continue For
                End If
                ' Ids are used as Collection keys (converted to strings), so each element id is
                ' calculated at most once per call. A host reached again through another
                ' attachment is skipped.
                If arrayCalcClass.Count = 0 Then
                    arrayCalcClass.Add(eTest, eTest.Id.IntegerValue)
                Else
                    If arrayCalcClass.Contains(eTest.Id.IntegerValue) Then
                        Continue For
                    Else
                        arrayCalcClass.Add(eTest, eTest.Id.IntegerValue)
                    End If
                End If
                ' Elements without a type name are dropped before any calculator is chosen. The
                ' distinct names gathered in arrayfloorParam drive the per-floor merge at the end.
                Dim typename = RevitDBOClass.GetProperValue(eTest, m_doc, "实体类型")
                If typename Is Nothing OrElse typename = "" Then
                    Continue For
                End If
                If Not arrayfloorParam.Contains(typename) Then
                    arrayfloorParam.Add(typename)
                End If

                Dim objelement As Element = Nothing
                ' The element's level is found against listProjectLevel, using a different lookup
                ' for FilledRegion than for other elements. Its 楼层 property becomes curFloorNum
                ' through implicit conversion, so a non-numeric value throws and the element is
                ' recorded as an error.
                If TypeOf eTest Is FilledRegion Then
                    objelement = Elevation.GetElementElevation(m_doc, eTest, listProjectLevel)
                Else
                    objelement = Elevation.GetGirderElementElevation(m_doc, eTest, listProjectLevel)
                End If
                If objelement IsNot Nothing AndAlso RevitDBOClass.GetProperValue(objelement, m_doc, "楼层") IsNot Nothing AndAlso RevitDBOClass.GetProperValue(objelement, m_doc, "楼层").Length > 0 Then

                    Dim judgeElem = New Judgement
                    Dim countLevel As Integer = listProjectFloorLevel.Count
                    curFloorNum = RevitDBOClass.GetProperValue(objelement, m_doc, "楼层")
                    ' targetFloorNum comes from the last entry of listProjectFloorLevel. Main
                    ' girders, IsXJB elements and any element at or above that floor take their
                    ' floor from the level GetFormerLevel returns. For example, with a last floor
                    ' of 5, an element on floor 5 is reassigned. An empty list makes Item(-1)
                    ' throw, so the element goes to the error collection.
                    Dim targetFloorNum As Integer = RevitDBOClass.GetProperValue(listProjectFloorLevel.Item(countLevel - 1), m_doc, "楼层")
                    If judgeElem.IsMainGirder(m_doc, eTest) OrElse judgeElem.IsXJB(m_doc, eTest) OrElse curFloorNum >= targetFloorNum Then
                        objelement = Elevation.GetFormerLevel(m_doc, objelement, listProjectLevel)
                        curFloorNum = RevitDBOClass.GetProperValue(objelement, m_doc, "楼层")
                    End If
                End If
                ' When no calculator results for the type name, the element is skipped and is not
                ' counted.
                BaseGraphy.GetCPTClass(typename, objGraphy)
                If objGraphy Is Nothing Then
                    Continue For
                End If
                ' Results are read back from Me.calcResult and its siblings after the loop, so
                ' Calc is expected to write into the collections handed over here.
                objGraphy.floorParam = floorParam
                objGraphy.calcResult = Me.calcResult
                objGraphy.calcZDYResult = Me.calcZDYResult
                objGraphy.calcZDYQDResult = Me.calcZDYQDResult
                objGraphy.calcEnterpriseResult = Me.calcEnterpriseResult

                objGraphy.curValue.floorfrom = curFloorNum
                objGraphy.curValue.floorto = PaperClass.Getlayerto(strfloors)
                objGraphy.ObjAxis = axis
                objGraphy.curValue.floorfrom = curFloorNum
                If isStage Then
                    objGraphy.curValue.pfid = stageId
                End If
                ' repeatPoint is emptied before each element so that points recorded for the
                ' previous element do not affect this one.
                floorParam.repeatPoint.Clear()
                objGraphy.curValue.fid = eTest.Id.IntegerValue
                objGraphy.curEle = eTest
                ' The shared static must point at the current element before LoadValue and Calc
                ' run.
                Intersect.s_curCalcElem = eTest
                ' When LoadValue returns False the element is skipped without an error entry and
                ' without counting.
                If Not objGraphy.LoadValue Then
                    Continue For
                End If 'Judge if the element is a cpt
                objGraphy.Calc()
                PubModule.someCalcComponentCount += 1
                PubModule.stageCalcComponentCount += 1
            Catch ex As Exception
                ' Any exception in the steps above records the element by id, and the loop moves
                ' on to the next element.
                If eTest IsNot Nothing Then
                    PubModule.someCalcErrorComponent.Add(eTest, eTest.Id.IntegerValue)
                End If

            End Try
        Next

        ' The progress form is closed and disposed before the results are assembled.
        pSngFrmPrg.pSngBar.Value = pSngFrmPrg.pSngBar.Maximum
        pSngFrmPrg.pSngBar.Dispose()
        pSngFrmPrg.Close()
        pSngFrmPrg.Dispose()

        ' The outputs are replaced with new collections that hold the same items as Me.calcResult
        ' and its siblings, read with 1-based Collection indexing.
        Result = New Collection
        ZDYResult = New Collection
        ZDYQDResult = New Collection
        If Me.calcResult IsNot Nothing Then
            For i As Integer = 1 To Me.calcResult.Count
                Result.Add(Me.calcResult(i))
            Next
        End If
        If Me.calcZDYResult IsNot Nothing Then
            For i As Integer = 1 To Me.calcZDYResult.Count
                ZDYResult.Add(Me.calcZDYResult(i))
            Next
        End If
        If Me.calcZDYQDResult IsNot Nothing Then
            For i As Integer = 1 To Me.calcZDYQDResult.Count
                ZDYQDResult.Add(Me.calcZDYQDResult(i))
            Next
        End If

        '-----------------------start ----2019.02.17
        Dim clearClass = New ClearZeroClass
        If Result IsNot Nothing AndAlso Result.Count > 0 Then
            '大于0的不输出，小于0的全部清零，注意-1的特殊转换
            clearClass.ClearZero(Result)
            '将局部计算结果转换，保留大于0的结果，小于等于0的都不保留
            clearClass.ClearSomeCalcResult(False, False)
        End If
        ' Each result set uses its own flag pair for ClearSomeCalcResult: (False, False) for
        ' Result, (True, False) here, and (True, True) for ZDYQDResult. ClearSomeCalcResult takes
        ' no collection argument, so each call follows ClearZero on the same instance.
        If ZDYResult IsNot Nothing AndAlso ZDYResult.Count > 0 Then
            clearClass.ClearZero(ZDYResult)
            clearClass.ClearSomeCalcResult(True, False)
        End If

        If ZDYQDResult IsNot Nothing AndAlso ZDYQDResult.Count > 0 Then
            clearClass.ClearZero(ZDYQDResult)
            clearClass.ClearSomeCalcResult(True, True)
        End If
        '-----------------------end ---- 2019.02.17

        Dim listLevelNum = Elevation.GetFloorNum(m_doc, listProjectLevel)
        ' For each floor with a 楼层 value, the three result sets are merged by formula and then
        ' cleared with from and to both set to that floor. This stage works on Me.calcResult and
        ' its siblings, not on the Result outputs built above, and runs only if at least one
        ' element had a type name.
        If arrayfloorParam.Count > 0 AndAlso listLevelNum IsNot Nothing AndAlso listLevelNum.Count > 0 Then

            For Each levelItem In listLevelNum
                Dim _floornum = RevitDBOClass.GetProperValue(levelItem, m_doc, "楼层")
                If _floornum IsNot Nothing AndAlso _floornum.Length > 0 Then
                    Dim Cls = New CalcCptSameClass
                    Cls.UnionSameFormula(GraphicsMathLib.PubModule.CadObj, g_db, _floornum, Me.calcResult, Me.calcZDYResult, Me.calcZDYQDResult, arrayfloorParam)
                    Dim clearZeroSpecialClass = New ClearZeroClass
                    clearZeroSpecialClass.ClearZeroSome(_floornum, _floornum, Me.calcResult, Me.calcZDYResult, arrayfloorParam, True, False, isRoom, isStage)
                    clearZeroSpecialClass.ClearZeroSome(_floornum, _floornum, Me.calcResult, Me.calcZDYQDResult, arrayfloorParam, True, True, isRoom, isStage)
                    clearZeroSpecialClass.ClearZeroSome(_floornum, _floornum, Me.calcResult, Me.calcZDYResult, arrayfloorParam, False, False, isRoom, isStage)
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' The unjoin runs inside its own transaction, since Revit requires an open transaction to
    ''' change the model. Any exception rolls it back, leaving the document unchanged. Start sits
    ''' outside the Try, so a failure to start reaches the caller.
    ''' </summary>
    Private Sub UnJoinGeometry(ByVal doc As Document, ByVal curElem As Element)
        Dim tran = New Transaction(doc, "change")
        tran.Start()
        Try
            RevitVersionClass.UnjoinGeometry(doc, curElem, False)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
        End Try

    End Sub
    ''' <summary>
    ''' 针对单图元计算，不涉及普通计算中复杂的清零操作
    ''' </summary>
    ''' <param name="elm"></param>
    ''' <param name="Result"></param>
    ''' <param name="ZDYResult"></param>
    ''' <param name="ZDYQDResult"></param>
    ''' <remarks></remarks>
    Public Sub CalcSingleCPT(ByVal elm As Element, ByRef Result As Collection, ByRef ZDYResult As Collection, ByRef ZDYQDResult As Collection)
        If elm Is Nothing Then
            Exit Sub '获取单个Element失败，返回
        End If
        Dim judge = New Judgement
        ' Elements of the appointed types return with no message and with the outputs untouched.
        Dim isAppoint = judge.IsAppointType(elm)
        If isAppoint Then
            Return
        End If
        curFloorNum = 1
        Dim lngId As Integer = elm.Id.IntegerValue
        Dim typename As String = MemoryProperDataClass.GetComponentClassName(elm, m_doc, "实体类型")
        ' An empty type name on a Group is replaced by the type name of the element
        ' GetHjdElemInGroup returns. GetQDDEType then uses the final name, and its result selects
        ' the floor parameters loaded below.
        GetComponentClassNameByGroup(elm, typename)
        Dim curQDDEType As Integer = GetQDDEType(elm, typename)


        ' When the check returns True, the element is abandoned and the outputs keep their prior
        ' values.
        Dim whetherQXCurElem As Boolean = ShowNoClassnameMessage(elm, typename) '判断是否是空名图元
        If whetherQXCurElem Then
            Exit Sub
        End If
        Dim objGraphy As New BaseGraphy
        BaseGraphy.GetCPTClass(typename, objGraphy)
        GetSinglefloorParam(curFloorNum, curQDDEType)
        Dim exhibitClass As New Prompt
        ' Without a calculator the method always exits. Only the 钢筋 type gets a dedicated message,
        ' and other types exit silently.
        If objGraphy Is Nothing Then
            If typename = "钢筋" Then
                exhibitClass.ShowNonSpecifiedMessage(elm) '显示专门提示不能计算钢筋信息
                Exit Sub
            End If
            Exit Sub
        End If

        objGraphy.ObjAxis = New AxisClass
        objGraphy.floorParam = floorParam
        objGraphy.calcResult = calcResult
        objGraphy.calcZDYResult = calcZDYResult
        objGraphy.calcZDYQDResult = calcZDYQDResult
        objGraphy.calcEnterpriseResult = calcEnterpriseResult
        objGraphy.curValue.floorfrom = curFloorNum
        floorParam.repeatPoint.Clear()
        objGraphy.curValue.fid = lngId
        objGraphy.curEle = elm
        Intersect.s_curCalcElem = elm
        ' When LoadValue fails, the outcome depends on the type name. A non-empty name shows the
        ' unsolved message. An empty name shows the uncategorized message, except for a
        ' FilledRegion, which ends with no message. In every failure case the outputs stay as
        ' passed.
        If Not objGraphy.LoadValue Then
            If typename = "" Then
                If Not TypeOf elm Is FilledRegion Then
                    exhibitClass.ShowUncategorizedMessage(elm) '显示未分类提示
                    Exit Sub
                End If
            Else
                exhibitClass.ShowUnSolvedMessage(elm)
                Exit Sub
            End If

        Else
            ' No level lookup happens on this path, so floorfrom is always 1 (curFloorNum is set
            ' to 1 above). No stage id is set.
            objGraphy.Calc()


            Result = New Collection
            ZDYResult = New Collection
            ZDYQDResult = New Collection
            If Me.calcResult IsNot Nothing Then
                For i As Integer = 1 To Me.calcResult.Count
                    Result.Add(Me.calcResult(i))
                Next
            End If
            If Me.calcZDYResult IsNot Nothing Then
                For i As Integer = 1 To Me.calcZDYResult.Count
                    ZDYResult.Add(Me.calcZDYResult(i))
                Next
            End If
            If Me.calcZDYQDResult IsNot Nothing Then
                For i As Integer = 1 To Me.calcZDYQDResult.Count
                    ZDYQDResult.Add(Me.calcZDYQDResult(i))
                Next
            End If

            ' Unlike the batch path, only ClearZero runs: there is no ClearSomeCalcResult and no
            ' per-floor merge.
            Dim clearClass = New ClearZeroClass
            If Result IsNot Nothing AndAlso Result.Count > 0 Then
                clearClass.ClearZero(Result)
            End If
            If ZDYResult IsNot Nothing AndAlso ZDYResult.Count > 0 Then
                clearClass.ClearZero(ZDYResult)

            End If

            If ZDYQDResult IsNot Nothing AndAlso ZDYQDResult.Count > 0 Then
                clearClass.ClearZero(ZDYQDResult)
            End If
        End If
    End Sub

    ''' <summary>
    ''' typename changes only when it is empty and elem is a Group with a resolvable inner element.
    ''' Otherwise it comes back unchanged, possibly still empty.
    ''' </summary>
    Public Sub GetComponentClassNameByGroup(ByVal elem As Element, ByRef typename As String)
        If typename = String.Empty AndAlso TypeOf elem Is Group Then
            Dim hjdElem As Element = BaseGraphy.GetHjdElemInGroup(m_doc, elem)
            If hjdElem IsNot Nothing Then
                typename = MemoryProperDataClass.GetComponentClassName(hjdElem, m_doc, "实体类型")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each t_Feature row of class CptJudgeAttribute becomes a CheckFace in
    ''' floorParam.colCheckFace, keyed by fClass followed by fvalue. For example, fvalue X gives the
    ''' key CptJudgeAttributeX. A repeated key keeps the first row. If the query returns False,
    ''' nothing is loaded.
    ''' </summary>
    Private Sub GetCheckFace()
        Dim ds As DataSet = Nothing '声明DataSet实例
        Dim strSql As String = ""
        strSql = "select * from t_Feature where fName is not null and Fvalue is not null and FClass='CptJudgeAttribute';"
        ' Parameters are cleared so that ones left over from an earlier query on the shared g_db
        ' are not attached to this one.
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, ds, "t_Feature") Then
            ' OrElse short-circuits, so Tables(0) is read only when ds exists.
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                If ds IsNot Nothing Then
                    ds.Dispose()
                End If
                ds = Nothing
                Exit Sub
            End If
            For Each mds_Row As DataRow In ds.Tables(0).Rows
                Dim objCheckFace = New CheckFace
                If mds_Row("id") IsNot Nothing AndAlso Not IsDBNull(mds_Row("id")) Then
                    objCheckFace.id = mds_Row("id")
                End If
                If mds_Row("fClass") IsNot Nothing AndAlso Not IsDBNull(mds_Row("fClass")) Then
                    objCheckFace.typename = mds_Row("fClass")
                End If
                If mds_Row("fvalue") IsNot Nothing AndAlso Not IsDBNull(mds_Row("fvalue")) Then
                    objCheckFace.countitem = mds_Row("fvalue")
                End If
                If mds_Row("fFace") IsNot Nothing AndAlso Not IsDBNull(mds_Row("fFace")) Then
                    objCheckFace.face = mds_Row("fFace")
                End If
                If Not floorParam.colCheckFace.Contains(mds_Row("fClass") & mds_Row("fvalue")) Then
                    floorParam.colCheckFace.Add(objCheckFace, mds_Row("fClass") & mds_Row("fvalue"))
                End If
            Next
            ds.Dispose()
            ds = Nothing
        End If

    End Sub
    ''' <summary>
    ''' The root doc element's iszdy attribute sets IsZdyParam only when it is exactly "1". Each
    ''' root child adds a DicCharacteristic entry under its typename, built from the grandchildren
    ''' that have a non-empty iscpt attribute (GetAttribute returns an empty string when the
    ''' attribute is absent). Any exception, such as a missing file, ends loading and keeps the
    ''' entries added so far.
    ''' </summary>
    Private Sub GetCharacteristic()
        Dim parentpath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Dim path As String = parentpath & "\config\FeaturesDedection.xml"
        Dim doc As New XmlDocument
        Try
            Dim objXmlHelper = New docConfigLib
            Dim objDoc = objXmlHelper.loadXml(path)
            Dim node = objDoc.SelectSingleNode("doc")

            Dim nodeChildren As XmlElement = node

            If "1" = nodeChildren.GetAttribute("iszdy") Then
                PubModule.IsZdyParam = True
            Else
                PubModule.IsZdyParam = False
            End If
            For Each curNode As XmlElement In nodeChildren.ChildNodes
                Dim strName As String = curNode.GetAttribute("typename")
                Dim listCharacteristic As New List(Of Characteristic)
                For Each cNode As XmlElement In curNode.ChildNodes
                    Dim objIsCpt As String = cNode.GetAttribute("iscpt")
                    If objIsCpt = "" Then
                        Continue For
                    Else
                        Dim fname As String = cNode.GetAttribute("typename")
                        Dim fvalue As String = cNode.GetAttribute("fvalue")

                        listCharacteristic.Add(New Characteristic(fname, fvalue, objIsCpt))
                    End If
                Next
                floorParam.DicCharacteristic.Add(strName, listCharacteristic)
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The file is read as three levels. Root children are grouped by typename into colTypenames,
    ''' and their children are grouped by typename inside those collections. A typename repeated at
    ''' either level merges into the existing collection. Each grandchild becomes a Dedections
    ''' object. The finished tree replaces floorParam.colDedectionContent, and load errors are not
    ''' caught here.
    ''' </summary>
    Private Sub GetDedectionsContent()
        Dim parentpath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Dim path As String = parentpath & "\config\Dedections.xml"
        If path <> "" Then
            Dim colTypenames As New Collection
            Dim docment As New XmlDocument
            docment.Load(path)
            Dim node As XmlNode = docment.SelectSingleNode("doc")
            Dim objCollection As Collection = Nothing
            For Each xmlNodex As XmlElement In node.ChildNodes
                Dim typename = xmlNodex.GetAttribute("typename")
                If (colTypenames.Contains(typename)) Then
                    objCollection = colTypenames.Item(typename)
                Else
                    objCollection = New Collection
                    colTypenames.Add(objCollection, typename)
                End If
                If xmlNodex.ChildNodes.Count <> 0 Then
                    Dim objChildCollection As Collection = Nothing
                    For Each curNodeChild As XmlElement In xmlNodex.ChildNodes
                        Dim objcurName As String = curNodeChild.GetAttribute("typename")
                        If (objCollection.Contains(objcurName)) Then
                            objChildCollection = objCollection.Item(objcurName)
                        Else
                            objChildCollection = New Collection
                            objCollection.Add(objChildCollection, objcurName)
                        End If
                        If curNodeChild.ChildNodes.Count <> 0 Then
                            For Each curNode As XmlElement In curNodeChild.ChildNodes
                                Dim objDedections As New Dedections
                                objDedections.name = curNode.GetAttribute("typename")
                                objDedections.colClassname = New Collection
                                ' Split always yields at least one item, so an empty name
                                ' attribute adds one empty-string entry. For example, A;B adds two
                                ' entries keyed A and B. A repeated name such as A;A throws,
                                ' because Collection keys must be unique and are compared without
                                ' regard to case.
                                Dim arrayName As String() = curNode.GetAttribute("name").Split(";"c)
                                If arrayName.Length > 0 Then
                                    For Each item In arrayName
                                        objDedections.colClassname.Add(item, item)
                                    Next
                                End If

                                objChildCollection.Add(objDedections)
                            Next
                        End If
                    Next
                End If
            Next
            floorParam.colDedectionContent = colTypenames
        End If

    End Sub

End Class
