Imports Autodesk.Revit.DB
Imports ComponentProper
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 工程设置 (014 NewFormProj, NewFormProj2, NewGDFormProj) once the licence check has passed: the command sets the
''' module's document and runs ProjectSetting, whose page of calculation settings (CalcSetUserCtrl) shows the
''' properties the project keeps in its data set and writes them back on 确定.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ProjectSettingTests
    ''' <summary>The names the page saves under (and loads from).</summary>
    Friend Shared ReadOnly Names As String() = {
        "砼运输", "砼运距", "外墙面是否满铺钢丝网", "立柱和梁计算方式及结构面计算", "属于砼砌块墙面的砌体材料", "属于砖墙面的砌体材料",
        "挖土机械", "坑槽开挖形式", "土壤类别", "大基坑开挖形式", "混凝土强度等级", "边坡基坑内部工程量计入增量", "计入增量为",
        "基础设施采用放坡时，每坡面", "砼运输(m3)", "脚手架(m)", "其它模板", "砂、石子", "碎石系数", "坡度系数", "放坡到", "施工增加面宽",
        "三类土（接触能）", "三类土", "88定额三类土"}

    Private _doc As Document

    ''' <summary>A project whose property configuration holds the data set (工匠数据集) with the page's names.</summary>
    <SetUp>
    Public Sub OpenProject()
        _doc = Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
        ShippedPropertyClasses(_doc)
        FuncIxreVik.PubModule.doc = _doc
    End Sub

    Private Function Store() As DataSaveInDataStorage
        Return New DataSaveInDataStorage(_doc)
    End Function

    ''' <summary>Runs 工程设置 with the steps done on its window.</summary>
    Private Shared Sub RunProjectSetting(steps As Action(Of ProjectSettingFrm))
        Using window As New ModalFormDriver(Of ProjectSettingFrm)(steps)
            ProjectSettingModule.ProjectSetting()
            If window.Failure IsNot Nothing Then Throw window.Failure
            Assert.That(window.Seen, [Is].True)
        End Using
    End Sub

    <Test>
    Public Sub ShowsTheStoredSettingsAndWritesThePageBack()
        Change(_doc, Sub()
                         Store().SetPropertyValue("挖土机械", "四类土0.5m3")
                         Store().SetPropertyValue("土壤类别", "三类土（接触能）")
                         Store().SetPropertyValue("碎石系数", "0.25")
                     End Sub)

        RunProjectSetting(Sub(f)
                              Dim page = f.CalcSetUserCtrl1
                              Assert.That(page.Cmb挖土机械.SelectedItem, [Is].EqualTo("四类土0.5m3"))
                              ' 中型土 is kept as 三类土（接触能）
                              Assert.That(page.Cmb土壤类别.SelectedItem, [Is].EqualTo("中型土"))
                              Assert.That(page.GridView2.GetRowCellValue(1, page.GridColumn7), [Is].EqualTo("0.25"))
                              page.Cmb坑槽开挖形式.SelectedItem = "人工挖土"
                              f.btnOK.PerformClick()
                          End Sub)

        Assert.That(Store().GetProperValue("坑槽开挖形式"), [Is].EqualTo("人工挖土"))
        Assert.That(Store().GetProperValue("挖土机械"), [Is].EqualTo("四类土0.5m3"))
        Assert.That(Store().GetProperValue("土壤类别"), [Is].EqualTo("三类土（接触能）"))
        ' the grids' rows, under the names that load them
        Assert.That(Store().GetProperValue("碎石系数"), [Is].EqualTo("0.25"))
        Assert.That(Store().GetProperValue("脚手架(m)"), [Is].EqualTo("False,,,False"))
        Assert.That(Store().GetProperValue("三类土（接触能）"), [Is].EqualTo("1.15,95,95,9"))
    End Sub

    ''' <summary>What is typed into the three grids is shown again the next time the settings open.</summary>
    <Test>
    Public Sub TheGridsComeBackAsTheyWereSaved()
        RunProjectSetting(Sub(f)
                              Dim page = f.CalcSetUserCtrl1
                              Dim scaffold As DataGridViewRow = page.DataGridView1.Rows(1)
                              scaffold.Cells(1).Value = True
                              scaffold.Cells(2).Value = "5"
                              scaffold.Cells(3).Value = "1.2"
                              page.GridView2.SetRowCellValue(1, page.GridColumn7, "0.3")
                              page.GridView1.SetRowCellValue(0, page.GridColumn2, "1.3")
                              f.btnOK.PerformClick()
                          End Sub)

        RunProjectSetting(Sub(f)
                              Dim page = f.CalcSetUserCtrl1
                              Dim scaffold As DataGridViewRow = page.DataGridView1.Rows(1)
                              Assert.That({scaffold.Cells(1).Value, scaffold.Cells(2).Value, scaffold.Cells(3).Value, scaffold.Cells(4).Value},
                                          [Is].EqualTo({"True", "5", "1.2", "False"}))
                              Assert.That(page.GridView2.GetRowCellValue(1, page.GridColumn7), [Is].EqualTo("0.3"))
                              Assert.That(page.GridView1.GetRowCellValue(0, page.GridColumn1), [Is].EqualTo("基坑"))
                              Assert.That(page.GridView1.GetRowCellValue(0, page.GridColumn2), [Is].EqualTo("1.3"))
                              f.btnCancel.PerformClick()
                          End Sub)
    End Sub

    ''' <summary>A number typed into one of the page's number boxes is kept when the box is left.</summary>
    <Test>
    Public Sub ANumberTypedIntoABoxIsSaved()
        RunProjectSetting(Sub(f)
                              Dim box = f.CalcSetUserCtrl1.txtbjcs
                              box.Focus()
                              box.Controls.OfType(Of TextBox)().Single().Text = "0.5"
                              f.btnOK.Focus()
                              f.btnOK.PerformClick()
                          End Sub)

        Assert.That(Store().GetProperValue("边坡基坑内部工程量计入增量"), [Is].EqualTo("0.5"))
    End Sub

    ''' <summary>An earthwork cell whose text is deleted is told off and gets back the value it held.</summary>
    <Test>
    Public Sub AnEmptiedEarthworkCellGetsItsValueBack()
        Dim texts As List(Of String) = Nothing
        RunProjectSetting(Sub(f)
                              Dim view = f.CalcSetUserCtrl1.GridView1
                              view.FocusedRowHandle = 0
                              view.FocusedColumn = f.CalcSetUserCtrl1.GridColumn5
                              view.ShowEditor()
                              Using watcher As New MessageBoxWatcher()
                                  ' the 基坑 row's 离结构距离, 9: its one character deleted in the editor's box
                                  view.ActiveEditor.Controls.OfType(Of TextBox)().Single().Text = ""
                                  view.CloseEditor()
                                  f.btnOK.PerformClick()
                                  texts = watcher.Texts
                              End Using
                          End Sub)

        Assert.That(texts, [Is].EqualTo({"不能为空"}))
        Assert.That(Store().GetProperValue("三类土（接触能）"), [Is].EqualTo("1.15,95,95,9"))
    End Sub

    ''' <summary>取消 on a project without a data set leaves none behind.</summary>
    <Test>
    Public Sub CancelWritesNothing()
        RunProjectSetting(Sub(f)
                              f.CalcSetUserCtrl1.Cmb坑槽开挖形式.SelectedItem = "人工挖土"
                              f.btnCancel.PerformClick()
                          End Sub)

        Assert.That(New FilteredElementCollector(_doc).OfClass(GetType(DataStorage)).Count(), [Is].EqualTo(0))
    End Sub
End Class
