' Three Revit external commands open the rebar report windows. Each Execute first returns
' Cancelled when GJCheckDog is False, then logs the use. It returns early if its window is already
' open, and reads CaclGJCheckDog: 2 turns on study mode and 3 ends the command without a window.
' The window is then shown modelessly, owned by the control behind pub_handle. CalcReportFormClass
' stays subscribed to the report's events, turning double-clicked id lists into a Revit selection
' and answering Ruback with filled-region data. RebarSelCKClass narrows the current selection and
' turns its 构件 and 来源 properties into condition strings that the report window receives.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports System.Windows.Forms
Imports RebarFunc
Imports RebarLib.PubModule
Imports RebarEngine
Imports RevitLib

<Autodesk.Revit.Attributes.TransactionAttribute(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.RegenerationAttribute(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.JournalingAttribute(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class CalcReportFormClass
    Implements Autodesk.Revit.UI.IExternalCommand
    ''' <summary>
    ''' Kept as a field because the event handlers run after Execute has returned, when the form is
    ''' clicked. It must be set before the handlers are attached, as it is here.
    ''' </summary>
    Dim uiDoc As Autodesk.Revit.UI.UIDocument
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' A False check stops the command with Cancelled, before anything is logged or opened.
        If LockClass.WELSAVIOLockClass.GJCheckDog() = False Then Return Autodesk.Revit.UI.Result.Cancelled
        LogTextClass.WriteLogText("软件使用情况：钢筋计量统计")
        Dim doc As Autodesk.Revit.DB.Document = commandData.Application.ActiveUIDocument.Document
        ' This allows only one report window at a time: a second run of the command just returns
        ' Succeeded.
        If RebarPort.NewReport.IsOpen = True Then Return Autodesk.Revit.UI.Result.Succeeded
        uiDoc = commandData.Application.ActiveUIDocument
        Dim AdStudy = False
        ' Value 2 shows the ShowStudy dialog modally before the report and flags the report as
        ' study mode. Value 3 returns Succeeded without opening anything. Any other value opens
        ' the report normally.
        Dim intType = LockClass.WELSAVIOLockClass.CaclGJCheckDog
        If intType = 2 Then
            AdStudy = True
        ElseIf intType = 3 Then
            Return Autodesk.Revit.UI.Result.Succeeded
        End If

        Dim sw As RebarLib.ShowStudy
        If AdStudy = True Then
            sw = New RebarLib.ShowStudy
            sw.ShowDialog()
        End If
        Dim CalForm As New RebarPort.NewReport()
        CalForm.IsStudy = AdStudy
        ' These subscriptions keep this command instance alive with the form. They are what give
        ' the handlers below access to uiDoc.
        AddHandler CalForm.NodeDoubleClick, AddressOf Me.GridView2_DoubleClick
        AddHandler CalForm.Node1DoubleClick, AddressOf Me.BandedGridView1_DoubleClick
        AddHandler CalForm.Ruback, AddressOf Me.GetAreaInfo
        BaseControlLib.ControlHelper.FormTool.SetFormCurrentScreen(CalForm)
        ' Show is modeless, so Execute returns Succeeded while the window stays open and keeps
        ' raising its events.
        CalForm.Show(Control.FromHandle(FuncIxreVik.PubModule.pub_handle))
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

    ''' <summary>
    ''' 构件列表标题双击事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub GridView2_DoubleClick(ByVal sender As Object, ByVal e As EventArgs, ByVal b As Boolean, ByVal fid As String)
        ' fid is a comma-separated list of element ids. A False b or an empty fid clears the
        ' selection instead.
        If b = True AndAlso Not String.IsNullOrWhiteSpace(fid) Then
            '得到选择的钢筋元素
            Dim ids As New List(Of Autodesk.Revit.DB.ElementId)
            For Each k In fid.Split(",").ToList
                ' Blank and non-numeric pieces are skipped. For example, fid "123,,abc,456" yields
                ' the ids 123 and 456.
                If IsNothing(k) OrElse k = "" OrElse Not IsNumeric(k) Then Continue For
                ids.Add(New Autodesk.Revit.DB.ElementId(CInt(k)))
            Next
            If ids.Count = 0 Then
                SetNullSelected()
                Return
            End If

            ' Only the first id is checked for existence and used to centre the view. The whole
            ' list is then selected.
            Dim eFirst = uiDoc.Document.GetElement(ids(0))
            If IsNothing(eFirst) Then
                ' The message box uses the ServiceNotification option, and the selection is reset
                ' so that no stale element stays selected.
                BaseControlLib.MessageHelper.MessageBoxEx.ShowMessageBox("选择的构件不存在，请重新选择！", "提示", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
                SetNullSelected()
                Return
            End If
            RevitClass.CenterInView(uiDoc, eFirst, 5)
            RevitVersionClass.SetSelectElemIds(uiDoc, ids)
        Else
            SetNullSelected()
        End If
    End Sub

    ''' <summary>
    ''' Works the same way as GridView2_DoubleClick, with one difference: a negative rowIndex, such
    ''' as a click on a header, clears the selection before b or fid are looked at.
    ''' </summary>
    Private Sub BandedGridView1_DoubleClick(sender As Object, rowIndex As Integer, dt As DataTable, e As EventArgs, b As Boolean, fid As String)
        If rowIndex < 0 Then
            SetNullSelected()
            Return
        End If
        If b = True Then
            If String.IsNullOrWhiteSpace(fid) Then
                SetNullSelected()
                Return
            End If

            '得到选择的钢筋元素
            Dim ids As New List(Of Autodesk.Revit.DB.ElementId)
            For Each k In fid.Split(",").ToList
                If IsNothing(k) OrElse k = "" OrElse Not IsNumeric(k) Then Continue For
                ids.Add(New Autodesk.Revit.DB.ElementId(CInt(k)))
            Next
            If ids.Count = 0 Then
                SetNullSelected()
                Return
            End If

            Dim eFirst = uiDoc.Document.GetElement(ids(0))
            If IsNothing(eFirst) Then
                BaseControlLib.MessageHelper.MessageBoxEx.ShowMessageBox("选择的构件不存在，请重新选择！", "提示", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
                SetNullSelected()
                Return
            End If
            RevitClass.CenterInView(uiDoc, eFirst, 5)
            RevitVersionClass.SetSelectElemIds(uiDoc, ids)
        Else
            SetNullSelected()
        End If
    End Sub

    ''' <summary>
    ''' Passes a list holding only id -1, Revit's invalid element id, to SetSelectElemIds. Both
    ''' double-click handlers use this whenever there is nothing valid to select.
    ''' </summary>
    Private Sub SetNullSelected()
        Dim ids As New List(Of Autodesk.Revit.DB.ElementId)
        ids.Add(New Autodesk.Revit.DB.ElementId(-1))
        RevitLib.RevitVersionClass.SetSelectElemIds(uiDoc, ids)
    End Sub

    ''' <summary>
    ''' Answers the form's Ruback event. Reoib is handed back as a Dictionary keyed by filled-region
    ''' id, and each value holds the area, 构件, 来源 and level elevation as strings, in that order.
    ''' </summary>
    Private Sub GetAreaInfo(cmd As RebarPort.Class1.EReportCmd, ByRef Reoib As Object)

        Dim Regions As List(Of Element) = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.FilledRegion)).WhereElementIsNotElementType().ToElements().ToList
        Dim dic As New Dictionary(Of String, List(Of String))
        Dim ListLevels As New List(Of CalLevel)
        Dim gcPh As New List(Of String) '过滤重复的梁平
        ListLevels = RebarEngine.PubModule.CalDoc.LevelMgr.GetLevels

        For Each ite In Regions
            Dim m_Sum = ""
            ' If no parameter is named 面积, m_Sum stays empty and the region is still listed.
            For Each para As Parameter In ite.Parameters
                If para.Definition.Name = "面积" Then
                    ' Revit reports area in square feet, and 304.8 mm per foot squared divided by
                    ' 1,000,000 gives square metres. For example, 10 ft² becomes 0.9290304.
                    m_Sum = CDbl(para.AsDouble * 304.8 * 304.8 / 1000000) '合计结果
                End If
            Next
            Dim gc = RevitDBOClass.GetProperValue(ite, FuncIxreVik.PubModule.doc, "构件")
            ' Regions without a 构件 value are left out of the result entirely.
            If IsNothing(gc) Or gc = "" Then
                Continue For
            End If
            Dim gcId = RevitDBOClass.GetProperValue(ite, FuncIxreVik.PubModule.doc, "来源")
            Dim Level = ""
            Dim floor = RevitFloorClass.GetElemFloorLevel(FuncIxreVik.PubModule.doc, ite)
            ' Elevation is in feet, so multiplying by 304.8 gives millimetres. For example, 3 ft
            ' becomes 914.4.
            Level = CDbl(floor.Elevation * 304.8)

            Dim list As New List(Of String)
            list.Add(m_Sum)
            list.Add(gc)
            list.Add(gcId)
            list.Add(Level)
            ' A region whose area, 构件, 来源 and level all repeat an earlier region's is a duplicate
            ' and is skipped.
            If gcPh.Contains(String.Join("|", list)) Then
                Continue For
            End If
            gcPh.Add(String.Join("|", list))
            ' The key is the region's element id. Ids are unique within the document, so Add
            ' cannot meet a duplicate key.
            dic.Add(ite.Id.ToString, list)

        Next

        Reoib = dic
    End Sub

End Class

'----------------------------------------------------------------------------------------------------------------------
<Autodesk.Revit.Attributes.TransactionAttribute(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.JournalingAttribute(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
<Autodesk.Revit.Attributes.RegenerationAttribute(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
Public Class ImcomingMaterialReport
    Implements Autodesk.Revit.UI.IExternalCommand
    ''' <summary>
    ''' Follows the same checks and study-mode handling as CalcReportFormClass.Execute. It attaches
    ''' no event handlers and does not pass the study flag to the form.
    ''' </summary>
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        If LockClass.WELSAVIOLockClass.GJCheckDog() = False Then Return Autodesk.Revit.UI.Result.Cancelled
        LogTextClass.WriteLogText("软件使用情况：进料要求")
        Dim doc As Autodesk.Revit.DB.Document = commandData.Application.ActiveUIDocument.Document
        If IncomingMaterialsReport.IsOpen = True Then Return Autodesk.Revit.UI.Result.Succeeded
        Dim AdStudy = False
        Dim intType = LockClass.WELSAVIOLockClass.CaclGJCheckDog
        If intType = 2 Then
            AdStudy = True
        ElseIf intType = 3 Then
            Return Autodesk.Revit.UI.Result.Succeeded
        End If

        Dim sw As RebarLib.ShowStudy
        If AdStudy = True Then
            sw = New RebarLib.ShowStudy
            sw.ShowDialog()
        End If
        Dim CalForm As New IncomingMaterialsReport()
        BaseControlLib.ControlHelper.FormTool.SetFormCurrentScreen(CalForm)
        CalForm.Show(Control.FromHandle(FuncIxreVik.PubModule.pub_handle))
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function


End Class


'----------------------------------------------------------------------------------------------------------------------
<Autodesk.Revit.Attributes.TransactionAttribute(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.JournalingAttribute(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
<Autodesk.Revit.Attributes.RegenerationAttribute(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
Public Class RebarSelCKClass
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        If LockClass.WELSAVIOLockClass.GJCheckDog() = False Then Return Autodesk.Revit.UI.Result.Cancelled
        LogTextClass.WriteLogText("软件使用情况：选中构件统计")

        Dim doc As Autodesk.Revit.DB.Document = commandData.Application.ActiveUIDocument.Document
        ' IsSelectOpen guards the selection-based report separately from the full report's IsOpen
        ' flag.
        If RebarPort.NewReport.IsSelectOpen = True Then Return Autodesk.Revit.UI.Result.Succeeded

        '判断有没有选择构件
        Dim elemList As List(Of Autodesk.Revit.DB.Element) = RevitVersionClass.GetSelectElems(commandData.Application.ActiveUIDocument)
        ' An empty selection is reported to the user and returns Failed. Only this case returns
        ' Failed.
        If elemList Is Nothing OrElse elemList.Count = 0 Then
            MsgBox("尚未选择钢筋工程构件")
            Return Autodesk.Revit.UI.Result.Failed
        End If
        Dim elemListC As New List(Of Autodesk.Revit.DB.Element)
        For Each elemC As Autodesk.Revit.DB.Element In elemList
            ' Only elements passing IsGJElement reach the condition builders. If none pass,
            ' GetSqlStr finds no ids, and the command returns Succeeded without a window.
            If FilterElementClass.IsGJElement(elemC) Then
                elemListC.Add(elemC)
            End If
        Next
        elemList = elemListC
        Dim AdStudy = False
        Dim intType = LockClass.WELSAVIOLockClass.CaclGJCheckDog
        If intType = 2 Then
            AdStudy = True
        ElseIf intType = 3 Then
            Return Autodesk.Revit.UI.Result.Succeeded
        End If

        '打开功能窗口
        Dim CalForm As New RebarPort.NewReport()
        CalForm.IsStudy = AdStudy
        ' IsAreaSelect marks the window as limited to the selection. Its rows are restricted by
        ' ConditionStr and NodeManualCalSql.
        CalForm.IsAreaSelect = True

        '获取sql
        Dim sqlStr = ""
        ' A False result, meaning no ids were gathered, ends the command before the form is shown.
        If GetSqlStr(elemList, sqlStr) = False Then Return Autodesk.Revit.UI.Result.Succeeded
        CalForm.ConditionStr = sqlStr


        Dim sqlStr2 = ""
        If GetJDSqlStr(elemList, sqlStr2) = False Then Return Autodesk.Revit.UI.Result.Succeeded
        CalForm.NodeManualCalSql = sqlStr2

        BaseControlLib.ControlHelper.FormTool.SetFormCurrentScreen(CalForm)
        CalForm.Show(Control.FromHandle(FuncIxreVik.PubModule.pub_handle))

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
    ''' <summary>
    ''' 打断并创建接头
    ''' </summary>
    ''' <param name="commandData"></param>
    ''' <remarks></remarks>
    Private Sub ExecBreakRebarToJoint(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData)
        ' Non-Rebar elements in the selection are skipped. The TryCast then always succeeds,
        ' because the type was already checked.
        Dim elemList As List(Of Element) = RevitVersionClass.GetSelectElems(commandData.Application.ActiveUIDocument)
        Dim rebarList As New List(Of Rebar)
        For Each elem As element In elemList
            If TypeOf elem Is Autodesk.Revit.DB.Structure.Rebar = False Then Continue For
            rebarList.Add(TryCast(elem, Autodesk.Revit.DB.Structure.Rebar))
        Next

        Dim jointMgr As New RebarJointManager()

        For Each rebarElem In rebarList
            ' Each selected rebar is passed to RebarJointManager.BreakRebarToCreateJoint, one at a
            ' time, in selection order.
            jointMgr.BreakRebarToCreateJoint(rebarElem)
        Next
    End Sub

    ''' <summary>
    ''' 获取选择的构件的钢筋选择器
    ''' </summary>
    ''' <param name="listHost"></param>
    ''' <param name="whereStr"></param>
    ''' <remarks></remarks>
    Private Function GetSqlStr(ByVal listHost As List(Of Element), Optional ByRef whereStr As String = "") As Boolean
        ' 构件 values may separate ids with either commas or semicolons.
        Dim splitCharAry As Char() = {","c, ";"c}
        Dim strIds As String = ""
        For i As Integer = 0 To listHost.Count - 1
            ' This is an exact match on whole quoted ids among those gathered so far.
            If ("," + strIds).Contains(",'" + listHost(i).Id.ToString + "',") Then
                Continue For
            End If
            Dim m_tch As String = RevitDBOClass.GetPropertyValue(listHost(i), "构件", RebarFunc.PubModule.m_doc)
            Dim m_lsgjgc_1 As String = RevitDBOClass.GetPropertyValue(listHost(i), "来源", RebarFunc.PubModule.m_doc)
            ' The loop continues only for elements that are not Rebar and have a non-empty 来源. Any
            ' Rebar, and any element without 来源, is skipped.
            If Not (TypeOf listHost(i) Is Autodesk.Revit.DB.Structure.Rebar = False AndAlso m_lsgjgc_1 <> "") OrElse IsNothing(m_lsgjgc_1) Then '添加内容单独的水平钢筋选择
                Continue For
            End If
            If String.IsNullOrWhiteSpace(m_tch) Then
                ' With no 构件 value, the element's own id, quoted, stands for it.
                m_tch = "'" + listHost(i).Id.ToString + "'"
            Else
                Dim m_tch_1 As String = Nothing
                ' Duplicates are removed and only numeric pieces are kept, each quoted. For
                ' example, "101;102,101,x" becomes "'101','102'".
                Dim list = m_tch.Split(splitCharAry).Distinct.ToList
                For j As Integer = 0 To list.Count - 1
                    If IsNothing(list(j)) OrElse list(j) = "" OrElse Not IsNumeric(list(j)) Then Continue For
                    m_tch_1 += "'" + list(j) + "',"
                Next
                m_tch = If(IsNothing(m_tch_1), Nothing, m_tch_1.TrimEnd(","))
            End If
            If Not IsNothing(m_tch) Then
                m_tch = m_tch.TrimEnd(",")
            End If
            ' A 构件 value with no numeric id adds nothing.
            If IsNothing(m_tch) Then Continue For

            strIds += m_tch + ","
        Next
        If Not IsNothing(strIds) Then
            strIds = strIds.TrimEnd(",")
        End If
        If IsNothing(strIds) OrElse strIds = "" Then Return False
        ' The result has the form " where 构件 in ('101','102','57');", ready for the form's
        ' ConditionStr.
        whereStr = " where 构件 in (" + strIds + ");"
        Return True
    End Function

    ''' <summary>
    ''' 获取选择的构件的结点钢筋选择器
    ''' </summary>
    ''' <param name="listHost"></param>
    ''' <remarks></remarks>
    Private Function GetJDSqlStr(ByVal listHost As List(Of Element), ByRef dgRebarSelSql As String) As Boolean
        Dim m_tch As String = ""
        Dim m_lc_id As String = ""
        For i As Integer = 0 To listHost.Count - 1
            ' Elements without a 来源 value add nothing to either list.
            Dim GJMark As String = RevitDBOClass.GetPropertyValue(listHost(i), "来源", FuncIxreVik.PubModule.doc)
            If GJMark = "" Then Continue For

            Dim levelElem As Level = RevitFloorClass.GetElemFloorLevel(FuncIxreVik.PubModule.doc, listHost(i))
            Dim gcName As String = RevitDBOClass.GetPropertyValue(levelElem, "工程名称", FuncIxreVik.PubModule.doc)
            ' Single quotes are doubled as SQL escaping, and each quoted value is added only once.
            If Not String.IsNullOrEmpty(GJMark) AndAlso GJMark <> "" AndAlso Not m_tch.Contains(",'" + GJMark.Replace("'", "''") + "',") Then
                m_tch += ",'" + GJMark.Replace("'", "''") + "',"
            End If
            If Not IsNothing(gcName) AndAlso gcName <> "" Then
                ' Each non-empty 工程名称 of the element's level adds an "or 构件 like" clause that
                ' matches the name anywhere in the text.
                m_lc_id += " or 构件 like '%" + gcName.Replace("'", "''") + "%'"
            End If
            ' Each level id is added once, quoted.
            If Not IsNothing(levelElem) AndAlso levelElem.IsValidObject AndAlso Not m_lc_id.Contains(",'" + levelElem.Id.ToString + "',") Then
                m_lc_id += ",'" + levelElem.Id.ToString + "',"
            End If

        Next
        If m_tch.Length > 0 Then
            m_tch = m_tch.TrimEnd(",")
        Else
            ' When no 来源 was gathered, "#" takes the place of the value list. The same holds for
            ' m_lc_id below.
            m_tch = "#"
        End If
        If m_lc_id.Length > 0 Then
            m_lc_id = m_lc_id.TrimEnd(",")
        Else
            m_lc_id = "#"
        End If
        dgRebarSelSql = "where 构件 in (" + m_tch + ")" + m_lc_id + ");"
        If String.IsNullOrEmpty(dgRebarSelSql) Then
            Return False
        Else
            Return True
        End If
    End Function

End Class
