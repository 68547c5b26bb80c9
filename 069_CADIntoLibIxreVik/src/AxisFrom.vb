' Converts axis (grid) drawings from an imported CAD drawing into Revit axes. The user picks
' axis-symbol layers and axis-line layers, and the code collects their converted graphics, either
' for the whole drawing or only where they overlap a picked box. It passes them to
' RebarChange.Axischange, draws the result with AxisChangeClass, and then deletes the elements
' listed in AxisChangeClass.succeedElemList inside a transaction. Buttons do no work themselves:
' each one raises a typed request through m_Handler. Init must supply the layer collections before
' the form loads. ZLGraphicsCol, ZFGraphicsCol and PickedBox carry state from the gathering steps
' into the conversion.
Imports FuncIxreVik
Imports BaseControlLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Implementing BaseFormInterFace exposes ClassName, ChangZD, FormReload, PickBoxChange and
''' PickPointChange to outside callers. IModelChangeUpdata adds ChangeModel, which switches between
''' showing the linked DWG and showing the selected layers.
''' </summary>
Public Class AxisFrom : Implements BaseFormInterFace
    Implements IModelChangeUpdata
    ''' <summary>
    ''' 公用CAD对象
    ''' </summary>
    ''' <remarks></remarks>
    Public CadObj As CadLib.CadCore
    ''' <summary>
    ''' 事件执行类型
    ''' </summary>
    ''' <remarks></remarks>
    Public EventType As Integer = 0
    ''' <summary>
    ''' 选择图层时间集合
    ''' </summary>
    ''' <remarks></remarks>
    Private SelectCol As New Collection
    ''' <summary>
    ''' 选择图层所涉及的fno
    ''' </summary>
    ''' <remarks></remarks>
    Private selectFno As Integer() = Nothing
    ''' <summary>
    ''' 选择图层所涉及的fid
    ''' </summary>
    ''' <remarks></remarks>
    Private selectFid As Integer() = Nothing
    ''' <summary>
    ''' These collections are emptied at the start of every conversion in ChangZD and PickBoxChange.
    ''' </summary>
    Dim zfsigncol As New Collection
    Dim deleteZfsignCol As New Collection
    Dim zfLinecol As New Collection
    Dim zfArcCol As New Collection
    Dim ZfTextcol As New Collection
    Dim zlLineCol As New Collection
    Dim zlArcCol As New Collection
    Dim isnum As Boolean = False
    Private zfJgStr() As String   '轴符文字的结构
    Dim pub_fnos As New Collection
    Dim save_gj_name As String = "轴网"
    Dim visiableFno As New Collection

    Public closedBn As Boolean = False  '是否可以关闭窗口
    ''' <summary>
    ''' 轴符图层集合
    ''' </summary>
    ''' <remarks></remarks>
    Dim ZFCol As Collection
    ''' <summary>
    ''' 轴线图层集合
    ''' </summary>
    ''' <remarks></remarks>
    Dim ZLCol As Collection
    ''' <summary>
    '''  所有图层集合
    ''' </summary>
    ''' <remarks></remarks>
    Dim AllLayerCol As Collection
    ''' <summary>
    ''' 删除管道的图层名称
    ''' </summary>
    ''' <remarks></remarks>
    Public DeleteLayerName As String = ""

    ''' <summary>
    ''' 是否是图纸空间
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared isCurrentLayout As Boolean


    ''' <summary>
    ''' 提取轴线的时候点击的点
    ''' </summary>
    ''' <remarks></remarks>
    Private PickedBox As Autodesk.Revit.UI.Selection.PickedBox
    ''' <summary>
    ''' 第一次打开此窗口
    ''' </summary>
    ''' <remarks></remarks>
    Private isFirstOpen As Boolean = True

    ''' <summary>
    ''' 当前图层中的轴线图元集合
    ''' </summary>
    ''' <remarks></remarks>
    Dim ZLGraphicsCol As Collection
    ''' <summary>
    ''' 当前图层中的轴符图元集合
    ''' </summary>
    ''' <remarks></remarks>
    Dim ZFGraphicsCol As Collection
    ''' <summary>
    ''' 类名称 （给出开窗的类的名称）
    ''' </summary>
    ''' <value></value>
    ''' <returns>返回类的名称</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return "轴网"
        End Get

    End Property

    ''' <summary>
    ''' 初始化类时，进行的数据传入工作
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Init(ByVal ZFCol As Collection, ByVal ZLCol As Collection, ByVal AllLayerCol As Collection)
        ' Only references are kept, so the caller and this form share these collections. This must
        ' run before the form loads, because the list loaders and GetZFGraps/GetZLGraps read these
        ' fields.
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.AllLayerCol = AllLayerCol
    End Sub

    ''' <summary>
    ''' 窗体加载函数
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AxisFrom_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' On the first load FormReLoad only fills the two lists, because isFirstOpen is still
        ' True. The settings panel is then opened through the same handler as Button1.
        FormReLoad()
        Button1_Click_1(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' 加载轴符图层
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Load_listzf()
        ' The list is cleared before refilling so that repeated reloads do not duplicate layer
        ' names. A Nothing collection leaves the list empty.
        ListZF.Items.Clear()
        If ZFCol IsNot Nothing Then
            For Each i As String In ZFCol
                ListZF.Items.Add(i)
            Next
        End If
    End Sub

    ''' <summary>
    ''' 加载轴线图层
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Load_listzl()
        ListZL.Items.Clear()
        If ZLCol IsNot Nothing Then
            For Each i As String In ZLCol
                ListZL.Items.Add(i)
            Next
        End If
    End Sub


    ''' <summary>
    ''' 获取所有轴线
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="lines"></param>
    ''' <remarks></remarks>
    Private Sub GetLineArc(ByVal obj As CadLib.UnionBlock, ByRef lines As Collection, ByRef arclines As Collection)
        ' Walks a block tree recursively and flattens it into segments and arcs, indexing obj.data
        ' from 1. A polyline with n points yields n-1 LineShape segments, so 4 points give 3. Arc
        ' angles are mirrored and swapped: StartAng 30 and EndAng 90 become StartAngle 270 and
        ' EndAngle 330.
        Dim count As Integer = obj.data.Count
        Dim data As CadLib.GraphicsBlock
        For t As Integer = 1 To count
            data = obj.data.Item(t)
            If TypeOf (data) Is CadLib.PolyLineBlock Then
                Dim ps As CadLib.PointDouble() = CType(data, CadLib.PolyLineBlock).ps
                For j As Integer = 0 To ps.Length - 2
                    Dim l As New Func.LineShape
                    l.Pt1 = ps(j)
                    l.pt2 = ps(j + 1)
                    lines.Add(l)
                Next
            ElseIf TypeOf (data) Is CadLib.ArcBlock Then
                Dim item As New Func.ArcShape
                item.OriginPt = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(CType(data, CadLib.ArcBlock).DblMbr)
                item.Radius = GraphicsMathLib.ComponentMath.GetRadiusByMbr(CType(data, CadLib.ArcBlock).DblMbr)
                item.StartAngle = 360 - CType(data, CadLib.ArcBlock).EndAng
                item.EndAngle = 360 - CType(data, CadLib.ArcBlock).StartAng
                arclines.Add(item)
            ElseIf TypeOf (data) Is CadLib.UnionBlock Then
                ' Nested union blocks are descended into with the same output collections, so
                ' every level adds to one flat result.
                GetLineArc(CType(data, CadLib.UnionBlock), lines, arclines)
            End If
        Next

    End Sub


    ''' <summary>
    ''' 获取轴线图元
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetZLGraps(ByVal bn1 As Boolean)
        ' Rebuilt on every call, so results from an earlier conversion are dropped. With bn1 True
        ' every convertible element on every axis-line layer is taken. With False only elements
        ' whose bounding rectangle overlaps the picked box are taken.
        ZLGraphicsCol = New Collection
        Dim Graphy As CadLib.GraphicsBlock
        If bn1 Then
            Dim count As Integer = ZLCol.Count
            For i As Integer = 1 To count
                Dim key As String = ZLCol.Item(i)
                ' Contains is checked first because indexing a Collection with a missing key
                ' throws. Layers with no or empty entries are skipped.
                If AllLayerCol.Contains(key) = False OrElse AllLayerCol(key) Is Nothing Then
                    Continue For
                End If

                Dim col As Collection = AllLayerCol(key)
                If col Is Nothing OrElse col.Count = 0 Then
                    Continue For
                End If
                Dim count2 As Integer = col.Count
                For j As Integer = 1 To count2
                    Graphy = CADConvertClass.GetGraphyByElem(col.Item(j))
                    ' Elements that GetGraphyByElem cannot convert come back as Nothing and are
                    ' skipped.
                    If Graphy Is Nothing Then
                        Continue For
                    End If
                    ZLGraphicsCol.Add(Graphy)

                Next

            Next
        Else
            Dim count As Integer = ZLCol.Count
            For i As Integer = 1 To count
                Dim key As String = ZLCol.Item(i)
                If AllLayerCol.Contains(key) = False OrElse AllLayerCol(key) Is Nothing Then
                    Continue For
                End If

                Dim col As Collection = AllLayerCol(key)
                If col Is Nothing OrElse col.Count = 0 Then
                    Continue For
                End If
                Dim count2 As Integer = col.Count
                For j As Integer = 1 To count2

                    Graphy = CADConvertClass.GetGraphyByElem(col.Item(j))
                    If Graphy Is Nothing Then
                        Continue For
                    End If
                    Dim bn As CadLib.MBRDoubleVar = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(Graphy)
                    ' A line from PickedBox.Min to PickedBox.Max runs along the box diagonal, so
                    ' its bounding rectangle is the box itself in plan. PickBoxChange has already
                    ' rejected boxes whose corners are closer than 1, which keeps CreateBound from
                    ' receiving near-identical points.
                    Dim Line As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(PickedBox.Min, PickedBox.Max)
                    Dim lineMbr As CadLib.MBRDoubleVar = CADConvertClass.GetGraphyByElem(Line).DblMbr
                    ' Only bounding rectangles are compared. An element whose rectangle touches
                    ' the box is kept even if its actual geometry lies outside the box.
                    Dim isOver As Boolean = GraphicsMathLib.OverlayClass.IsMbrOver(bn, lineMbr)
                    If isOver = False Then
                        Continue For
                    End If
                    ZLGraphicsCol.Add(Graphy)

                Next

            Next
        End If

    End Sub

    ''' <summary>
    ''' 获取轴符图元
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetZFGraps(ByVal bn As Boolean)
        Dim ztextCol As New Collection
        Dim CircleCol As New Collection
        Dim Linecol As New Collection
        Dim arccol As New Collection
        ' Works the same way as GetZLGraps but reads the axis-symbol layers in ZFCol and fills
        ' ZFGraphicsCol.
        ZFGraphicsCol = New Collection
        If bn Then
            Dim count As Integer = ZFCol.Count
            For i As Integer = 1 To count
                Dim key As String = ZFCol.Item(i)
                If AllLayerCol.Contains(key) = False OrElse AllLayerCol(key) Is Nothing Then
                    Continue For
                End If

                Dim col As Collection = AllLayerCol(key)
                If col Is Nothing OrElse col.Count = 0 Then
                    Continue For
                End If
                Dim count2 As Integer = col.Count
                For j As Integer = 1 To count2
                    Dim adata As Object = col.Item(j)
                    Dim Graphy As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByElem(col.Item(j))
                    If Graphy Is Nothing Then
                        Continue For
                    End If
                    ZFGraphicsCol.Add(Graphy)
                Next

            Next
        Else
            Dim count As Integer = ZFCol.Count
            For i As Integer = 1 To count
                Dim key As String = ZFCol.Item(i)
                If AllLayerCol.Contains(key) = False OrElse AllLayerCol(key) Is Nothing Then
                    Continue For
                End If

                Dim col As Collection = AllLayerCol(key)
                If col Is Nothing OrElse col.Count = 0 Then
                    Continue For
                End If
                Dim count2 As Integer = col.Count
                For j As Integer = 1 To count2
                    Dim adata As Object = col.Item(j)
                    Dim Graphy As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByElem(adata)
                    If Graphy Is Nothing Then
                        Continue For
                    End If
                    Dim mbr As CadLib.MBRDoubleVar = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(Graphy)
                    ' This is the same box-diagonal rectangle test used for axis lines, so symbols
                    ' and lines are filtered by one identical region.
                    Dim Line As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(PickedBox.Min, PickedBox.Max)
                    Dim lineMbr As CadLib.MBRDoubleVar = CADConvertClass.GetGraphyByElem(Line).DblMbr
                    Dim isOver As Boolean = GraphicsMathLib.OverlayClass.IsMbrOver(mbr, lineMbr)
                    If isOver = False Then
                        Continue For
                    End If
                    ZFGraphicsCol.Add(Graphy)
                Next

            Next
        End If
    End Sub

    ''' <summary>
    ''' 一键转化按钮
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnChange_Click(sender As System.Object, e As System.EventArgs) Handles BtnChange.Click
        ' The request goes to m_Handler as a button type, and the conversion is not run here.
        m_Handler.EventRaise(EnumButtonType.EnumBtnAuto)
    End Sub

    ''' <summary>
    ''' 框选转化
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles BtnSelect.Click
        m_Handler.EventRaise(EnumButtonType.EnumBtnSelectBox)
    End Sub

    Private Sub BtnNO_Click(sender As System.Object, e As System.EventArgs)
        m_Handler.EventRaise(EnumButtonType.EnumBtnClose)
    End Sub

    ''' <summary>
    ''' While the handler reports an event still running, closing is cancelled so the form stays
    ''' open until that work ends. Otherwise a close request is raised.
    ''' </summary>
    Private Sub AxisFrom_FormClosed(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If m_Handler.IsEventRun Then
            e.Cancel = True
            Exit Sub
        End If
        m_Handler.EventRaise(EnumButtonType.EnumBtnClose)
    End Sub

    ''' <summary>
    ''' 获取轴符
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnGetZF_Click(sender As System.Object, e As System.EventArgs) Handles BtnGetZF.Click
        m_Handler.EventRaise(EnumButtonType.EnumBtnGetZF)
    End Sub

    ''' <summary>
    ''' 获取轴线
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnGetZL_Click(sender As System.Object, e As System.EventArgs) Handles BtnGetZL.Click
        m_Handler.EventRaise(EnumButtonType.EnumBtnGetZL)
    End Sub

    ''' <summary>
    ''' 删除轴符
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnDelZF_Click(sender As System.Object, e As System.EventArgs) Handles BtnDelZF.Click
        ' Deleting a single layer needs a selected row. The clear-all buttons below skip this
        ' check.
        If ListZF.SelectedIndex < 0 Then
            Return
        End If
        ' The shared RevitDwgClass.ZFCol is passed together with the list, so the handler can
        ' update both.
        m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.EnumBtnControlListZF)
    End Sub

    ''' <summary>
    ''' 删除轴线
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnDelLine_Click(sender As System.Object, e As System.EventArgs) Handles BtnDelLine.Click
        If ListZL.SelectedIndex < 0 Then
            Return
        End If
        m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.EnumBtnControlListZF)
    End Sub

    ''' <summary>
    ''' 清空轴符
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnDelZfAll_Click(sender As System.Object, e As System.EventArgs) Handles BtnDelZfAll.Click
        m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.EnumBtnControlListZFQX)
    End Sub

    ''' <summary>
    ''' 清空轴线
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnDelZlAll_Click(sender As System.Object, e As System.EventArgs) Handles BtnDelZlAll.Click
        m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.EnumBtnControlListZFQX)
    End Sub


    ''' <summary>
    ''' Needs ZLGraphicsCol and ZFGraphicsCol already filled by GetZLGraps and GetZFGraps.
    ''' Axischange returns four items: a component collection, its map, a text collection and a text
    ''' map. They are handed to AxisChangeClass.InitInfo in that same order, after Init. The drawn
    ''' component count becomes the result.
    ''' </summary>
    Private Function AxisChanglehs() As Integer
        Dim Axis As New RebarChange.Axischange
        Axis.InitInfo(ZLGraphicsCol, ZFGraphicsCol)
        Dim Axlist As List(Of Object) = Axis.AxisChangeMain()
        Dim componentCol As Collection = Axlist(0)
        Dim componentMap As ArrayList = Axlist(1)
        Dim componentTextCol As Collection = Axlist(2)
        Dim ctextMap As ArrayList = Axlist(3)

        Dim changeComponent As New AxisChangeClass
        changeComponent.Init()
        changeComponent.InitInfo(componentCol, componentMap, componentTextCol, ctextMap)

        changeComponent.DrawAxes()
        Return changeComponent.GetComponentNum
    End Function

    Private Sub TextZF_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' A key whose character code is 65292 is replaced with an ASCII comma as it is typed.
        If AscW(e.KeyChar) = 65292 Then
            e.KeyChar = ","c
        End If
    End Sub
    ''' <summary>
    ''' Converts the whole drawing: gathers every element on the chosen layers, converts them,
    ''' deletes what succeedElemList names, and reports the count and elapsed time in a dialog.
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        Dim T As Date = Date.Now
        Dim iCount As Integer = 0
        ' Both the visible list and ZLCol must hold axis-line layers. Because of OrElse,
        ' ZLCol.Count is read only when the list is not empty.
        If ListZL.Items.Count = 0 OrElse ZLCol.Count = 0 Then
            MsgBox("请先提取轴网图层。", vbInformation, "提示")
            Return False

        End If
        Progress.MarqueeProgress.Start()
        Progress.MarqueeProgress.SetTipInfo("正在进行轴网转化")
        ' A failure while gathering elements is shown and conversion is not run on a partial
        ' set.
        Try
            zfsigncol.Clear()
            zfLinecol.Clear()
            zfArcCol.Clear()
            ZfTextcol.Clear()
            zlArcCol.Clear()
            zlLineCol.Clear()

            ' Both gathers come before conversion because AxisChanglehs reads the collections they
            ' fill.
            GetZFGraps(True)
            GetZLGraps(True)
        Catch ex As Exception
            Progress.MarqueeProgress.close()
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString + ex.StackTrace)
            Return False
        End Try
        Try
            ' If conversion throws, the error is shown but the flow continues, so deletion still
            ' runs and the summary reports iCount as 0.
            iCount = AxisChanglehs()
        Catch ex As System.Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString + ex.StackTrace)
        Finally

        End Try
        ' Commit sits in Finally, so the transaction is ended whether or not DeleteLineByOver
        ' throws.
        Dim t1 As New Transaction(PubModule.m_doc, "Delete Grid")
        Try
            t1.Start()
            ' succeedElemList is a shared member of AxisChangeClass, read here after the
            ' conversion has run.
            RevitCPUClass.DeleteLineByOver(AxisChangeClass.succeedElemList)
        Catch ex As Exception
        Finally
            t1.Commit()

        End Try

        Progress.MarqueeProgress.close()
        Me.Focus()
        Dim span = Date.Now.Subtract(T)
        ' Only the Hours, Minutes and Seconds parts of the TimeSpan are used. A 75-second run
        ' shows 0时1分15秒.
        TaskDialog.Show("提示", "成功识别" + iCount.ToString + "个轴网" + vbCrLf + "时间：" + span.Hours.ToString + "时" + span.Minutes.ToString + "分" + span.Seconds.ToString + "秒")
        Return True
    End Function

    ''' <summary>
    ''' 重新加载所有函数
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReload
        ' Lists are refilled on every call. After the first open the form also registers itself as
        ' the handler's mIObj and raises event 1. ChangeModel treats 1 as hiding the DWG and
        ' showing the selected layers.
        Load_listzf()
        Load_listzl()
        If isFirstOpen = False Then
            FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
            FuncIxreVik.PubModule.m_RevitHandler.EventRaise(1)
        End If
        isFirstOpen = False
    End Sub

    ''' <summary>
    ''' 获取拾取的元素
    ''' </summary>
    ''' <param name="pickBox"></param>
    ''' <remarks></remarks>
    Public Sub PickBoxChange(ByVal pickBox As Autodesk.Revit.UI.Selection.PickedBox) Implements BaseFormInterFace.PickBoxChange
        ' Boxes whose corners are closer than 1 apart, such as a plain click, are ignored before
        ' any state changes.
        If BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then
            Return
        End If
        ' The box is stored before the layer check, so it stays available for GetZFGraps(False)
        ' and GetZLGraps(False).
        PickedBox = pickBox
        If ListZL.Items.Count = 0 OrElse ZLCol.Count = 0 Then
            MsgBox("请先提取轴网图层。", vbInformation, "提示")
            Return
        End If
        Dim T As Date = Date.Now
        Dim iCount As Integer = 0
        Progress.MarqueeProgress.Start()
        Progress.MarqueeProgress.SetTipInfo("正在进行轴网转化")
        Try
            zfsigncol.Clear()
            zfLinecol.Clear()
            zfArcCol.Clear()
            ZfTextcol.Clear()
            zlArcCol.Clear()
            zlLineCol.Clear()

            ' False limits both gathers to elements whose bounding rectangles overlap the stored
            ' box.
            GetZFGraps(False)
            GetZLGraps(False)
        Catch ex As Exception
            Progress.MarqueeProgress.close()
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString + ex.StackTrace)
            Return
        End Try

        Try
            iCount = AxisChanglehs()

        Catch ex As System.Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString + ex.StackTrace)

        Finally

        End Try

        Dim t1 As New Transaction(PubModule.m_doc, "Delete Grid")
        Try
            t1.Start()
            RevitCPUClass.DeleteLineByOver(AxisChangeClass.succeedElemList)
        Catch ex As Exception
        Finally
            t1.Commit()

        End Try
        Progress.MarqueeProgress.close()
        Dim span = Date.Now.Subtract(T)
        ' Unlike ChangZD, the result goes to the handler's status prompt instead of a dialog.
        m_Handler.statusPrompt = "成功识别" + iCount.ToString + "个轴网，时间：" + span.Hours.ToString + "时" + span.Minutes.ToString + "分" + span.Seconds.ToString + "秒"
    End Sub

    ''' <summary>
    ''' 获取拾取的点
    ''' </summary>
    ''' <param name="pickPoint"></param>
    ''' <remarks></remarks>
    Public Sub PickPointChange(ByVal pickPoint As Autodesk.Revit.DB.XYZ) Implements BaseFormInterFace.PickPointChange

    End Sub

    Private Sub Button1_Click_1(sender As System.Object, e As System.EventArgs) Handles Label1.Click, Button1.Click
        ' Opens the settings panel through the handler, using spt1 as the container; Label1 and
        ' Button1 share this.
        m_Handler.SetingClick(Me, spt1)
    End Sub

    ''' <summary>
    ''' Value 2 follows the checkbox. Checked hides the DWG and shows the selected layers, while
    ''' unchecked only makes the DWG visible again. Value 1 always hides the DWG and shows the
    ''' layers. Other values start and commit an empty transaction.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        Dim tran As New Transaction(PubModule.m_doc, "visible")
        Try
            tran.Start()
            If CInt(obj) = 2 Then
                If cbShow.Checked = True Then
                    RevitDwgClass.SetSelectedDwgVisible(False)
                    CADConvertEventHandler.SetSelectedLayerVisible(True)
                Else
                    RevitDwgClass.SetSelectedDwgVisible(True)
                End If

            ElseIf CInt(obj) = 1 Then
                RevitDwgClass.SetSelectedDwgVisible(False)
                CADConvertEventHandler.SetSelectedLayerVisible(True)
            End If
        Catch ex As Exception
        Finally
            ' Commit in Finally ends the transaction even when a visibility call throws.
            tran.Commit()
        End Try
    End Sub

    Private Sub cbShow_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbShow.CheckedChanged
        ' The form registers itself before raising event 2, so the raised event refers to this
        ' form.
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(2)
    End Sub
End Class
