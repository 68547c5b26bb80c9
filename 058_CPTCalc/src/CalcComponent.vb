' Lets the user tick floors and component captions, runs a quantity calculation floor by floor
' over the Revit document, and merges the results into the project database. On load, the
' component tree is built in one of two ways. By default, InitNode builds it from the Captions
' table through AddSubNode. When IsCaptionCalc is set, InitCaptionNode builds it under fixed group
' nodes through AddSubCaptionNode and GetTypeName. In both cases InitFloor fills the floor tree
' from the Revit levels and writes them to the Floors table. OK_Button_Click refreshes the
' coded-record counts, checks the selection and calls Calc. For each ticked floor, Calc creates a
' fresh AxisClass and CalcClass and passes that CalcClass's result collections to
' CalcCptSameClass.UnionSameCpt. The shared fields carry the selection and the record keys out of
' the form.
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CommonLib
Imports CptLib
Imports CPTCalc.PubModule
Imports Func
Imports RevitLib
Imports ComponentProper
Imports UIFrameworkServices
Imports SqlDbOperating


Public Class CalcComponent

    ''' <summary>
    ''' Rebuilt on every OK click by GetSelectedClassnames, with each distinct ClassName held once;
    ''' Calc passes it to UnionSameCpt for every floor.
    ''' </summary>
    Public Shared s_selectedClassNames As List(Of String) = Nothing
    ''' <summary>
    ''' Holds every ticked Caption in CptNodes order, so two ticked captions with the same ClassName
    ''' both appear here but only once in s_selectedClassNames.
    ''' </summary>
    Public Shared s_selectedCaption As List(Of Caption) = Nothing
    ''' <summary>
    ''' Keyed and valued by stage name; AddStageNode clears it and uses it to skip repeated stage
    ''' names.
    ''' </summary>
    Public Shared s_colSelectedStageName As Collection = New Collection
    ''' <summary>
    ''' Replaced by a new AxisClass for each floor in Calc and set to Nothing once that floor has
    ''' been merged.
    ''' </summary>
    Private ObjAxis As Func.AxisClass = New Func.AxisClass
    ''' <summary>
    ''' These four point at the collections of the current floor's CalcClass, so UnionSameCpt can
    ''' still read them after the CalcClass variable is released.
    ''' </summary>
    Private calcResult As Collection
    Private calcZDYResult As Collection
    Private calcZDYQDResult As Collection
    Private calcEnterpriseResult As Collection
    ''' <summary>
    ''' Maps floor number text to the level ElementId; InitFloor rebuilds it, and Calc looks up the
    ''' level for each floor with it.
    ''' </summary>
    Private ColLeveId As Collection
    ''' <summary>
    ''' Maps floor number text to the same number as an Integer. It is never cleared here, so the
    ''' Contains check in InitFloor keeps a reload from adding a key twice.
    ''' </summary>
    Private floorNum As Collection = New Collection
    Public Shared floorLevel As Collection = New Collection
    Public Shared floorClassname As Collection = New Collection
    ''' <summary>
    ''' Each of these three collections uses name+Class as the key and 1 as the value.
    ''' GetProjectCalculatedCount rebuilds them and hands them to ClearZeroClass.
    ''' </summary>
    Public Shared colResult As Collection
    Public Shared colZdyResult As Collection
    Public Shared colNavisworkResult As Collection
    Public IsFurnitureCalc As Boolean = False
    Public IsCaptionCalc As Boolean = False
    ''' <summary>
    ''' Holds the ClassType values InitNode compares against: in furniture mode only these types are
    ''' listed, otherwise they are left out.
    ''' </summary>
    Private FurnitureTyeps As String() = New String() {BfuncStr("水箱"), BfuncStr("煤气灶柜"), BfuncStr("洗涤槽柜"), BfuncStr("做饭台"), BfuncStr("双眼灶"),
           BfuncStr("三眼灶"), BfuncStr("抽油烟机"), BfuncStr("洗衣机")}
    ''' <summary>
    ''' Leaf nodes that carry a Caption tag; GetSelectedClassnames reads only these nodes, so the
    ''' group, root and stage nodes never add a class name.
    ''' </summary>
    Private CptNodes As List(Of TreeNode)

#Region "工程量计算时限制：长、宽、面积总和"
    ''' <summary>
    ''' Runs four distinct queries. Each query sets its record counter to the raw row count, which
    ''' includes rows with null name or Class and rows that differ only in level_. Only non-null
    ''' distinct name+Class pairs become keys. For example, rows (A,X,1) and (A,X,2) give a count of
    ''' 2 but the single key "AX". No value is returned; the results live in the shared fields.
    ''' </summary>
    Private Function GetProjectCalculatedCount() As Double
        '清空counts值
        colResult = New Collection
        colZdyResult = New Collection
        colNavisworkResult = New Collection
        Dim sql As String
        sql = "select distinct name,Class,level_  from Navisworks_type "
        g_db.SqlParameters.Clear()
        Dim ds As DataSet = Nothing
        If g_db.QueryInterfacePara(sql, ds, "") Then
            recordNavisworkCount = ds.Tables(0).Rows.Count
            For Each row As DataRow In ds.Tables(0).Rows
                If Not IsDBNull(row("name")) AndAlso Not IsDBNull(row("Class")) Then
                    ' Collection.Add throws on an existing key, so the Contains check is what lets
                    ' repeated name+Class pairs pass.
                    If Not colNavisworkResult.Contains(CStr(CStr(row("name")) + row("Class"))) Then
                        colNavisworkResult.Add(1, CStr(CStr(row("name")) + row("Class")))
                    End If
                End If
            Next
        End If

        sql = "select distinct name,Class,level_ from zdy_type "
        g_db.SqlParameters.Clear()
        ds = Nothing
        If g_db.QueryInterfacePara(sql, ds, "") Then
            recordZdyCount = ds.Tables(0).Rows.Count
            For Each row As DataRow In ds.Tables(0).Rows
                If Not IsDBNull(row("name")) AndAlso Not IsDBNull(row("Class")) Then
                    If Not colZdyResult.Contains(CStr(CStr(row("name")) + row("Class"))) Then
                        colZdyResult.Add(1, CStr(CStr(row("name")) + row("Class")))
                    End If
                End If
            Next

        End If

        ' Keys from this table go into colZdyResult next to the zdy_type keys, while
        ' recordZdyQDCount counts only this table's rows.
        sql = "select distinct name,Class,level_ from navisworks_zy_type "
        g_db.SqlParameters.Clear()
        ds = Nothing
        If g_db.QueryInterfacePara(sql, ds, "") Then
            recordZdyQDCount = ds.Tables(0).Rows.Count
            For Each row As DataRow In ds.Tables(0).Rows
                If Not IsDBNull(row("name")) AndAlso Not IsDBNull(row("Class")) Then
                    If Not colZdyResult.Contains(CStr(CStr(row("name")) + row("Class"))) Then
                        colZdyResult.Add(1, CStr(CStr(row("name")) + row("Class")))
                    End If
                End If
            Next
        End If
        sql = "select distinct name,Class,Level_ From S_Red"
        g_db.SqlParameters.Clear()
        ds = Nothing
        If g_db.QueryInterfacePara(sql, ds, "") Then
            recordCount = ds.Tables(0).Rows.Count
            For Each row As DataRow In ds.Tables(0).Rows
                If Not IsDBNull(row("name")) AndAlso Not IsDBNull(row("Class")) Then
                    If Not colResult.Contains(CStr(CStr(row("name")) + row("Class"))) Then
                        colResult.Add(1, CStr(CStr(row("name")) + row("Class")))
                    End If
                End If
            Next

        End If

        ' ClearZeroClass receives the same collection instances, not copies built here.
        ClearZeroClass.colNavisworkResult = colNavisworkResult
        ClearZeroClass.colZdyResult = colZdyResult
        ClearZeroClass.colResult = colResult
    End Function
#End Region
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' Refreshes the four counters before they are compared, so each click judges the current
        ' table contents.
        GetProjectCalculatedCount()
        ' The study-version block applies only when all four counts exceed StudyCount. With
        ' StudyCount 10 and counts 11, 11, 11 and 5, the run goes ahead.
        If IsStudyVersion AndAlso recordNavisworkCount > StudyCount AndAlso recordZdyCount > StudyCount AndAlso recordZdyQDCount > StudyCount AndAlso recordCount > StudyCount Then
            MsgBox("学习版仅支持" & StudyCount & "个编码提量算量，请更新为企业版，继续使用功能！", , "示例单位")
            Return
        End If
        Dim IsFloorSelected = IsFloorSelecte()
        If ShowNoFloorMessage(IsFloorSelected) Then
            Exit Sub
        End If

        GetSelectedClassnames()
        If ShowNoClassnameMessage(s_selectedClassNames) Then
            Exit Sub
        End If

        ' The form is minimized while Calc runs; afterwards the log collected in
        ' BaseGraphy.LogRecond is shown in a LogDlg, and the form closes whether or not the
        ' calculation finished.
        MinimizeBox = True
        WindowState = FormWindowState.Minimized
        Calc()
        Dim lf = New LogDlg()
        lf.LogCol = BaseGraphy.LogRecond
        lf.Show()
        If IsCompleteCalc Then
            OK_Button.Enabled = False
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the direct children of the first root node count as floors.
    ''' </summary>
    Private Function IsFloorSelecte() As Boolean
        Dim tnFloor = Me.TreeViewFloor.Nodes(0)
        For i As Integer = 0 To tnFloor.Nodes.Count - 1
            If tnFloor.Nodes(i).Checked Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Function ShowNoFloorMessage(IsFloorSelected As Boolean) As Boolean
        If Not IsFloorSelected Then
            MessageBox.Show("没有勾选楼层，程序终止运行！", "示例单位", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds both selection lists from scratch, so unticking everything since the last run
    ''' leaves them empty and ShowNoClassnameMessage stops the run.
    ''' </summary>
    Private Sub GetSelectedClassnames()
        s_selectedClassNames = New List(Of String)
        s_selectedCaption = New List(Of Caption)
        For i As Integer = 0 To CptNodes.Count - 1
            Dim nodeTN As TreeNode = CptNodes(i)
            If nodeTN.Checked Then
                Dim cpt As Caption = CType(nodeTN.Tag, Caption)
                Dim selectedClassname As String = cpt.ClassName
                If Not s_selectedClassNames.Contains(selectedClassname) Then
                    s_selectedClassNames.Add(selectedClassname)
                End If
                s_selectedCaption.Add(cpt)
            End If
        Next
    End Sub

    Private Function ShowNoClassnameMessage(classnames As List(Of String)) As Boolean
        If classnames.Count = 0 Then
            MessageBox.Show("没有勾选构件类型，程序终止运行！", "示例单位", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Counts the ticked floor nodes; Calc uses this count as the progress divisor and returns
    ''' False when it is 0.
    ''' </summary>
    Private Function GetCalcfloorcounts(ByVal tvFloor As TreeView) As Integer
        Dim cont As Integer = 0
        Dim mTN = tvFloor.Nodes(0)

        If mTN.Nodes.Count = 0 Then Return 0
        For j As Integer = 0 To mTN.Nodes.Count - 1
            If mTN.Nodes(j).Checked = True Then
                cont += 1
            End If
        Next
        Return cont
    End Function

    ''' <summary>
    ''' ByRef replaces the caller's variable, here CalcClass.s_colMfno, with a new Collection. Each
    ''' MFno is both value and key, so two classes sharing an MFno would make Collection.Add throw.
    ''' </summary>
    Private Sub InitMfno(ByRef colMfno As Collection)
        colMfno = New Collection
        colMfno.Add(PoleClass.MFno, PoleClass.MFno)
        colMfno.Add(WallClass.MFno, WallClass.MFno)
        colMfno.Add(GriderClass.MFno, GriderClass.MFno)
        colMfno.Add(BoardClass.MFno, BoardClass.MFno)
        colMfno.Add(QFGGirderClass.MFno, QFGGirderClass.MFno)
        colMfno.Add(DoorWindowClass.MFno, DoorWindowClass.MFno)
        colMfno.Add(DecorateClass.MFno, DecorateClass.MFno)
        colMfno.Add(BaoWenClass.MFno, BaoWenClass.MFno)
        colMfno.Add(DLCTClass.MFno, DLCTClass.MFno)
        colMfno.Add(StairClass.MFno, StairClass.MFno)
        colMfno.Add(TTJClass.MFno, TTJClass.MFno)
        colMfno.Add(MTJClass.MFno, MTJClass.MFno)
        colMfno.Add(JCLClass.MFno, JCLClass.MFno)
        colMfno.Add(SKFSClass.MFno, SKFSClass.MFno)
        colMfno.Add(JSJClass.MFno, JSJClass.MFno)
        colMfno.Add(JKKWClass.MFno, JKKWClass.MFno)
        colMfno.Add(DBHJDClass.MFno, DBHJDClass.MFno)
        colMfno.Add(DBFSClass.MFno, DBFSClass.MFno)
        colMfno.Add(CBFSClass.MFno, CBFSClass.MFno)
        colMfno.Add(JZMJClass.MFno, JZMJClass.MFno)
        colMfno.Add(FlashingClass.MFno, FlashingClass.MFno)
        colMfno.Add(KTBClass.MFno, KTBClass.MFno)
        colMfno.Add(LBQHJDClass.MFno, LBQHJDClass.MFno)
        colMfno.Add(RampwayClass.MFno, RampwayClass.MFno)
        colMfno.Add(SSClass.MFno, SSClass.MFno)
        colMfno.Add(StepClass.MFno, StepClass.MFno)
        colMfno.Add(TrenchClass.MFno, TrenchClass.MFno)
        colMfno.Add(CableClass.MFno, CableClass.MFno)
        colMfno.Add(WQJSJClass.MFno, WQJSJClass.MFno)
        colMfno.Add(YXClass.MFno, YXClass.MFno)
        colMfno.Add(TYTGClass.MFno, TYTGClass.MFno)
        colMfno.Add(SBJCClass.MFno, SBJCClass.MFno)
        colMfno.Add(YZZClass.MFno, YZZClass.MFno)
        colMfno.Add(CKZClass.MFno, CKZClass.MFno)
        colMfno.Add(CGZClass.MFno, CGZClass.MFno)
        colMfno.Add(RGZClass.MFno, RGZClass.MFno)
        colMfno.Add(YPClass.MFno, YPClass.MFno)
        colMfno.Add(PointClass.MFno, PointClass.MFno)
        colMfno.Add(LineClass.MFno, LineClass.MFno)
        colMfno.Add(FaceClass.MFno, FaceClass.MFno)
        colMfno.Add(SolidClass.MFno, SolidClass.MFno)
        colMfno.Add(GLClass.MFno, GLClass.MFno)
        colMfno.Add(GZClass.MFno, GZClass.MFno)
        colMfno.Add(GPClass.MFno, GPClass.MFno)
        colMfno.Add(GStairsClass.MFno, GStairsClass.MFno)
    End Sub

    ''' <summary>
    ''' The order of initialisation matters: property data, then the MFno table, then the error
    ''' collections and memory. All of this happens before any floor is calculated. The Finally
    ''' block releases the memory and the progress form whether the loop ends normally or by
    ''' exception.
    ''' </summary>
    Private Function Calc() As Boolean
        Dim Calcfloorcounts As Integer = GetCalcfloorcounts(Me.TreeViewFloor)
        If Calcfloorcounts = 0 Then

            Return False
        End If
        '初始化数据
        Call New Func.Init().InitProperData(False)
        '初始化m号
        Call InitMfno(CalcClass.s_colMfno)
        ' listErrElem_MouseDoubleClick later looks up elements in projCalcErrorComponent, so it is
        ' reset here for each run.
        projCalcErrorComponent = New Collection
        projCalcErrorString = New Collection
        Dim CInitMemory As New Init
        CInitMemory.InitMemoryProper()
        IsSingleComponentCalc = False
        IsSomeComponentCalc = False
        calcComponentCount = 0
        Try
            PubModule.Pro = New FormProgress
            Call PubModule.Pro.StartProgress("开始数据处理")
            Dim tnFloor = Me.TreeViewFloor.Nodes(0)
            For j As Integer = 0 To tnFloor.Nodes.Count - 1
                ' Walks the children from last to first. InitFloor reversed the level order when
                ' adding them, so floors are processed in the order GetRevitFloor returned them.
                Dim tnf = tnFloor.Nodes(tnFloor.Nodes.Count - 1 - j)

                ' The same stop test runs before and after the checked test. Closing the progress
                ' form (IsDisposed) ends the loop once the current floor has finished.
                If PubModule.Pro.IsDisposed OrElse
                    (PubModule.IsStudyVersion AndAlso recordNavisworkCount > PubModule.StudyCount AndAlso recordZdyCount > PubModule.StudyCount AndAlso recordZdyQDCount > PubModule.StudyCount AndAlso recordCount > PubModule.StudyCount) Then
                    Exit For
                End If

                If tnf.Checked = True Then

                    If PubModule.Pro.IsDisposed OrElse
                        (PubModule.IsStudyVersion AndAlso recordNavisworkCount > PubModule.StudyCount AndAlso recordZdyCount > PubModule.StudyCount AndAlso recordZdyQDCount > PubModule.StudyCount AndAlso recordCount > PubModule.StudyCount) Then
                        Exit For
                    End If

                    ' Start and end both take the same floorNum value, so each pass covers exactly
                    ' one floor; a floor missing from floorNum keeps 0.
                    Dim LCurFloorStart As Integer = 0
                    Dim LCurFloorEnd As Integer = 0
                    If floorNum.Contains(tnf.Text) Then
                        LCurFloorStart = CInt(floorNum(tnf.Text))
                        LCurFloorEnd = CInt(floorNum(tnf.Text))
                    End If
                    '坐标初始化
                    ObjAxis = New Func.AxisClass
                    Call ObjAxis.Init(m_doc)
                    Dim CCalcCPT As New CalcClass
                    CCalcCPT.IsCaptionCalc = IsCaptionCalc
                    CCalcCPT.ObjAxis = ObjAxis
                    calcResult = CCalcCPT.calcResult
                    calcZDYResult = CCalcCPT.calcZDYResult
                    calcZDYQDResult = CCalcCPT.calcZDYQDResult
                    calcEnterpriseResult = CCalcCPT.calcEnterpriseResult
                    ' Each floor gets an equal share of the 100-point progress bar; for example, 4
                    ' ticked floors give 25 per floor.
                    CCalcCPT.Val = 100 / Calcfloorcounts
                    ' The floor text is converted to Boolean. "0" is False, so floor 0 skips
                    ' CalcFloorCPT but still goes through UnionSameCpt below. Text that is not a
                    ' number throws, and the Catch then reports it and ends the whole run.
                    If tnf.Text Then
                        Dim LCurLStart As Integer = CInt(floorNum(tnf.Text))
                        If LCurLStart = -1 Then
                            LCurLStart = 1
                        Else
                            LCurLStart = LCurLStart + 1
                        End If
                        ' A floor number of -100 is calculated under the fixed 屋面 label. Any other
                        ' number passes itself and a label built from start and end; for example,
                        ' floor 3 gives "3层3".
                        If LCurFloorStart = -100 Then
                            If LCurFloorEnd = -100 Then
                                ' The level id is found by converting the floor number back to a
                                ' string, which must equal the key InitFloor used in ColLeveId.
                                CCalcCPT.CalcFloorCPT(-100, ColLeveId(CStr(LCurFloorStart)), "屋面")
                                Call PubModule.Pro.SetProgress("计算【屋面】", PubModule.Pro.GetCurProgress)
                            Else
                                CCalcCPT.CalcFloorCPT(-100, ColLeveId(CStr(LCurFloorStart)), "屋顶" & LCurFloorEnd)
                                Call PubModule.Pro.SetProgress("计算【屋顶" & LCurFloorEnd & "层】", PubModule.Pro.GetCurProgress)
                            End If
                        Else
                            CCalcCPT.CalcFloorCPT(LCurFloorStart, ColLeveId(CStr(LCurFloorStart)), LCurFloorStart & "层" & LCurFloorEnd)
                            Call PubModule.Pro.SetProgress("计算【" & LCurFloorStart & "层" & LCurFloorEnd & "层】", PubModule.Pro.GetCurProgress)
                        End If
                    End If
                    ' Only the local reference is dropped; calcResult and the other three fields
                    ' still hold this object's collections for the merge below.
                    CCalcCPT = Nothing
                    '对构件做数据处理
                    Dim CDalCpt As New CalcCptSameClass
                    CDalCpt.IsCaptionCalc = IsCaptionCalc
                    ' Merges the current floor's four result collections, restricted to the
                    ' selected class names, under that floor's number.
                    Call CDalCpt.UnionSameCpt(GraphicsMathLib.PubModule.CadObj, g_db, CInt(floorNum(tnf.Text)), calcResult, calcZDYResult, calcZDYQDResult, calcEnterpriseResult, s_selectedClassNames, "")
                    ObjAxis = Nothing
                    calcResult = Nothing
                    calcZDYResult = Nothing
                    calcZDYQDResult = Nothing
                    calcEnterpriseResult = Nothing
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("计算未完成，已中断：" & ex.Message, "示例单位", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Finally
            ' Runs on success and on exception alike, so the memory data is cleared and the
            ' progress form is ended even after the warning message.
            CInitMemory.ClearMemoryProper()
            CInitMemory.ClearData()
            If Not PubModule.Pro Is Nothing Then
                PubModule.Pro.EndProgress()
            End If
            V3D = Nothing

        End Try
        ' Returns True when at least one floor was checked and no exception ended the loop.
        Calc = True
    End Function

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' The mode flags must be set before the form is shown, because Load uses IsCaptionCalc to
    ''' choose which component tree to build; the undo checkbox starts from IsUndoUnjoin.
    ''' </summary>
    Private Sub CalcComponent_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '将撤销解除关联勾中
        cbUndo.Checked = IsUndoUnjoin
        If IsCaptionCalc Then
            Call InitCaptionNode()
        Else
            Call InitNode()
        End If

        Call InitFloor()
    End Sub

    ''' <summary>
    ''' Reads the TypeName attribute of each child of root/TypeNamePorp in ParamCon.xml, found in
    ''' the assembly's folder. Any failure is swallowed, so a missing file or node yields whatever
    ''' was read so far, possibly an empty list.
    ''' </summary>
    Private Function GetXmlTypeData() As ArrayList
        Dim mList As ArrayList = New ArrayList
        Dim doc As New Xml.XmlDocument
        Dim xmlPath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\ParamCon.xml"
        Dim node As Xml.XmlNode
        Try
            node = New ProjectXmlAndImge.docConfigLib().loadXml(xmlPath).SelectSingleNode("root/TypeNamePorp")
            For Each xl As Xml.XmlElement In node.ChildNodes
                mList.Add(xl.GetAttribute("TypeName"))
            Next
        Catch ex As Exception

        End Try
        Return mList
    End Function

    ''' <summary>
    ''' Reorders the collection to follow the XML list and drops every node whose key is not listed.
    ''' For example, XML [B, A] with keys A, B and C gives B, A. An empty list leaves the collection
    ''' unchanged.
    ''' </summary>
    Private Sub OrderTreeNode(ByRef colTreeNode As Collection)
        Dim mList As ArrayList = GetXmlTypeData()
        If mList Is Nothing OrElse mList.Count = 0 Then
            Exit Sub
        End If
        Dim m_colTreeNode As New Collection
        For Each Caption As String In mList
            If colTreeNode.Contains(Caption) Then
                m_colTreeNode.Add(colTreeNode(Caption))
            End If
        Next
        colTreeNode = m_colTreeNode
    End Sub
    ''' <summary>
    ''' Each top-level caption row becomes one type node whose children come from AddSubNode,
    ''' filtered by furniture mode and ordered by ParamCon.xml except in furniture mode.
    ''' </summary>
    Private Sub InitNode()
        CptNodes = New List(Of TreeNode)
        Dim colCaption As Collection
        TreeViewCom.Nodes.Clear()
        Dim tnParent As TreeNode = Me.TreeViewCom.Nodes.Add("构件类型")
        Dim ds As DataSet = Nothing
        Dim sSQL As String
        sSQL = "select distinct Caption,ClassType,ID From Captions Where IsCIVIL='1' and fID <> 0 order by fid,id"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sSQL, ds, "SELECT DISTINCT CodeName,fid FROM QDDetail WHERE code4 IN (select distinct ClassType from Captions Where IsCIVIL='1')") Then
            colCaption = New Collection
            For Each m As DataRow In ds.Tables(0).Rows
                Dim dType As String = CStr(m("ClassType"))
                If IsFurnitureCalc Then
                    If Not FurnitureTyeps.Contains(dType) Then
                        Continue For
                    End If
                Else
                    If FurnitureTyeps.Contains(dType) Then
                        Continue For
                    End If
                End If
                Dim mTn As TreeNode = New TreeNode(dType)
                Call AddSubNode(mTn, CInt(m("ID")))
                ' The key is the ClassType, so a second row with the same ClassType makes
                ' Collection.Add throw, and this method has no handler.
                colCaption.Add(mTn, CStr(m("ClassType")))
            Next
            If Not IsFurnitureCalc Then OrderTreeNode(colCaption)
            For Each c As TreeNode In colCaption
                tnParent.Nodes.Add(c)
            Next
            ' Stage nodes are added under the same root but carry no tag and are not in CptNodes,
            ' so ticking them does not add class names.
            Call AddStageNode(tnParent)
            tnParent.Expand()
        End If
    End Sub
    ''' <summary>
    ''' Maps a caption to a group key in CaptionNode. "柱" and "内墙抹灰" both map to the 柱模型算量 group,
    ''' and an empty result means AddSubCaptionNode skips that caption.
    ''' </summary>
    Private Function GetTypeName(caption As String) As String
        Select Case caption
            Case "室内"
                Return "室内"
            Case "压顶"
                Return "压顶"
            Case "散水"
                Return "散水"
            Case "台阶"
                Return "台阶"
            Case "沟槽"
                Return "沟槽"
            Case "坡道"
                Return "坡道"
            Case "屋面"
                Return "屋面"
            Case "卧生间（新）"
                Return "卧生间"
            Case "阳台封护及吊顶（新）"
                Return "阳台封护及吊顶"
            Case "墙"
                Return "墙模型算量"
            Case "柱", "内墙抹灰"
                Return "柱模型算量"
            Case "梁"
                Return "梁模型算量"
            Case "板"
                Return "板模型算量"
            Case "刚筋"
                Return "刚筋"
            Case "柱帽"
                Return "柱帽"
            Case "牛腿"
                Return "牛腿"
            Case "圆柱"
                Return "圆柱"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Each group node is stored under its own text, which is the key GetTypeName returns for it.
    ''' </summary>
    Public Sub AddNode1(node As TreeNode)
        CaptionNode.Add("室内", node.Nodes.Add("室内"))
        CaptionNode.Add("压顶", node.Nodes.Add("压顶"))
        CaptionNode.Add("散水", node.Nodes.Add("散水"))
        CaptionNode.Add("台阶", node.Nodes.Add("台阶"))
        CaptionNode.Add("沟槽", node.Nodes.Add("沟槽"))
        CaptionNode.Add("坡道", node.Nodes.Add("坡道"))
        CaptionNode.Add("屋面", node.Nodes.Add("屋面"))
        CaptionNode.Add("卧生间", node.Nodes.Add("卧生间"))
        CaptionNode.Add("阳台封护及吊顶", node.Nodes.Add("阳台封护及吊顶"))
    End Sub
    Public Sub AddNode2(node As TreeNode)
        CaptionNode.Add("墙模型算量", node.Nodes.Add("墙模型算量"))
        CaptionNode.Add("柱模型算量", node.Nodes.Add("柱模型算量"))
        CaptionNode.Add("梁模型算量", node.Nodes.Add("梁模型算量"))
        CaptionNode.Add("板模型算量", node.Nodes.Add("板模型算量"))
        CaptionNode.Add("刚筋", node.Nodes.Add("刚筋"))
        CaptionNode.Add("柱帽", node.Nodes.Add("柱帽"))
        CaptionNode.Add("牛腿", node.Nodes.Add("牛腿"))
        CaptionNode.Add("圆柱", node.Nodes.Add("圆柱"))
    End Sub
    ''' <summary>
    ''' Created by InitCaptionNode. Every non-empty value GetTypeName returns is a key added by
    ''' AddNode1 or AddNode2, so the indexer in AddSubCaptionNode finds a group for each caption it
    ''' keeps.
    ''' </summary>
    Public CaptionNode As Dictionary(Of String, TreeNode)
    Private Sub InitCaptionNode()
        CaptionNode = New Dictionary(Of String, TreeNode)
        CptNodes = New List(Of TreeNode)
        Dim colCaption As Collection
        TreeViewCom.Nodes.Clear()
        Dim tnParentCptName As TreeNode = Me.TreeViewCom.Nodes.Add("构件名称")
        Dim tnParentCptType As TreeNode = Me.TreeViewCom.Nodes.Add("码表名称")
        AddNode1(tnParentCptName)
        AddNode2(tnParentCptType)
        Dim ds As DataSet = Nothing
        Dim sSQL As String
        sSQL = "select distinct Caption,ClassType,ID From Captions Where IsCIVIL='1' and fID <> 0 order by fid,id"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sSQL, ds, "SELECT DISTINCT CodeName,fid FROM QDDetail WHERE code4 IN (select distinct ClassType from Captions Where IsCIVIL='1')") Then
            colCaption = New Collection
            For Each m As DataRow In ds.Tables(0).Rows
                Dim dType As String = CStr(m("ClassType"))
                ' Each top-level row only supplies its ID; the caption nodes themselves come from
                ' the child rows placed under the matching group.
                AddSubCaptionNode(CInt(m("ID")))
            Next
            tnParentCptName.Expand()
            tnParentCptType.Expand()
        End If
    End Sub
    ''' <summary>
    ''' Adds one child per distinct stage name, sorted with StageNameOrder. Nothing is added when
    ''' the document returns no stages.
    ''' </summary>
    Private Sub AddStageNode(rootNode As TreeNode)
        s_colSelectedStageName.Clear()
        '添加阶段节点
        Dim stageBuildFrom As New StageCalcFrm
        Dim listStage As List(Of Element) = stageBuildFrom.GetStage(m_doc)
        If listStage IsNot Nothing AndAlso listStage.Count > 0 Then
            listStage.Sort(New StageNameOrder)
            Dim stageNode As TreeNode = rootNode.Nodes.Add("阶段")
            For Each stage As Element In listStage
                If s_colSelectedStageName.Contains(stage.Name) Then
                    Continue For
                End If
                s_colSelectedStageName.Add(stage.Name, stage.Name)
                stageNode.Nodes.Add(stage.Name)
            Next
        End If
    End Sub

    Private elmeidand As New Dictionary(Of ElementId, Dictionary(Of String, String))

    ''' <summary>
    ''' Under a parent whose text is "水暖电", only "灯具" and "报警器" are kept; under any other parent,
    ''' IsNeedCalc filters out its fixed list. Every kept node is also registered in CptNodes for
    ''' selection.
    ''' </summary>
    Private Sub AddSubNode(PNode As TreeNode, ByVal pid As Integer)
        Dim ds As DataSet = Nothing
        Dim sSQL As String
        sSQL = "select distinct Caption,ClassType,ID From Captions Where fID = @fid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If g_db.QueryInterfacePara(sSQL, ds, "SELECT DISTINCT CodeName FROM QDDetail WHERE code4 IN (select distinct ClassType from Captions where fid = @fid)") Then
            Dim typeName As String = PNode.Text
            Dim dType As String
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                dType = CStr(ds.Tables(0).Rows(i).Item("Caption"))
                If typeName = "水暖电" Then
                    If Not (dType = "灯具" OrElse dType = "报警器") Then
                        Continue For
                    End If
                Else
                    If Not IsNeedCalc(dType) Then
                        Continue For
                    End If
                End If

                Dim mTn As TreeNode = PNode.Nodes.Add(CStr(ds.Tables(0).Rows(i).Item("Caption")))
                ' Both constructor arguments are the caption text here, whereas AddSubCaptionNode
                ' passes the CodeName value first.
                mTn.Tag = New Caption(mTn.Text, mTn.Text)
                CptNodes.Add(mTn)
            Next
        End If
    End Sub
    Private Sub AddSubCaptionNode(ByVal pid As Integer)
        Dim ds As DataSet = Nothing
        Dim sSQL As String
        sSQL = "select distinct Caption,ClassType,ID From Captions Where fID = @fid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If g_db.QueryInterfacePara(sSQL, ds, "SELECT DISTINCT CodeName FROM QDDetail WHERE code4 IN (select distinct ClassType from Captions where fid = @fid)") Then
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                ' The CodeName column becomes the first Caption argument, while the node text
                ' stays the caption.
                Dim captionType As String = CStr(ds.Tables(0).Rows(i).Item("CodeName"))
                Dim captionName As String = CStr(ds.Tables(0).Rows(i).Item("Caption"))
                Dim typeName As String = GetTypeName(captionName)
                If typeName = "" Then Continue For
                Dim mTn As TreeNode = CaptionNode(typeName).Nodes.Add(CStr(ds.Tables(0).Rows(i).Item("Caption")))
                mTn.Tag = New Caption(captionType, mTn.Text)
                CptNodes.Add(mTn)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns False only for the five fixed captions and True for every other caption, including
    ''' an empty one.
    ''' </summary>
    Private Function IsNeedCalc(curType As String) As Boolean
        Dim AssembledNeedCalc() As String
        AssembledNeedCalc = New String() {"地面构造", "瓦屋面", "内墙抹灰", "踢脚", "门窗"}
        Dim NeedCalc As ArrayList
        NeedCalc = New ArrayList()
        NeedCalc.AddRange(AssembledNeedCalc)
        If NeedCalc.Contains(curType) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Ticking or unticking any component node cascades the state to all of its descendants and
    ''' re-enables OK, which a finished run disables.
    ''' </summary>
    Private Sub TreeViewCom_Aftercheck(sender As Object, e As TreeViewEventArgs) Handles TreeViewCom.AfterCheck
        Call CheckNode(e.Node, e.Node.Checked)
        OK_Button.Enabled = True
    End Sub


    ''' <summary>
    ''' Sets each child to the given state, then recurses into that child's children with the
    ''' child's new state, so the whole subtree ends up matching the parent. Setting Checked also
    ''' raises AfterCheck for each child, which runs this cascade again from the handler.
    ''' </summary>
    Private Sub CheckNode(ByVal Node As TreeNode, ByVal state As Boolean)
        If Node.Nodes.Count <> 0 Then
            For i As Integer = 0 To Node.Nodes.Count - 1
                Node.Nodes(i).Checked = state
                Dim tn As TreeNode = Node.Nodes(i)
                If tn.Nodes.Count > 0 Then
                    Call CheckNode(tn, tn.Checked)
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Adds a node for every level except the last one returned, because the loop reads index i-1
    ''' for i from 1 to Count-1. For example, levels L1 to L4 give nodes L3, L2, L1 after the
    ''' reverse. A single level adds no floor nodes and saves nothing.
    ''' </summary>
    Private Sub InitFloor()
        TreeViewFloor.Nodes.Clear()
        Dim tnparent As TreeNode = TreeViewFloor.Nodes.Add("楼层")
        ColLeveId = New Collection
        '楼层
        Dim arryLevel As List(Of RevitLib.FloorDefinition) = RevitLib.RevitDBOClass.GetRevitFloor(m_doc, listProjectLevel)
        If arryLevel Is Nothing Then
            Exit Sub
        End If
        Try
            If arryLevel.Count > 1 Then
                Dim node As TreeNode
                Dim colFloor As List(Of TreeNode) = New List(Of TreeNode)
                For i As Integer = 1 To arryLevel.Count - 1 '换列
                    ' floorNum skips repeated numbers, but ColLeveId.Add does not. A repeated
                    ' floor number therefore throws into the Catch before any node reaches the
                    ' tree, leaving the floor list empty.
                    If Not floorNum.Contains(arryLevel(i - 1).Number) Then
                        floorNum.Add(CInt(arryLevel(i - 1).Number), arryLevel(i - 1).Number)
                    End If
                    node = New TreeNode(arryLevel(i - 1).Number)
                    colFloor.Add(node)
                    ColLeveId.Add(arryLevel(i - 1).mElementId, arryLevel(i - 1).Number)
                Next
                colFloor.Reverse()
                For Each m As TreeNode In colFloor '加入树中
                    tnparent.Nodes.Add(m)
                Next
                ' SaveFloorInfo receives the full list, including the last level that has no tree
                ' node.
                Call SaveFloorInfo(arryLevel)
            End If
        Catch ex As Exception
            Call New Prompt().ShowFloorNumRepeat(ex.ToString)
            '重复楼层编号对计算、提量影响比较大

        End Try
        tnparent.Expand()
    End Sub

#Region "保存楼层信息"
    ''' <summary>
    ''' Deletes every Floors row, then inserts one row per floor only if the delete succeeded.
    ''' Single quotes in the number and name are doubled, and toplevel is always written as 0.
    ''' </summary>
    Private Sub SaveFloorInfo(listFloorInfo As List(Of FloorDefinition))
        If listFloorInfo Is Nothing OrElse listFloorInfo.Count = 0 Then
            Exit Sub
        End If
        Dim sql As String = "delete  from Floors"
        g_db.SqlParameters.Clear()
        If g_db.ExecSQLPara(sql, True, "", CommandType.Text) Then
            For Each mFloor As FloorDefinition In listFloorInfo
                sql = String.Format("insert into Floors([Name],[show],[elevation],[toplevel],[elementid]) values('{0}','{1}',{2},{3},'{4}')",
                            Replace(mFloor.Number, "'", "''"), Replace(mFloor.mName, "'", "''"), mFloor.mElevation, 0, mFloor.mElementId.IntegerValue.ToString)
                g_db.SqlParameters.Clear()
                g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            Next
        End If
    End Sub
#End Region

    Private Sub TreeviewFloor_SelectedIndexChanged(sender As Object, e As EventArgs)
        OK_Button.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows or hides the second panel on each click.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        SplitContainer1.Panel2Collapsed = Not SplitContainer1.Panel2Collapsed
    End Sub
    ''' <summary>
    ''' Takes the text after the last underscore, for example "5" from "Wall_5". Because that index
    ''' is a String, Collection.Item looks it up as a key rather than a position.
    ''' </summary>
    Private Sub listErrElem_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles listErrElem.MouseDoubleClick
        If Me.listErrElem.SelectedItem Is Nothing OrElse Me.listErrElem.SelectedItem.ToString().Length = 0 Then
            Exit Sub
        End If
        Dim sError As String
        sError = Me.listErrElem.SelectedItem.ToString()
        If sError.Length = 0 Then Exit Sub
        Dim index As String
        index = sError.Substring(sError.LastIndexOf("_") + 1)
        If (Not index.Length = 0) AndAlso IsNumeric(index) Then
            RevitLib.RevitClass.FindElemnet(m_uiApp.ActiveUIDocument, projCalcErrorComponent.Item(index), 5)
        End If
    End Sub
    ''' <summary>
    ''' Resets the study flag and the form reference on every close. With the undo box ticked,
    ''' IsUndoUnjoin becomes True, so the next Load starts with the box ticked.
    ''' </summary>
    Private Sub CalcComponent_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ProCalForm = Nothing
        PubModule.IsStudyVersion = False
        If cbUndo.Checked Then
            '将“撤销解除关联”选项选中，撤销所有的解除关联。
            QuickAccessToolBarService.performMultipleUndoRedoOperations(True, 1)
            IsUndoUnjoin = True
        End If
    End Sub

    ''' <summary>
    ''' The same cascade as the component tree: ticking the root floor node ticks every floor below
    ''' it.
    ''' </summary>
    Private Sub TreeViewFloor_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles TreeViewFloor.AfterCheck
        Call CheckNode(e.Node, e.Node.Checked)
        OK_Button.Enabled = True
    End Sub
End Class
