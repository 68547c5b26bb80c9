Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Windows
Imports NUnit.Framework

''' <summary>
''' 017's 选项卡显示 (CardShowHideCmd, no licence check): the window lists the ribbon's named tabs with their
''' visibility; 确定 puts them back in the order and with the ticks the user set, at the first named tab's place.
''' </summary>
<TestFixture>
Public Class CardShowHideTests
    Private _form As ComPropertyLib.CardShoeHideForm
    Private _saved As List(Of RibbonTab)

    <SetUp>
    Public Sub MakeRibbon()
        _saved = ComponentManager.Ribbon.Tabs.ToList()
        ComponentManager.Ribbon.Tabs.Clear()
        ' a tab without a name (the host's own) keeps its place and is not listed
        For Each name In {Nothing, "建模", "算量", "钢筋", "报表"}
            ComponentManager.Ribbon.Tabs.Add(New RibbonTab With {.Name = name})
        Next
    End Sub

    <TearDown>
    Public Sub Restore()
        If _form IsNot Nothing AndAlso Not _form.IsDisposed Then _form.Close()
        ComponentManager.Ribbon.Tabs.Clear()
        For Each t In _saved
            ComponentManager.Ribbon.Tabs.Add(t)
        Next
    End Sub

    Private Sub Run()
        Dim data As New ExternalCommandData(New UIApplication(New Application("2019")))
        Assert.That(New ComPropertyLib.CardShowHideCmd().Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
        _form = OpenFormsNow().OfType(Of ComPropertyLib.CardShoeHideForm)().Single()
    End Sub

    Private ReadOnly Property List As CheckedListBox
        Get
            Return DirectCast(_form.Controls.Find("clbCardList", True).Single(), CheckedListBox)
        End Get
    End Property

    Private Sub Click(button As String)
        DirectCast(_form.Controls.Find(button, True).Single(), Button).PerformClick()
    End Sub

    Private Function Names() As String()
        Return ComponentManager.Ribbon.Tabs.Select(Function(t) t.Name).ToArray()
    End Function

    <Test>
    Public Sub HidesAndMovesTabsOnTheRibbon()
        Run()
        Assert.That(List.Items.Cast(Of String)(), [Is].EqualTo({"建模", "算量", "钢筋", "报表"}))
        List.SetItemChecked(1, False)        ' 算量 hidden
        List.SelectedIndex = 3               ' 报表 to the top
        Click("btnTop")
        Click("btnOk")
        Assert.That(Names(), [Is].EqualTo({Nothing, "报表", "建模", "算量", "钢筋"}))
        Assert.That(ComponentManager.Ribbon.Tabs.Select(Function(t) t.IsVisible), [Is].EqualTo({True, True, True, False, True}))
        Assert.That(_form.IsDisposed, [Is].True)
    End Sub

    <Test>
    Public Sub UpDownAndBottomKeepTicksAndStopAtTheEnds()
        Run()
        List.SetItemChecked(0, False)
        List.SelectedIndex = 0
        Click("btnUp")                       ' first row: no move
        Click("btnDown")                     ' 建模 below 算量, its tick kept
        Assert.That(List.Items.Cast(Of String)(), [Is].EqualTo({"算量", "建模", "钢筋", "报表"}))
        Assert.That(List.GetItemChecked(1), [Is].False)
        Assert.That(List.SelectedIndex, [Is].EqualTo(1))
        Click("btnBot")
        Assert.That(List.Items.Cast(Of String)(), [Is].EqualTo({"算量", "钢筋", "报表", "建模"}))
        List.SelectedIndex = 3
        Click("btnDown")                     ' last row: no move
        Click("btnUp")
        Assert.That(List.Items.Cast(Of String)(), [Is].EqualTo({"算量", "钢筋", "建模", "报表"}))
        Click("btnOk")
        Assert.That(Names(), [Is].EqualTo({Nothing, "算量", "钢筋", "建模", "报表"}))
        Assert.That(ComponentManager.Ribbon.Tabs(3).IsVisible, [Is].False)
    End Sub

    <Test>
    Public Sub CancelLeavesTheRibbonAndASecondStartOpensNoSecondWindow()
        Run()
        Run()                                ' the open window is found by name: no second one
        List.SetItemChecked(0, False)
        List.SelectedIndex = 2
        Click("btnTop")
        Click("btnCancle")
        Assert.That(Names(), [Is].EqualTo({Nothing, "建模", "算量", "钢筋", "报表"}))
        Assert.That(ComponentManager.Ribbon.Tabs.All(Function(t) t.IsVisible), [Is].True)
    End Sub
End Class
