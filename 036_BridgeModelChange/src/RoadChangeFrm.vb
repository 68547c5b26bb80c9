' Builds road and bridge alignments in Revit from spreadsheet tables or a picked CAD line, then
' turns them into 3D curves and swept solids. ChangeModel receives an integer code or a tree node,
' which the buttons and tree events pass through m_RevitHandler. Code 1 reads an .xls with NPOI
' into horizontal elements and vertical curves, samples them into XYZ lists and builds a 3D line
' family. Code 2 sweeps profiles along m_curveLoop, and code 3 picks a CAD curve into m_curveLoop.
' The grid edits CustomProfileDatas and the tree lists profile families from familyNameDic, and
' the sweep step reads both. Lengths read from sheets are multiplied by 1000 before geometry is
' built, and each new family replaces any loaded family of the same name.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Linq
Imports System.IO
Imports NPOI
Imports NPOI.HSSF.UserModel
Imports NPOI.POIFS.FileSystem
Imports FuncIxreVik
Imports GraphicsMathLib
Imports System.Windows.Forms
Imports RevitCXConversionLib
Imports RevitGeometryLib
Imports RevitLibIxreVik
Imports CadLib
Imports DevExpress.XtraTreeList.Nodes

''' <summary>
''' This form is also the IModelChangeUpdata target. UI events store Me in m_RevitHandler.mIObj and
''' raise a code, and the model work happens in ChangeModel. State carried between requests lives in
''' the fields below, so the order of user actions matters: picking a CAD line (code 3) sets the
''' path that code 2 later sweeps along.
''' </summary>
Public Class RoadChangeFrm
    Implements IModelChangeUpdata
    ''' <summary>
    ''' Holds the profile families found by AddTreeNode; the sweep code reads familyNameDic rather
    ''' than this list.
    ''' </summary>
    Dim familys As List(Of Family)
    ''' <summary>
    ''' Maps a family name to its Family. Tree node text is looked up here, so every child node's
    ''' text must be a key. When several families share a name, only the first one is stored.
    ''' </summary>
    Dim familyNameDic As Dictionary(Of String, Family) = New Dictionary(Of String, Family)
    ''' <summary>
    ''' Rows edited in GridControl1. The grid is bound to this plain list, so every change needs
    ''' GridView1.RefreshData. The custom-profile sweep reads only the first row.
    ''' </summary>
    Dim CustomProfileDatas As List(Of CustomProfileDataClass) = New List(Of CustomProfileDataClass) '用于放样的自定义截面参数
    ''' <summary>
    ''' Holds the CurveByPoints that CreateThreeLine creates in the 3D-line family document.
    ''' SweeepSolid uses them as its path, so it needs a table import to have run first.
    ''' </summary>
    Dim tempcurveList As List(Of CurveByPoints)
    ''' <summary>
    ''' Sweep path for CreateSweepProject. SelectLineSupplement replaces it with a fresh loop on
    ''' every pick, so only the latest picked CAD line is kept. When it is empty, CreateSweepProject
    ''' asks RoadCommonClass.GetCurveLoop instead.
    ''' </summary>
    Dim m_curveLoop As CurveLoop = New CurveLoop

    ''' <summary>
    ''' Dispatches on the request object. Integer 1 imports a table, 2 builds sweeps, 3 picks a CAD
    ''' line, and a TreeListNode looks up the family named by the node's first column. Any other
    ''' integer or type falls through with no action.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        ' TypeOf guards CInt, so a non-Integer object never reaches the conversion.
        If TypeOf (obj) Is Integer AndAlso CInt(obj) = 1 Then
            Try
                Dim PathName As String = OpenFile()
                If PathName Is Nothing Then Return
                ' Elapsed time covers the whole import, including the family load. Only the Hours,
                ' Minutes and Seconds parts of the TimeSpan are shown, so a run of 61.5 seconds
                ' shows as 0时1分1秒.
                Dim t1 = DateTime.Now
                TableDataTurnLine(PathName)
                Dim t2 = DateTime.Now

                Dim t3 = t2.Subtract(t1)
                TaskDialog.Show("提示", "生成成功" &
                                vbNewLine & "时间：" & t3.Hours & "时" & t3.Minutes & "分" & t3.Seconds & "秒")
            Catch ex As Exception
                ' Any exception from parsing or Revit calls ends here. In TableDataTurnLine, a
                ' missing row or cell gives a null reference, and non-numeric text assigned to a
                ' Double gives an invalid-cast error. Message and stack trace go to a dialog
                ' instead of propagating.
                TaskDialog.Show("提示", ex.Message.ToLower & ex.StackTrace.ToString)
            End Try
        ElseIf TypeOf (obj) Is Integer AndAlso CInt(obj) = 2 Then '两者均选择时生成道路
            Try
                Dim d1 = DateTime.Now
                CreateSweepProject() '生成放样实体
                Dim d2 = DateTime.Now
                Dim d3 = d2.Subtract(d1)
                TaskDialog.Show("提示", "生成成功" &
                                vbNewLine & "时间：" & d3.Hours & "时" & d3.Minutes & "分" & d3.Seconds & "秒")
            Catch ex As Exception
                TaskDialog.Show("提示", ex.Message.ToLower & ex.StackTrace.ToString)
            End Try
        ElseIf TypeOf (obj) Is Integer AndAlso CInt(obj) = 3 Then
            ' There is no Try here, unlike codes 1 and 2. SelectLineSupplement handles a cancelled
            ' pick itself, but any other exception propagates to the caller.
            SelectLineSupplement() '选择线段补充，一个个提取线段并创建一个文件夹作为辅助线
        ElseIf TypeOf (obj) Is TreeListNode Then
            Dim objnode As TreeListNode = obj
            Dim nodeText As String = objnode.GetDisplayText(0)
            Dim selFamily As Family = Nothing
            ' TryGetValue leaves selFamily as Nothing when the text is not a key, so an unknown
            ' node does not throw.
            familyNameDic.TryGetValue(nodeText, selFamily)
        End If
    End Sub

    ''' <summary>
    ''' Picks one point on an imported CAD instance and stores the geometry under it as the sweep
    ''' path. CAD geometry is in the import's own coordinates, so it is transformed by the instance
    ''' transform before use.
    ''' </summary>
    Sub SelectLineSupplement()
        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim sel As Autodesk.Revit.UI.Selection.Selection = uidoc.Selection
        Dim reff As Reference = Nothing
        ' PickObject throws when the user cancels. The empty Catch turns that into reff staying
        ' Nothing, which the next line treats as no selection.
        Try
            reff = sel.PickObject(ObjectType.PointOnElement, New ImportCadSelectFilter, "拾取CAD")
        Catch ex As Exception
        End Try
        If reff Is Nothing Then Return
        ' The filter admits only ImportInstance elements, so this cast succeeds for any reference
        ' PickObject returns here.
        Dim importCad As ImportInstance = TryCast(doc.GetElement(reff), ImportInstance)
        Dim cadGeo As GeometryObject = importCad.GetGeometryObjectFromReference(reff)
        Dim m_tf As Transform = importCad.GetTransform
        ' Only a Curve or PolyLine continues; any other geometry under the pick leaves m_curveLoop
        ' unchanged.
        If Not (TypeOf (cadGeo) Is Curve) AndAlso TryCast(cadGeo, PolyLine) Is Nothing Then Return '假如不是线条或曲线，返回
        Dim m_XYZ As XYZ = reff.GlobalPoint
        Dim m_GS As GraphicsStyle = doc.GetElement(cadGeo.GraphicsStyleId)
        Dim GroupName As String = importCad.Id.IntegerValue & "-" & m_GS.GraphicsStyleCategory.Name
        Dim LineColor As Autodesk.Revit.DB.Color = m_GS.GraphicsStyleCategory.LineColor

        ' The loop is reset before appending, so a previous pick never stays in it.
        m_curveLoop = New CurveLoop
        If ((TypeOf (cadGeo) Is Curve)) Then
            Dim transCurve As Curve = DirectCast(cadGeo, Curve).CreateTransformed(m_tf)
            m_curveLoop.Append(transCurve)
        ElseIf TypeOf (cadGeo) Is PolyLine Then
            Dim polyLine0 As PolyLine = TryCast(cadGeo, PolyLine)
            polyLine0 = polyLine0.GetTransformed(m_tf)
            Dim polyPoints As List(Of XYZ) = polyLine0.GetCoordinates    '得到线的所有控制点
            Dim curve0 As Curve = Nothing
            If polyPoints.Count > 0 Then
                ' HermiteSpline.Create with periodic False gives one open spline through every
                ' transformed polyline vertex in order, so the whole polyline becomes a single
                ' path curve.
                curve0 = HermiteSpline.Create(polyPoints, False)
            End If
            m_curveLoop.Append(curve0)
        End If
    End Sub

    ''' <summary>
    ''' Sets the defaults: line-element table type and family-profile sweep. The grid is bound and
    ''' the tree filled before the form shows.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.rbXYF.Checked = True
        Me.rb_familySweep.Checked = True
        Me.GridControl1.DataSource = Me.CustomProfileDatas
        Me.GridView1.RefreshData()
        AddTreeNode()
    End Sub

    ''' <summary>
    ''' Stores this form as the handler's target, then raises code 1, which ChangeModel handles by
    ''' asking for a table file.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnImportTable.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(1)
    End Sub

    ''' <summary>
    ''' Raises code 2, the sweep request, with this form as the target.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btnCreateCurve.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub

    ''' <summary>
    ''' Adds a row of four empty strings. The grid does not see List changes on its own, hence
    ''' RefreshData.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Dim newProfile As CustomProfileDataClass = New CustomProfileDataClass("", "", "", "")
        Me.CustomProfileDatas.Add(newProfile)
        Me.GridView1.RefreshData()
    End Sub

    ''' <summary>
    ''' Deletes the focused row, not every selected row, and does nothing when no row is selected.
    ''' Focus and selection then return to the same row handle, so the row that moves up into that
    ''' position becomes current.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim selectRows = Me.GridView1.GetSelectedRows()
        If selectRows.Count = 0 Then
            Return
        End If
        Dim rowHandel = Me.GridView1.FocusedRowHandle
        Me.GridView1.DeleteRow(rowHandel)
        Me.GridView1.ClearSelection()
        Me.GridView1.FocusedRowHandle = rowHandel
        Me.GridView1.SelectRow(rowHandel)
        Me.GridView1.RefreshData()
    End Sub

    Private Sub TreeList1_FocusedNodeChanged(sender As Object, e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles TreeList1.FocusedNodeChanged

    End Sub

    ''' <summary>
    ''' Only checking a node raises a request; unchecking does nothing. The node object itself is
    ''' passed, so ChangeModel takes its TreeListNode branch.
    ''' </summary>
    Private Sub TreeList1_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList1.AfterCheckNode
        If e.Node.Checked Then
            m_RevitHandler.mIObj = Me
            m_RevitHandler.EventRaise(e.Node)
        End If
    End Sub

    ''' <summary>
    ''' Raises code 3, so ChangeModel starts the CAD line pick.
    ''' </summary>
    Private Sub btnPickThreeD_Click(sender As Object, e As EventArgs) Handles btnPickThreeD.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(3)
    End Sub

    ''' <summary>
    ''' Returns the chosen path, or Nothing on cancel; filter and title follow the checked table
    ''' radio button. The line-element and bridge choices share the same *.xls filter and differ
    ''' only in title. Every choice accepts only legacy .xls, the format HSSFWorkbook reads.
    ''' </summary>
    Private Function OpenFile() As String
        Dim ofd As OpenFileDialog = New OpenFileDialog
        If rbXYF.Checked Then
            ofd.Filter = "线元法(*.xls)|*.xls"
            ofd.Title = "线元法表格"
        ElseIf rbJDF.Checked Then
            ofd.Filter = "交点法(*.xls)|*.xls"
            ofd.Title = "交点法表格"
        ElseIf rbBridge.Checked Then
            ofd.Filter = "线元法(*.xls)|*.xls"
            ofd.Title = "桥梁表格"
        End If

        If ofd.ShowDialog = DialogResult.Cancel Then Return Nothing
        Dim PathName As String = ofd.FileName
        Return PathName
    End Function

    ''' <summary>
    ''' Reads every sheet of the workbook, selected by sheet name, into horizontal elements,
    ''' intersection data and vertical curves. It then samples them into point lists according to
    ''' the checked radio button and hands the lists to CreateThreeLine. Sheets with other names are
    ''' ignored. Parsed data only counts for the matching radio button, so a 线元法平面 sheet produces
    ''' nothing while 交点法 is checked.
    ''' </summary>
    Private Sub TableDataTurnLine(ByVal PathName As String)
        Using fs As FileStream = New FileStream(PathName, FileMode.Open, FileAccess.Read)
        ' An empty file returns before NPOI is asked to parse it; the Using still closes the
        ' stream.
        If fs.Length = 0 Then Return
        Dim roadCurveList As New List(Of SimpsonRoadCurve)

        Dim typeXY As New List(Of EasementCurveClass.EasementCurveClass_2)
        ' Running station. It is set from the start sheet, advanced while sampling line elements,
        ' and passed to GetHeightPt to choose a height.
        Dim startKH As Double = 0 '起始桩号
        Dim startPoint As New Vector2
        Dim startRadian As New EasementCurveClass.Angle(0, 0, 0)

        Dim verticalCurveList As New List(Of VertiCurve)

        ' roadCal collects the intersection-method data. Its dataFlag is set only after the 交点法平面
        ' sheet is read, and IntersectionRoadCurveCalc does nothing while the flag is false.
        Dim roadCal As IntersectionRoadCurve.DataCenter = New IntersectionRoadCurve.DataCenter
        If roadCal.dataFlag Then
            roadCal = New IntersectionRoadCurve.DataCenter
        End If

        Dim fileSourceTable As New POIFSFileSystem(fs)
        Dim tableDic As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))
        Dim workbook As HSSFWorkbook = New HSSFWorkbook(fileSourceTable)
        If workbook.NumberOfSheets > 0 Then
            '遍历所有工作表
            For i As Integer = 0 To workbook.NumberOfSheets - 1
                Dim sheet As HSSFSheet = workbook.GetSheetAt(i)
                Dim FirstIndex = sheet.FirstRowNum
                Dim LastIndex = sheet.LastRowNum
                Dim sheetName As String = sheet.SheetName
                If sheetName = "线元法起点" Then
                    ' Start station comes from row 1, column 1, scaled by 1000 like every other
                    ' length. The start point is fixed at (0, 0), so all line-element coordinates
                    ' are relative, and the start direction is parsed from the text in row 4,
                    ' column 1. This sheet must precede 线元法平面 in the workbook, or that sheet uses
                    ' a zero start angle.
                    startKH = ((sheet.GetRow(1).GetCell(1)).ToString()) * 1000
                    Dim startPointX As Integer = 0 'm
                    Dim startPointY As Integer = 0 'm
                    Dim direction As String = ((sheet.GetRow(4).GetCell(1)).ToString()).ToUpper()
                    startRadian = New EasementCurveClass.Angle(direction)
                    startPoint = New Vector2(startPointX, startPointY)
                ElseIf sheetName = "线元法平面" Then
                    ' Rows 1 to LastRowNum each become one element; row 0 is treated as a header.
                    Dim startRowIndex As Integer = 1 '提取数据的起始行号
                    For j As Integer = startRowIndex To LastIndex
                        Dim ak As String = ((sheet.GetRow(j).GetCell(0)).ToString()).ToUpper()
                        Dim JD_XY As String = ((sheet.GetRow(j).GetCell(1)).ToString()).ToUpper()
                        Dim L_Start As Double = ((sheet.GetRow(j).GetCell(2)).ToString()).ToUpper()
                        Dim L_End As Double = ((sheet.GetRow(j).GetCell(3)).ToString()).ToUpper()
                        Dim L_Length As Double = ((sheet.GetRow(j).GetCell(4)).ToString()).ToUpper()
                        Dim direction As String = ((sheet.GetRow(j).GetCell(5)).ToString()).ToUpper()
                        ' Turn text 无, 左 or 右 maps to None, Left or Right. Any other text leaves
                        ' turn at the enum's default value.
                        Dim turn As RoadTurn
                        If JD_XY = "无" Then
                            turn = RoadTurn.[None]
                        ElseIf JD_XY = "左" Then
                            turn = RoadTurn.Left
                        ElseIf JD_XY = "右" Then
                            turn = RoadTurn.Right
                        End If
                        ' The first element starts at the sheet's start point and direction. Each
                        ' later element starts at the previous element's EndPoint and EndRadian,
                        ' so the chain stays continuous without the sheet giving coordinates.
                        If j = 1 Then
                            roadCurveList.Add(GetRoadCurveVector(startPoint, startRadian.m_rad, L_Start, L_Length, L_End, turn))
                        Else
                            Dim ss As SimpsonRoadCurve = roadCurveList.Last
                            roadCurveList.Add(GetRoadCurveVector(ss.EndPoint, ss.EndRadian, L_Start, L_Length, L_End, turn))
                        End If

                    Next
                ElseIf sheetName = "纵断面" Then
                    ' Each row gives id, station, height and radius; GetPointZDM scales the last
                    ' three by 1000. VerticalCurve.GetAllVertiCurve turns the ordered points into
                    ' the list GetHeightPt searches. A second sheet of this name would replace
                    ' that list, not extend it.
                    Dim curPointList As New List(Of MyPointZDM)
                    Dim startRowIndex As Integer = 1 '提取数据的起始行号
                    For j As Integer = startRowIndex To LastIndex
                        Dim id As Integer = ((sheet.GetRow(j).GetCell(0)).ToString()).ToUpper()
                        Dim Station As Double = ((sheet.GetRow(j).GetCell(1)).ToString()).ToUpper()
                        Dim Height As Double = ((sheet.GetRow(j).GetCell(2)).ToString()).ToUpper()
                        Dim R As Double = ((sheet.GetRow(j).GetCell(3)).ToString()).ToUpper()
                        curPointList.Add(GetPointZDM(id, Station, Height, R))
                    Next
                    verticalCurveList = VerticalCurve.GetAllVertiCurve(curPointList)
                ElseIf sheetName = "交点法平面" Then
                    ' Row 1 holds the base point in columns 2 and 3, and every later point is
                    ' stored relative to it. scarray starts with (0, 0) for the base itself, so
                    ' scarray index k matches sheet row k + 1.
                    Dim basePoint As New PointDouble(((sheet.GetRow(1).GetCell(2)).ToString()).ToUpper(), ((sheet.GetRow(1).GetCell(3)).ToString()).ToUpper())
                    Dim scarray As List(Of PointDouble) = New List(Of PointDouble)
                    scarray.Add(New PointDouble(0, 0))
                    Dim startRowIndex As Integer = 2
                    For j As Integer = startRowIndex To LastIndex
                        ' Rows with neither coordinate cell are skipped. The next loop pairs row j
                        ' with scarray(j - 1), and that pairing holds row for row only while no
                        ' row is skipped.
                        If (sheet.GetRow(j).GetCell(2) Is Nothing) AndAlso (sheet.GetRow(j).GetCell(3) Is Nothing) Then
                            Continue For
                        End If
                        Dim x As Double = ((sheet.GetRow(j).GetCell(2)).ToString()).ToUpper()
                        Dim y As Double = ((sheet.GetRow(j).GetCell(3)).ToString()).ToUpper()
                        Dim X0 As Double = basePoint.X
                        Dim Y0 As Double = basePoint.Y
                        Dim pp = New PointDouble(x - X0, y - Y0)
                        scarray.Add(pp)
                    Next
                    ' Re-reads rows 1 to scarray.Count. Row 1 becomes the start point, taking its
                    ' station from column 1, and the last row becomes the end point. Every row
                    ' between becomes an intersection curve: radius from column 4, spiral length
                    ' from column 5.
                    For j As Integer = 1 To scarray.Count    'j为索引
                        Dim ak As String = ((sheet.GetRow(j).GetCell(0)).ToString()).ToUpper()
                        Dim ZH As Double = ((sheet.GetRow(j).GetCell(1)).ToString()).ToUpper()
                        Dim JD_X As Double = ((sheet.GetRow(j).GetCell(2)).ToString()).ToUpper()
                        Dim JD_Y As Double = ((sheet.GetRow(j).GetCell(3)).ToString()).ToUpper()
                        Dim direction As Double = ((sheet.GetRow(j).GetCell(4)).ToString()).ToUpper()
                        Dim R As Double = ((sheet.GetRow(j).GetCell(5)).ToString()).ToUpper()
                        Dim L As Double = ((sheet.GetRow(j).GetCell(5)).ToString()).ToUpper()
                        If j = 1 Then
                            Dim start0 As New IntersectionRoadCurve.RoadPoint()
                            start0.name = "qd"
                            Dim d0 = scarray.First()
                            start0.X = d0.X
                            start0.Y = d0.Y
                            roadCal.start = start0
                            roadCal.start.LC_dobule = ZH
                            roadCal.start.LC_string = IntersectionRoadCurve.HelpAlgorithm.LC2String(roadCal.start.LC_dobule)
                        ElseIf j = scarray.Count Then ' 终点
                            Dim start0 As New IntersectionRoadCurve.RoadPoint()
                            start0.name = "zd"
                            Dim d0 = scarray.Last()
                            start0.X = d0.X
                            start0.Y = d0.Y
                            roadCal.end = start0
                        Else
                            Dim cur As New IntersectionRoadCurve.RoadPoint()
                            cur.name = "other"
                            Dim d0 = scarray.Item(j - 1)
                            cur.X = d0.X
                            cur.Y = d0.Y
                            Dim r0 = direction
                            Dim l0 = R
                            ' A zero spiral length marks a plain circular curve (YQX); any other
                            ' value marks a curve with transition spirals (HHQX). For example,
                            ' column 5 = 0 with column 4 = 500 gives YQX with R 500.
                            If l0 = 0 Then
                                cur.curveType = "YQX"
                            Else
                                cur.curveType = "HHQX"
                            End If
                            Dim rCur0 As New IntersectionRoadCurve.RCurve()
                            rCur0.JD = cur
                            rCur0.R = r0
                            rCur0.Ls = l0
                            roadCal.curves.Add(rCur0)
                        End If
                    Next
                    ' Pile spacing of 10 is passed to CalIntegerPilePoints; setting dataFlag lets
                    ' IntersectionRoadCurveCalc run.
                    roadCal.pile_Spacing = 10 '设置中间桩的距离
                    roadCal.dataFlag = True
                ElseIf sheetName = "桥梁表格" Then
                    ' Rows are first collected as ten strings each. The first row also fixes
                    ' startPoint from columns 4 and 5, scaled by 1000.
                    Dim roadvectorList As New List(Of List(Of String))
                    Dim startRowIndex As Integer = 1 '提取数据的起始行号
                    For j As Integer = startRowIndex To LastIndex
                        Dim curplaneList As New List(Of String)
                        Dim roadNum As String = ((sheet.GetRow(j).GetCell(0)).ToString()).ToUpper()
                        Dim roadName As String = ((sheet.GetRow(j).GetCell(1)).ToString()).ToUpper()
                        Dim direction As String = ((sheet.GetRow(j).GetCell(2)).ToString()).ToUpper()
                        Dim L As String = ((sheet.GetRow(j).GetCell(3)).ToString()).ToUpper()
                        Dim Y As String = ((sheet.GetRow(j).GetCell(4)).ToString()).ToUpper()  'm
                        Dim X As String = ((sheet.GetRow(j).GetCell(5)).ToString()).ToUpper()  'm
                        Dim R_Left As String = ((sheet.GetRow(j).GetCell(6)).ToString()).ToUpper()
                        Dim d_Left As String = ((sheet.GetRow(j).GetCell(7)).ToString()).ToUpper()
                        Dim R_Right As String = ((sheet.GetRow(j).GetCell(8)).ToString()).ToUpper()
                        Dim d_Right As String = ((sheet.GetRow(j).GetCell(9)).ToString()).ToUpper()
                        If j = 1 Then
                            startPoint = New Vector2(Y * 1000, X * 1000)  '拿起点坐标
                        End If
                        curplaneList.AddRange({roadNum, roadName, direction, L, Y, X, R_Left, d_Left, R_Right, d_Right})
                        roadvectorList.Add(curplaneList)
                    Next

                    ' The last row only closes the previous element and gets no element of its
                    ' own, so n rows yield n − 1 elements. Strings are read by position: index 3
                    ' is the tangent angle, index 6 the length, indices 7 and 8 signed radii, and
                    ' index 9 a type code.
                    For j As Integer = 0 To roadvectorList.Count - 2
                        '0、路线线段1,
                        Dim roadvector As List(Of String) = roadvectorList.Item(j)

                        Dim E As String = roadvector(4)
                        Dim N As String = roadvector(5) '桥梁表格的源数据直接是坐标
                        Dim direction As String = roadvector(3)   '切线起点的切线方向（角度，度分秒，起点到终点）
                        Dim l0 As String = roadvector(6)
                        Dim r0 As String = roadvector(7)
                        Dim r1 As String = roadvector(8)
                        Dim l1 As String = roadvector(9)

                        Dim basePoint = New Vector2(CDbl(E) * 1000 - startPoint.X, CDbl(N) * 1000 - startPoint.Y)  '终点坐标
                        startRadian = New EasementCurveClass.Angle(direction)

                        Dim turn As RoadTurn
                        ' Turn comes from the radius signs: both zero gives None, any negative
                        ' gives Left, otherwise Right. For example, radii -600 and 0 give Left.
                        ' CInt rounds fractional text, so -0.4 counts as 0.
                        If CInt(r0) = 0 AndAlso CInt(r1) = 0 Then
                            turn = RoadTurn.None
                        ElseIf CInt(r0) < 0 OrElse CInt(r1) < 0 Then
                            turn = RoadTurn.Left
                        Else
                            turn = RoadTurn.Right
                        End If
                        Dim startRadius As Double
                        Dim endRadius As Double
                        ' Type code 1 is a straight line, with both radii -1. Code 2 is a circular
                        ' arc using the larger absolute radius at both ends. Code 3 is a spiral
                        ' with each end's absolute radius, a zero end becoming -1. For example,
                        ' radii -600 and 0 with code 3 give 600 and -1, which GetRoadCurveVector
                        ' turns into a spiral from radius 600000. Any other code leaves both radii
                        ' at 0.
                        If l1 = "1" Then
                            startRadius = -1 : endRadius = -1
                        ElseIf l1 = "2" Then
                            startRadius = CDbl(Math.Max(Math.Abs(CDbl(r0)), Math.Abs(CDbl(r1))).ToString()) : endRadius = CDbl(Math.Max(Math.Abs(CDbl(r0)), Math.Abs(CDbl(r1))).ToString())
                        ElseIf l1 = "3" Then
                            startRadius = Math.Abs(CDbl(r0)) : If startRadius = 0 Then startRadius = -1
                            endRadius = Math.Abs(CDbl(r1)) : If endRadius = 0 Then endRadius = -1
                        End If
                        ' Unlike the line-element sheet, each element takes its direction from its
                        ' own row; only its start point is chained from the previous element's
                        ' EndPoint. The first element starts at the origin.
                        If j = 0 Then
                            roadCurveList.Add(GetRoadCurveVector(New Vector2(0, 0), startRadian.m_rad, startRadius, endRadius, CDbl(l0), turn))
                        Else
                            Dim ss As SimpsonRoadCurve = roadCurveList.Last
                            roadCurveList.Add(GetRoadCurveVector(ss.EndPoint, startRadian.m_rad, startRadius, endRadius, CDbl(l0), turn))
                        End If
                    Next
                End If
            Next
        End If

        '道路数据保存完毕
        Dim newpointList As New List(Of List(Of XYZ))
        ' Each element is sampled at S = 0, 0.1, and so on. Ten additions of 0.1 give slightly
        ' less than 1, so each element gets eleven samples, the last just short of its end.
        ' startKH grows by the distance between samples, so stations continue across elements, and
        ' each sample gets its height from the vertical curves.
        If rbXYF.Checked AndAlso roadCurveList.Count > 0 Then
            Dim curvelistXYZ As List(Of XYZ)
            For Each roadCurve As SimpsonRoadCurve In roadCurveList
                curvelistXYZ = New List(Of XYZ)
                Dim SumS As Double = 0
                Dim S As Double = 0
                While S <= 1
                    Dim currentS As Double = NormalValue(S, roadCurve.Length, 0)
                    Dim currentV As Vector2 = roadCurve.GetPoint(currentS)
                    startKH += (currentS - SumS)
                    SumS = currentS
                    GetHeightPt(startKH, verticalCurveList, curvelistXYZ, currentV)
                    S = S + 0.1
                End While
                newpointList.Add(curvelistXYZ)
            Next
        ElseIf rbJDF.Checked AndAlso roadCal.curves IsNot Nothing AndAlso roadCal.curves.Count > 0 Then '交点法
            ' Computes the pile points for each curve. If a curve's list does not begin within 1
            ' unit in X and Y of where the previous list ends, the previous end point is inserted
            ' at its front, so consecutive lists join.
            Me.IntersectionRoadCurveCalc(roadCal)
            For i As Integer = 1 To roadCal.RoadCurvePointList.Count - 1
                Dim curlist0 = roadCal.RoadCurvePointList(i - 1)
                Dim curlist1 = roadCal.RoadCurvePointList(i)
                Dim p1 = curlist0.Last()
                Dim p2 = curlist1.First()
                If (Math.Abs(p1.X - p2.X) > 1 OrElse Math.Abs(p1.Y - p2.Y) > 1) Then
                    roadCal.RoadCurvePointList(i).Insert(0, p1) '不同曲线端点比较，工作曲线真正的第一个点
                End If
            Next

            For Each curList0 In roadCal.RoadCurvePointList
                Dim curvelistXYZ = New List(Of XYZ)
                For Each cur0 In curList0
                    ' Stations and coordinates from the intersection calculation are scaled by
                    ' 1000 here, matching the vertical curves that GetPointZDM scaled.
                    startKH = cur0.LC_dobule * 1000 '起始桩号
                    Dim XY_m As Vector2 = New Vector2(cur0.X, cur0.Y)
                    XY_m.X *= 1000
                    XY_m.Y *= 1000
                    GetHeightPt(startKH, verticalCurveList, curvelistXYZ, XY_m)
                Next
                newpointList.Add(curvelistXYZ)
            Next

        ElseIf rbBridge.Checked AndAlso roadCurveList.Count > 0 Then '桥梁表格
            ' Bridge points get Z = 0 and no vertical profile. A line element contributes two
            ' points: its start, and the next element's start (its own end if it is last). Other
            ' elements are sampled like line elements, but a non-last element's final sample is
            ' replaced by the next element's start, so adjacent lists share that point.
            For i As Integer = 0 To roadCurveList.Count - 1
                Dim curve0 As SimpsonRoadCurve = roadCurveList(i)
                Dim curXYZList As List(Of XYZ) = New List(Of XYZ)
                Dim sum0 As Double = 0
                Dim currentS As Double
                If curve0.Type = RoadType.Line Then
                    Dim v As Vector2 = curve0.StartPoint
                    curXYZList.Add(New XYZ(Unit.CovertToYC(v.X), Unit.CovertToYC(v.Y), Unit.CovertToYC(0)))
                    If i <> roadCurveList.Count - 1 Then
                        curve0 = roadCurveList(i + 1)
                        v = curve0.StartPoint
                    Else
                        v = curve0.EndPoint '添加最后一个点
                    End If
                    curXYZList.Add(New XYZ(Unit.CovertToYC(v.X), Unit.CovertToYC(v.Y), Unit.CovertToYC(0)))
                Else
                    Dim S As Double = 0
                    While S <= 1
                        If i <> roadCurveList.Count - 1 AndAlso S > 0.9 Then '获取下个线段的点
                            Dim curve1 As SimpsonRoadCurve = roadCurveList(i + 1)
                            Dim s1 As Double = NormalValue(0, curve1.Length, 0)
                            Dim V1 As Vector2 = curve1.GetPoint(s1)
                            curXYZList.Add(New XYZ(Unit.CovertToYC(V1.X), Unit.CovertToYC(V1.Y), Unit.CovertToYC(0)))
                        Else
                            currentS = NormalValue(S, curve0.Length, 0)
                            Dim currentV As Vector2 = curve0.GetPoint(currentS)
                            startKH += (currentS - sum0)
                            sum0 = currentS
                            curXYZList.Add(New XYZ(Unit.CovertToYC(currentV.X), Unit.CovertToYC(currentV.Y), Unit.CovertToYC(0)))
                        End If
                        S = S + 0.1
                    End While
                End If
                newpointList.Add(curXYZList)
            Next
        End If

        ' Reverses the order of the lists and the points inside each list, and swaps X and Y in
        ' every point. The first curve built therefore runs from the end of the last element back
        ' toward the start.
        Dim finalPointList As List(Of List(Of XYZ)) = New List(Of List(Of XYZ))
        For i As Integer = newpointList.Count - 1 To 0 Step -1
            Dim curpointList As List(Of XYZ) = newpointList.Item(i)
            Dim newCurList As List(Of XYZ) = New List(Of XYZ)
            For j As Integer = curpointList.Count - 1 To 0 Step -1
                Dim pp As XYZ = curpointList.Item(j)
                newCurList.Add(New XYZ(pp.Y, pp.X, pp.Z))
            Next
            finalPointList.Add(newCurList)
        Next

        ' The Using around the file stream also covers curve and family creation, so the file
        ' stays open until CreateThreeLine returns.
        Me.CreateThreeLine(finalPointList)     '创建三维族
        End Using
    End Sub

    ''' <summary>
    ''' Creates a model curve on a new sketch plane built from geomPlane. NewModelCurve only accepts
    ''' a curve lying in that plane, and the caller must have a transaction open on the document.
    ''' </summary>
    Public Function CreateModelCurve(document As Document, geomPlane As Plane, geomArc As Curve) As ModelCurve
        Dim app As Autodesk.Revit.ApplicationServices.Application = document.Application
        Dim sketch As SketchPlane = SketchPlane.Create(document, geomPlane)
        Dim modelArc As ModelCurve = document.Create.NewModelCurve(geomArc, sketch)

        Return modelArc
    End Function

    ''' <summary>
    ''' Builds one CurveByPoints per point list in a new family document from the adaptive template
    ''' and keeps them in tempcurveList. It then replaces any project family named 三维线 with this
    ''' one. The delete is committed in its own transaction before LoadFamily, so the loaded family
    ''' never coexists with an earlier one of that name.
    ''' </summary>
    Sub CreateThreeLine(ByVal curvePtList As List(Of List(Of XYZ)))    '创建三维线族
        ' Nothing is created when the import produced no point lists, for example when the checked
        ' radio button matched no parsed sheet.
        If curvePtList.Count = 0 Then Return

        Dim familyName As String = "自适应公制常规模型"
        Dim fDoc = RoadCommonClass.GetFamilyDocument(familyName)
        tempcurveList = Me.CreatehermiteSpline(curvePtList, fDoc)
        Using transs As Transaction = New Transaction(doc)
            transs.Start("delete family")
            RoadCommonClass.SetFailedHandlerBeforeTransaction(New BrivaLinFailureHandler, transs)
            RoadCommonClass.DeleteFamilyBySameName("三维线")
            transs.Commit()
        End Using
        RoadCommonClass.LoadFamily(fDoc, "三维线")
    End Sub

    ''' <summary>
    ''' For each checked profile family in the tree, sorts its curves into loops and builds a solid
    ''' along tempcurveList in the family document. The 翼缘板2018 profile is placed on a plane normal
    ''' to the first path curve's start tangent and swept by NewSweptBlendForm. Three named T-beam
    ''' profiles are lofted by CreateSolidClass instead. tempcurveList must already hold curves from
    ''' CreateThreeLine.
    ''' </summary>
    Private Sub SweeepSolid()
        Dim familyName As String = "自适应公制常规模型"
        Dim fDoc = RoadCommonClass.GetFamilyDocument(familyName)
        Dim curLoop As New List(Of List(Of Curve))
        ' Only child nodes are visited, so the 全部 root is never looked up in familyNameDic.
        For Each node0 As TreeListNode In Me.TreeList1.Nodes
            For Each node As TreeListNode In node0.Nodes
                If Not node.Checked Then Continue For
                Dim nodeText As String = node.GetDisplayText(0)
                Dim curFamily As Family = familyNameDic(nodeText)
                Dim curveE = RoadCommonClass.GetFamilyCurveDatas(curFamily)    '得到当前族的所有线数据
                Dim sortedCur As List(Of Curve) = New List(Of Curve) '族中构成轮廓的线集
                For Each cur In curveE
                    Dim crv = cur.GeometryCurve
                    sortedCur.Add(crv)
                Next
                curLoop = RoadCommonClass.SortCurves(sortedCur)
                If nodeText = "翼缘板2018" Then

                    Dim aboveCurveLoop As ReferenceArray = New ReferenceArray()
                    For Each cur As CurveByPoints In tempcurveList
                        aboveCurveLoop.Append(cur.GeometryCurve.Reference)
                    Next
                    Dim curve0 As Curve = tempcurveList.First().GeometryCurve
                    ' ComputeDerivatives at normalized parameter 0 gives the tangent at the path
                    ' start, which serves as the profile plane's normal.
                    Dim z As XYZ = curve0.ComputeDerivatives(0, True).BasisX  'Revit中的Z坐标,获取线的点坐标，获取其中一个点的切线作为轮廓的法线
                    Dim basePlane As Plane = RevitVersionClass.NewPlane(z, curve0.GetEndPoint(0))
                    Dim curveLoop0 As List(Of CurveLoop) = RoadCommonClass.CreateProfileLoop(basePlane, curLoop)  '构建轮廓集
                    ' This is Return, not Continue, so an empty profile here also stops every
                    ' remaining checked family.
                    If curveLoop0.Count = 0 Then Return
                    Dim curvearr As CurveArray = New CurveArray
                    For Each crlp As CurveLoop In curveLoop0
                        For Each cur As Curve In crlp
                            curvearr.Append(cur)
                        Next
                    Next
                    ' Profile curves become model curves on a sketch plane in the family document.
                    ' Their references form the single profile that NewSweptBlendForm sweeps along
                    ' the path references.
                    Dim m_Array As ReferenceArrayArray = New ReferenceArrayArray()
                    Dim sp As SketchPlane = SketchPlane.Create(fDoc, basePlane)
                    Dim profile As ModelCurveArray = fDoc.FamilyCreate.NewModelCurveArray(curvearr, sp)
                    Dim downCurveLoop As ReferenceArray = New ReferenceArray()
                    For Each cur As ModelCurve In profile
                        downCurveLoop.Append(cur.GeometryCurve.Reference)
                    Next
                    m_Array.Append(downCurveLoop)
                    '放样
                    fDoc.FamilyCreate.NewSweptBlendForm(True, aboveCurveLoop, m_Array)

                ElseIf nodeText = "支座端2018" OrElse nodeText = "跨中端2018" OrElse nodeText = "边T梁轮廓" Then
                    Dim crv As New CurveLoop
                    For Each cur In tempcurveList
                        crv.Append(cur.GeometryCurve)
                    Next
                    CreateSolidClass.CreateLoftFamily(crv, curLoop)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds the solid along m_curveLoop in a new adaptive family. With custom profiles, it makes
    ''' one swept blend through three rectangular sections taken from the first grid row. With
    ''' family profiles, FamilySweep builds one solid per checked tree family.
    ''' </summary>
    Private Sub CreateSweepProject()
        ' Falls back to RoadCommonClass.GetCurveLoop when no CAD line was picked; if that is also
        ' empty, there is no path and nothing is built.
        If m_curveLoop.Count = 0 Then
            m_curveLoop = RoadCommonClass.GetCurveLoop()
            If m_curveLoop.Count = 0 Then Return
        End If

        Dim familyName As String = "自适应公制常规模型"
        Dim fDoc = RoadCommonClass.GetFamilyDocument(familyName)

        If Me.rb_customSweep.Checked Then   '按照自定义截面生成实体
            Dim curve0 As Curve
            Dim z As XYZ
            Dim y As XYZ
            Dim direction As XYZ
            Dim basePlane As Plane
            Dim lineDown As Plane
            Dim lineUp As Plane
            Dim locations As List(Of Double)

            ' Collects the tessellated points of every path curve in order, dropping any point
            ' that IsSameXYZ matches to one already collected, such as the shared end of two
            ' joined curves. The Where runs against ll as it was before AddRange, so it only
            ' compares with points from earlier curves.
            Dim ll As New List(Of XYZ)
            For i As Integer = 0 To m_curveLoop.Count - 1
                Dim v = m_curveLoop.ElementAt(i).Tessellate()
                ll.AddRange(v.Where(Function(m_xyz As XYZ) As Boolean
                                        Return Not ll.Exists(Function(x) RoadCommonClass.IsSameXYZ(x, m_xyz))
                                    End Function).ToList()) '添加不重复的点
            Next

            curve0 = Nothing
            ' One open HermiteSpline through all collected points becomes the path, replacing the
            ' separate curves.
            curve0 = HermiteSpline.Create(ll, False)    '获取三维线的点集合 (起点，中点，终点)

            ' Tangents at normalized 0, 1 and 0.5 give the normals of three section planes: start,
            ' end and middle. locations holds the matching raw parameters.
            ' CreateSweptBlendGeometry pairs profiles with locations by position, so crveloop must
            ' be filled in the order start, middle, end.
            z = curve0.ComputeDerivatives(0, True).BasisX  'Revit中的Z坐标,获取线的点坐标，获取其中一个点的切线作为轮廓的法线
            y = curve0.ComputeDerivatives(1, True).BasisX  'Revit中的Y坐标
            direction = curve0.ComputeDerivatives(0.5, True).BasisX  'Revit中的X坐标

            basePlane = RevitVersionClass.NewPlane(z, curve0.GetEndPoint(0))
            lineDown = RevitVersionClass.NewPlane(y, curve0.GetEndPoint(1))  'curve1的一端点
            lineUp = RevitVersionClass.NewPlane(direction, curve0.Evaluate(0.5, True))  'curve1的中点

            locations = New List(Of Double)
            locations.Add(curve0.GetEndParameter(0))
            locations.Add(curve0.ComputeRawParameter(0.5)) 'Z坐标归一化处理中的值(归一化后方便创建轮廓使用)
            locations.Add(curve0.GetEndParameter(1))

            For Each cust As CustomProfileDataClass In CustomProfileDatas
                'Z、Y、X
                Dim crveloop = New List(Of CurveLoop)

                ' Each grid value is multiplied by 1000 and divided by 304.8, the number of
                ' millimetres in a foot, giving Revit's internal feet. Each value is a half-size,
                ' since the rectangle spans from −value to +value. For example, Width1 = 0.5 gives
                ' 500 / 304.8 ≈ 1.64 ft, so the section is about 3.28 ft wide.
                Dim profileWidth1 As Double = cust.Width1 * 1000 / 304.8
                Dim height1 As Double = cust.High1 * 1000 / 304.8
                Dim profileWidth2 As Double = cust.Width2 * 1000 / 304.8
                Dim height2 As Double = cust.High2 * 1000 / 304.8

                ' Four edges in order, each ending where the next begins, form a closed rectangle
                ' in the local XY plane. GetRotationCurveLoop then places it on the section plane.
                Dim line1 As Line = Line.CreateBound(New XYZ(profileWidth1, height1, 0), New XYZ(profileWidth1, -height1, 0))
                Dim line2 As Line = Line.CreateBound(New XYZ(profileWidth1, -height1, 0), New XYZ(-profileWidth1, -height1, 0))
                Dim line3 As Line = Line.CreateBound(New XYZ(-profileWidth1, -height1, 0), New XYZ(-profileWidth1, height1, 0))
                Dim line4 As Line = Line.CreateBound(New XYZ(-profileWidth1, height1, 0), New XYZ(profileWidth1, height1, 0))
                Dim list4Line As List(Of Curve) = New List(Of Curve)
                list4Line.Add(line1)
                list4Line.Add(line2)
                list4Line.Add(line3)
                list4Line.Add(line4)

                Dim loop1 = RoadCommonClass.GetRotationCurveLoop(basePlane, list4Line)
                ' Only closed loops are kept. If one is open, crveloop holds fewer than three
                ' profiles and no longer matches the three locations.
                If Not loop1.IsOpen Then
                    crveloop.Add(loop1)
                End If

                ' The middle section is a fixed square whose size does not come from the grid.
                line1 = Line.CreateBound(New XYZ(98.4251968503937, 98.4251968503937, 0), New XYZ(98.4251968503937, -98.4251968503937, 0))
                line2 = Line.CreateBound(New XYZ(98.4251968503937, -98.4251968503937, 0), New XYZ(-98.4251968503937, -98.4251968503937, 0))
                line3 = Line.CreateBound(New XYZ(-98.4251968503937, -98.4251968503937, 0), New XYZ(-98.4251968503937, 98.4251968503937, 0))
                line4 = Line.CreateBound(New XYZ(-98.4251968503937, 98.4251968503937, 0), New XYZ(98.4251968503937, 98.4251968503937, 0))
                list4Line = New List(Of Curve)
                list4Line.Add(line1)
                list4Line.Add(line2)
                list4Line.Add(line3)
                list4Line.Add(line4)

                Dim loop2 = RoadCommonClass.GetRotationCurveLoop(lineUp, list4Line)
                If Not loop2.IsOpen Then
                    crveloop.Add(loop2)
                End If

                line1 = Line.CreateBound(New XYZ(profileWidth2, height2, 0), New XYZ(profileWidth2, -height2, 0))
                line2 = Line.CreateBound(New XYZ(profileWidth2, -height2, 0), New XYZ(-profileWidth2, -height2, 0))
                line3 = Line.CreateBound(New XYZ(-profileWidth2, -height2, 0), New XYZ(-profileWidth2, height2, 0))
                line4 = Line.CreateBound(New XYZ(-profileWidth2, height2, 0), New XYZ(profileWidth2, height2, 0))
                list4Line = New List(Of Curve)
                list4Line.Add(line1)
                list4Line.Add(line2)
                list4Line.Add(line3)
                list4Line.Add(line4)

                Dim loop3 = RoadCommonClass.GetRotationCurveLoop(lineDown, list4Line)
                If Not loop3.IsOpen Then
                    crveloop.Add(loop3)
                End If

                ' The solid is created in its own transaction on the family document. Then, in the
                ' project, any family named with the 放样 suffix is deleted before the new one is
                ' loaded, in the same order as CreateThreeLine.
                Using ts As Transaction = New Transaction(fDoc, "放样")
                    ts.Start()
                    Dim sweepSolid = GeometryCreationUtilities.CreateSweptBlendGeometry(curve0, locations, crveloop, Nothing)
                    Dim ss = FreeFormElement.Create(fDoc, sweepSolid)
                    ts.Commit()
                End Using
                Using ts As Transaction = New Transaction(doc)
                    RoadCommonClass.SetFailedHandlerBeforeTransaction(New BrivaLinFailureHandler, ts)
                    ts.Start("delete family")
                    RoadCommonClass.DeleteFamilyBySameName(familyName & "放样")
                    ts.Commit()
                End Using
                RoadCommonClass.LoadFamily(fDoc, familyName & "放样")
                ' Exit For ends the loop after the first grid row, so further rows have no effect
                ' and an empty grid builds nothing.
                Exit For
            Next
        ElseIf rb_familySweep.Checked Then '按照族中截面轮廓放样
            FamilySweep(fDoc, m_curveLoop)

        End If

    End Sub

    ''' <summary>
    ''' Draws curve as a model curve on Plane, then adds a reference plane through the curve's start
    ''' point and that point offset by the plane normal, with the line's direction as cut vector.
    ''' The CType to Line throws for any curve that is not a line.
    ''' </summary>
    Sub CreateReferencePlane(ByVal fDoc As Document, ByVal curve As Curve, ByVal Plane As Plane)  '以线创建截面
        Dim fTW As SketchPlane = SketchPlane.Create(fDoc, Plane)
        Dim modelArc As ModelCurve = fDoc.FamilyCreate.NewModelCurve(curve, fTW)    '创建辅助线
        Dim ref As Reference = modelArc.GeometryCurve.Reference
        Dim LStartPoint As XYZ = curve.GetEndPoint(0)
        Dim LEndPoint As XYZ = curve.GetEndPoint(0) + Plane.Normal
        Dim YP_Direction As XYZ = CType(curve, Line).Direction
        Dim GrcYpPlane As ReferencePlane = fDoc.FamilyCreate.NewReferencePlane(LStartPoint, LEndPoint, YP_Direction, fDoc.ActiveView)
    End Sub

    ''' <summary>
    ''' Adds a reference plane from origin + bubbleEnd to origin + freeEnd, named Name, in the
    ''' active view. Project documents return at once, since FamilyCreate applies only to family
    ''' documents.
    ''' </summary>
    Sub CreateReferencePlane(ByVal doc As Document, ByVal origin As XYZ, bubbleEnd As XYZ, freeEnd As XYZ, cutVector As XYZ, ByVal Name As String)  '创建参照平面
        If Not doc.IsFamilyDocument Then Return
        Dim bubblePnt = origin + bubbleEnd
        Dim freePnt = origin + freeEnd
        Dim GrcXpView = doc.ActiveView
        Dim GrcXpPlane = doc.FamilyCreate.NewReferencePlane(bubblePnt, freePnt, cutVector, GrcXpView)
        GrcXpPlane.Name = Name
    End Sub

    ''' <summary>
    ''' Returns at once when no profile families were found. The profile plane is fixed once, at the
    ''' start of the first path curve with its tangent as normal, and reused for every checked
    ''' family.
    ''' </summary>
    Private Sub FamilySweep(ByRef familyDoc As Document, sweepPath As CurveLoop) '扫描轮廓
        If familyNameDic.Count = 0 Then Return
        '放样关键代码
        Dim curve0 = sweepPath.First()      '得到第一条线
        Dim z = curve0.ComputeDerivatives(0, True).BasisX       'Revit中的Z坐标,获取线的点坐标，获取其中一个点的切线作为轮廓的法线
        Dim basePlane As Plane = RevitVersionClass.NewPlane(z, curve0.GetEndPoint(0))
        For Each node0 As TreeListNode In Me.TreeList1.Nodes
            For Each node As TreeListNode In node0.Nodes
                If Not node.Checked Then Continue For
                Dim nodeText As String = node.GetDisplayText(0)
                Dim curFamily As Family = familyNameDic(nodeText)
                Dim curves = RoadCommonClass.GetFamilyCurveDatas(curFamily)    '得到当前族的所有线数据
                Dim sortedCur As List(Of Curve) = New List(Of Curve) '族中构成轮廓的线集
                For Each cur In curves
                    Dim crv = cur.GeometryCurve
                    sortedCur.Add(crv)
                Next
                Dim curveLoops As List(Of List(Of Curve)) = RoadCommonClass.SortCurves(sortedCur)
                ' These four T-beam profiles are lofted along the whole path by
                ' CreateSolidClass.CreateLoftFamily rather than swept, and take the sorted loops
                ' unprojected.
                If nodeText = "支座端2018" OrElse nodeText = "跨中端2018" OrElse nodeText = "边T梁轮廓" OrElse nodeText = "中T梁轮廓" Then
                    CreateSolidClass.CreateLoftFamily(sweepPath, curveLoops)
                Else
                    ' Other profiles are first placed on basePlane. A family with no usable loop
                    ' is skipped, and the remaining families still run.
                    Dim profile As List(Of CurveLoop) = RoadCommonClass.CreateProfileLoop(basePlane, curveLoops)
                    If profile.Count = 0 Then Continue For
                    ' The value passed as lastStation is the start parameter of the first path
                    ' curve.
                    Dim lastStation = curve0.GetEndParameter(0)    '最后一个轮廓的桩号
                    CreateSolidClass.CreateSweepFamily(familyDoc, sweepPath, nodeText, profile, lastStation)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Builds one section for a path curve. The last curve (index = curvesCount − 1) gets its
    ''' section at normalized parameter 1, every other curve at 0; with three curves, indexes 0 and
    ''' 1 use their starts and index 2 its end. The section plane's normal is the unit tangent
    ''' there. The flattened profile curves are stored per plane, and an existing key keeps its
    ''' first array.
    ''' </summary>
    Private Sub ProcessCurve(pathCurve As Curve, index As Integer, curvesCount As Integer, dataCurvesList As List(Of List(Of Curve)), curveArrDic As Dictionary(Of Plane, CurveArray))
        Dim offset As Integer = If(index = curvesCount - 1, 1, 0)
        '判断一个XYZ是否属于直线第一个点还是第二个点用当前点减去所属的直线的第一个点,如果最终向量为0, 
        '则为第一个点;等于直线向量, 则为第二个点. 
        Dim basisX As XYZ = pathCurve.ComputeDerivatives(CDbl(offset), True).BasisX.Normalize()
        Dim origin As XYZ = pathCurve.Evaluate(CDbl(offset), True)
        Dim profilePlane As Plane = RoadCommonClass.CreatePlaneByOriginAndBasis(basisX, origin)
        '构建轮廓
        Dim profileLoops As List(Of CurveLoop) = RoadCommonClass.CreateProfileLoop(profilePlane, dataCurvesList)
        ' No profile loops means nothing is added to curveArrDic.
        If profileLoops.Count = 0 Then Return
        Dim curArr As CurveArray = New CurveArray()
        For Each curloop0 As CurveLoop In profileLoops
            For Each cur0 As Curve In curloop0
                curArr.Append(cur0)
            Next
        Next
        If Not curveArrDic.ContainsKey(profilePlane) Then
            curveArrDic.Add(profilePlane, curArr)
        End If

    End Sub

    ''' <summary>
    ''' Maps a line or arc through a frame built on the plane: X = normal × global Z, Y = normal, Z
    ''' = normal × X, origin at the plane origin. Lines map both ends. Arcs map start, middle and
    ''' end and are rebuilt through those three points. Any other type, including CylindricalHelix,
    ''' returns Nothing. A normal parallel to global Z makes the first cross product zero.
    ''' </summary>
    Public Function CreateProjectedCurve(curveToProject As Curve, planeToProjectOn As Plane) As Curve   '获取线的投影 到指定平面上返回投影线
        Dim ProjectNormal As XYZ = planeToProjectOn.Normal
        Dim toCustom = Transform.Identity
        toCustom.BasisX = ProjectNormal.CrossProduct(XYZ.BasisZ).Normalize()
        toCustom.BasisY = ProjectNormal
        toCustom.BasisZ = ProjectNormal.CrossProduct(toCustom.BasisX).Normalize()
        toCustom.Origin = planeToProjectOn.Origin

        Dim projectedCurve As Curve = Nothing

        If TypeOf (curveToProject) Is Line Then
            Dim endPoint_0 As XYZ = curveToProject.GetEndPoint(0)
            Dim endPoint_1 As XYZ = curveToProject.GetEndPoint(1)

            Dim projectedEndPoint_0 = toCustom.OfPoint(endPoint_0)
            Dim projectedEndPoint_1 = toCustom.OfPoint(endPoint_1)

            projectedCurve = Line.CreateBound(projectedEndPoint_0, projectedEndPoint_1)
        ElseIf TypeOf (curveToProject) Is Arc Then
            '获取中心点
            Dim Location As XYZ = DirectCast(curveToProject, Arc).Center
            Dim projectedloc = toCustom.OfPoint(Location)
            Dim EndPoints = New List(Of XYZ) From {
                curveToProject.GetEndPoint(0),
                 curveToProject.Evaluate(0.5, True),
                curveToProject.GetEndPoint(1)
            }
            Dim endpoints1 = EndPoints.Select(Function(p) toCustom.OfPoint(p)).ToList()
            ' Arc.Create takes the two ends first and a point on the arc third, hence the order 0,
            ' 2, 1.
            projectedCurve = Arc.Create(endpoints1(0), endpoints1(2), endpoints1(1))
        ElseIf TypeOf (curveToProject) Is CylindricalHelix Then
        End If

        Return projectedCurve
    End Function

    ''' <summary>
    ''' Orthogonal projection: subtracts the point's signed distance along planeNormal, so
    ''' planeNormal must be unit length. For example, srcPoint (1, 2, 5) with pointOnPlane at the
    ''' origin and normal Z gives val 5 and the result (1, 2, 0).
    ''' </summary>
    Private Function ProjectPointOnPlane(srcPoint As XYZ, pointOnPlane As XYZ, planeNormal As XYZ) As XYZ
        Dim vector As XYZ = srcPoint - pointOnPlane
        Dim val As Double = vector.DotProduct(planeNormal) '两个矢量点积 结果1、直线投影点矢量与平面法向矢量  的夹角：小于90=投影高度为正，大于90投影高度为负
        Return srcPoint - val * planeNormal
    End Function

    ''' <summary>
    ''' Drops each curve's endpoints onto the sketch plane along its normal and rebuilds lines and
    ''' arcs from them. Arcs reuse the source arc's midpoint as the third point. Curves of other
    ''' types are left out, so the result can hold fewer curves than sourceLoop.
    ''' </summary>
    Private Function TranslatedCurveLoopToSketchPlane(sourceLoop As CurveLoop, targetSketch As SketchPlane) As CurveLoop
        'targetSketch must come from the same document as sourceLoop
        Dim pl As Plane = targetSketch.GetPlane()
        Dim origin As XYZ = pl.Origin
        Dim normal As XYZ = pl.Normal
        Dim curveLoopResult As CurveLoop = New CurveLoop()
        For Each curveToProject As Curve In sourceLoop
            Dim verticesProjected As List(Of XYZ) = New List(Of XYZ)()
            For Each endPoint As XYZ In New XYZ() {curveToProject.GetEndPoint(0), curveToProject.GetEndPoint(1)}
                'dot product of the vector current point->plane point with the normal of the plane
                Dim val As Double = (endPoint - origin).DotProduct(normal)
                Dim projectedPoint As XYZ = endPoint - val * normal
                verticesProjected.Add(projectedPoint)
            Next

            Dim newCurve As Curve = Nothing
            If TypeOf (curveToProject) Is Line Then
                newCurve = Line.CreateBound(verticesProjected(0), verticesProjected(1))
            ElseIf TypeOf (curveToProject) Is Arc Then
                Dim arc0 As Arc = TryCast(curveToProject, Arc)
                newCurve = Arc.Create(verticesProjected(0), verticesProjected(1), arc0.Evaluate(0.5, True))
            End If
            If newCurve IsNot Nothing Then
                curveLoopResult.Append(newCurve)
            End If
        Next
        Return curveLoopResult
    End Function

    ''' <summary>
    ''' One transaction on the family document, with a failure handler attached before Start,
    ''' creates reference points for each point list in order and one CurveByPoints through them.
    ''' The returned list matches curvePtList's order.
    ''' </summary>
    Private Function CreatehermiteSpline(ByVal curvePtList As List(Of List(Of XYZ)), familyDoc As Document) As List(Of CurveByPoints)  '创建三维线
        Dim curveList As New List(Of CurveByPoints) '三维线族中所使用的线数量
        Using trans As Transaction = New Transaction(familyDoc, " create curve")
            RoadCommonClass.SetFailedHandlerBeforeTransaction(New BrivaLinFailureHandler, trans)
            trans.Start()
            Dim count As Integer = 0
            For Each pointList As List(Of XYZ) In curvePtList
                Dim pointArr As ReferencePointArray = New ReferencePointArray()
                For i As Integer = 0 To pointList.Count - 1
                    Dim referencePoint1 As ReferencePoint = familyDoc.FamilyCreate.NewReferencePoint(pointList(i))
                    pointArr.Append(referencePoint1)
                    count += 1
                Next
                Dim myHermiteSpline As CurveByPoints = familyDoc.FamilyCreate.NewCurveByPoints(pointArr)  '创建线
                curveList.Add(myHermiteSpline)
            Next
            trans.Commit()
        End Using
        Return curveList
    End Function

    ''' <summary>
    ''' Wraps one vertical-profile row. Station, height and radius are scaled by 1000 to match the
    ''' horizontal lengths, so station 1.2 becomes 1200; id is kept as given.
    ''' </summary>
    Public Function GetPointZDM(ByVal id As Integer, ByVal Station As Double, ByVal Height As Double, ByVal Radius As Double) As MyPointZDM
        Dim pointZdm = New MyPointZDM With {
           .Id = id,
           .Station = Station * 1000,
           .Height = Height * 1000,
           .Radius = Radius * 1000
           }
        Return pointZdm
    End Function

    ''' <summary>
    ''' Wrapper around the same VerticalCurve.GetAllVertiCurve call used for the 纵断面 sheet.
    ''' </summary>
    Public Function GetVerticalCurve(ByVal objMyPointRadiusList As List(Of MyPointZDM)) As List(Of VertiCurve)
        Dim vList As List(Of VertiCurve) = VerticalCurve.GetAllVertiCurve(objMyPointRadiusList)
        Return vList
    End Function

    Public Function GetRoadCurveVector(startPoint As Vector2, startRadian As Double, startRadius As Double, endRadius As Double, length As Double, Turn As RoadTurn) As SimpsonRoadCurve
        If startRadius <> -1 Then startRadius *= 1000
        If endRadius <> -1 Then endRadius *= 1000
        If startRadius = -1 AndAlso endRadius = -1 Then
            Dim roadCurveLine = New SimpsonRoadCurve(startPoint, startRadian, length * 1000)      '直线
            Return roadCurveLine
        ElseIf startRadius = endRadius AndAlso startRadius <> -1 Then
            Dim roadCurveArc = New SimpsonRoadCurve(startPoint, startRadian, startRadius, length * 1000, Turn)    '圆曲线
            Return roadCurveArc
        Else
            Dim roadCurveArc = New SimpsonRoadCurve(startPoint, startRadian, startRadius, endRadius, length * 1000, Turn)    '缓和曲线
            Return roadCurveArc
        End If
    End Function

    ''' <summary>
    ''' Linear map from [0, 1] onto [minValue, maxValue]. For example, value 0.3 with max 200 and
    ''' min 0 gives 60; values outside 0 to 1 extrapolate.
    ''' </summary>
    Public Function NormalValue(ByVal value As Double, ByVal maxValue As Double, ByVal minValue As Double) As Double
        Dim currentS As Double = value * (maxValue - minValue) + minValue
        Return currentS
    End Function

    ''' <summary>
    ''' Reads east/west, north/south, elevation and angle from the project base point. If several
    ''' elements match, the last one wins; if none match, all values stay zero. The translation puts
    ''' north/south in X and east/west in Y. The rotation is about the origin, so the composed
    ''' transform's Origin equals that translation and the angle does not change the result.
    ''' </summary>
    Public Function GetProjectBasePoint() As XYZ
        Dim X As Double = 0.0
        Dim Y As Double = 0.0
        Dim Z As Double = 0.0
        Dim angletoTrueNorth As Double = 0.0
        Dim cateFil = New ElementCategoryFilter(BuiltInCategory.OST_ProjectBasePoint)
        Dim fc = New FilteredElementCollector(doc)
        Dim fcList = fc.WherePasses(cateFil).ToElements()
        For Each ele As Element In fcList
            Dim east As Parameter = ele.Parameter(BuiltInParameter.BASEPOINT_EASTWEST_PARAM)
            If east IsNot Nothing Then X = east.AsDouble()
            Dim north As Parameter = ele.Parameter(BuiltInParameter.BASEPOINT_NORTHSOUTH_PARAM)
            If north IsNot Nothing Then Y = north.AsDouble()
            Dim Ele0 As Parameter = ele.Parameter(BuiltInParameter.BASEPOINT_ELEVATION_PARAM)
            If Ele0 IsNot Nothing Then Z = Ele0.AsDouble()
            Dim angle As Parameter = ele.Parameter(BuiltInParameter.BASEPOINT_ANGLETON_PARAM)
            If angle IsNot Nothing Then angletoTrueNorth = angle.AsDouble()
        Next
        Dim translate As XYZ = New XYZ(Y, X, Z)
        Dim translateTF As Transform = Transform.CreateTranslation(translate)
        Dim rotateTF As Transform = Transform.CreateRotation(XYZ.BasisZ, angletoTrueNorth)
        Dim t0 = translateTF.Multiply(rotateTF)
        Return t0.Origin
    End Function

    ''' <summary>
    ''' Runs only when the 交点法平面 sheet set dataFlag. Steps run in a fixed order: preprocessing,
    ''' per-curve features, intersection stations, per-curve main points, then pile points every
    ''' pile_Spacing into RoadCurvePointList. Each per-curve pass finishes every curve before the
    ''' next whole-list step begins. calFlag marks completion.
    ''' </summary>
    Private Sub IntersectionRoadCurveCalc(ByVal data As IntersectionRoadCurve.DataCenter)   '计算交点法中间桩号的点
        If data.dataFlag Then
            IntersectionRoadCurve.Algorithm.PreProcess(data.curves, data.start, data.end)
            For i As Integer = 0 To data.curves.Count - 1
                Dim cur0 = data.curves(i)
                IntersectionRoadCurve.Algorithm.CalCurveFeature(cur0)
            Next
            IntersectionRoadCurve.Algorithm.CalJD_LC(data.curves, data.start, data.end)
            For i As Integer = 0 To data.curves.Count - 1
                Dim cur0 = data.curves(i)
                IntersectionRoadCurve.Algorithm.CalMainPoints(cur0)
            Next
            data.totalPoints = IntersectionRoadCurve.Algorithm.CalIntegerPilePoints(data.curves, data.start, data.end, data.pile_Spacing, data.RoadCurvePointList)
            data.calFlag = True
        End If
    End Sub

    ''' <summary>
    ''' Appends one point with the given plan position to curvePts. Its height comes from the first
    ''' vertical curve, in list order, that the station is inside or before; past all curves, it
    ''' comes from the last. The list must be sorted by station, and an empty list adds nothing.
    ''' </summary>
    Private Sub GetHeightPt(ByVal sDK As Double, ByVal VertiCurveList As List(Of VertiCurve), ByVal curvePts As List(Of XYZ), ByVal v As Vector2)
        For j As Integer = 0 To VertiCurveList.Count - 1
            Dim StationStar = VertiCurveList(j).StationStart
            Dim HeightStar = VertiCurveList(j).HeightStart
            Dim StationEnd = VertiCurveList(j).StationEnd
            Dim HeightEnd = VertiCurveList(j).HeightEnd
            ' Inside a curve: height = HeightStart + (s − StationStart)·i1 ± (s −
            ' StationStart)²/(2R), with the sign from w. For example, StationStart 1000,
            ' HeightStart 50000, i1 0.02, R 10000, w ≥ 0 and s 1100 give 50000 + 2 + 0.5 =
            ' 50002.5.
            If sDK >= StationStar AndAlso sDK <= StationEnd Then '说明当前点在某个竖曲线之中
                Dim hh As Double = sDK - StationStar
                Dim drh As Double = (If((VertiCurveList(j).w >= 0), 1, -1)) * Math.Pow(hh, 2) / (2 * VertiCurveList(j).R)
                Dim height0 As Double = 0
                If sDK < VertiCurveList(j).stationBpd Then
                    height0 = HeightStar + (sDK - VertiCurveList(j).StationStart) * VertiCurveList(j).i1 + drh
                    curvePts.Add(New XYZ(Unit.CovertToYC(v.X), Unit.CovertToYC(v.Y), Unit.CovertToYC(height0)))
                Else
                    height0 = HeightStar + (sDK - VertiCurveList(j).StationStart) * VertiCurveList(j).i1 + drh
                    curvePts.Add(New XYZ(Unit.CovertToYC(v.X), Unit.CovertToYC(v.Y), Unit.CovertToYC(height0)))
                End If
                Exit For
            ElseIf sDK < StationStar Then
                Dim height0 = HeightStar + (sDK - VertiCurveList(j).StationStart) * VertiCurveList(j).i1
                curvePts.Add(New XYZ(Unit.CovertToYC(v.X), Unit.CovertToYC(v.Y), Unit.CovertToYC(height0)))
                Exit For
            ElseIf j = VertiCurveList.Count - 1 Then
                Dim height0 = HeightEnd - (VertiCurveList(j).StationEnd - sDK) * VertiCurveList(j).i2
                curvePts.Add(New XYZ(Unit.CovertToYC(v.X), Unit.CovertToYC(v.Y), Unit.CovertToYC(height0)))
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills the tree from the families RoadCommonClass.GetFamily returns for 轮廓: one root 全部 holds
    ''' one child per distinct name. It is called from Form1_Load, so families loaded later do not
    ''' appear.
    ''' </summary>
    Private Sub AddTreeNode()
        familys = RoadCommonClass.GetFamily(doc, "轮廓")
        familyNameDic.Clear()
        For Each curFamily As Family In familys
            If Not familyNameDic.ContainsKey(curFamily.Name) Then
                familyNameDic.Add(curFamily.Name, curFamily)
            End If
        Next

        Dim parentNode As TreeListNode = Me.TreeList1.AppendNode(New Object() {"全部"}, 0)  '添加父节点
        For Each key As String In familyNameDic.Keys
            Me.TreeList1.AppendNode(New Object() {key}, parentNode)
        Next

        Me.TreeList1.ExpandAll()
    End Sub

    ''' <summary>
    ''' Selection filter for the CAD pick. At element level it admits only ImportInstance; every
    ''' reference on an admitted element is accepted, so a PointOnElement pick can land on any CAD
    ''' line.
    ''' </summary>
    Public Class ImportCadSelectFilter
        Implements ISelectionFilter

        Dim insertCount As Integer

        Sub New()
            insertCount = 0
        End Sub
        Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
            Return TypeOf (elem) Is ImportInstance
        End Function
        Public Function AllowReference(ByVal reference As Reference, ByVal position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
            Return True
        End Function
    End Class

End Class
