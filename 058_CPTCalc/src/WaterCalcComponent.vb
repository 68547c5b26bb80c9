' A Windows Forms dialog that lets the user pick individual documents (the host Revit document and
' each linked document) and component classes from two trees, then runs a split quantity
' calculation for each checked document on every floor. On load, floor data is read from the host
' document into floor-number and level-id collections and rewritten to the tubFloor table, the
' component tree is built from the CPtclass table, and the individual tree is built from the
' document and its links. OK first loads the already-recorded MFNo/ElemID keys from four record
' tables into shared collections handed to ClearZeroClass. It then validates the selections, fills
' CalcComponent's shared selection lists and calls Calc, which loops over the checked documents
' and floors through CalcClass and CalcCptSameClass. Much of the state travels through
' module-level fields such as m_doc, g_db and the record counters, so the load handlers must run
' before OK.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports CptLib

Imports ProjectXmlAndImge
Imports System.IO
Imports System.Xml

Imports RevitLib
Imports SqlDbOperating
Imports UIFrameworkServices

Public Class WaterCalcComponent
    ''' <summary>
    ''' Replaced by a fresh instance for each individual in Calc and passed to CalcClass, then set
    ''' to Nothing after that individual.
    ''' </summary>
    Private ObjAxis As New Func.AxisClass
    ''' <summary>
    ''' Hold the result collections of the current CalcClass instance while one individual is
    ''' calculated, so UnionSameCpt works on the same collections CalcClass filled; reset to Nothing
    ''' afterwards.
    ''' </summary>
    Private calcResult As Collection
    Private calcZDYResult As Collection
    Private calcZDYQDResult As Collection
    Private calcEnterpriseResult As Collection

    ''' <summary>
    ''' Filled by InitFloor and read by Calc: ColLeveId maps a floor number (string key) to that
    ''' level's ElementId, and floorNum holds each distinct floor number under the same key.
    ''' </summary>
    Private ColLeveId As Collection
    Private floorNum As New Collection
    Public Shared floorLevel As New Collection
    Public Shared floorClassname As New Collection

    ''' <summary>
    ''' Key sets of components already written to the record tables, rebuilt on each
    ''' GetProjectCalculatedCount call; each key is MFNo joined with ElemID, and the stored value is
    ''' always 1.
    ''' </summary>
    Public Shared colResult As Collection
    Public Shared colZdyResult As Collection
    Public Shared colNavisworkResult As Collection

    ''' <summary>
    ''' When True, InitNode shows only the FurnitureTyeps class names in their database order; when
    ''' False, it excludes those names and reorders the rest by cptTypeConfig.xml.
    ''' </summary>
    Public IsFurnitureCalc As Boolean = False
    Public IsCaptionCalc As Boolean = False
    Private FurnitureTyeps() As String = {"橱", "椅", "沙发", "家具", "水槽", "建模饰体", "桌", "厨具设备"}

    ''' <summary>
    ''' Every leaf node created by AddSubNode, each tagged with a Caption; GetSelectedClassnames
    ''' scans this list rather than walking the tree.
    ''' </summary>
    Private CptNodes As List(Of TreeNode)
    Public CaptionNode As Dictionary(Of String, TreeNode)

    ''' <summary>
    ''' 获取已统计的工程量
    ''' </summary>
    Private Function GetProjectCalculatedCount() As Double
        ' New collections on each call, so repeated OK clicks never carry keys over from an
        ' earlier run.
        colResult = New Collection
        colZdyResult = New Collection
        colNavisworkResult = New Collection
        ' The four queries share one pattern: distinct MFNo/ElemID pairs, the row count stored in
        ' a record counter for the study-version limit, and each pair with neither column null
        ' added once under its combined key.
        Dim strSQLCommand As String = "select distinct MFNo,ElemID from RecordNavisworkComponent"
        g_db.SqlParameters.Clear()
        Dim ds As DataSet = Nothing
        Dim rowCaption As DataRow
        If g_db.QueryInterfacePara(strSQLCommand, ds, "") Then
            ' The counter takes all returned rows, including rows skipped below for a null column.
            recordNavisworkCount = ds.Tables(0).Rows.Count
            For Each rowCaption In ds.Tables(0).Rows
                If Not IsDBNull(rowCaption.Item("MFNo")) AndAlso Not IsDBNull(rowCaption.Item("ElemID")) Then
                    ' Collection.Add throws on a duplicate key, so the Contains test is needed
                    ' when two distinct pairs combine into the same key.
                    If Not colNavisworkResult.Contains(CStr(rowCaption.Item("MFNo")) + rowCaption.Item("ElemID")) Then
                        colNavisworkResult.Add(1, CStr(rowCaption.Item("MFNo")) + rowCaption.Item("ElemID"))
                    End If
                End If
            Next
        End If

        strSQLCommand = "select distinct MFNo,ElemID from RecordZDYComponent"
        g_db.SqlParameters.Clear()
        ds = Nothing
        If g_db.QueryInterfacePara(strSQLCommand, ds, "") Then
            recordZdyCount = ds.Tables(0).Rows.Count
            For Each rowCaption In ds.Tables(0).Rows
                If Not IsDBNull(rowCaption.Item("MFNo")) AndAlso Not IsDBNull(rowCaption.Item("ElemID")) Then
                    If Not colZdyResult.Contains(CStr(rowCaption.Item("MFNo")) + rowCaption.Item("ElemID")) Then
                        colZdyResult.Add(1, CStr(rowCaption.Item("MFNo")) + rowCaption.Item("ElemID"))
                    End If
                End If
            Next
        End If

        ' Rows from RecordZDYQDComponent go into colZdyResult together with the RecordZDYComponent
        ' keys; only their counter is kept apart.
        strSQLCommand = "select distinct MFNo,ElemID from RecordZDYQDComponent"
        g_db.SqlParameters.Clear()
        ds = Nothing
        If g_db.QueryInterfacePara(strSQLCommand, ds, "") Then
            recordZdyQDCount = ds.Tables(0).Rows.Count
            For Each rowCaption In ds.Tables(0).Rows
                If Not IsDBNull(rowCaption.Item("MFNo")) AndAlso Not IsDBNull(rowCaption.Item("ElemID")) Then
                    If Not colZdyResult.Contains(CStr(rowCaption.Item("MFNo")) + rowCaption.Item("ElemID")) Then
                        colZdyResult.Add(1, CStr(rowCaption.Item("MFNo")) + rowCaption.Item("ElemID"))
                    End If
                End If
            Next
        End If

        strSQLCommand = "select distinct MFNo,ElemID from RecordComponent "

        g_db.SqlParameters.Clear()
        ds = Nothing
        If g_db.QueryInterfacePara(strSQLCommand, ds, "") Then
            recordCount = ds.Tables(0).Rows.Count
            For Each rowCaption In ds.Tables(0).Rows
                If Not IsDBNull(rowCaption.Item("MFNo")) AndAlso Not IsDBNull(rowCaption.Item("ElemID")) Then
                    If Not colResult.Contains(CStr(rowCaption.Item("MFNo")) + rowCaption.Item("ElemID")) Then
                        colResult.Add(1, CStr(rowCaption.Item("MFNo")) + rowCaption.Item("ElemID"))
                    End If
                End If
            Next
        End If

        ' Publishes the same collection objects to ClearZeroClass so it sees the key sets just
        ' built.
        ClearZeroClass.colNavisworkResult = colNavisworkResult
        ClearZeroClass.colZdyResult = colZdyResult
        ClearZeroClass.colResult = colResult
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Refreshes the four record counters that the study-version test below reads.
        GetProjectCalculatedCount()
        If IsStudyVersion Then
            ' Blocks only when all four counters exceed StudyCount; if any one is at or below it,
            ' the run continues, and Calc repeats the same test for each individual.
            If recordNavisworkCount > StudyCount AndAlso _
            recordZdyCount > StudyCount AndAlso _
            recordZdyQDCount > StudyCount AndAlso _
            recordCount > StudyCount Then
                MsgBox("所使用的试用版本仅计算" & CStr(StudyCount) & "个构件，如需全部构件需要购买正版软件，感谢您的支持！", MsgBoxStyle.OkOnly, "提示")
                Return
            End If
        End If

        ' Validation order: individuals first, then classes; each Show helper displays its message
        ' and returns True to stop the click.
        Dim IsFloorSelected As Boolean = IsIndividualSelecte()
        If ShowNoIndividualMessage(IsFloorSelected) Then
            Return
        End If

        ' Must run before ShowNoClassnameMessage, because it rebuilds the list that the check
        ' reads.
        GetSelectedClassnames()
        If ShowNoClassnameMessage(CalcComponent.s_selectedClassNames) Then
            Return
        End If

        ' The dialog is minimized while Calc runs its own progress form.
        MinimizeBox = True
        WindowState = FormWindowState.Minimized

        Me.Calc()
        ' The log dialog opens after Calc whether Calc returned True or False, showing the entries
        ' collected in BaseGraphy.LogRecond.
        Dim l As LogDlg = New LogDlg
        l.LogCol = BaseGraphy.LogRecond
        l.Show()

        If IsCompleteCalc Then
            OK_Button.Enabled = False
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True as soon as any direct child of the first root node is checked; deeper levels
    ''' are not inspected.
    ''' </summary>
    Private Function IsIndividualSelecte() As Boolean
        With TreeViewIndividual.Nodes.Item(0)
            For i = 0 To .Nodes.Count - 1
                If .Nodes.Item(i).Checked Then
                    Return True
                End If
            Next
        End With
        Return False
    End Function

    ''' <summary>
    ''' Returns True, meaning abort, after telling the user that no individual is checked.
    ''' </summary>
    Private Function ShowNoIndividualMessage(ByVal IsFloorSelected As Boolean) As Boolean
        If Not IsFloorSelected Then
            MessageBox.Show("请选择要计算的个体工程数据", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Rebuilds both shared lists from the checked leaves. Class names are deduplicated, but a
    ''' Caption is appended for every checked leaf, so two checked leaves with the same name give
    ''' one class name and two captions.
    ''' </summary>
    Private Sub GetSelectedClassnames()
        CalcComponent.s_selectedClassNames = New List(Of String)
        CalcComponent.s_selectedCaption = New List(Of Caption)

        For i = 0 To CptNodes.Count - 1
            Dim Node As TreeNode = CptNodes(i)
            If Node.Checked = True Then
                Dim className As String = CType(Node.Tag, Caption).ClassName
                If Not CalcComponent.s_selectedClassNames.Contains(className) Then
                    CalcComponent.s_selectedClassNames.Add(className)
                End If
                CalcComponent.s_selectedCaption.Add(CType(Node.Tag, Caption))
            End If
        Next
    End Sub

    ''' <summary>
    ''' A True result means the caller must stop, since nothing would be calculated without a
    ''' selected class.
    ''' </summary>
    Private Function ShowNoClassnameMessage(ByVal classnames As List(Of String)) As Boolean
        If classnames.Count = 0 Then
            MessageBox.Show("请选择要计算构件", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Counts the checked direct children of the first root. Calc divides 100 by this count for
    ''' each individual's progress share, which is why Calc returns early on zero; for example, 4
    ''' checked individuals give a share of 25.
    ''' </summary>
    Private Function GetCalcIndividualCounts(ByVal tvFloor As TreeView) As Integer
        Dim IndividualCounts As Integer = 0

        With tvFloor.Nodes.Item(0)
            If .Nodes.Count = 0 Then
                Return 0
            End If

            For i = 0 To .Nodes.Count - 1
                If .Nodes.Item(i).Checked Then
                    IndividualCounts = IndividualCounts + 1
                End If
            Next
        End With

        Return IndividualCounts
    End Function

    ''' <summary>
    ''' Rebuilds the collection from scratch, keyed by the string form of each class's MFno with the
    ''' display name as the item, so the name can be found from an MFno. Collection.Add throws on a
    ''' repeated key, so every MFno listed here must be distinct.
    ''' </summary>
    Private Sub InitMfno(ByRef colMfno As Collection)
        colMfno = New Collection
        colMfno.Add("桩", CStr(PoleClass.MFno))
        colMfno.Add("墙", CStr(WallClass.MFno))
        colMfno.Add("格栅", CStr(GriderClass.MFno))
        colMfno.Add("板", CStr(BoardClass.MFno))
        colMfno.Add("圈梁地圈梁", CStr(QFGGirderClass.MFno))
        colMfno.Add("门窗", CStr(DoorWindowClass.MFno))
        colMfno.Add("装饰", CStr(DecorateClass.MFno))
        colMfno.Add("包围", CStr(BaoWenClass.MFno))
        colMfno.Add("地梁承台", CStr(DLCTClass.MFno))
        colMfno.Add("楼(台)梯", CStr(StairClass.MFno))
        colMfno.Add("土石方", CStr(TTJClass.MFno))
        colMfno.Add("脚手架", CStr(MTJClass.MFno))
        colMfno.Add("混凝土模板", CStr(JCLClass.MFno))
        colMfno.Add("散水斜坡", CStr(SKFSClass.MFno))
        colMfno.Add("建筑基础", CStr(JSJClass.MFno))
        colMfno.Add("抗水卷材", CStr(JKKWClass.MFno))
        colMfno.Add("电缆（通）道含接地", CStr(DBHJDClass.MFno))
        colMfno.Add("电杆、拉线", CStr(DBFSClass.MFno))
        colMfno.Add("拨火杆", CStr(CBFSClass.MFno))
        colMfno.Add("接地", CStr(JZMJClass.MFno))
        colMfno.Add("泛水（檐沟）", CStr(FlashingClass.MFno))
        colMfno.Add("空调板", CStr(KTBClass.MFno))
        colMfno.Add("栗薄墙扶壁柱", CStr(LBQHJDClass.MFno))
        colMfno.Add("坡道（道）", CStr(RampwayClass.MFno))
        colMfno.Add("SS", CStr(SSClass.MFno))
        colMfno.Add("台阶", CStr(StepClass.MFno))
        colMfno.Add("线槽(沟)", CStr(TrenchClass.MFno))
        colMfno.Add("电缆", CStr(CableClass.MFno))
        colMfno.Add("微导光管、数据线管", CStr(WQJSJClass.MFno))
        colMfno.Add("压型", CStr(YXClass.MFno))
        colMfno.Add("竖向通管", CStr(TYTGClass.MFno))
        colMfno.Add("室内上下井", CStr(SBJCClass.MFno))
        colMfno.Add("圆形围柱", CStr(YZZClass.MFno))
        colMfno.Add("液化天然气槽罐", CStr(CKZClass.MFno))
        colMfno.Add("环型槽罐", CStr(CGZClass.MFno))
        colMfno.Add("燃气杂项", CStr(RGZClass.MFno))
        colMfno.Add("阳篷", CStr(YPClass.MFno))
        colMfno.Add("点状", CStr(PointClass.MFno))
        colMfno.Add("线状", CStr(LineClass.MFno))
        colMfno.Add("面状", CStr(FaceClass.MFno))
        colMfno.Add("体状", CStr(SolidClass.MFno))
    End Sub


    ''' <summary>
    ''' 计算拆分工程结果
    ''' </summary>
    Private Function Calc() As Boolean
        ' Returns False before any shared state is reset when no individual is checked; this also
        ' prevents the division by zero below.
        Dim CompnonetsIndividualCounts As Integer = GetCalcIndividualCounts(TreeViewIndividual)
        If CompnonetsIndividualCounts = 0 Then Return False

        Dim ProInit As New Func.Init
        ' Shared property data and the MFno lookup are reset before any document is processed, so
        ' values from a previous run are not reused.
        ProInit.InitProperData(False)

        InitMfno(CalcClass.s_colMfno)
        ' Fresh error collections for this run; listErrElem's double-click handler later looks up
        ' failed elements in projCalcErrorComponent by id string.
        projCalcErrorComponent = New Collection
        projCalcErrorString = New Collection

        Dim objInit As New Init '20100929添加,初始化每个创建的对象的内存大小
        IsSingleComponentCalc = False
        IsSomeComponentCalc = False

        calcComponentCount = 0
        ' Captures the host document before the loop, because m_doc is switched to each
        ' individual's document below and CalcIndividualCPT needs both.
        Dim doc As Document = m_doc
        Try
            Pro = New FormProgress
            Pro.StartProgress("正在逐一构件拆分计算...")
            With TreeViewIndividual.Nodes.Item(0)
                ' The index runs backwards: for 3 children, i = 0, 1, 2 visits nodes 2, 1, 0.
                ' Linked documents are therefore processed before the host document, which
                ' InitIndividual adds first.
                For i = 0 To .Nodes.Count - 1
                    ' Runs on every iteration, including iterations for unchecked nodes.
                    objInit.InitMemoryProper()
                    Dim tNode As TreeNode = .Nodes.Item(.Nodes.Count - 1 - i)
                    ' Closing the progress form disposes it, which ends the loop before the next
                    ' individual.
                    If Pro.IsDisposed Then
                        Exit For
                    End If
                    If IsStudyVersion Then
                        If recordNavisworkCount > StudyCount AndAlso _
                        recordZdyCount > StudyCount AndAlso _
                        recordZdyQDCount > StudyCount AndAlso _
                        recordCount > StudyCount Then
                            Exit For
                        End If
                    End If
                    If tNode.Checked Then
                        If tNode.Tag Is Nothing Then
                            Continue For
                        End If
                        If IsStudyVersion Then
                            If recordNavisworkCount > StudyCount AndAlso _
                            recordZdyCount > StudyCount AndAlso _
                            recordZdyQDCount > StudyCount AndAlso _
                            recordCount > StudyCount Then
                                Exit For
                            End If
                        End If
                        ' The axis data is always initialized from the host document, even when a
                        ' linked document is being calculated.
                        ObjAxis = New Func.AxisClass
                        ObjAxis.Init(doc)
                        Dim _calc As New CalcClass
                        _calc.IsCaptionCalc = Me.IsCaptionCalc
                        _calc.IsIndividualCalc = True
                        _calc.ObjAxis = ObjAxis
                        calcResult = _calc.calcResult
                        calcZDYResult = _calc.calcZDYResult
                        calcZDYQDResult = _calc.calcZDYQDResult
                        calcEnterpriseResult = _calc.calcEnterpriseResult
                        ' Each individual's share of the progress range.
                        _calc.Val = 100 / CompnonetsIndividualCounts

                        ' The Tag holds the Document set by InitIndividual: the host document
                        ' itself or a link's GetLinkDocument result.
                        Dim _doc As Document = CType(tNode.Tag, Document)
                        ' m_doc and m_IndividualName are shared, so code that reads them during
                        ' the calculation works on this individual.
                        m_doc = _doc
                        m_IndividualName = tNode.Text


                        ' Per-document cached data is copied into shared fields before
                        ' calculating; DicDocContent must already hold an entry for this document,
                        ' or the lookup throws and the run ends in the Catch below.
                        SketchStairsProfileIDs = DicDocContent(m_doc).SketchStairsProfileIDs
                        SketchRampsProfileIDs = DicDocContent(m_doc).SketchRampsProfileIDs
                        listOutWallLineData = DicDocContent(m_doc).listOutWallLineData
                        colLevelClassnameElem = DicDocContent(m_doc).colLevelClassnameElem
                        colStageKeyIsElemId = DicDocContent(m_doc).colStageKeyIsElemId

                        ' Every floor from the host document is calculated for each individual.
                        ' Per floor, CalcIndividualCPT fills the result collections, then
                        ' UnionSameCpt merges identical components under that floor number,
                        ' limited to the selected class names.
                        For Each it As Integer In floorNum
                            _calc.CalcIndividualCPT(doc, m_doc, it, CType(ColLeveId.Item(CStr(it)), ElementId), tNode.Text)
                            Dim m_billApp As CalcCptSameClass = New CalcCptSameClass
                            m_billApp.IsCaptionCalc = Me.IsCaptionCalc
                            m_billApp.UnionSameCpt(GraphicsMathLib.PubModule.CadObj, g_db, CStr(it), calcResult, calcZDYResult, calcZDYQDResult, calcEnterpriseResult, CalcComponent.s_selectedClassNames, m_IndividualName)
                        Next

                        ' References are dropped after each individual, so the next iteration
                        ' starts with new CalcClass and AxisClass objects.
                        _calc = Nothing

                        ObjAxis = Nothing

                        calcResult = Nothing

                        calcZDYResult = Nothing
                        calcZDYQDResult = Nothing
                        calcEnterpriseResult = Nothing
                    End If
                Next
            End With
        Catch ex As Exception
            ' Any exception shows only its message and makes Calc return False; the Finally block
            ' still clears the memory data and ends the progress form.
            MessageBox.Show(ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        Finally
            '20100929添加
            objInit.ClearMemoryProper()
            objInit.ClearData()   '20101104添加
            If Pro IsNot Nothing Then
                Pro.EndProgress()
            End If
            V3D = Nothing    '20101202添加
        End Try
        Return True

    End Function

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Only sets Cancel and closes; the FormClosing handler still runs its reset and optional
        ' undo.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' InitFloor must run first, because it stores the floor data that Calc relies on; InitNode
    ''' then reads stages from m_doc, and InitIndividual builds the document tree.
    ''' </summary>
    Private Sub WaterCalcComponent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        InitFloor()
        InitNode()
        InitIndividual()
    End Sub


    ''' <summary>
    ''' Collects the value attribute of each child under configuration/Type in cptTypeConfig.xml
    ''' beside the assembly. Any failure, such as a missing file or node, is swallowed and returns
    ''' whatever was read so far, possibly an empty list.
    ''' </summary>
    Private Function GetXmlTypeData() As ArrayList
        Dim listTp As New ArrayList
        Dim objDoc As New XmlDocument
        Dim path As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\cptTypeConfig.xml"
        Try

            Dim root As XmlNode = New docConfigLib().loadXml(path).SelectSingleNode("configuration/Type")
            For Each xmlItem As XmlElement In root.ChildNodes

                listTp.Add(xmlItem.GetAttribute("value"))
            Next
        Catch ex As Exception
        End Try
        Return listTp

    End Function

    ''' <summary>
    ''' Reorders the nodes to the XML sequence by key lookup. Classes absent from the XML are
    ''' dropped; for example, XML order 墙, 桩 applied to 桩, 墙, 板 yields 墙, 桩. An empty XML list
    ''' leaves the original collection untouched.
    ''' </summary>
    Private Sub OrderTreeNode(ByRef colTreeNode As Collection)
        Dim listTp As ArrayList = GetXmlTypeData()
        If listTp Is Nothing OrElse listTp.Count = 0 Then
            Return
        End If

        Dim objTp As String
        Dim colTemp As Collection = New Collection

        For Each objTp In listTp
            If colTreeNode.Contains(objTp) Then
                colTemp.Add(colTreeNode.Item(objTp))
            End If
        Next
        ' The replacement collection has no keys, which is fine because InitNode only enumerates
        ' it afterwards.
        colTreeNode = colTemp
    End Sub

    ''' <summary>
    ''' 初始化树形节点，
    ''' </summary>
    Private Sub InitNode()
        ' CptNodes is reset together with the tree, so it only ever holds leaves of the current
        ' tree.
        CptNodes = New List(Of TreeNode)
        TreeViewCom.Nodes.Clear()
        Dim pNode As TreeNode = TreeViewCom.Nodes.Add("构件明细")
        Dim ds As DataSet = Nothing

        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara("SELECT * FROM CPtclass order by classid", ds, "classname='桩'") Then
            Dim rowCaption As DataRow
            Dim p1 As TreeNode
            Dim colTreeNode As Collection = New Collection
            For Each rowCaption In ds.Tables(0).Rows
                Dim curType As String = CStr(rowCaption.Item("classname"))
                If IsFurnitureCalc Then
                    ' Furniture mode keeps only the FurnitureTyeps names, and the normal mode
                    ' skips exactly those same names.
                    If Not FurnitureTyeps.Contains(curType) Then Continue For
                Else
                    If FurnitureTyeps.Contains(curType) Then Continue For
                End If


                p1 = New TreeNode(curType)
                ' Children are attached before the parent is stored; keying by class name means a
                ' repeated class name would make Collection.Add throw.
                AddSubNode(p1, CInt(rowCaption.Item("classid")))


                colTreeNode.Add(p1, CStr(rowCaption.Item("classname")))
            Next

            ' Furniture mode keeps the classid order of the query.
            If Not IsFurnitureCalc Then OrderTreeNode(colTreeNode)
            For Each objNode As TreeNode In colTreeNode
                pNode.Nodes.Add(objNode)
            Next

            '添加施工阶段节点
            AddStageNode(pNode)
            ' Expanding happens only when the class query succeeded, because the root node is
            ' created empty before the query.
            pNode.Expand()
        End If
    End Sub

    ''' <summary>
    ''' Maps a detailed caption name to its group name through fixed lists; any caption not listed
    ''' returns an empty string.
    ''' </summary>
    Private Function GetTypeName(ByVal caption As String) As String
        Select Case caption
            Case "地圈梁", "圈梁"
                Return "圈梁地圈梁"
            Case "门", "门窗", "窗"
                Return "门窗"
            Case "墙面", "天棚", "楼地面", "踢脚"
                Return "装饰"
            Case "挖土", "回填", "平整场地"
                Return "土石方"
            Case "外脚手架", "里脚手架", "满堂脚手架", "悬挑脚手架", "电梯井脚手架"
                Return "脚手架"
            Case "模板", "梁模板", "柱模板", "板模板"
                Return "混凝土模板"
            Case "散水", "斜坡", "明沟", "排水沟"
                Return "散水斜坡"
            Case "卷材"
                Return "抗水卷材"
            Case "金属构件", "锚栓", "连板"
                Return "金属构件/锚栓/连板"
            Case "墙体", "砖墙", "砌块墙", "剪力墙", "幕墙"
                Return "墙"
            Case "梁", "框梁", "连梁", "孔", "次梁", "过梁", "地梁", "基础梁", "悬挑梁", "井字梁", "屋面梁"
                Return "格栅"
            Case "楼板", "屋面板", "空调板", "阳台板", "雨篷板", "压型"
                Return "板"
            Case "柱", "框柱", "构造柱", "暗柱", "端柱", "扶壁柱"
                Return "桩"
            Case "楼(台)梯", "楼梯", "台阶", "坡道", "栏杆"
                Return "楼梯坡道"
            Case "建筑基础", "独立基础", "条形基础", "筏板基础", "桩基础"
                Return "基础"
            Case "点状"
                Return "点状"
            Case "线状"
                Return "线状"
            Case Else
                Return ""

        End Select
    End Function

    ''' <summary>
    ''' 添加施工阶段节点
    ''' </summary>
    Private Sub AddStageNode(ByVal rootNode As TreeNode)
        ' The shared stage collection is cleared and then refilled with every distinct stage name
        ' found, keyed by the name itself.
        CalcComponent.s_colSelectedStageName.Clear()
        Dim stageCalcFrm As StageCalcFrm = New StageCalcFrm
        ' Stages are read from m_doc, which at load time is the host document.
        Dim listStage As List(Of Element) = stageCalcFrm.GetStage(m_doc)
        If listStage IsNot Nothing AndAlso listStage.Count > 0 Then
            ' Sorted by StageNameOrder before nodes are added, so the tree follows that order;
            ' repeated names add only one node.
            listStage.Sort(New StageNameOrder)
            Dim tNode As TreeNode = rootNode.Nodes.Add("施工阶段")
            For Each curStage As Element In listStage
                If Not CalcComponent.s_colSelectedStageName.Contains(curStage.Name) Then
                    CalcComponent.s_colSelectedStageName.Add(curStage.Name, curStage.Name)
                    tNode.Nodes.Add(curStage.Name)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Loads the child classes of pid. Under the 板 parent, only the two listed wall-pad names are
    ''' kept; under any other parent, IsNeedCalc drops a fixed exclusion list. Each kept child is
    ''' tagged with a Caption built from its name and recorded in CptNodes.
    ''' </summary>
    Private Sub AddSubNode(ByVal PNode As TreeNode, ByVal pid As Integer)
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If g_db.QueryInterfacePara("SELECT * FROM CPtclass where ParentClassID=@0", ds, "classname='桩'") Then
            Dim Classname As String = PNode.Text
            Dim cName As String
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                cName = CStr(ds.Tables(0).Rows(i).Item("classname"))

                If Classname = "板" Then
                    If cName = "墙垫" OrElse cName = ">墙垫" Then '墙垫
                    Else
                        Continue For
                    End If
                Else
                    If Not IsNeedCalc(cName) Then Continue For
                End If

                Dim tNode As TreeNode = PNode.Nodes.Add(CStr(ds.Tables(0).Rows(i).Item("classname")))
                tNode.Tag = New Caption(tNode.Text, tNode.Text)
                CptNodes.Add(tNode)

            Next
        End If
    End Sub


    ''' <summary>
    ''' Returns False only for the six listed class names and True for every other name.
    ''' </summary>
    Private Function IsNeedCalc(ByVal curType As String) As Boolean
        Dim notCalcType() As String = {"柱垫", "基础", "孔", "石材", "涂料", "普通+复合"}
        Dim listNot As New ArrayList(notCalcType)
        If listNot.Contains(curType) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Checking or unchecking a node cascades to its subtree and re-enables OK after a completed
    ''' run disabled it.
    ''' </summary>
    Private Sub TreeViewCom_Aftercheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewCom.AfterCheck
        CheckNode(e.Node, e.Node.Checked)
        OK_Button.Enabled = True
    End Sub
    ''' <summary>
    ''' Pushes one checked state down the whole subtree. Setting Checked from code raises AfterCheck
    ''' for each child, which calls CheckNode again, so deeper nodes may be set more than once,
    ''' always to the same state.
    ''' </summary>
    Private Sub CheckNode(ByVal Node As TreeNode, ByVal state As Boolean)
        If Node.Nodes.Count = 0 Then Exit Sub
        For I As Integer = 0 To Node.Nodes.Count - 1
            Node.Nodes(I).Checked = state
            With Node.Nodes(I)
                If .Nodes.Count > 0 Then
                    CheckNode(Node.Nodes(I), .Checked)
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' Builds the floor collections from the host document's floors. The loop uses item i-1 for i
    ''' from 1 to Count-1, so the last FloorDefinition is left out; for example, 4 floors add items
    ''' 0 to 2, and a single floor adds nothing. SaveFloorInfo still receives the full list.
    ''' </summary>
    Private Sub InitFloor()
        ColLeveId = New Collection
        Dim listFloorInfo As List(Of FloorDefinition) = RevitLib.RevitDBOClass.GetRevitFloor(m_doc, listProjectLevel)
        If listFloorInfo IsNot Nothing Then
            Try
                If listFloorInfo.Count > 1 Then
                    Dim tnode As List(Of TreeNode) = New List(Of TreeNode)()
                    For i As Integer = 1 To listFloorInfo.Count - 1
                        If Not floorNum.Contains(listFloorInfo(i - 1).Number) Then
                            floorNum.Add(CInt(listFloorInfo(i - 1).Number), listFloorInfo(i - 1).Number)
                        End If
                        ' A repeated floor number makes this Add throw; the Catch then reports the
                        ' exception through ShowFloorNumRepeat.
                        ColLeveId.Add(listFloorInfo(i - 1).mElementId, listFloorInfo(i - 1).Number)
                    Next
                    SaveFloorInfo(listFloorInfo)
                End If
            Catch ex As Exception
                Dim p As Prompt = New Prompt
                p.ShowFloorNumRepeat(ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads two dictionaries from docConfig.xml. IndividualCoding entries are keyed by the Key
    ''' attribute with the value attribute as the value, while Professional entries use the value
    ''' attribute as both key and value. A read error or duplicate key is swallowed, leaving
    ''' whatever was read before it.
    ''' </summary>
    Private Sub GetIndividualCoding(ByRef dicIndividualCoding As Dictionary(Of String, String), ByRef dicProfessional As Dictionary(Of String, String))
        Dim doc As XmlDocument = New XmlDocument

        Dim path As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\docConfig.xml"
        dicIndividualCoding = New Dictionary(Of String, String)
        dicProfessional = New Dictionary(Of String, String)

        Try
            doc = New docConfigLib().loadXml(path)
            Dim root As XmlNode = doc.SelectSingleNode("configuration/IndividualCoding")
            For Each xmlItem As XmlElement In root.ChildNodes
                Dim tpName As String = xmlItem.GetAttribute("Key")
                Dim tpVal As String = xmlItem.GetAttribute("value")
                dicIndividualCoding.Add(tpName, tpVal)
            Next

            root = doc.SelectSingleNode("configuration/Professional")
            For Each xmlItem As XmlElement In root.ChildNodes
                Dim tpName As String = xmlItem.GetAttribute("value")
                Dim tpVal As String = xmlItem.GetAttribute("value")
                dicProfessional.Add(tpName, tpVal)
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a display name from a document title split on underscores after full-width dashes are
    ''' replaced. It needs at least 5 parts, with parts 3 and 4 numeric, or it returns the title
    ''' unchanged. Part 2 is matched by substring against the coding keys, and part 4 against the
    ''' professional keys converted with CInt. For example, "A_B_Type_01_2" uses "Type" and 2.
    ''' </summary>
    Private Function GetIndividualName(ByVal projectName As String, ByVal dicIndividualCoding As Dictionary(Of String, String), ByVal dicProfessional As Dictionary(Of String, String)) As String
        Dim pName() As String = projectName.Replace("－", "_").Split("_"c)
        If pName.Length < 5 Then
            Return projectName
        End If

        Dim projectTypeName As String = pName(2)
        If Not IsNumeric(pName(3)) OrElse Not IsNumeric(pName(4)) Then
            Return projectName
        End If

        Dim individualCodingVal As Integer = CInt(pName(3))

        Dim professionalVal As Integer = CInt(pName(4))

        Dim IndividualCodingName As String = ""
        For Each kvpItem As KeyValuePair(Of String, String) In dicIndividualCoding
            If projectTypeName.Contains(kvpItem.Key) Then
                IndividualCodingName = kvpItem.Value
                Exit For
            End If
        Next
        Dim ProfessionalName As String = ""
        For Each kvpItem As KeyValuePair(Of String, String) In dicProfessional
            ' CInt on a non-numeric key throws; the exception reaches InitIndividual's handler.
            If professionalVal = CInt(kvpItem.Key) Then
                ProfessionalName = kvpItem.Value
                Exit For
            End If
        Next
        ' When neither lookup matched, the original title is kept; when only one matched, that
        ' part is joined to 个体 with a full-width underscore.
        If IndividualCodingName = "" AndAlso ProfessionalName = "" Then
            Return projectName
        End If
        Dim name As String = (IIf(IndividualCodingName = "", "", IndividualCodingName + "＿")) & _
            "个体" & (IIf(ProfessionalName = "", "", "＿" + ProfessionalName))
        Return name
    End Function

    ''' <summary>
    ''' Fills the individual tree: the host document first, then one node per RevitLinkInstance.
    ''' Each name has ".0.rvt" removed and each Tag holds the Document that Calc will calculate.
    ''' </summary>
    Private Sub InitIndividual()
        TreeViewIndividual.Nodes.Clear()
        Dim pNode As TreeNode = TreeViewIndividual.Nodes.Add("个体信息")
        Dim dicIndividualCoding As Dictionary(Of String, String) = Nothing
        Dim dicProfessional As Dictionary(Of String, String) = Nothing
        GetIndividualCoding(dicIndividualCoding, dicProfessional)

        Try
            Dim listTreeNode As List(Of TreeNode) = New List(Of TreeNode)
            listTreeNode.Add(New System.Windows.Forms.TreeNode(GetIndividualName(m_doc.Title.Replace(".0.rvt", ""), dicIndividualCoding, dicProfessional)) With {.Tag = m_doc})
            Dim fec = New FilteredElementCollector(m_doc)
            Dim filterLinks = New ElementClassFilter(GetType(RevitLinkInstance))

            For Each linkInstance As RevitLinkInstance In fec.WherePasses(filterLinks).ToElements()
                listTreeNode.Add(New System.Windows.Forms.TreeNode(GetIndividualName(CType(linkInstance, Autodesk.Revit.DB.Element).Name.Replace(".0.rvt", ""), dicIndividualCoding, dicProfessional)) With {.Tag = linkInstance.GetLinkDocument()})
            Next

            For Each tNode As TreeNode In listTreeNode
                pNode.Nodes.Add(tNode)
            Next
        Catch ex As Exception
            ' An error stops adding further nodes but keeps any already added, because the list is
            ' attached only after every link has been read.
            MessageBox.Show(ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

        pNode.Expand()
    End Sub

    ''' <summary>
    ''' Replaces the whole tubFloor table with the full floor list, including the last floor that
    ''' InitFloor skips. Inserts happen only if the delete succeeded; each row stores the number as
    ''' a string, the elevation, the name, and 0.
    ''' </summary>
    Private Sub SaveFloorInfo(ByVal listFloorInfo As List(Of FloorDefinition))
        If listFloorInfo Is Nothing OrElse listFloorInfo.Count = 0 Then Return
        Dim strSQL As String = "DELETE FROM tubFloor "
        g_db.SqlParameters.Clear()
        If g_db.ExecSQLPara(strSQL, True, "", CommandType.Text) Then
            For Each fldItem As FloorDefinition In listFloorInfo
                strSQL = "INSERT INTO tubFloor([FloorID],[FloorElevation],[FloorNumber],[Num]) VALUES(@0,@1,@2,@3)"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CStr(fldItem.Number))
                g_db.SqlParameters.Add(fldItem.mElevation)
                g_db.SqlParameters.Add(fldItem.mName)
                g_db.SqlParameters.Add(0)
                g_db.ExecSQLPara(strSQL, True, "", CommandType.Text)
            Next
        End If
    End Sub
    Private Sub TreeviewFloor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OK_Button.Enabled = True
    End Sub
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Shows or hides the second panel of the split container on each click.
        SplitContainer1.Panel2Collapsed = Not SplitContainer1.Panel2Collapsed
    End Sub


    ''' <summary>
    ''' Takes the text after the last "Mid:" in the selected item, or the whole text if there is
    ''' none, and requires it to be numeric. For example, "Wall Mid:12345" gives "12345". That
    ''' string is the key into projCalcErrorComponent for the element to isolate.
    ''' </summary>
    Private Sub listErrElem_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles listErrElem.MouseDoubleClick
        If listErrElem.SelectedItem IsNot Nothing Then
            If listErrElem.SelectedItem.ToString.Length = 0 Then Return
            Dim pst As String = listErrElem.SelectedItem.ToString
            If pst.Length = 0 Then Return
            Dim strId As String = If(pst.Contains("Mid:"), pst.Substring(pst.LastIndexOf("Mid:") + "Mid:".Length), pst)
            If strId.Length = 0 OrElse Not IsNumeric(strId) Then
                Return
            Else
                RevitClass.IsolateElement(m_uiApp.ActiveUIDocument, projCalcErrorComponent.Item(strId), 5)
            End If
        Else
            Return
        End If
    End Sub

    ''' <summary>
    ''' Closing always clears ProCalForm and the study-version flag. With the undo box checked, it
    ''' requests one undo step through the quick access toolbar service and sets IsUndoUnjoin.
    ''' </summary>
    Private Sub WaterCalcComponent_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ProCalForm = Nothing
        IsStudyVersion = False
        If cbUndo.Checked Then
            QuickAccessToolBarService.performMultipleUndoRedoOperations(True, 1)
            IsUndoUnjoin = True
        End If
    End Sub

    ''' <summary>
    ''' Same cascade as the component tree, applied to the individual tree.
    ''' </summary>
    Private Sub TreeViewFloor_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewIndividual.AfterCheck
        CheckNode(e.Node, e.Node.Checked)
        OK_Button.Enabled = True
    End Sub
End Class
