' Opens the component report window in its Revit mode and links its events back to the model.
' Execute checks the lock, returns early if a report is already open, and can run an extraction
' preview first if the user agrees. It then shows the window modelessly, so the handlers run
' later. The two double-click handlers read a comma-separated id string, centre the view on the
' first element and select every parsed id. The Ruback event fills its ByRef argument from
' GetAreaInfo. The handlers depend on the uiDoc field, which Execute sets.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BaseControlLib

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class CalcRevitReportFormClass
    Implements IExternalCommand

    ''' <summary>
    ''' Set by Execute and read later by both double-click handlers and SetNullSelected; it stays
    ''' Nothing when Execute returns at the lock check or the already-open check.
    ''' </summary>
    Public uiDoc As UIDocument

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim result As Result = Result.Succeeded
        ' A failed lock check ends the command as Failed before anything is logged or shown.
        If Not LockClass.WELSAVIOLockClass.GJCheckDog() Then
            Return Result.Failed
        End If
        LogTextClass.WriteLogText("Revit提量")
        ' When a report window is already open, the command returns Succeeded without making a
        ' second one.
        If RebarPort.NewReport.IsOpen Then
            Return result
        End If
        uiDoc = commandData.Application.ActiveUIDocument
        ' Answering No only skips the extraction preview; the report window is still built and
        ' shown below.
        If MsgBox("检测到模型可能会非常大，等待时间可能会较长，是否继续读取？", MsgBoxStyle.YesNo, "命令提示") = MsgBoxResult.Yes Then
            ' The preview works on RebarFunc.PubModule's document and application, not on the
            ' uiDoc captured just above.
            Dim menberVerfy As RebarLib.MenberVerfy = New RebarLib.MenberVerfy(RebarFunc.PubModule.m_doc)
            menberVerfy.doc = RebarFunc.PubModule.m_doc
            menberVerfy.app = RebarFunc.PubModule.m_app
            menberVerfy.ReportPreviewOfRevitExtraction()
            System.Threading.Thread.Sleep(100)
        End If
        Dim reportForm As RebarPort.NewReport = New RebarPort.NewReport()
        ' The report window raises these events later; each one runs against the uiDoc stored
        ' above.
        AddHandler reportForm.NodeDoubleClick, AddressOf GridView2_DoubleClick
        AddHandler reportForm.Node1DoubleClick, AddressOf BandedGridView1_DoubleClick
        ' Ruback passes a ByRef object that GetAreaInfo replaces with its dictionary.
        AddHandler reportForm.Ruback, AddressOf GetAreaInfo
        reportForm.isRevitReport = True
        reportForm.Text = "Revit构件信息"
        ' SetFormCurrentScreen takes a base Form, so the report is passed through a Form variable
        ' and cast back afterwards.
        Dim frm As System.Windows.Forms.Form = reportForm
        ControlHelper.FormTool.SetFormCurrentScreen(frm)
        reportForm = CType(frm, RebarPort.NewReport)
        ' Show is modeless and owned by the control for pub_handle, so Execute returns Succeeded
        ' while the window stays open.
        reportForm.Show(System.Windows.Forms.Control.FromHandle(FuncIxreVik.PubModule.pub_handle))
        Return result
    End Function

    ''' <summary>
    ''' For each filled region, keyed by its id, builds a list: area in square metres, 構件編码
    ''' value, 洞口后缀 value, and level elevation in millimetres. Regions without a 构件编码 value, and
    ''' repeats of an earlier region's four values, are left out.
    ''' </summary>
    Private Sub GetAreaInfo(cmd As RebarPort.Class1.EReportCmd, ByRef Reoib As Object)
        ' The filled regions come from FuncIxreVik.PubModule.doc, not from uiDoc.
        Dim list As List(Of Element) = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType(FilledRegion)).WhereElementIsNotElementType().ToElements().ToList()
        Dim dictionary As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))()
        Dim list2 As List(Of RebarEngine.CalLevel) = New List(Of RebarEngine.CalLevel)()
        Dim list3 As List(Of String) = New List(Of String)()
        list2 = RebarEngine.PubModule.CalDoc.LevelMgr.GetLevels()
        For Each item As Element In list
            Dim text As String = ""
            For Each param As Parameter In item.Parameters
                If param.Definition.Name = "面积" Then
                    ' AsDouble gives square feet, and each foot is 304.8 mm, so 10 sq ft gives 10
                    ' × 92903.04 / 1,000,000 = 0.9290304 m². If no parameter has this name, text
                    ' stays "". If several match, the last one wins.
                    text = CStr(param.AsDouble() * 304.8 * 304.8 / 1000000.0)
                End If
            Next
            Dim properValue As String = RevitLib.RevitDBOClass.GetProperValue(item, FuncIxreVik.PubModule.doc, "构件编码")
            If properValue Is Nothing Or properValue = "" Then
                Continue For
            End If
            Dim text2 As String = RevitLib.RevitDBOClass.GetProperValue(item, FuncIxreVik.PubModule.doc, "洞口后缀")
            Dim s As String = ""
            Dim elemFloorLevel As Level = RevitLib.RevitFloorClass.GetElemFloorLevel(FuncIxreVik.PubModule.doc, item)
            ' Elevation is in feet; 3 ft × 304.8 gives "914.4" millimetres.
            s = CStr(elemFloorLevel.Elevation * 304.8)
            Dim list4 As List(Of String) = New List(Of String)()
            list4.Add(text)
            list4.Add(properValue)
            list4.Add(text2)
            list4.Add(s)
            ' A region whose area, code, suffix and level all repeat an earlier region's is a
            ' duplicate and is skipped.
            If list3.Contains(String.Join("|", list4)) Then
                Continue For
            End If
            list3.Add(String.Join("|", list4))
            ' Each entry is keyed by the region's element id string, so the first region of a
            ' duplicate group is the one kept.
            dictionary.Add(item.Id.ToString(), list4)
        Next
        ' The caller receives a Dictionary(Of String, List(Of String)) and must cast the object
        ' back to that type.
        Reoib = dictionary
    End Sub

    ''' <summary>
    ''' When b is False or fid is blank, the selection is cleared. fid is a comma-separated id list:
    ''' "123,x,456" gives ids 123 and 456, and non-numeric parts are dropped. Only the first id is
    ''' looked up and centred at 5.0, but all parsed ids are selected.
    ''' </summary>
    Private Sub GridView2_DoubleClick(sender As Object, e As EventArgs, b As Boolean, fid As String)
        Dim doc As Document = uiDoc.Document
        If Not b OrElse String.IsNullOrWhiteSpace(fid) Then
            SetNullSelected()
            Return
        End If
        Dim list As List(Of ElementId) = New List(Of ElementId)()
        For Each item2 As String In fid.Split(New Char() {","c}).ToList()
            If item2 IsNot Nothing AndAlso item2 <> "" AndAlso IsNumeric(item2) Then
                Dim item As String = item2
                list.Add(New ElementId(CInt(item)))
            End If
        Next
        If list.Count = 0 Then
            SetNullSelected()
            Return
        End If
        Dim elem As Element = doc.GetElement(list(0))
        If elem Is Nothing Then
            ' If the first id has no element in the document, the user sees a message and the
            ' selection is cleared.
            BaseControlLib.MessageHelper.MessageBoxEx.ShowMessageBox("未找到选择当前行所在位置", "命令提示", "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.None, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.ServiceNotification)
            SetNullSelected()
        Else
            RevitLib.RevitClass.CenterInView(uiDoc, elem, 5.0)
            RevitLib.RevitVersionClass.SetSelectElemIds(uiDoc, list)
        End If
    End Sub

    ''' <summary>
    ''' Behaves like GridView2_DoubleClick, except that a negative rowIndex, meaning no data row,
    ''' clears the selection first.
    ''' </summary>
    Private Sub BandedGridView1_DoubleClick(sender As Object, rowIndex As Integer, dt As DataTable, e As EventArgs, b As Boolean, fid As String)
        Dim doc As Document = uiDoc.Document
        If rowIndex < 0 Then
            SetNullSelected()
            Return
        End If
        If Not b OrElse String.IsNullOrWhiteSpace(fid) Then
            SetNullSelected()
            Return
        End If
        Dim list As List(Of ElementId) = New List(Of ElementId)()
        For Each item2 As String In fid.Split(New Char() {","c}).ToList()
            If item2 IsNot Nothing AndAlso item2 <> "" AndAlso IsNumeric(item2) Then
                Dim item As String = item2
                list.Add(New ElementId(CInt(item)))
            End If
        Next
        If list.Count = 0 Then
            SetNullSelected()
            Return
        End If
        Dim elem As Element = doc.GetElement(list(0))
        If elem Is Nothing Then
            BaseControlLib.MessageHelper.MessageBoxEx.ShowMessageBox("未找到选择当前行所在位置", "命令提示", "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.None, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.ServiceNotification)
            SetNullSelected()
        Else
            RevitLib.RevitClass.CenterInView(uiDoc, elem, 5.0)
            RevitLib.RevitVersionClass.SetSelectElemIds(uiDoc, list)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the selection with a list holding only ElementId -1, the invalid id; every no-match
    ''' path in the handlers ends here.
    ''' </summary>
    Private Sub SetNullSelected()
        Dim list As List(Of ElementId) = New List(Of ElementId)()
        list.Add(New ElementId(-1))
        RevitLib.RevitVersionClass.SetSelectElemIds(uiDoc, list)
    End Sub
End Class
