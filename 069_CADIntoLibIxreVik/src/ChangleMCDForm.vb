' Turns door, window and opening labels and edge lines from an imported CAD drawing into Revit
' components, and is the form that drives that conversion. Init supplies the chosen label layers,
' edge-line layers and a layer-name-to-elements map. ChamgeMCD then runs the whole job: it clears
' the per-run collections, sorts label texts into one collection per kind through BzAnalysis,
' collects edge geometry, merges split labels in GetSignCol, gathers wall center lines, and hands
' everything to MCDChangleClass inside a transaction. Work that touches the Revit model is sent
' through m_RevitHandler.EventRaise with mIObj set to the target object. This form's ChangeModel
' treats code 3 as saving the settings string, 4 as opening the table converter, and any other
' code as a layer-visibility and tag refresh.
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports FuncIxreVik
Imports GraphicsMathLib
Imports RebarChange
Imports RevitLibIxreVik
Imports RevitGeometryLib

''' <summary>
''' The two interfaces let the shared handler drive this form: BaseFormInterFace takes whole-drawing
''' runs (ChangZD), box picks (PickBoxChange) and reloads, and IModelChangeUpdata receives the
''' numeric event codes back in ChangeModel.
''' </summary>
Public Class ChangleMCDForm
    Implements BaseFormInterFace, IModelChangeUpdata
    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' 门窗洞标注
    ''' </summary>
    ''' <remarks></remarks>
    Private mCol As New Collection

    ''' <summary>
    ''' 窗洞
    ''' </summary>
    ''' <remarks></remarks>
    Private dCol As New Collection

    ''' <summary>
    ''' Labels whose original text contains one of the window identifiers in ccStr; GetSignCol
    ''' passes them on under key "C".
    ''' </summary>
    Private cCol As New Collection

    ''' <summary>
    ''' Labels that match a PC identifier. BzAnalysis tests these before door and window
    ''' identifiers, and GetSignCol passes them on under key "PC".
    ''' </summary>
    Private pcCol As New Collection

    ''' <summary>
    ''' Texts containing the literal "MLC". They are tested first, so they never reach the door,
    ''' window or PC lists, and are passed on under key "MLC".
    ''' </summary>
    Private mlcCol As New Collection

    ''' <summary>
    ''' 其他无关的标注
    ''' </summary>
    ''' <remarks></remarks>
    Private otherSignCol As New Collection

    ''' <summary>
    ''' 门识别符
    ''' </summary>
    ''' <remarks></remarks>
    Private mStr As String

    ''' <summary>
    ''' 窗识别符
    ''' </summary>
    ''' <remarks></remarks>
    Private ccStr As String

    ''' <summary>
    ''' Identifier list read and trimmed from TextPC at the start of each run; entries may be
    ''' separated by ",", "，" or "、".
    ''' </summary>
    Private pcStr As String
    ''' <summary>
    ''' 已选择的门窗洞标注图层
    ''' </summary>
    ''' <remarks></remarks>
    Private ZFCol As Collection

    ''' <summary>
    ''' 已选择的门窗洞边线图层
    ''' </summary>
    ''' <remarks></remarks>
    Private ZLCol As Collection

    ''' <summary>
    ''' 已选择的全部图层
    ''' </summary>
    ''' <remarks></remarks>
    Private AllLayerCol As Collection

    ''' <summary>
    ''' 已选择的框内的门窗洞边线集合
    ''' </summary>
    ''' <remarks></remarks>
    Private mcdCol As New Collection

    ''' <summary>
    ''' 墙中心线图层
    ''' </summary>
    ''' <remarks></remarks>
    Private wallLineCol As New Collection

    ''' <summary>
    ''' 识别范围
    ''' </summary>
    ''' <remarks></remarks>
    Private PickedBox As PickedBox

    Private failNum As Integer
    Private failDataCol As New Collection

    Private CPTProCol As New Collection

    ''' <summary>
    ''' Store for the persisted settings string under key "门窗洞转化设置". InitializeData reads it without
    ''' a null check, so it has to be set before the form loads.
    ''' </summary>
    Public DataSaveClass As DataSaveInDataStorage
    ''' <summary>
    ''' Settings string built by CacheUIDataToSql as "door/window/PC/flag" and written to
    ''' DataSaveClass when ChangeModel receives code 3.
    ''' </summary>
    Public strs As String = ""
    ''' <summary>
    ''' Set by btnMCDTable_Click so the next FormReLoad raises code 4 (open the table form) instead
    ''' of 2; OpenTable sets it back to False.
    ''' </summary>
    Dim IsOpenTable As Boolean = False

    Public ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return "门窗洞"
        End Get
    End Property

    ''' <summary>
    ''' Keeps the passed collections by reference. ZFCol and ZLCol fill the two list boxes.
    ''' AllLayerCol is keyed by layer name, and each of its values is a Collection of CAD elements
    ''' on that layer.
    ''' </summary>
    Public Sub Init(ByVal ZFCol As Collection, ByVal ZLCol As Collection, ByVal AllLayerCol As Collection)
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.AllLayerCol = AllLayerCol
    End Sub

    ''' <summary>
    ''' 清空数据
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearData()
        ' Runs at the start of every recognition so results from an earlier run or box pick never
        ' mix in. mReFailList is not cleared here because MCDChangle replaces it with a new list.
        mCol.Clear()
        dCol.Clear()
        cCol.Clear()
        pcCol.Clear()
        mlcCol.Clear()
        wallLineCol.Clear()
        mcdCol.Clear()
        otherSignCol.Clear()
        CPTProCol.Clear()
        failDataCol.Clear()
    End Sub

    ''' <summary>
    ''' Failure records filled by MCDLogicServe and MCDChangleClass, which both receive this list.
    ''' After a whole-drawing run, a non-empty list is shown in InspectForm.
    ''' </summary>
    Private mReFailList As List(Of InspectClass) = New List(Of InspectClass)

    ''' <summary>
    ''' 将提取标注的图层信息添加到标注列表中
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Load_listzf()
        ListZF.Items.Clear()
        ' When no layers have been chosen the list stays empty, and ChangZD and PickBoxChange read
        ' an empty list as "not extracted".
        If ZFCol Is Nothing Then Exit Sub
        For Each s As String In ZFCol
            ListZF.Items.Add(s)
        Next
    End Sub

    ''' <summary>
    ''' 将提取边线的图层信息添加到标注列表中
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Load_listzl()
        ListZL.Items.Clear()
        If ZLCol Is Nothing Then Exit Sub
        For Each s As String In ZLCol
            ListZL.Items.Add(s)
        Next
    End Sub

    ''' <summary>
    ''' 获取门窗洞边线的集合
    ''' </summary>
    ''' <param name="bn">是否按照选择框识别</param>
    ''' <remarks></remarks>
    Private Sub GetMCDLines(ByVal bn As Boolean)
        ' Layers absent from AllLayerCol, mapped to Nothing, or holding no elements are skipped
        ' without a message, so mcdCol can end up empty.
        If ZLCol Is Nothing OrElse ZLCol.Count = 0 Then Exit Sub
        Dim mcdLineCol As New Collection
        For i As Integer = 1 To ZLCol.Count
            Dim layerName As String = ZLCol(i)
            If Not AllLayerCol.Contains(layerName) OrElse AllLayerCol(layerName) Is Nothing Then Continue For

            ' Whole-drawing mode keeps every element on the layer that CADConvertClass can turn
            ' into a GraphicsBlock.
            If bn = False Then
                Dim CADColByLayerName As Collection = Nothing
                If AllLayerCol.Count <> 0 Then
                    CADColByLayerName = DirectCast(AllLayerCol(layerName), Collection)
                End If
                If CADColByLayerName Is Nothing OrElse CADColByLayerName.Count = 0 Then Continue For
                For j As Integer = 1 To CADColByLayerName.Count
                    Dim pEleObjLine As Object = CADColByLayerName(j)

                    Dim gb As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByElem(pEleObjLine)
                    If gb Is Nothing Then Continue For
                    mcdCol.Add(gb)
                Next
            Else
                ' Box mode keeps an element only when its bounding rectangle overlaps the picked
                ' box. The box becomes a line from Min to Max, so that line's MBR is the box's
                ' plan extent. PickedBox must already be set by PickBoxChange.
                Dim CADColByLayerName As Collection = DirectCast(AllLayerCol(layerName), Collection)
                If CADColByLayerName Is Nothing OrElse CADColByLayerName.Count = 0 Then Continue For
                For j As Integer = 1 To CADColByLayerName.Count
                    Dim pEleObjLine As Object = CADColByLayerName(j)
                    Dim gb As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByElem(pEleObjLine)
                    Dim sourceMBR As CadLib.MBRDoubleVar = OverlayClass.GetMbrByAreaObj(gb)
                    Dim targetLine As Line = Line.CreateBound(PickedBox.Min, PickedBox.Max)
                    Dim targetMBR As CadLib.MBRDoubleVar = CADConvertClass.GetGraphyByElem(targetLine).DblMbr
                    If sourceMBR Is Nothing OrElse targetMBR Is Nothing Then
                        Continue For
                    End If
                    If OverlayClass.IsMbrOver(sourceMBR, targetMBR) Then
                        mcdCol.Add(gb)
                    Else
                        Continue For
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' 获取门窗洞标注的集合
    ''' </summary>
    ''' <param name="bn">是否框选识别</param>
    ''' <remarks></remarks>
    Private Sub GetMCDSign(ByVal bn As Boolean)
        ' Each label element passes through BzAnalysis, which files a text into exactly one kind
        ' collection or into otherSignCol; elements that are not text are ignored there.
        For i As Integer = 1 To ZFCol.Count
            Dim layerName As String = ZFCol(i)
            If Not AllLayerCol.Contains(layerName) OrElse AllLayerCol(layerName) Is Nothing Then
                Continue For
            End If

            If bn = False Then
                Dim CADColByLayerName As Collection = DirectCast(AllLayerCol(layerName), Collection)
                If CADColByLayerName Is Nothing OrElse CADColByLayerName.Count = 0 Then Continue For
                For j As Integer = 1 To CADColByLayerName.Count
                    Call BzAnalysis(CADColByLayerName(j))
                Next
            Else
                Dim CADColByLayerName As Collection = DirectCast(AllLayerCol(layerName), Collection)
                If CADColByLayerName Is Nothing OrElse CADColByLayerName.Count = 0 Then Continue For
                For j As Integer = 1 To CADColByLayerName.Count

                    ' In box mode the overlap test uses the same Min-to-Max rectangle as
                    ' GetMCDLines. BzAnalysis converts the element again on its own.
                    Dim gb As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByElem(CADColByLayerName(j))
                    If gb Is Nothing Then Continue For

                    Dim sourceMBR As CadLib.MBRDoubleVar = OverlayClass.GetMbrByAreaObj(gb)
                    Dim targetLine As Line = Line.CreateBound(PickedBox.Min, PickedBox.Max)
                    Dim targetMBR As CadLib.MBRDoubleVar = CADConvertClass.GetGraphyByElem(targetLine).DblMbr

                    If OverlayClass.IsMbrOver(sourceMBR, targetMBR) Then
                        Call BzAnalysis(CADColByLayerName(j))
                    Else
                        Continue For
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Joins a label with text fragments taken from signCol. A candidate must have the same
    ''' rotation as textobj (IsSameAngle with tolerance 2). The direction from textobj to the
    ''' candidate must match the candidate's rotation, so fragments stacked above or below a
    ''' horizontal label fail. It must also lie within 200 of textobj, or within 200 of a fragment
    ''' already taken. Taken fragments are removed from signCol, so each is used once. Returns
    ''' Nothing when signCol is empty or nothing joins.
    ''' </summary>
    Private Function GetZuheText(ByRef signCol As Collection, ByVal textobj As TextObjectBlock) As TextObjectBlock
        If signCol.Count = 0 Then Return Nothing
        Dim tPts As New PointDouble(textobj.X, textobj.Y)
        Dim listZuHe As New List(Of TextObjectBlock)
        Dim m As Integer = 1
        While m <= signCol.Count
            Dim tempTextObj As TextObjectBlock = signCol(m)
            Dim rPts As New PointDouble(tempTextObj.X, tempTextObj.Y)
            If CADComponentMath.IsSameAngle(tempTextObj.Angle, textobj.Angle, 2) = False Then
                m += 1
                Continue While
            End If
            Dim ang As Double = GraphicsMathLib.ComponentMath.GetLineAngle(tPts, rPts)
            If Not CADComponentMath.IsSameAngle(ang, tempTextObj.Angle, 2) Then
                m += 1
                Continue While
            End If
            Dim dis As Double = CADCommTextClass.GetTextToTextMinLen(textobj, tempTextObj)
            ' Too far from textobj itself, but the candidate may still chain onto a fragment
            ' already joined. After such a removal m is not advanced, because the next item shifts
            ' into position m.
            If dis > 200 Then

                Dim isCuo As Boolean = False
                For Each item As TextObjectBlock In listZuHe
                    Dim dis1 As Double = CADCommTextClass.GetTextToTextMinLen(tempTextObj, item)
                    If dis1 <= 200 Then
                        listZuHe.Add(tempTextObj)
                        signCol.Remove(m)
                        isCuo = True
                        Exit For
                    End If
                Next
                If isCuo = False Then
                    m += 1
                End If
                Continue While
            End If
            listZuHe.Add(tempTextObj)
            signCol.Remove(m)
            ' After a direct hit the scan restarts at 1, so texts skipped earlier as too far get
            ' checked again against the newly joined fragment.
            m = 1
        End While

        If listZuHe.Count = 0 Then Return Nothing
        listZuHe.Add(textobj)
        ' textobj is added before sorting so it takes its place among the fragments. The pairwise
        ' swap orders the pieces by OrderClass.ComparePt, and they are concatenated in that order.
        For i As Integer = 0 To listZuHe.Count - 2
            Dim ptI As New PointDouble(listZuHe(i).X, listZuHe(i).Y)
            For j As Integer = i + 1 To listZuHe.Count - 1
                Dim ptJ As New PointDouble(listZuHe(j).X, listZuHe(j).Y)
                If OrderClass.ComparePt(ptI, ptJ) Then
                    Dim tempTextObj As TextObjectBlock = listZuHe(i)
                    listZuHe(i) = listZuHe(j)
                    listZuHe(j) = tempTextObj
                End If
            Next
        Next
        Dim zuheStr As String = ""
        For i As Integer = 0 To listZuHe.Count - 1
            zuheStr &= listZuHe(i).TextStr
        Next
        ' The merged label moves to the midpoint of the first and last sorted pieces; for example,
        ' pieces at (0,100) and (600,100) give (300,100). textobj itself is changed and returned,
        ' so a caller that rejects the result must restore it.
        Dim x As Double = (listZuHe(0).X + listZuHe(listZuHe.Count - 1).X) / 2
        Dim y As Double = (listZuHe(0).Y + listZuHe(listZuHe.Count - 1).Y) / 2
        textobj.TextStr = zuheStr
        textobj.X = x
        textobj.Y = y

        Return textobj
    End Function

    ''' <summary>
    ''' Variant of GetZuheText with no chaining. It uses IsSameAngle's default tolerance and accepts
    ''' any candidate whose insertion point is within 3000 of textobj's.
    ''' </summary>
    Private Function GetZuheText1(ByRef signCol As Collection, ByVal textobj As TextObjectBlock) As TextObjectBlock
        If signCol.Count = 0 Then Return Nothing
        Dim tPts As New PointDouble(textobj.X, textobj.Y)
        Dim listZuHe As New List(Of TextObjectBlock)
        Dim m As Integer = 1
        While m <= signCol.Count
            Dim tempTextObj As TextObjectBlock = signCol(m)
            Dim rPts As New PointDouble(tempTextObj.X, tempTextObj.Y)
            If ComponentMath.IsSameAngle(tempTextObj.Angle, textobj.Angle) = False Then
                m += 1
                Continue While
            End If
            Dim ang As Double = ComponentMath.GetLineAngle(tPts, rPts)
            If Not ComponentMath.IsSameAngle(ang, tempTextObj.Angle) Then
                m += 1
                Continue While
            End If
            Dim dis As Double = ComponentMath.CalcDistance(tPts, rPts)
            If dis > 3000 Then
                m += 1
                Continue While
            End If
            listZuHe.Add(tempTextObj)
            ' m is not advanced after a removal, because the following item moves into position m.
            signCol.Remove(m)

        End While

        If listZuHe.Count = 0 Then Return Nothing
        listZuHe.Add(textobj)
        For i As Integer = 0 To listZuHe.Count - 2
            Dim ptI As New PointDouble(listZuHe(i).X, listZuHe(i).Y)
            For j As Integer = i + 1 To listZuHe.Count - 1
                Dim ptJ As New PointDouble(listZuHe(j).X, listZuHe(j).Y)
                If OrderClass.ComparePt(ptI, ptJ) Then
                    Dim tempTextObj As TextObjectBlock = listZuHe(i)
                    listZuHe(i) = listZuHe(j)
                    listZuHe(j) = tempTextObj
                End If
            Next
        Next
        Dim zuheStr As String = ""
        For i As Integer = 0 To listZuHe.Count - 1
            zuheStr &= listZuHe(i).TextStr
        Next
        Dim x As Double = (listZuHe(0).X + listZuHe(listZuHe.Count - 1).X) / 2
        Dim y As Double = (listZuHe(0).Y + listZuHe(listZuHe.Count - 1).Y) / 2
        textobj.TextStr = zuheStr
        textobj.X = x
        textobj.Y = y

        Return textobj
    End Function

    ''' <summary>
    ''' Runs the merge for every label in textCol. Labels starting with a digit are removed from
    ''' textCol without advancing i. Other labels are merged with fragments from signCol. A snapshot
    ''' of the label's text and position, and of signCol, is taken first. If the merged text is
    ''' longer than 10 characters, the label and signCol are restored from it. For example, a
    ''' 5-character join is kept while a 12-character join is undone and its fragments go back to
    ''' signCol.
    ''' </summary>
    Private Sub GetZuheText(ByRef signCol As Collection, ByRef textCol As Collection)
        If signCol.Count = 0 OrElse textCol.Count = 0 Then Exit Sub
        Dim re As New Regex("^\d")
        Dim i As Integer = 1
        While i <= textCol.Count
            Dim obj As TextObjectBlock = textCol(i)
            If re.IsMatch(obj.TextStr) Then
                textCol.Remove(i)
                Continue While
            End If
            Dim oldStr As String = obj.TextStr
            Dim oldX As Double = obj.X
            Dim oldY As Double = obj.Y
            Dim oldSigns As New List(Of Object)
            For Each item As Object In signCol
                oldSigns.Add(item)
            Next
            Dim tempObj As TextObjectBlock = GetZuheText(signCol, obj)
            If tempObj Is Nothing OrElse tempObj.TextStr.Length > 10 Then
                If tempObj IsNot Nothing Then
                    obj.TextStr = oldStr
                    obj.X = oldX
                    obj.Y = oldY
                    signCol.Clear()
                    For Each item As Object In oldSigns
                        signCol.Add(item)
                    Next
                End If
                i += 1
                Continue While
            End If
            ' tempObj is the same object as obj, so the entry in textCol already holds the merged
            ' text and position; its Collection key still carries the original text and
            ' coordinates.
            obj = tempObj
            i += 1
        End While
    End Sub

    ''' <summary>
    ''' Auto mode is the default. FormReLoad fills both layer lists and raises the visibility
    ''' refresh before the saved identifiers are loaded.
    ''' </summary>
    Private Sub ChangleMCDForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        rdb_auto.Checked = True
        Call FormReLoad()
        '初始化窗体的值
        Call InitializeData()
        FuncIxreVik.PubModule.m_Handler.SetingClick(Me, SplitZong)
    End Sub

    Private Sub InitializeData()
        ' The saved value has the form "M/C/PC/1": door, window and PC identifiers, then 1 or 0
        ' for the show check box. When nothing is saved, the defaults M, C, PC and show-on are
        ' used.
        Dim str As String = DataSaveClass.GetProperValue("门窗洞转化设置")
        If str = "" Then
            TextM.Text = "M"
            TextC.Text = "C"
            TextPC.Text = "PC"
            cbShow.Checked = True
            Exit Sub
        End If
        ' The value must have at least four slash-separated parts; for example "M/C/PC/0" fills
        ' the three boxes and clears cbShow.
        Dim strs As List(Of String) = str.Split("/"c).ToList
        TextM.Text = strs(0)
        TextC.Text = strs(1)
        TextPC.Text = strs(2)

        If CInt(strs(3)) = 0 Then cbShow.Checked = False Else cbShow.Checked = True
    End Sub

    Private Sub BtnGetZF_Click(sender As Object, e As EventArgs) Handles BtnGetZF.Click
        ' These buttons only raise an EnumButtonType event on the shared handler, which carries
        ' out the layer picking or conversion.
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.getMCDSign)
    End Sub

    Private Sub BtnGetZL_Click(sender As Object, e As EventArgs) Handles BtnGetZL.Click
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.getMCDLines)
    End Sub

    Private Sub BtnDelZF_Click(sender As Object, e As EventArgs) Handles BtnDelZF.Click
        AnalogButton.AnalogButton.SetOk()
        If ListZF.SelectedIndex < 0 Then Exit Sub
        ' The handler gets both the list box and the matching RevitDwgClass collection, so one
        ' layer, or all layers, can be removed from both.
        FuncIxreVik.PubModule.m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.deleteOneLayer)
    End Sub

    Private Sub BtnDelLine_Click(sender As Object, e As EventArgs) Handles BtnDelLine.Click
        AnalogButton.AnalogButton.SetOk()
        If ListZL.SelectedIndex < 0 Then Exit Sub
        FuncIxreVik.PubModule.m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.deleteOneLayer)
    End Sub

    Private Sub BtnDelZfAll_Click(sender As Object, e As EventArgs) Handles BtnDelZfAll.Click
        FuncIxreVik.PubModule.m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.deleteAllLayer)
    End Sub

    Private Sub BtnDelZlAll_Click(sender As Object, e As EventArgs) Handles BtnDelZlAll.Click
        FuncIxreVik.PubModule.m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.deleteAllLayer)
    End Sub

    Private Sub BtnChange_Click(sender As Object, e As EventArgs) Handles BtnChange.Click
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.changeMCD)
    End Sub

    Private Sub BtnSelect_Click(sender As Object, e As EventArgs) Handles BtnSelect.Click
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.changeMCDBySelect)
    End Sub


    ''' <summary>
    ''' Builds the settings string first. If a handler event is still running the close is
    ''' cancelled; otherwise code 3 is raised for this form to save the settings, then the handler
    ''' is told the form closed.
    ''' </summary>
    Private Sub ChangleMCDForm_FormClosed(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        CacheUIDataToSql()
        If FuncIxreVik.PubModule.m_Handler.IsEventRun Then
            e.Cancel = True
        Else

            FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
            FuncIxreVik.PubModule.m_RevitHandler.EventRaise(3)
            FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.closedFormUi)


        End If

    End Sub

    ''' <summary>
    ''' Joins the three identifier boxes and the check state with "/", for example "M/C/PC/1".
    ''' InitializeData splits on "/", so identifiers must not contain that character.
    ''' </summary>
    Private Sub CacheUIDataToSql()
        strs = TextM.Text
        strs &= "/" & TextC.Text
        strs &= "/" & TextPC.Text

        If cbShow.Checked Then
            strs &= "/1"
        Else
            strs &= "/0"
        End If
    End Sub

    ''' <summary>
    ''' Runs inside the transaction opened by ChamgeMCD. It returns the number of components
    ''' MCDChangleClass reports, or -1 when its conversion returns False.
    ''' </summary>
    Private Function MCDChangle() As Integer

        mReFailList = New List(Of InspectClass)
        '门窗洞标注搭配门窗洞边线
        Dim LogicServe As New MCDLogicServe(mcdCol, Nothing, mReFailList)
        Dim mcdCenterLineCol As New Collection
        Dim arcCenterLineCol As New Collection
        Dim wallCenterLineCol As New Collection
        Dim wallArcCol As New Collection

        mcdCenterLineCol = LogicServe.GetMcdCenterLineCol()
        arcCenterLineCol = LogicServe.GetArcCenterLineCol()


        ' Must run after GetMCDSign, since it merges the classified labels with fragments left in
        ' otherSignCol and consumes them.
        Dim signCol As Dictionary(Of String, Collection) = GetSignCol()

        ' Both wall collections are replaced inside GetWallCenterLine through ByRef, so the empty
        ' collections created above are discarded.
        GetWallCenterLine(wallCenterLineCol, wallArcCol)

        Dim changeType As MCDChangleClass.MCDChangeTypeEnum
        ' The radio buttons choose between automatic conversion and matching mode in
        ' MCDChangleClass.
        If rdb_auto.Checked = True Then
            changeType = MCDChangleClass.MCDChangeTypeEnum.autoChange
        Else
            changeType = MCDChangleClass.MCDChangeTypeEnum.matchChange
        End If
        Dim mcdChange As New MCDChangleClass
        mcdChange.SetCol(signCol, mcdCenterLineCol, arcCenterLineCol, wallCenterLineCol, wallArcCol, mReFailList, changeType)


        If mcdChange.MCDChangle = False Then
            Return -1
        End If

        Return mcdChange.GetComponentNum()
    End Function

    ''' <summary>
    ''' Door labels get first pick of the unclassified fragments, then windows, the D list, PC and
    ''' MLC, because each merge removes the fragments it takes. otherSignCol is then cleared, so the
    ''' "other" entry is always an empty collection.
    ''' </summary>
    Private Function GetSignCol() As Dictionary(Of String, Collection)
        Dim signCol As New Dictionary(Of String, Collection)
        GetZuheText(otherSignCol, mCol)
        signCol.Add("M", mCol)

        GetZuheText(otherSignCol, cCol)
        signCol.Add("C", cCol)

        GetZuheText(otherSignCol, dCol)
        signCol.Add("D", dCol)

        GetZuheText(otherSignCol, pcCol)
        signCol.Add("PC", pcCol)

        GetZuheText(otherSignCol, mlcCol)
        signCol.Add("MLC", mlcCol)

        otherSignCol.Clear()
        signCol.Add("other", otherSignCol)
        Return signCol
    End Function

    ''' <summary>
    ''' Collects center lines of walls on the active view's level. Each wall's location curve
    ''' becomes a RebarChange.LineType or ArcType tagged with the wall's ElementId; curves that
    ''' convert to any other block type are skipped.
    ''' </summary>
    Private Sub GetWallCenterLine(ByRef wallLineCol As Collection, ByRef wallArcCol As Collection)
        wallLineCol = New Collection
        wallArcCol = New Collection
        '获取墙实例的集合
        Dim col1 As New Collection
        Dim walls As IList(Of Element) = New FilteredElementCollector(PubModule.m_doc). _
       OfClass(GetType(Wall)). _
       OfCategory(BuiltInCategory.OST_Walls).ToElements()
        '当前楼层
        Dim levelId As ElementId = PubModule.m_doc.ActiveView.GenLevel.Id
        For Each w As Wall In walls
            If w.LevelId = levelId Then
                col1.Add(w)
            End If
        Next


        If col1.Count = 0 Then Exit Sub
        '获取墙实例的集合
        For Each w As Wall In col1
            '获取墙体中心线
            Dim wCurve As Curve = GeometryGraphy.GetLocationCurve(w)
            Dim gb As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByElem(wCurve)
            If gb Is Nothing Then Continue For
            If TypeOf gb Is CadLib.PolyLineBlock Then
                Dim t As CadLib.PolyLineBlock = DirectCast(gb, CadLib.PolyLineBlock)
                Dim wallLine As New RebarChange.LineType
                ' Only the first two vertices of the converted polyline define the wall line, and
                ' its angle comes from those two points.
                wallLine.Pt1 = t.ps(0)
                wallLine.Pt2 = t.ps(1)
                wallLine.Angle = ComponentMath.GetLineAngle(wallLine.Pt1, wallLine.Pt2)
                wallLine.Tag = w.Id
                wallLineCol.Add(wallLine)
            ElseIf TypeOf gb Is CadLib.ArcBlock Then
                Dim t As CadLib.ArcBlock = DirectCast(gb, CadLib.ArcBlock)

                Dim wallLine As New RebarChange.ArcType
                wallLine.EndAngle = t.EndAng
                wallLine.StartAngle = t.StartAng
                ' The arc's center and radius are derived from its bounding rectangle by
                ' ComponentMath, and its start and end angles are copied directly.
                wallLine.OriginPt = ComponentMath.GetOriginPtByMbr(t.DblMbr)
                wallLine.Radius = ComponentMath.GetRadiusByMbr(t.DblMbr)
                wallLine.Tag = w.Id
                wallArcCol.Add(wallLine)
            End If

        Next
    End Sub

    ''' <summary>
    ''' 进行标注识别
    ''' </summary>
    ''' <param name="ele"></param>
    ''' <remarks></remarks>
    Private Sub BzAnalysis(ele As Object)
        '获取到图元
        Dim gb As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByElem(ele)
        If TypeOf gb Is TextObjectBlock Then
            Dim t As TextObjectBlock = DirectCast(gb, TextObjectBlock)
            Dim strText As String = t.TextStr
            ' Full-width parentheses are normalised in the stored text, but the identifier tests
            ' below use strText, the text before replacement.
            t.TextStr = strText.Replace("（", "(").Replace("）", ")")
            If strText.Contains("MLC") Then
                IsSameTextObj(mlcCol, t)
                Exit Sub
            End If
            If pcStr IsNot Nothing AndAlso Not pcStr = "" Then
                ' An identifier box can list several prefixes; for example "M,FM" tests for "M"
                ' and for "FM".
                Dim signStr As String() = pcStr.Split(","c, "，"c, "、"c)
                For i As Integer = 0 To signStr.Length - 1
                    If strText.Contains(signStr(i)) Then
                        IsSameTextObj(pcCol, t)
                        Exit Sub
                    End If
                Next
            End If
            If mStr IsNot Nothing AndAlso Not mStr = "" Then
                Dim mstrs As String() = mStr.Split(","c, "，"c, "、"c)
                For i As Integer = 0 To mstrs.Length - 1
                    If strText.Contains(mstrs(i)) Then
                        IsSameTextObj(mCol, t)
                        Exit Sub
                    End If
                Next
            End If
            If ccStr IsNot Nothing AndAlso Not ccStr = "" Then
                Dim sLine As String() = ccStr.Split(","c, "，"c, "、"c)
                For i As Integer = 0 To sLine.Length - 1
                    If strText.Contains(sLine(i)) Then
                        IsSameTextObj(cCol, t)
                        Exit Sub
                    End If
                Next
            End If

            IsSameTextObj(otherSignCol, t)
        End If
    End Sub


    ''' <summary>
    ''' Adds a text unless one with the same text and rounded position is already in the collection.
    ''' The key is text plus CInt(X) plus CInt(Y); for example "M1021" at (1234.6, 50.2) gives
    ''' "M1021123550". Duplicate copies at one spot are therefore dropped.
    ''' </summary>
    Private Sub IsSameTextObj(ByRef textCol As Collection, ByVal textObj As TextObjectBlock)
        Dim strKey As String = textObj.TextStr & CInt(textObj.X) & CInt(textObj.Y)
        If textCol.Contains(strKey) Then
            Exit Sub
        End If
        textCol.Add(textObj, strKey)
    End Sub

    ''' <summary>
    ''' Code 4 asks for the table form after btnMCDTable_Click; otherwise code 2 makes ChangeModel
    ''' refresh layer visibility and tags.
    ''' </summary>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        Load_listzf()
        Load_listzl()
        If IsOpenTable Then
            FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
            FuncIxreVik.PubModule.m_RevitHandler.EventRaise(4)
        Else
            FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
            FuncIxreVik.PubModule.m_RevitHandler.EventRaise(2)
        End If

    End Sub

    ''' <summary>
    ''' Whole-drawing conversion. Both layer lists must be non-empty, otherwise the user is told and
    ''' False is returned.
    ''' </summary>
    Private Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        If ListZL.Items.Count = 0 OrElse ListZF.Items.Count = 0 Then
            MsgBox("门窗洞标注图层或者边线图层没提取", MsgBoxStyle.Information, "提示")
            Return False
        Else
            ChamgeMCD(False)
            Return True
        End If
    End Function

    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange

    End Sub

    Public Sub PickBoxChange(pickBox As PickedBox) Implements BaseFormInterFace.PickBoxChange
        ' A box whose diagonal is shorter than 1 is ignored. PickedBox is stored before ChamgeMCD
        ' because the box filters in GetMCDSign and GetMCDLines read it.
        If BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then Exit Sub

        PickedBox = pickBox
        If ListZL.Items.Count = 0 OrElse ListZF.Items.Count = 0 Then
            TaskDialog.Show("提示", "门窗洞标注图层或者边线图层没提取")
        Else
            ChamgeMCD(True)
        End If

    End Sub

    ''' <summary>
    ''' bn selects box mode. An exception during collection is shown, but the run still goes on to
    ''' the conversion with whatever was gathered. The first transaction is committed in Finally
    ''' even after an error. The same Transaction object is then started again to pass
    ''' succeedElemList and a temporary 3D view to DeleteInstanceByIntersects. Layer visibility and
    ''' tags are updated last.
    ''' </summary>
    Private Sub ChamgeMCD(ByVal bn As Boolean)
        Me.Visible = False
        Dim dt1 As Date = Now
        Dim mcdnum As Integer = 0
        Dim tran As New Transaction(PubModule.m_doc, "Import CAD")
        Try
            ClearData()

            ' Identifiers are read once per run, before GetMCDSign, so edits to the boxes apply to
            ' the next run.
            mStr = Trim(TextM.Text)
            ccStr = Trim(TextC.Text)
            pcStr = Trim(TextPC.Text)

            GetMCDSign(bn)
            GetMCDLines(bn)
        Catch ex As Exception
            TaskDialog.Show("提示", ex.Message.ToString + ex.StackTrace)

        End Try

        Dim success As Boolean = True


        Try
            tran.Start()
            mcdnum = MCDChangle()
            If mcdnum = -1 Then
                success = False
            End If
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString + ex.StackTrace)

        Finally
            tran.Commit()
            Me.Visible = True
        End Try

        ' On failure the intersection cleanup, the tagging and the report are all skipped.
        If success = False Then Exit Sub

        Try
            Dim view3D As Autodesk.Revit.DB.View3D = RevitClass.Create3DView(PubModule.m_doc, "临时三维视图")
            tran.Start()
            If view3D IsNot Nothing Then
                RevitCPUClass.DeleteInstanceByIntersects(PubModule.m_doc, MCDChangleClass.succeedElemList, view3D, 0.164042, False)
            End If
        Catch ex As Exception
        Finally
            tran.Commit()
        End Try

        PublicMethod.LayerVisibleAndTagCreate(3, cbShow.Checked, False, New List(Of String) From {"门", "窗"}, MCDChangleClass.succeedElemList)

        Dim dt2 As Date = Now
        ' The elapsed time covers collection, conversion and cleanup and is shown as hours,
        ' minutes and seconds.
        Dim t As TimeSpan = dt2.Subtract(dt1)
        ' Whole-drawing runs report in a dialog and may open the inspection form; box picks only
        ' update the handler's status text.
        If (Not bn) Then
            Me.Focus()
            TaskDialog.Show("提示", "成功识别" + mcdnum.ToString + "个门窗洞" + vbCrLf + "时间：" & CStr(t.Hours) & "时" & CStr(t.Minutes) & "分" & CStr(t.Seconds) & "秒")
            If mReFailList Is Nothing OrElse mReFailList.Count = 0 Then
                Exit Sub
            End If
            ' An inspection form that is already open is brought forward instead of being created
            ' again.
            Dim openForm As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms("InspectForm")
            If (openForm Is Nothing OrElse openForm.IsDisposed) Then
                Dim inspect As New InspectForm()
                inspect.Init(mReFailList, "门窗")
                ' The new form is shown, owned by the process main window, only when Init found
                ' errors in the failure list.
                If inspect.IsExistErr Then
                    FuncIxreVik.PubModule.m_RevitHandler.mIObj = inspect
                    Dim h As IntPtr = Process.GetCurrentProcess.MainWindowHandle
                    inspect.Show(Control.FromHandle(h))
                End If
            Else
                openForm.Activate()
                openForm.WindowState = FormWindowState.Normal
            End If
            AnalogButton.AnalogButton.SetOk()
        Else
            FuncIxreVik.PubModule.m_Handler.statusPrompt = "成功识别" + mcdnum.ToString + "个门窗洞，时间：" & CStr(t.Hours) & "时" & CStr(t.Minutes) & "分" & CStr(t.Seconds) & "秒"
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click, Label1.Click
        FuncIxreVik.PubModule.m_Handler.SetingClick(Me, SplitZong)

    End Sub

    ''' <summary>
    ''' Code 3 saves strs in its own transaction and rolls back on error; code 4 opens the table
    ''' converter. Any other code, such as 2 from FormReLoad or cbShow, is passed to
    ''' LayerVisibleAndTagCreate with the current show setting.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        If CInt(obj) = 3 Then

            Dim revitTran As New Transaction(PubModule.m_doc, "保存数据")
            Try
                revitTran.Start()
                DataSaveClass.SetPropertyValue("门窗洞转化设置", strs)
                revitTran.Commit()
            Catch ex As Exception
                revitTran.RollBack()
                MsgBox(ex.StackTrace & ex.Message)
            End Try
        ElseIf CInt(obj) = 4 Then
            OpenTable()
        Else
            PublicMethod.LayerVisibleAndTagCreate(CInt(obj), cbShow.Checked, False, New List(Of String) From {"门", "窗"}, MCDChangleClass.succeedElemList)
        End If

    End Sub

    ''' <summary>
    ''' Toggling the check box raises code 2 so visibility and tags follow the new state.
    ''' </summary>
    Private Sub cbShow_CheckedChanged(sender As Object, e As EventArgs) Handles cbShow.CheckedChanged
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(2)

    End Sub

    ''' <summary>
    ''' Caches the chosen layers under "门窗洞" and hides the form. It then raises code 4, which
    ''' reaches OpenTable through ChangeModel.
    ''' </summary>
    Private Sub btnMCDTable_Click(sender As Object, e As EventArgs) Handles btnMCDTable.Click

        AnalogButton.AnalogButton.SetActiveWindow(Process.GetCurrentProcess.MainWindowHandle)
        AnalogButton.AnalogButton.SetOk()
        AnalogButton.AnalogButton.SetOk()

        Me.Visible = False
        Cache.SaveCacheData("门窗洞", RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.GJCol, RevitDwgClass.AllLayerCol, RevitDwgClass.CADGroupCol)

        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        IsOpenTable = True

        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(4)

    End Sub

    ''' <summary>
    ''' Reloads drawing data and restores the cached layers for "门窗洞", then rebinds them through
    ''' Init. Finally it shows the form, refreshes visibility with mode 2 and registers itself with
    ''' the handler as the MCD form.
    ''' </summary>
    Public Sub SetCache()
        LogTextClass.WriteLogText("门窗洞转化")

        RevitDwgClass.InitData(PubModule.commandData)
        Cache.SetCacheData("门窗洞")

        Me.Init(RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.AllLayerCol)

        Me.Visible = True
        PublicMethod.LayerVisibleAndTagCreate(2, cbShow.Checked, False, New List(Of String) From {"门", "窗"}, MCDChangleClass.succeedElemList)

        FuncIxreVik.PubModule.m_Handler.m_FormType = FormType.MCD
        FuncIxreVik.PubModule.m_Handler.m_Form = Me

    End Sub

    ''' <summary>
    ''' Makes the selected drawing visible inside a transaction that is committed even on error. It
    ''' then reloads RevitDwgClass, clears its layer collections and opens the table converter
    ''' preset to the door-window table.
    ''' </summary>
    Public Sub OpenTable()
        IsOpenTable = False

        Dim ts As New Transaction(PubModule.m_doc, "visible")
        Try
            ts.Start()
            RevitDwgClass.SetSelectedDwgVisible(True)
        Catch ex As Exception
        Finally
            ts.Commit()
        End Try
        RevitDwgClass.InitData(PubModule.commandData)
        Dim tableform As New TableChangeForm()
        RevitDwgClass.ZFCol.Clear()
        RevitDwgClass.ZLCol.Clear()
        RevitDwgClass.AllLayerCol.Clear()
        ' The handler is detached while the items are refilled and attached again before
        ' SelectedIndex is set to 0, so that selection fires it once.
        RemoveHandler tableform.ComboBoxLX.SelectedIndexChanged, AddressOf tableform.ComboBoxLX_SelectedIndexChanged
        tableform.ComboBoxLX.Items.Clear()
        tableform.ComboBoxLX.Items.Add("门窗洞表")
        tableform.ComboBoxLX.Items.Add("梁表")
        tableform.ComboBoxLX.Items.Add("柱表")
        AddHandler tableform.ComboBoxLX.SelectedIndexChanged, AddressOf tableform.ComboBoxLX_SelectedIndexChanged
        tableform.ComboBoxLX.SelectedIndex = 0
        tableform.btnCopy.Visible = False
        tableform.Text = "门窗洞表转化"

        ' The table form keeps a reference back to this form and becomes the handler's current
        ' form with type TABLE.
        tableform.MCDForm = Me
        Dim h As IntPtr = Process.GetCurrentProcess.MainWindowHandle
        FuncIxreVik.PubModule.m_Handler.m_FormType = FormType.TABLE
        FuncIxreVik.PubModule.m_Handler.m_Form = tableform
        tableform.Show(Control.FromHandle(h))
    End Sub

End Class
