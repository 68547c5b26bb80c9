' Places slab haunch family instances where beams or walls meet slabs in a Revit model, driven
' from a WinForms dialog. Load restores the dialog's last inputs from table T_StructureFormSetting
' and passes LoadFamilySymbol to RevitCommandManager.SendCommand; LoadFamilySymbol fills the fs
' field that FindFamilySymbol later duplicates, and FormClosed writes the inputs back. Each pick
' button fills listBeam and the two pick references, then passes CreateBoardHaunched to
' SendCommand. CreateBoardHaunched traces each beam's two side lines in plan, clips them to the
' slab outlines, removes stretches covered by other beams or walls, and places one sized instance
' per remaining segment in a single transaction. Width and height each have a combo box and a text
' box, kept in step through the read flag and the shared oldValue.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB.Structure

Imports CadLib
Imports Autodesk.Revit.UI.Selection
Imports RebarFunc
Imports RevitLib
Imports RevitGeometryLib
Imports ElevationLib
Imports Graphics2DLib
Imports GraphicsMathLib
Imports SqlDbOperating
Imports RegexLib


Public Class BoardHaunchedForm

    ''' <summary>
    ''' 窗体打开
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared isOpen As Boolean = False

    Public uidoc As Autodesk.Revit.UI.UIDocument
    ''' <summary>
    ''' Beams or walls to process, replaced on each pick. Button1 supplies one element and Button2
    ''' supplies every picked element whose class qualifies.
    ''' </summary>
    Dim listBeam As List(Of Element)
    ''' <summary>
    ''' Base symbol found or created by LoadFamilySymbol. FindFamilySymbol duplicates it for each
    ''' new length and section size, so it must be set before CreateBoardHaunched runs.
    ''' </summary>
    Dim fs As FamilySymbol = Nothing
    ''' <summary>
    ''' These are compared with the property read through FuncModule.UnNameAttachStr. Because they
    ''' are one character long, Contains on a non-blank value succeeds only when the value equals
    ''' the string: "梁" matches beamClassName but "梁板" does not.
    ''' </summary>
    Dim beamClassName As String = "梁"
    Dim boardClassName As String = "板"
    Dim wallClassName As String = "墙"
    ''' <summary>
    ''' The pick buttons set this to beamClassName or wallClassName according to ComboBox_JYJD, and
    ''' use it to validate the picked elements.
    ''' </summary>
    Dim boardIntersectClassName As String = ""
    ''' <summary>
    ''' Both references are cleared at the start of each pick. A Nothing slab reference means every
    ''' slab near the beam is processed, and a Nothing beam reference means all of the beam's planar
    ''' faces are searched.
    ''' </summary>
    Dim chooseBoardReference As Reference = Nothing
    Dim chooseBeamReference As Reference = Nothing

    Private Sub BoardHaunchedForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        isOpen = True
        Dim ds As New DataSet
        Dim strSql As String = " select * from T_StructureFormSetting where FormName ='板加腋布置'"
        g_db.QueryInterfacePara(strSql, ds, Nothing)
        If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            Dim widthLoaded As Boolean = False
            For Each r As DataRow In ds.Tables(0).Rows
                ' The Del column holds the label each row was saved under in FormClosed, such as
                ' "False" for ComboBox_JYLX and "Wall前面没用" for ComboBox_JYJD, so it decides which
                ' control receives DefaultValue.
                Select Case r("Del")
                    Case "False"
                        Me.ComboBox_JYLX.Text = r("DefaultValue")
                    Case "Wall前面没用"
                        Me.ComboBox_JYJD.Text = r("DefaultValue")
                    Case "保留不用"
                        ' FormClosed writes the width and then the height under this label.
                        If widthLoaded Then
                            Me.ComboBox_JYGD.Text = r("DefaultValue")
                        Else
                            Me.ComboBox_JYKD.Text = r("DefaultValue")
                            widthLoaded = True
                        End If
                    Case "板厚数据"
                        Me.ComboBox_JYCD.Text = r("DefaultValue")
                    Case "布置在被托梁下"
                        ' The stored text "True" or "False" is converted to Boolean on assignment.
                        Me.CheckBox6.Checked = r("DefaultValue")
                End Select
            Next
        End If
        ' The text boxes mirror the combo boxes, so they are seeded from the restored values.
        Me.TextBox_JYKD.Text = Me.ComboBox_JYKD.Text
        Me.TextBox_JYGD.Text = Me.ComboBox_JYGD.Text
        ' Called directly with Nothing arguments so the picture and text box layout reflect the
        ' restored ComboBox_JYLX value.
        Me.ComboBox_JYLX_SelectedValueChanged(Nothing, Nothing)
        ' LoadFamilySymbol is handed to RevitCommandManager.SendCommand with no arguments rather
        ' than run here; it opens its own transaction when it has to create a symbol.
        RevitLib.RevitCommandManager.SendCommand(AddressOf LoadFamilySymbol, New Object() {})
    End Sub

    '加载族
    Private Sub LoadFamilySymbol()
        ' Every family symbol in the document is scanned. With duplicate names the last match is
        ' kept, because the loop does not stop at the first.
        Dim fss As List(Of Element) = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType(FamilySymbol)).ToElements
        Me.fs = Nothing
        ' For example, ComboBox_JYXZ "A" and ComboBox_JYLX "P" give "RB_板加腋梁A-P".
        Dim symbolName As String = "RB_板加腋梁" & Me.ComboBox_JYXZ.Text & "-" & Me.ComboBox_JYLX.Text

        For Each symbolObj As Element In fss
            If symbolObj.Name = symbolName Then
                Me.fs = symbolObj
            End If
        Next

        If Me.fs Is Nothing Then

            ' A symbol is created only when none has that name. The first symbol of family
            ' "RB_板加腋梁" plus ComboBox_JYXZ is duplicated under symbolName, so that family must
            ' already be loaded with at least one symbol.
            Dim rebarTrans As New Transaction(FuncIxreVik.PubModule.doc, "Belberex:BoardHaunchedFS")
            Dim rebarEntity As Entity = RevitLib.RevitDBOClass.GetEntity("板加腋布置", FuncIxreVik.PubModule.doc, Nothing, "")
            NewCustomRebarClass.TransactionStart(rebarTrans)

            Dim fm1 As Family = CreateDetailElement.GetFamily(FuncIxreVik.PubModule.doc, "RB_板加腋梁" & Me.ComboBox_JYXZ.Text)
            Dim lst1 As List(Of Element) = RevitVersionClass.GetFamilySymbols(fm1)
            Me.fs = DirectCast(lst1(0), ElementType).Duplicate(symbolName)
            ' FindFamilySymbol attaches the same 板加腋布置 entity, through RevitDBOClass.AddProperty,
            ' to each size it duplicates from this symbol.
            Me.fs.SetEntity(rebarEntity)
            If Me.fs.IsActive = False Then Me.fs.Activate() '激活族
            NewCustomRebarClass.TransactionCommit(rebarTrans)
        End If
    End Sub

    ''' <summary>
    ''' 梁定位布置
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.chooseBoardReference = Nothing
        Me.chooseBeamReference = Nothing
        Dim beamPickNotice As String = ""
        ' ComboBox_JYJD decides whether a beam or a wall is expected, which sets both the prompt
        ' and the class checked after the pick.
        If Me.ComboBox_JYJD.Text = "节点为梁" Then
            Me.boardIntersectClassName = Me.beamClassName
            beamPickNotice = "选择需要加腋的梁"
        Else
            Me.boardIntersectClassName = Me.wallClassName
            beamPickNotice = "选择需要加腋的墙"
        End If
        ' Any exception in the picks or checks, including Esc during the beam pick, ends the
        ' handler silently through the empty Catch below.
        Try
            ' A face is picked rather than a whole element, so the reference also carries the face
            ' that CreateBoardHaunched searches when it looks for the haunch side.
            Me.chooseBeamReference = Me.uidoc.Selection.PickObject(ObjectType.Face, beamPickNotice)
            Dim beamObj As Element = RebarFunc.PubModule.m_doc.GetElement(Me.chooseBeamReference.ElementId)
            Dim beamClass As String = RevitDBOClass.GetPropertyValue(beamObj, FuncModule.UnNameAttachStr, RebarFunc.PubModule.m_doc)
            '判断选中的梁是否符合条件
            If String.IsNullOrWhiteSpace(beamClass) OrElse Me.boardIntersectClassName.Contains(beamClass) = False Then
                If Me.ComboBox_JYJD.Text = "节点为梁" Then
                    MsgBox("您选择的对象不是梁，请重新选择！", MsgBoxStyle.OkOnly, "提示")
                Else
                    MsgBox("您选择的对象不是墙，请重新选择！", MsgBoxStyle.OkOnly, "提示")
                End If
                ' A rejected pick creates nothing; the user has to click the button again.
                Exit Sub
            End If
            Me.listBeam = New List(Of Element)
            Me.listBeam.Add(beamObj)
            '选择板，如果选中板则只处理一个板
            Try
                ' Esc raises OperationCanceledException, which is caught here so the run continues
                ' with every slab found around the beam.
                Me.chooseBoardReference = Me.uidoc.Selection.PickObject(ObjectType.Face, "选择需要加腋的板, 如果不需要则按ESC键取消")
            Catch cancelEx As Autodesk.Revit.Exceptions.OperationCanceledException
                Me.chooseBoardReference = Nothing
            End Try

            If Me.chooseBoardReference IsNot Nothing Then
                Dim boardObj As Element = RebarFunc.PubModule.m_doc.GetElement(Me.chooseBoardReference.ElementId)
                ' beamClass is reused here to hold the slab's class value.
                beamClass = RevitDBOClass.GetPropertyValue(boardObj, FuncModule.UnNameAttachStr, RebarFunc.PubModule.m_doc)
                '判断选中的板是否符合条件
                If String.IsNullOrWhiteSpace(beamClass) OrElse Me.boardClassName.Contains(beamClass) = False Then
                    MsgBox("您选择的对象不是板，请重新选择！", MsgBoxStyle.OkOnly, "提示")
                    Exit Sub
                End If
            End If
            RevitLib.RevitCommandManager.SendCommand(AddressOf CreateBoardHaunched, New Object() {})
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 梁手动布置
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.chooseBoardReference = Nothing
        Me.chooseBeamReference = Nothing
        Dim beamPickNotice As String = ""
        If Me.ComboBox_JYJD.Text = "节点为梁" Then
            Me.boardIntersectClassName = Me.beamClassName
            beamPickNotice = "选择需要加腋的梁"
        Else
            Me.boardIntersectClassName = Me.wallClassName
            beamPickNotice = "选择需要加腋的墙"
        End If
        Try
            ' Whole elements are picked here, so chooseBeamReference stays Nothing and
            ' CreateBoardHaunched searches all planar faces of each beam. chooseBoardReference
            ' also stays Nothing, so every nearby slab is used.
            Dim beamReferList As List(Of Reference) = Me.uidoc.Selection.PickObjects(ObjectType.Element, beamPickNotice)

            Me.listBeam = New List(Of Element)
            For Each beamReference As Reference In beamReferList
                Dim beamObj As Element = RebarFunc.PubModule.m_doc.GetElement(beamReference.ElementId)
                Dim beamClass As String = RevitDBOClass.GetPropertyValue(beamObj, FuncModule.UnNameAttachStr, RebarFunc.PubModule.m_doc)
                '判断选中的梁是否符合条件
                If String.IsNullOrWhiteSpace(beamClass) OrElse Me.boardIntersectClassName.Contains(beamClass) = False Then Continue For
                Me.listBeam.Add(beamObj)
            Next
            RevitLib.RevitCommandManager.SendCommand(AddressOf CreateBoardHaunched, New Object() {})
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BoardHaunchedForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        isOpen = False
        ' All rows for the form are deleted and rewritten, so the table holds only the values from
        ' the latest close.
        Dim strSql As String = " delete T_StructureFormSetting where FormName ='板加腋布置'"
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)
        ' Single quotes in the text are doubled so the value stays a valid SQL string literal.
        strSql = " insert into T_StructureFormSetting (FormName,Del,DefaultValue) values ('板加腋布置'" & "," & "'False'" & ",'" & Me.ComboBox_JYLX.Text.Replace("'", "''") & "')"
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)
        strSql = " insert into T_StructureFormSetting (FormName,Del,DefaultValue) values ('板加腋布置'" & "," & "'Wall前面没用'" & ",'" & Me.ComboBox_JYJD.Text.Replace("'", "''") & "')"
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)
        ' Load gives the first "保留不用" row it reads to ComboBox_JYKD and the next one to
        ' ComboBox_JYGD. Swapping these two inserts would swap the restored width and height.
        strSql = " insert into T_StructureFormSetting (FormName,Del,DefaultValue) values ('板加腋布置'" & "," & "'保留不用'" & ",'" & Me.ComboBox_JYKD.Text.Replace("'", "''") & "')"
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)
        strSql = " insert into T_StructureFormSetting (FormName,Del,DefaultValue) values ('板加腋布置'" & "," & "'保留不用'" & ",'" & Me.ComboBox_JYGD.Text.Replace("'", "''") & "')"
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)
        If Me.CheckBox6.Checked Then
            strSql = " insert into T_StructureFormSetting (FormName,Del,DefaultValue) values ('板加腋布置'" & "," & "'布置在被托梁下'" & ",'" & "True" & "')"
        Else
            strSql = " insert into T_StructureFormSetting (FormName,Del,DefaultValue) values ('板加腋布置'" & "," & "'布置在被托梁下'" & ",'" & "False" & "')"
        End If
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)

    End Sub

    ''' <summary>
    ''' 创建加腋梁
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateBoardHaunched()
        ' Existing haunch elements are collected once, before the transaction. They are used to
        ' detect an instance already sitting at a segment's midpoint.
        Dim BoardHaunchedId As List(Of ElementId) = GetRevitElementClass.GetElementIdByClassName(RebarFunc.PubModule.m_doc, "板加腋布置")
        ' jycd is 1 for ComboBox_JYLX "P" and -1 otherwise. The same sign is passed when taking
        ' the top or bottom face of the beam and of each slab.
        Dim jycd As Integer = -1
        If Me.ComboBox_JYLX.Text = "P" Then
            jycd = 1
        Else
            jycd = -1
        End If
        Dim lstFamilyInstance As New List(Of Element)
        Dim lstDeleteEle As New List(Of ElementId)

        ' One transaction covers every beam. Deletions are collected during the loops and run just
        ' before Commit.
        Dim trans As New Transaction(RebarFunc.PubModule.m_doc, "Belberex:BoardHaunchedFS")
        trans.Start()

        '首先遍历选中的梁，选出所有的梁进行处理
        For Each beamObj As Element In Me.listBeam
            '获取照着相交的板
            Dim lstBoard As New List(Of Element)
            Dim BeamBox As BoundingBoxXYZ = RevitIntersectClass.GetElementBoundingBoxXYZ(beamObj)
            If BeamBox Is Nothing Then Continue For

            Dim outLine As New BoundingBoxXYZ
            ' The beam's box is grown by 10 mm (10/304.8 feet, Revit's internal unit) on every
            ' axis so that slabs which only touch the beam are still found.
            outLine.Max = BeamBox.Max.Add(New XYZ(10 / 304.8, 10 / 304.8, 10 / 304.8))
            outLine.Min = BeamBox.Min.Subtract(New XYZ(10 / 304.8, 10 / 304.8, 10 / 304.8))

            Dim lst As List(Of Element) = RevitIntersectClass.GetElementByBox(RebarFunc.PubModule.m_doc, outLine)
            For Each obj As Element In lst
                Dim objtype As String = RevitDBOClass.GetPropertyValue(obj, FuncModule.UnNameAttachStr, RebarFunc.PubModule.m_doc)
                If String.IsNullOrWhiteSpace(objtype) = False Then
                    If (Me.boardClassName.Contains(objtype)) Then lstBoard.Add(obj)
                End If
            Next
            '如果用户选中了板则只处理一个板
            If Me.chooseBoardReference IsNot Nothing Then
                ' If the picked slab is among the nearby slabs, the list is cut down to it;
                ' otherwise all nearby slabs remain.
                Dim isSearch As Boolean = False
                For Each boardElement As Element In lstBoard
                    If boardElement.Id.IntegerValue = Me.chooseBoardReference.ElementId.IntegerValue Then isSearch = True
                Next
                If isSearch Then
                    lstBoard = New List(Of Element)
                    lstBoard.Add(RebarFunc.PubModule.m_doc.GetElement(Me.chooseBoardReference.ElementId))
                End If
            End If
            Dim HHH As Double = 0 '高度
            Dim WWW As Double = 0 '宽度
            Dim beamLocationLine As GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_doc.Application, beamObj)
            MemoryProperDataClass.GetGriderHeight(RebarFunc.PubModule.m_doc, beamObj, HHH, WWW, Nothing)
            Dim lstBeamLine As List(Of GraphicsBlock)
            ' WWW is rounded to an Integer. A width of 250 gives 125, and 225 gives 112 because VB
            ' rounds halves to even.
            Dim moveDistance As Integer = WWW / 2
            ' The two offset lines trace the beam's side edges in plan, half the width to either
            ' side of its location line.
            lstBeamLine = GetBeamSideLine(beamLocationLine, moveDistance)
            ' loadFace is the beam face on the jycd side. Segment midpoints lying on it are
            ' dropped further down.
            Dim loadFace As PlanarFace = RevitGeometryLib.GeometryGraphy.GetTopOrBottomFaceFromInstance(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_doc.Application, beamObj, jycd)

            Dim lstBeamFaces As New List(Of PlanarFace)
            ' With a picked face, only that face is a candidate, and only if it resolves to a
            ' PlanarFace on this beam. Otherwise every planar face of the beam is searched.
            If Me.chooseBeamReference IsNot Nothing Then
                Dim geo As GeometryObject = beamObj.GetGeometryObjectFromReference(Me.chooseBeamReference)
                If TypeOf geo Is PlanarFace Then lstBeamFaces.Add(geo)
            Else
                lstBeamFaces = RevitGeometryLib.GeometryGraphy.GetGeometryPlanarFace(RebarFunc.PubModule.m_doc.Application, beamObj)
            End If


            Dim linebeam As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(beamObj)
            Dim lineBeamll As Line = Nothing
            If TypeOf linebeam Is Line Then
                lineBeamll = linebeam
            Else
                ' Only beams with a straight location curve continue, because lineBeamll.Direction
                ' is needed to exclude the end faces.
                Continue For
            End If
            '遍历梁和墙，与CAD线段有叠加的, 生成加腋
            For Each beamSideLine As GraphicsBlock In lstBeamLine
                '获取CAD线段和所有梁的叠加
                For Each boardObj As Element In lstBoard
                    Dim llBoardLine As GraphicsBlock = Nothing
                    Graphics2D.GetBoardGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_app, boardObj, llBoardLine)
                    If llBoardLine Is Nothing Then Continue For
                    Dim overBoard As GraphicsBlock() = Nothing
                    ' overBoard receives the pieces of the side line that lie over the slab
                    ' outline. A side line that misses the slab yields nothing, and the slab is
                    ' skipped.
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, beamSideLine, llBoardLine, overBoard)

                    Dim lstOverBoardLine As New List(Of GraphicsBlock)
                    If overBoard Is Nothing OrElse overBoard.Length = 0 Then Continue For
                    lstOverBoardLine = overBoard.ToList

                    ' nongkuang, taken on the jycd side of the slab, is the host face for the new
                    ' instance even when a different face was picked.
                    Dim nongkuang As PlanarFace = RevitGeometryLib.GeometryGraphy.GetTopOrBottomFaceFromInstance(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_doc.Application, boardObj, jycd)
                    Dim chooseBoardFace As PlanarFace = nongkuang
                    If Me.chooseBoardReference IsNot Nothing Then
                        Dim geo As GeometryObject = boardObj.GetGeometryObjectFromReference(Me.chooseBoardReference)
                        If TypeOf geo Is PlanarFace Then
                            chooseBoardFace = geo
                        Else
                            ' If the picked reference does not give a planar face on this slab,
                            ' the slab is skipped.
                            Continue For
                        End If
                    End If

                    Dim board3 As BoundingBoxXYZ = RevitIntersectClass.GetElementBoundingBoxXYZ(boardObj) '得到构件坐标范围

                    If board3 Is Nothing Then Continue For

                    Dim outLine2 As New BoundingBoxXYZ
                    outLine2.Max = board3.Max.Add(New XYZ(10 / 304.8, 10 / 304.8, 10 / 304.8))
                    outLine2.Min = board3.Min.Subtract(New XYZ(10 / 304.8, 10 / 304.8, 10 / 304.8))
                    Dim lst2 As List(Of Element) = RevitIntersectClass.GetElementByBox(RebarFunc.PubModule.m_doc, outLine2)

                    Dim lstCover As New List(Of GraphicsBlock) '求交集中的遮罩条件
                    ' Every beam or wall around the slab, except the beam being processed, becomes
                    ' a strip reaching half its width to either side of its location line. Wall
                    ' width is converted from feet to mm by 304.8, and beam width comes from
                    ' GetGriderHeight.
                    For Each obj As Element In lst2
                        If obj.Id.IntegerValue = beamObj.Id.IntegerValue Then Continue For
                        Dim objtype As String = RevitDBOClass.GetPropertyValue(obj, FuncModule.UnNameAttachStr, RebarFunc.PubModule.m_doc)
                        If (String.IsNullOrWhiteSpace(objtype) = False) AndAlso (Me.beamClassName.Contains(objtype) OrElse Me.wallClassName.Contains(objtype)) Then
                            Dim cadobj As GraphicsBlock = Graphics2D.GetLocationGraphy(RebarFunc.PubModule.m_doc, RebarFunc.PubModule.m_doc.Application, obj)
                            If TypeOf obj Is Wall Then
                                Dim lenth As Double = DirectCast(obj, Wall).Width * 304.8
                                Dim blockObj As GraphicsBlock = RebarFunc.BeamClass.GetAreaObj(cadobj, lenth / 2)
                                lstCover.Add(blockObj)
                            Else
                                Dim HHHOther As Double = 0 '获取高度
                                Dim WWWOther As Double = 0 '获取宽度
                                MemoryProperDataClass.GetGriderHeight(RebarFunc.PubModule.m_doc, obj, HHHOther, WWWOther, Nothing)
                                Dim blockObj As GraphicsBlock = RebarFunc.BeamClass.GetAreaObj(cadobj, WWWOther / 2)
                                lstCover.Add(blockObj)
                            End If
                        End If
                    Next
                    '获取排除的线区域
                    For Each llCovor As GraphicsBlock In lstCover
                        ' Each cover strip is subtracted from all current segments in turn, so
                        ' after the loop only stretches outside every strip remain. A segment for
                        ' which GetNotOverObjLine returns Nothing is dropped.
                        Dim lstOverBoardLineTemp As New List(Of GraphicsBlock)
                        For Each grap As GraphicsBlock In lstOverBoardLine
                            Dim notOver As GraphicsBlock() = Nothing
                            GraphicsMathLib.OverlayClass.GetNotOverObjLine(GraphicsMathLib.PubModule.CadObj, grap, llCovor, notOver)
                            If notOver IsNot Nothing Then lstOverBoardLineTemp.AddRange(notOver.ToList)
                        Next
                        lstOverBoardLine = lstOverBoardLineTemp
                    Next

                    For Each grap As GraphicsBlock In lstOverBoardLine
                        Dim lineOntim As Curve = NewCustomRebarClass.GetCurveLineOrArc_Obj(grap, 0) '获取每个相交弧线
                        ' The segment is projected onto the slab face in use, and the midpoint of
                        ' its end points becomes the insertion point.
                        lineOntim = NewRebarComponent.CurveProjectFace(lineOntim, chooseBoardFace)
                        Dim centerGrap As XYZ = (lineOntim.GetEndPoint(0) + lineOntim.GetEndPoint(1)) / 2
                        Dim center As XYZ = RebarFunc.RebarGeometry.XyzProjectPlanarFace(centerGrap, loadFace)
                        ' dis is the distance in feet from the midpoint to its projection on the
                        ' beam's jycd-side face.
                        Dim dis As Double = centerGrap.DistanceTo(center)
                        If dis < 0.001 Then Continue For '如果中心在梁起始面上则排除
                        Dim boardFaceNormal As XYZ = Nothing
                        ' The side face that holds the midpoint supplies the normal. Faces with an
                        ' upward normal, and faces whose normal runs along the beam line, are
                        ' passed over, and the first face within 0.001 feet wins.
                        For Each face2 As PlanarFace In lstBeamFaces
                            If face2.FaceNormal.Z > 0.001 Then Continue For '不考虑水平面
                            If face2.FaceNormal.IsAlmostEqualTo(lineBeamll.Direction) OrElse face2.FaceNormal.IsAlmostEqualTo(-lineBeamll.Direction) Then Continue For
                            Dim chanju As IntersectionResult = face2.Project(centerGrap)
                            If chanju IsNot Nothing Then
                                If chanju.Distance < 0.001 Then
                                    '找到点所在的面
                                    boardFaceNormal = face2.FaceNormal
                                    Exit For
                                End If
                            End If
                        Next
                        If boardFaceNormal Is Nothing Then Continue For
                        ' A test point 5 mm out along that normal, converted to mm, must fall
                        ' inside the slab outline. A haunch is therefore placed only on the side
                        ' of the beam where the slab lies.
                        Dim ptpp As XYZ = centerGrap + boardFaceNormal * 5 / 304.8
                        Dim ptTest As New PointDouble(ptpp.X * 304.8, ptpp.Y * 304.8)
                        If GraphicsMathLib.OverlayClass.IsPointInGraphy(llBoardLine, ptTest) = False Then Continue For
                        '过滤器
                        Dim prmCondition2 As New BoundingBoxIntersectsFilter(New Outline(centerGrap - New XYZ(1 / 1000, 1 / 1000, 1 / 1000), centerGrap + New XYZ(1 / 1000, 1 / 1000, 1 / 1000)))
                        If BoardHaunchedId.Count > 0 Then
                            Dim filter As New FilteredElementCollector(RebarFunc.PubModule.m_doc, BoardHaunchedId)
                            Dim lstId As List(Of ElementId) = filter.WherePasses(prmCondition2).ToElementIds
                            '添加模式
                            If Me.CheckBox6.Checked AndAlso lstId.Count > 0 Then
                                lstDeleteEle.AddRange(lstId)
                            ElseIf Me.CheckBox6.Checked = False AndAlso lstId.Count > 0 Then
                                Continue For
                            End If
                        End If
                        ' dd is the segment length from CalcLen converted to Integer, and it
                        ' becomes part of the symbol name. For example, type "P", 1500, width 200
                        ' and height 100 give "RB_板加腋梁P-1500x200x100".
                        Dim dd As Integer = grap.CalcLen
                        Dim fs2 As FamilySymbol = Me.FindFamilySymbol(Me.ComboBox_JYLX.Text, dd, Me.ComboBox_JYKD.Text, Me.ComboBox_JYGD.Text)
                        ' The reference direction is (1,0,0) turned about Z by the angle
                        ' GetAngleCounterClockWise returns from (0,-1,0) to the face normal. A
                        ' normal of (0,-1,0) gives angle 0 and direction (1,0,0), and type "C"
                        ' reverses the result.
                        Dim someAngel As Double = GeometryCalculation.GetAngleCounterClockWise(New XYZ(0, -1, 0), boardFaceNormal)
                        Dim mmTrans As Transform = Transform.CreateRotationAtPoint(New XYZ(0, 0, 1), someAngel, XYZ.Zero)
                        Dim xishu2 As XYZ = mmTrans.OfPoint(New XYZ(1, 0, 0))
                        If Me.ComboBox_JYLX.Text = "C" Then
                            xishu2 = -xishu2
                        End If
                        Dim curveFamilyInstance As FamilyInstance = RebarFunc.PubModule.m_doc.Create.NewFamilyInstance(nongkuang, centerGrap, xishu2, fs2)
                        lstFamilyInstance.Add(curveFamilyInstance)
                        AddHaunchedData(curveFamilyInstance, dd, CInt(Me.ComboBox_JYKD.Text), CInt(Me.ComboBox_JYGD.Text))
                    Next
                Next
            Next
        Next
        ' Deletion happens after all placements, so the replacement check against BoardHaunchedId
        ' sees the same set of elements throughout the run.
        If lstDeleteEle.Count > 0 Then RebarFunc.PubModule.m_doc.Delete(lstDeleteEle)
        trans.Commit()
        ' The count covers only instances created in this run, not ones deleted or skipped.
        MsgBox("成功创建" & lstFamilyInstance.Count & "个板加腋梁", MsgBoxStyle.OkOnly, "提示")
    End Sub
    '添加数据
    Private Sub AddHaunchedData(ByVal g As FamilyInstance, length As String, ByVal width As Double, ByVal height As Double)
        ' Parameters are matched by exact name and set through SetValueString, so each number is
        ' read as text in the document's display units. A family without one of these names leaves
        ' that value unset.
        For Each pp As Parameter In g.Parameters
            If pp.Definition.Name = "RB_板加腋长度L(mm)" Then pp.SetValueString(length)
            If pp.Definition.Name = "RB_板加腋梁端部宽度" Then pp.SetValueString(width)
            If pp.Definition.Name = "RB_板加腋梁端部高度h1（mm）" Then pp.SetValueString(height)
        Next
    End Sub
    '获取构件类型
    Private Function FindFamilySymbol(ByVal side As String, ByVal length As Integer, ByVal width As Integer, ByVal height As Integer) As FamilySymbol

        ' Only symbols in the structural connections category are searched for the sized name.
        ' When none matches, fs is duplicated under that name, so this function must run inside an
        ' open transaction and after LoadFamilySymbol has set fs.
        Dim components As List(Of Element) = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfCategory(BuiltInCategory.OST_StructConnections).OfClass(GetType(FamilySymbol)).ToElements
        For Each EnumberObj As Element In components
            If EnumberObj.Name = "RB_板加腋梁" & side & "-" & length & "x" & width & "x" & height Then
                Return EnumberObj
            End If
        Next
        Dim entity As Entity = RevitDBOClass.GetEntity("板加腋布置", FuncIxreVik.PubModule.doc, Nothing, "")
        Dim fs2 As FamilySymbol = fs.Duplicate("RB_板加腋梁" & side & "-" & length & "x" & width & "x" & height)
        RevitDBOClass.AddProperty(fs2, entity)
        Return fs2
    End Function

    '获取跟梁宽度相同的线
    Private Function GetBeamSideLine(ByVal LineObj As GraphicsBlock, ByVal ply As Integer) As List(Of GraphicsBlock)
        ' A missing location graphic returns Nothing rather than an empty list. Any shape other
        ' than a polyline or an arc returns an empty list.
        If LineObj Is Nothing Then Return Nothing
        Dim retList As New List(Of GraphicsBlock)

        If TypeOf LineObj Is PolyLineBlock Then
            Dim BegPt As PointDouble = New PointDouble
            Dim EndPt As PointDouble = New PointDouble
            ' Only the begin and end points of a polyline are used, so it is treated as one
            ' straight segment and shifted ply units to each side with MoveByCross.
            LineObj.GetBegEndPoint(BegPt, EndPt)
            Dim pts(1) As PointDouble
            pts(0) = BegPt
            pts(1) = EndPt

            Dim pts2(1) As PointDouble
            pts2(0) = BegPt
            pts2(1) = EndPt
            GraphicsMathLib.ComponentMath.MoveByCross(pts(0), pts(1), ply)
            GraphicsMathLib.ComponentMath.MoveByCross(pts2(0), pts2(1), -ply)

            retList.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy(pts(0), pts(1)))
            retList.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy(pts2(0), pts2(1)))

        ElseIf TypeOf LineObj Is ArcBlock Then
            Dim PolyObjs(1) As PolyLineBlock


            Dim centerPt As PointDouble = ComponentMath.GetOriginPtByMbr(LineObj.DblMbr)
            Dim radius As Double = ComponentMath.GetRadiusByMbr(LineObj.DblMbr)
            ' Each arc angle becomes 360 minus the angle, with start and end swapped. A start of
            ' 30 and an end of 120 give BegCAD 240 and EndCAD 330.
            Dim BegCAD As Double = 360 - (CType(LineObj, ArcBlock).EndAng)
            Dim EndCAD As Double = 360 - CType(LineObj, ArcBlock).StartAng


            Dim p0 As PointDouble = ComponentMath.GetExtendPt(centerPt, BegCAD, radius + ply)
            Dim p1 As PointDouble = ComponentMath.GetExtendPt(centerPt, BegCAD, radius - ply)

            ' The offsets are two concentric arcs over the same angle range, with the radius
            ' increased and reduced by ply.
            retList.Add(LayerObjectClass.ConstructGraphy(centerPt, radius + ply, BegCAD, EndCAD))
            retList.Add(LayerObjectClass.ConstructGraphy(centerPt, radius - ply, BegCAD, EndCAD))
        End If

        Return retList
    End Function

    Private Sub ComboBox_JYJD_Leave(sender As Object, e As EventArgs) Handles ComboBox_JYJD.Leave
        ' ComboBox_JYCD is rebuilt with a single entry that follows the joint type: slab thickness
        ' for a beam joint, wall thickness otherwise.
        Me.ComboBox_JYCD.Properties.Items.Clear()
        If Me.ComboBox_JYJD.Text = "节点为梁" Then
            Me.ComboBox_JYCD.Properties.Items.Add("跟随板厚")
            Me.ComboBox_JYCD.Text = "跟随板厚"
        Else
            Me.ComboBox_JYCD.Properties.Items.Add("跟随墙厚")
            Me.ComboBox_JYCD.Text = "跟随墙厚"
        End If
    End Sub

    ''' <summary>
    ''' One last-good value is shared by all four dimension inputs. It is captured on Click or Enter
    ''' and restored when input is rejected.
    ''' </summary>
    Dim oldValue As String = ""

    Private Sub ComboBox_JYKD_Leave(sender As Object, e As EventArgs) Handles ComboBox_JYKD.Leave
        Dim tips As String = ""
        ' The pattern accepts whole numbers without a sign or leading zero, so "200" passes while
        ' "0", "020" and "2.5" fail. A failure shows the returned tip and restores oldValue.
        Dim flag As Boolean = RegexClass.VerifyOrdinary("^[1-9]{1}\d*$", Me.ComboBox_JYKD.Text, tips)
        If flag = False Then
            MsgBox(tips, MsgBoxStyle.OkOnly, "提示")
            Me.ComboBox_JYKD.Text = Me.oldValue
        End If

    End Sub

    Private Sub ComboBox_JYKD_Click(sender As Object, e As EventArgs) Handles ComboBox_JYKD.Click, ComboBox_JYKD.Enter
        Me.oldValue = Me.ComboBox_JYKD.Text
    End Sub

    Private Sub ComboBox_JYGD_Leave(sender As Object, e As EventArgs) Handles ComboBox_JYGD.Leave
        Dim tips As String = ""
        Dim flag As Boolean = RegexClass.VerifyOrdinary("^[1-9]{1}\d*$", Me.ComboBox_JYGD.Text, tips)
        If flag = False Then
            MsgBox(tips, MsgBoxStyle.OkOnly, "提示")
            Me.ComboBox_JYGD.Text = Me.oldValue
        End If

    End Sub

    Private Sub ComboBox_JYGD_Click(sender As Object, e As EventArgs) Handles ComboBox_JYGD.Click, ComboBox_JYGD.Enter
        Me.oldValue = Me.ComboBox_JYGD.Text
    End Sub

    Private Sub ComboBox_JYLX_SelectedValueChanged(sender As Object, e As EventArgs) Handles ComboBox_JYLX.SelectedValueChanged
        ' The two text boxes move to one pair of fixed positions for "C" and to another pair for
        ' every other value.
        If Me.ComboBox_JYLX.Text = "C" Then
            Me.TextBox_JYGD.Location = New System.Drawing.Point(13, 147)
            Me.TextBox_JYKD.Location = New System.Drawing.Point(87, 196)
        Else
            Me.TextBox_JYGD.Location = New System.Drawing.Point(12, 174)
            Me.TextBox_JYKD.Location = New System.Drawing.Point(88, 123)
        End If
        ' The image file name is built from the type text, so "P" reads P_S3.png from the 板加腋梁
        ' folder under SysPath, through DecryptClass.Decrypt_Img.
        Me.PictureBox1.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(RebarEngine.PubModule.CalDoc.SysPath & "RebarComponenProper\Images\板加腋梁\" + Me.ComboBox_JYLX.Text + "_S3.png")
    End Sub

    ''' <summary>
    ''' read is True while one handler writes to the paired control. The TextChanged event that the
    ''' write raises then returns early instead of writing back.
    ''' </summary>
    Dim read As Boolean = False
    Private Sub TextBox_JYGD_TextChanged(sender As Object, e As EventArgs) Handles TextBox_JYGD.TextChanged
        ' Empty or invalid text reverts to the last value captured on Click or Enter.
        If Me.TextBox_JYGD.Text = "" OrElse RegexClass.VerifyOrdinary("^[1-9]{1}\d*$", Me.TextBox_JYGD.Text, "") = False Then
            Me.read = True
            Me.TextBox_JYGD.Text = Me.oldValue
            Me.read = False
        End If
        ' Reached from the nested TextChanged raised by the revert above, read is True and the
        ' handler stops here. The outer call then continues and copies the restored text into
        ' ComboBox_JYGD.
        If Me.read = True Then Exit Sub
        Me.read = True
        Me.ComboBox_JYGD.Text = Me.TextBox_JYGD.Text
        Me.read = False

    End Sub

    Private Sub TextBox_JYKD_TextChanged(sender As Object, e As EventArgs) Handles TextBox_JYKD.TextChanged
        ' Same flow as TextBox_JYGD_TextChanged, applied to the width pair.
        If Me.TextBox_JYKD.Text = "" OrElse RegexClass.VerifyOrdinary("^[1-9]{1}\d*$", Me.TextBox_JYKD.Text, "") = False Then
            Me.read = True
            Me.TextBox_JYKD.Text = Me.oldValue
            Me.read = False
        End If
        If Me.read = True Then Exit Sub
        Me.read = True
        Me.ComboBox_JYKD.Text = Me.TextBox_JYKD.Text
        Me.read = False
    End Sub

    Private Sub TextBox_JYGD_Click(sender As Object, e As EventArgs) Handles TextBox_JYGD.Click, TextBox_JYGD.Enter
        Me.oldValue = Me.TextBox_JYGD.Text
    End Sub

    Private Sub TextBox_JYKD_Click(sender As Object, e As EventArgs) Handles TextBox_JYKD.Click, TextBox_JYKD.Enter
        Me.oldValue = Me.TextBox_JYKD.Text
    End Sub

 
    Private Sub ComboBox_JYGD_TextChanged(sender As Object, e As EventArgs) Handles ComboBox_JYGD.TextChanged
        ' Returns early when the change came from a text box handler. Otherwise a valid value is
        ' copied to TextBox_JYGD and an invalid one is replaced by oldValue, with read held True
        ' so neither write loops back.
        If Me.read = True Then Exit Sub
        Me.read = True
        Dim tips As String = ""
        Dim flag As Boolean = RegexClass.VerifyOrdinary("^[1-9]{1}\d*$", Me.ComboBox_JYGD.Text, tips)
        If flag = False Then
            Me.ComboBox_JYGD.Text = Me.oldValue
        Else
            Me.TextBox_JYGD.Text = Me.ComboBox_JYGD.Text
        End If
        Me.read = False
    End Sub

    Private Sub ComboBox_JYKD_TextChanged(sender As Object, e As EventArgs) Handles ComboBox_JYKD.TextChanged
        ' Same guard and validation as ComboBox_JYGD_TextChanged, applied to the width pair.
        If Me.read = True Then Exit Sub
        Me.read = True
        Dim tips As String = ""
        Dim flag As Boolean = RegexClass.VerifyOrdinary("^[1-9]{1}\d*$", Me.ComboBox_JYKD.Text, tips)
        If flag = False Then
            Me.ComboBox_JYKD.Text = Me.oldValue
        Else
            Me.TextBox_JYKD.Text = Me.ComboBox_JYKD.Text
        End If
        Me.read = False
    End Sub
End Class
