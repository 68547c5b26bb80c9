Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CPTCalc
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 058 图纸构件错误率报告 (ErrorReportCmd): what the command runs once its CheckDog has passed (the session's document
''' and command data in PubModule, then its window ErrorReport), on the error list that the calculation leaves beside
''' the add-in (发生错误的构件.txt: the failed ids on its first line, then one line a failure).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ErrorReportTests
    Private Const OldGuid As String = "d1f2e3d4-0000-0000-0000-000000000058"
    Private Const NewGuid As String = "d1f2e3d4-0000-0000-0000-000000000059"
    Private Shared ReadOnly ListFile As String = Path.Combine(Path.GetDirectoryName(GetType(ErrorReport).Assembly.Location), "发生错误的构件.txt")

    ''' <summary>The session as ErrorReportCmd leaves it (document and command data in PubModule), with the error list failures; the window is not shown yet.</summary>
    Private Shared Function NewReport(doc As Document, failures As String) As ErrorReport
        RevitDBOClass.NewInitProPerties(doc, PropertyFile("墙", OldGuid, NewGuid, "构件类型", "类名"))
        File.WriteAllText(ListFile, failures, Text.Encoding.Default)
        Dim ui As New UIApplication(doc.Application)
        PubModule.m_doc = doc
        PubModule.m_commandData = New ExternalCommandData(ui)
        PubModule.m_uiApp = ui
        Return New ErrorReport()
    End Function

    <Test>
    Public Sub TheReportCountsEachFailedElementOnceAndLocatesAListedOne()
        Dim doc As Document = Open(
            <Model version="2019">
                <Schema guid=<%= OldGuid %> name="CXProperty"><Field name="数据集合" container="Map" key="System.String" type="System.String"/></Schema>
                <Level id="2" name="F1" elevation="0"/>
                <ViewPlan id="21" name="一层平面" level="2"/>
                <WallType id="3" name="200" width="200"/>
                <Wall id="5" type="3" baseLevel="2" height="3000"><Line from="0,0,0" to="4000,0,0"/>
                    <Entity schema=<%= OldGuid %>><Item field="数据集合" key="构件类型">墙</Item><Item field="数据集合" key="类名">墙</Item></Entity></Wall>
                <Wall id="6" type="3" baseLevel="2" height="3000"><Line from="0,2000,0" to="4000,2000,0"/></Wall>
                <Wall id="7" type="3" baseLevel="2" height="3000"><Line from="0,4000,0" to="4000,4000,0"/></Wall>
            </Model>)
        ' wall 6 has no class name, so its id on the first line is not counted; wall 7 fails twice
        Dim report As ErrorReport = NewReport(doc, "5" & vbTab & "6" & vbCrLf & "构件Id:7 墙计算不成功" & vbCrLf & "构件Id：7 墙扣减不成功" & vbCrLf)
        Try
            report.Show()
            Assert.That(report.Text, [Is].EqualTo("图纸构件错误率: 2个异常构件"))
            Dim lines As ListBox = report.listErrElem
            Assert.That(lines.Items.Cast(Of String)(),
                        [Is].EqualTo({"构件错误如下：", "类名：200 构件ID：5", "构件Id:7 墙计算不成功", "构件Id：7 墙扣减不成功"}))

            lines.SelectedIndex = 3
            GetType(Control).GetMethod("OnMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(
                lines, {New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)})
            Assert.That(PubModule.m_uiApp.ActiveUIDocument.Selection.GetElementIds().Select(Function(i) i.IntegerValue), [Is].EqualTo({7}))
        Finally
            report.Close()
            File.Delete(ListFile)
        End Try
    End Sub

    <Test>
    Public Sub AnIdOfTheFirstLineThatFailsAgainAndALineWithoutAnIdAddNoCount()
        Dim doc As Document = Open(
            <Model version="2019">
                <Schema guid=<%= OldGuid %> name="CXProperty"><Field name="数据集合" container="Map" key="System.String" type="System.String"/></Schema>
                <Level id="2" name="F1" elevation="0"/>
                <WallType id="3" name="200" width="200"/>
                <Wall id="5" type="3" baseLevel="2" height="3000"><Line from="0,0,0" to="4000,0,0"/>
                    <Entity schema=<%= OldGuid %>><Item field="数据集合" key="构件类型">墙</Item><Item field="数据集合" key="类名">墙</Item></Entity></Wall>
            </Model>)
        Dim report As ErrorReport = NewReport(doc, "5" & vbCrLf & "构件Id:5 墙计算不成功" & vbCrLf & "墙扣减不成功" & vbCrLf)
        Try
            report.Show()
            Assert.That(report.Text, [Is].EqualTo("图纸构件错误率: 1个异常构件"))
        Finally
            report.Close()
            File.Delete(ListFile)
        End Try
    End Sub
End Class
