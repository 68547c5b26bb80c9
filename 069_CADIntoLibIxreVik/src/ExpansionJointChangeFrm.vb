' Drives recognition of joint elements from imported CAD layers: Init supplies the layer
' collections and colour-grouped lines, Load builds the storage object, restores saved UI state
' and raises external events, and Revit calls back into ChangeModel with the event type. Change
' checks that the model holds types matching the keywords, then hands layers, lines and keywords
' to ExpansionJointPreviewFrm, which analyses either the whole drawing or a picked box. m_doc and
' the Init collections must be set before the form loads, because loading reads both. Closing the
' form saves the checkbox states and keywords as one slash-separated string.
Imports FuncIxreVik
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AnalogButton
Imports CadLib

Public Class ExpansionJointChangeFrm
    Implements FuncIxreVik.BaseFormInterFace, FuncIxreVik.IModelChangeUpdata

    Private ZFCol As Microsoft.VisualBasic.Collection
    Dim AllLayerCol As Microsoft.VisualBasic.Collection
    Private PickedBox As Autodesk.Revit.UI.Selection.PickedBox
    Dim layerDatas As New List(Of RebarChange.LayerDataClass)
    Private xmlParamDic As New Dictionary(Of String, String)


    Dim mReFailList As New List(Of InspectClass)
    Public succeedElemList As New List(Of Element)

    ' 全局变量：存储所有识别得到的线段，按图层名和颜色分组
    ' Key1: 图层名, Key2: 颜色, Value: 该颜色对应的所有线段列表
    Private LineColorDic As Dictionary(Of String, Dictionary(Of Autodesk.Revit.DB.Color, List(Of Curve)))
    ''' <summary>
    ''' Stays empty until Change or the first LOADFAMILY callback fills it from KeyWords.
    ''' </summary>
    Dim keyStrs As New List(Of String)

    Public ReadOnly Property ClassName As String Implements FuncIxreVik.BaseFormInterFace.ClassName
        Get
            Return "分隔缝"
        End Get
    End Property

    Public Sub Init(zfCollection As Microsoft.VisualBasic.Collection, allLayers As Microsoft.VisualBasic.Collection)
        ZFCol = zfCollection
        AllLayerCol = allLayers
        LineColorDic = RevitDwgClass.LineColorDic
    End Sub

    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        Load_listzf()
        PubModule.m_RevitHandler.mIObj = Me
        PubModule.m_RevitHandler.EventRaise(ExternalEventManager.enumEventType.CACHESETMODEL)
    End Sub

    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange

    End Sub

    Public Sub PickBoxChange(pickBox As Selection.PickedBox) Implements BaseFormInterFace.PickBoxChange
        ' Boxes whose diagonal is under 1 are ignored. For example, Min (0,0,0) and Max
        ' (0.5,0.5,0) give about 0.707, so the pick is dropped.
        If BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then
            Return
        End If
        PickedBox = pickBox
        If Me.ListZF.Items.Count = 0 Then
            MsgBox("请先提取需要识别的图层", 64, "提示")
            Exit Sub
        End If

        ' True restricts recognition to PickedBox, so PickedBox must be set before this call.
        Change(True)
        AnalogButton.AnalogButton.SetOk()
    End Sub

    ''' <summary>
    ''' obj carries the event type raised through m_RevitHandler, and that type chooses the action.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        If CInt(obj) = ExternalEventManager.enumEventType.CACHESETMODEL Then
            ' Applies cbShow to elements of the listed category, using succeedElemList as the
            ' elements to tag.
            PublicMethod.LayerVisibleAndTagCreate(CInt(obj), cbShow.Checked, False, {"分隔缝"}.ToList(), succeedElemList)

        ElseIf CInt(obj) = ExternalEventManager.enumEventType.LOADFAMILY Then
            ' On the first load keyStrs is still empty, so keywords come from the text box as
            ' restored by InitializeData.
            If keyStrs.Count = 0 Then keyStrs = KeyWords()
            ' The families are loaded only when no type name matches any keyword.
            Dim types = FilteredClass(Of Element).GetGirderTypeNames(keyStrs)
            If types Is Nothing OrElse types.Count = 0 Then
                Dim trans = New Transaction(m_doc, "load family")
                Try
                    trans.Start()
                    Dim fams = New List(Of String) From {"道路胀缝", "道路假缝", "道路拉杆平缝", "道肩假缝"}
                    For Each typeStr As String In fams
                        RevitCPUClass.GetFamily("", typeStr)
                    Next
                Catch ex As Exception
                Finally
                    ' Commit runs in Finally, so the transaction is committed even when a family
                    ' load throws.
                    trans.Commit()
                End Try

            End If

        ElseIf CInt(obj) = ExternalEventManager.enumEventType.CACHEUIDATATOSQL Then
            CacheUIDataToSql()
        End If
    End Sub


    Public m_doc As Document
    Public m_data As RevitLibIxreVik.DataSaveInDataStorage
    Private Sub ExpansionJointChangeFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.cbShow.Checked = True
        check_show.Checked = True

        ' Must run before FormReLoad so the restored check states are in place when the
        ' CACHESETMODEL callback reads cbShow.
        InitializeData()
        FormReLoad()
        PubModule.m_RevitHandler.mIObj = Me
        PubModule.m_RevitHandler.EventRaise(ExternalEventManager.enumEventType.LOADFAMILY)

    End Sub

    Private Sub InitializeData()
        Dim t = New Transaction(m_doc, "生成数据集")
        Try
            t.Start()
            ' Constructing the storage object needs an open transaction, so it is wrapped in one.
            m_data = New RevitLibIxreVik.DataSaveInDataStorage(m_doc)
            t.Commit()

        Catch ex As Exception
            t.RollBack()
            MsgBox(ex.StackTrace & ex.Message)
            Exit Sub
        End Try


        Dim lastState = m_data.GetProperValue(Me.Name)
        If lastState = "" Then Exit Sub
        ' Parses the string written by CacheUIDataToSql. For example, "1/0/缝,接缝" gives cbShow
        ' True, check_show False and the keywords "缝,接缝". At least three segments are needed.
        Dim dataList = lastState.ToString().Split("/"c).ToList()
        Me.cbShow.Checked = CInt(dataList(0)) <> 0
        Me.check_show.Checked = CInt(dataList(1)) <> 0
        Me.TextEdit1.Text = dataList(2)
    End Sub


    Private Sub Load_listzf()
        Me.ListZF.Items.Clear()
        If Not ZFCol Is Nothing Then
            ' Each layer goes into the list box and, once only, into layerDatas.
            For Each layerstr As String In ZFCol
                Me.ListZF.Items.Add(layerstr)
                Me.AddLayerName(layerstr)
            Next
        End If

        ' With no layers, both the local layer data and the shared RevitDwgClass.AllLayerCol are
        ' cleared.
        If ZFCol Is Nothing OrElse ZFCol.Count = 0 Then
            layerDatas.Clear()
            RevitDwgClass.AllLayerCol.Clear()
        End If
    End Sub

    Private Sub AddLayerName(layerName As String)
        ' Duplicate layer names are not added again. The type string starts empty.
        Dim isExist = layerDatas.Exists(Function(x) x.LayerName = layerName)
        If Not isExist Then
            Dim typeStr As String = ""
            layerDatas.Add(New RebarChange.LayerDataClass(layerName, typeStr))
        End If
    End Sub

    Private Sub btn_pickUp_Click(sender As Object, e As EventArgs) Handles btn_pickUp.Click
        PubModule.m_Handler.EventRaise(FuncIxreVik.EnumButtonType.ZFTQ)
    End Sub

    Private Sub btn_delete_Click(sender As Object, e As EventArgs) Handles btn_delete.Click
        If Me.ListZF.SelectedIndex < 0 Then
            Exit Sub
        End If
        Dim ind As Integer = Me.ListZF.SelectedIndex
        ' Removes the same index as the list selection, which relies on layerDatas keeping list
        ' order.
        layerDatas.RemoveAt(ind)
        PubModule.m_Handler.deleteListBox(Me.ListZF, RevitDwgClass.ZFCol, FuncIxreVik.EnumButtonType.ZFDelete)
    End Sub

    Private Sub btn_clear_Click(sender As Object, e As EventArgs) Handles btn_clear.Click
        layerDatas.Clear()
        PubModule.m_Handler.deleteListBox(Me.ListZF, RevitDwgClass.ZFCol, FuncIxreVik.EnumButtonType.ZFClear)
    End Sub

    Private Sub btn_change_Click(sender As Object, e As EventArgs) Handles btn_change.Click
        PubModule.m_Handler.EventRaise(FuncIxreVik.EnumButtonType.ZFCHANGE)

    End Sub

    Private Sub btn_pickbox_Click(sender As Object, e As EventArgs) Handles btn_pickbox.Click
        PubModule.m_Handler.EventRaise(FuncIxreVik.EnumButtonType.ZFPICKBOXCHANGE)
    End Sub

    Public Overloads Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        If Me.ListZF.Items.Count = 0 Then
            MsgBox("请先提取需要识别的图层", 64, "提示")
            Return False
        End If
        Change(False)
        Return True
    End Function
    Private Function KeyWords() As List(Of String)
        ' Splits on ASCII comma, the ideographic enumeration comma and the full-width comma, so
        ' "胀缝，假缝" gives two keywords. Empty text falls back to the single default keyword.
        If String.IsNullOrEmpty(Me.TextEdit1.Text) = False Then Return Me.TextEdit1.Text.Split(","c, "、"c, "，"c).ToList()
        Return New List(Of String) From {"缝"}
    End Function
    Public Overloads Sub Change(bn As Boolean)
        keyStrs = KeyWords()

        ' Recognition starts only when at least one model type matches the keywords.
        Dim types = FilteredClass(Of Element).GetGirderTypes(keyStrs)
        If types Is Nothing OrElse types.Count = 0 Then
            MsgBox("模型中无对应分隔缝族请先添加", 64, "提示")
        Else
            ' The form is hidden during recognition and shown again only if recognition throws.
            Me.Visible = False
            mReFailList = New List(Of InspectClass)

            Try
                succeedElemList = ComRecognition(bn, keyStrs)
            Catch ex As Exception
                Me.Visible = True
                Me.Focus()
                TaskDialog.Show("提示", ex.Message.ToString & ex.StackTrace)
            End Try
        End If

    End Sub

    ' 进行综合识别的主函数
    Private Function ComRecognition(bn As Boolean, keyStrs As List(Of String)) As List(Of Element)
        '先清除所有识别线段
        For Each item In layerDatas
            ' Clears line objects left by an earlier run so results from successive runs do not
            ' accumulate.
            item.objs.Clear()
        Next
        Dim reFrm = New ExpansionJointPreviewFrm
        reFrm.m_data = Me.m_data
        ' The preview form receives the shared failure list and this form, so both can be filled
        ' or used after the analysis.
        reFrm.Init(ZFCol, LineColorDic, layerDatas, keyStrs, mReFailList, Me)
        If bn = True Then
            ' The box diagonal becomes a line whose converted graphic yields the DblMbr rectangle
            ' used to limit the analysis.
            Dim boxLine = Autodesk.Revit.DB.Line.CreateBound(PickedBox.Min, PickedBox.Max)
            reFrm.PickedBox = PickedBox
            Dim mbr = CADConvertClass.GetGraphyByGJElem(boxLine).DblMbr
            reFrm.AnalysePickBox(mbr)
        Else
            reFrm.AnalyseZD()
        End If

        AnalogButton.AnalogButton.SetOk()

        ' The preview form is shown modelessly under the handler window. The function itself
        ' returns Nothing.
        reFrm.Show(New PeltaTia.WindowsHandler)

        AnalogButton.AnalogButton.SetOk()
        Return Nothing
    End Function


    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles cbShow.CheckedChanged
        Dim frm = Me
        PubModule.m_RevitHandler.mIObj = frm
        ' Raises CACHESETMODEL again so ChangeModel reapplies layer visibility with the new cbShow
        ' value.
        PubModule.m_RevitHandler.EventRaise(ExternalEventManager.enumEventType.CACHESETMODEL)
    End Sub

    Private Sub ExpansionJointChangeFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        PubModule.m_RevitHandler.mIObj = Me
        ' UI state is cached before CHANGECLOSE is raised.
        PubModule.m_RevitHandler.EventRaise(ExternalEventManager.enumEventType.CACHEUIDATATOSQL)  '缓存数据
        PubModule.m_Handler.EventRaise(FuncIxreVik.EnumButtonType.CHANGECLOSE)
    End Sub

    Private Sub CacheUIDataToSql()
        ' Uses the same "flag/flag/keywords" layout that InitializeData parses, keyed by the form
        ' Name.
        Dim value As String = If(cbShow.Checked, "1", "0")
        value = value + "/" + If(check_show.Checked, "1", "0")
        value = value + "/" + Me.TextEdit1.Text
        Dim t = New Transaction(m_doc, "保存数据集")
        Try
            t.Start()
            m_data.SetPropertyValue(Me.Name, value)
            t.Commit()
        Catch ex As Exception
            t.RollBack()
            MsgBox(ex.StackTrace & ex.Message)
        End Try
    End Sub

    Private Sub TextEdit1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextEdit1.KeyPress
        RebarChange.InputTextDecideClass.InputTextlimited(e, RebarChange.InputTextDecideClass.InputType.ONLYCHAR)

    End Sub

    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
        Dim text = Me.TextEdit1.Text
        ' An emptied box is reset to the default keyword, so the saved state always keeps a third
        ' segment.
        If String.IsNullOrEmpty(text) Then
            MsgBox("关键字不能为空，设为默认值", 64, "错误信息")
            Me.TextEdit1.Text = "缝"
        End If
    End Sub

    Private Sub btn_supplement_Click(sender As Object, e As EventArgs) Handles btn_supplement.Click
        Dim reFrm = New SupplementRecogniFrm
        reFrm.m_data = Me.m_data
        ' Exits without showing the new form when PublicMethod.IsFromOpen returns True for it.
        If PublicMethod.IsFromOpen(reFrm) Then Exit Sub
        reFrm.Init(KeyWords())
        reFrm.Show(New PeltaTia.WindowsHandler)
    End Sub
End Class
