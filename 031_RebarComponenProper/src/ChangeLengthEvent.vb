' Handles an external event that Revit runs in its API context, doing one of four actions chosen
' by ChangeLengthClass.ChooseStyle against the shared ChangeLengthClass.form. The actions are:
' gather non-rebar elements grouped by name into the form's combo box; gather rebars into the
' form's grid; evaluate the grid's formulas and write the results into rebar parameters; or select
' ChangeLengthClass.ShowRebarIds. m_CommandData must be assigned before the event is raised,
' because Execute reads the document and selection from it rather than from its app argument.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports BC = VELMERIX.My.Resources.BC
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Structure
Imports System.Windows.Documents
Imports System.Windows.Controls
Imports RebarEngine
Imports System.Windows.Media
Imports System.Windows
Imports RebarComponenProper.RebarTypeGJ
Public Class ChangeLengthEvent
    Implements IExternalEventHandler
    ' ReSharper disable once MemberCanBePrivate.Global
    Public Shared m_CommandData As ExternalCommandData

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim doc = m_CommandData.Application.ActiveUIDocument.Document
        Dim form = ChangeLengthClass.form
        Dim ChooseStyle = ChangeLengthClass.ChooseStyle
        ' Any ChooseStyle value other than the four cases falls through and does nothing.
        Select Case ChooseStyle
            Case BC.s100
                Dim RebarFilter As New NotRebarSelectFilter()
                ' The current selection is used as is, without RebarFilter, and the user is asked
                ' to pick only when nothing is preselected; preselected rebars are dropped later
                ' in the loop.
                Dim Ids As List(Of ElementId) = m_CommandData.Application.ActiveUIDocument.Selection.GetElementIds
                If Ids.Count = 0 Then
                    Try
                        Dim Res = m_CommandData.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, RebarFilter, "请选择构件,非钢筋")
                        For Each item In Res
                            Ids.Add(item.ElementId)
                        Next
                    Catch ex As Exception
                        ' PickObjects throws when the user cancels, which ends Execute without
                        ' touching the form.
                        Return
                    End Try
                End If
                ' Groups ids by element Name, e.g. three hosts named "A", "A", "B" give {"A":
                ' [id1, id2], "B": [id3]}.
                Dim NameDic As New Dictionary(Of String, List(Of ElementId))
                For Each Id In Ids
                    Dim ele = doc.GetElement(Id)
                    If TypeOf (ele) Is Rebar Then Continue For
                    If NameDic.ContainsKey(ele.Name) Then
                        NameDic(ele.Name).Add(ele.Id)
                    Else
                        Dim IdList As New List(Of ElementId)
                        IdList.Add(ele.Id)
                        NameDic.Add(ele.Name, IdList)
                    End If
                Next
                ' The dictionary is assigned even when empty, but the combo box is rebuilt only
                ' when at least one name exists, with the first key shown.
                form.ElementIdDic = NameDic
                If NameDic.Count > 0 Then
                    form.ComboBoxEdit1.Properties.Items.Clear()
                    form.ComboBoxEdit1.Text = ""
                    For Each name In NameDic.Keys
                        form.ComboBoxEdit1.Properties.Items.Add(name)
                    Next
                    form.ComboBoxEdit1.Text = NameDic.Keys.First()
                End If
            Case BC.s101
                '选择钢筋
                Dim ShowRebarIds As New List(Of ElementId)
                Dim RebarFilter As New RebarSelectFilter()
                ' Here the preselection is narrowed to Rebar elements, and picking happens only
                ' when none are found.
                Dim Ids As List(Of ElementId) = m_CommandData.Application.ActiveUIDocument.Selection.GetElementIds
                For Each id In Ids
                    Dim ele = doc.GetElement(id)
                    If TypeOf (ele) Is Rebar Then
                        ShowRebarIds.Add(id)
                    End If
                Next
                If ShowRebarIds.Count = 0 Then
                    Try
                        Dim Res = m_CommandData.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, RebarFilter, "请选择钢筋")
                        For Each item In Res
                            ShowRebarIds.Add(item.ElementId)
                        Next
                    Catch ex As Exception
                        Return
                    End Try
                End If
                form.ComboBoxEdit1.Properties.Items.Clear()
                form.ComboBoxEdit1.Text = ""
                form.LoadGridControl_GJBH(ShowRebarIds)
            Case BC.s102
                ' Caches host data per host-and-bar-type key for the whole run, so several rebars
                ' sharing a host and type compute it once.
                Dim CalcResultDic As New Dictionary(Of String, GJAndHostInfo)
                ' All parameter edits go into one transaction, opened and committed through the
                ' NewCustomRebarClass helpers.
                Dim T = New Transaction(doc, "输入公式,修改钢筋尺寸")
                ' Counts only rebars processed to the end without an exception.
                Dim Count = 0
                Call NewCustomRebarClass.TransactionStart(T)
                For Each currentRebar As Rebar In ChangeLengthClass.ListChangeRebar
                    Try
                        Dim centercuves As List(Of Curve) = RevitLib.RevitVersionClass.GetCenterlineCurves(currentRebar, False, True, True, MultiplanarOption.IncludeAllMultiplanarCurves, 0)
                        Dim RType As RebarBarType = CType(doc.GetElement(currentRebar.GetTypeId()), RebarBarType) '获取钢筋对应的类型
                        Dim ele = doc.GetElement(currentRebar.GetHostId()) '获取钢筋宿主

                        ' LastDic is recreated for every rebar, so the check below is false each
                        ' time and the grid formulas are evaluated again per rebar; only
                        ' CalcResultDic persists across rebars.
                        Dim LastDic = New Dictionary(Of String, Dictionary(Of String, String))

                        Dim GJValueDic = New Dictionary(Of String, String)
                        Dim ChangeLType = New GJAndHostInfo
                        ' The key joins the host id and the bar type name, e.g. host 12345 with
                        ' type "T12" gives "12345_T12".
                        Dim key = ele.Id.IntegerValue.ToString() & "_" & RType.Name
                        If LastDic.ContainsKey(key) Then
                            GJValueDic = LastDic(key)
                        Else
                            GJValueDic = New Dictionary(Of String, String)
                            If CalcResultDic.ContainsKey(key) Then
                                ChangeLType = CalcResultDic(key)
                            Else
                                ChangeLType = New GJAndHostInfo
                                Dim conName = RevitLib.RevitDBOClass.GetPropertyValue(ele, "厚度参数", doc)
                                Dim elelevel = RevitLib.RevitFloorClass.GetElemFloorLevel(doc, ele)
                                ' Z extents come from the host's model bounding box, each corner
                                ' offset by the box transform origin.
                                ChangeLType.HostMax = (ele.BoundingBox(Nothing).Max + ele.BoundingBox(Nothing).Transform.Origin).Z
                                ChangeLType.HostMin = (ele.BoundingBox(Nothing).Min + ele.BoundingBox(Nothing).Transform.Origin).Z
                                Dim pCElem = RebarFunc.DB.CElementCreate.CreateCInstance(doc, ele, elelevel)
                                ChangeLType.pCElem = pCElem
                                ' Reads the value string of this built-in parameter, strips "mm"
                                ' and parses it as an integer; a string that does not parse throws
                                ' and skips this rebar.
                                ChangeLType.ZJ = CInt(currentRebar.Parameter(CType(-1017000, BuiltInParameter)).AsValueString.Replace("mm", ""))
                                ChangeLType.LB = TransformRebarClass.GetRebarLB(doc, currentRebar, RType)
                                CalcResultDic.Add(key, ChangeLType)
                            End If
                            ' Binds the three named formula variables to Hn, ZJ and the host
                            ' CElement's GetBhc value.
                            Dim datamap = New RebarEngine.JssMapData(New String() {"@钢筋起始数值", "@钢筋结束数值", "@钢筋保护层"}, New Object() {ChangeLType.Hn, ChangeLType.ZJ, CType(ChangeLType.pCElem, RebarFunc.DB.CElement).GetBhc}, False)
                            ' Each grid row holds a parameter name in column 0 and a formula in
                            ' column 1; a blank formula yields "". A repeated name makes Add
                            ' throw, which skips the rebar.
                            For i = 0 To form.GridView2.RowCount - 1
                                Dim row As DataRow = form.GridView2.GetDataRow(i) '列表
                                Dim JsLeft As String = CStr(row(1))          '计算公式
                                Dim CalcResValue = ""
                                If Not String.IsNullOrWhiteSpace(JsLeft) Then
                                    CalcResValue = CStr(ChangeLengthClass.GetCalcValue(JsLeft, datamap, ChangeLType, ChangeLengthClass.prjParam))
                                End If
                                GJValueDic.Add(CStr(row(0)), CalcResValue)

                            Next
                            LastDic.Add(key, GJValueDic)
                        End If
                        '遍历字典 看看能不能找到参数
                        For Each item In GJValueDic
                            ' Empty results are skipped, and each value is written to every rebar
                            ' parameter whose definition name matches, after conversion by
                            ' CovertToYC. A non-numeric value makes CDbl throw, so the rest of
                            ' this rebar is skipped.
                            If item.Value = "" Then Continue For
                            For Each para As Parameter In currentRebar.Parameters
                                If para.Definition.Name = item.Key Then
                                    para.Set(GraphicsMathLib.Unit.CovertToYC(CDbl(item.Value)))
                                End If
                            Next
                        Next
                        Count += 1
                    Catch ex As Exception

                    End Try
                Next
                ' The transaction is committed even when no rebar was counted.
                Call NewCustomRebarClass.TransactionCommit(T)

                ' When no rebar completed, both grids on the form are cleared after the message.
                If Count = 0 Then
                    MsgBox("选中的钢筋都没有设置钢筋规则!",, "提示")
                    form.GridControl_GJBH.DataSource = Nothing
                    form.GridControl_CCCS.DataSource = Nothing
                End If

            Case BC.s103
                ' Makes the stored rebar ids the active Revit selection.
                m_CommandData.Application.ActiveUIDocument.Selection.SetElementIds(ChangeLengthClass.ShowRebarIds)
        End Select
    End Sub

    Public Function GetName() As String _
        Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        ' This name is what Revit reports for this external event.
        Return "External Event Example"
    End Function
End Class
