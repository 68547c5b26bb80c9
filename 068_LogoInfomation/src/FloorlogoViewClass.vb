' Floor plan tagging command: after the lock check, a TagSelectLevelFrm dialog picks levels and
' every floor in the document is grouped by its level. Each chosen level that has floors is passed
' to CalcNewVt as one batch of references, with a label built from the level name. A message
' appears when none of the chosen levels holds a floor.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports System.Collections.Generic
Imports System.Linq
Imports LockClass
<Transaction(TransactionMode.Manual)> _
    <Regeneration(RegenerationOption.Manual)> _
    <Journaling(JournalingMode.NoCommandData)> _
    Public Class FloorlogoViewClass
        Implements IExternalCommand
        Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
            '程序加密锁
#Region "程序加密锁"
            If WELSAVIOLockClass.GJCheckDog = False Then
                Return Result.Failed
            End If
#End Region
            Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument     ' 当前文档
            Dim doc As Document = commandData.Application.ActiveUIDocument.Document    ' 项目文程
            '板筋号
            Dim rebarCategoryList As List(Of Integer) = New List(Of Integer)
            rebarCategoryList.Add(BuiltInCategory.OST_Floors.GetHashCode())
            Dim TagName As String = ""

            Dim frm As New TagSelectLevelFrm
            frm.doc = doc
            frm.uiDoc = commandData.Application.ActiveUIDocument
            frm.DrawingType = DrawingViewType.板图
            frm.DrawingName = "板平面图"
            ' Cancelling the level dialog ends the command as Succeeded with nothing created.
            If frm.ShowDialog() = DialogResult.Cancel Then
                Return Result.Succeeded
            End If

            Dim floorList As List(Of Element) = New List(Of Element)
            Dim levelElementList As Dictionary(Of ElementId, List(Of Element)) = New Dictionary(Of ElementId, List(Of Element))
            For Each Ca As Integer In rebarCategoryList
                ' Each category id is turned back into an ElementId so the collector gathers every
                ' floor in the document, not just those in the active view.
                floorList.AddRange(New FilteredElementCollector(doc).OfCategoryId(New ElementId(Ca)).ToElements())
            Next
            ' Floors whose level GetElemLevel cannot find are skipped and never reach any batch;
            ' each level id gets its list the first time one of its floors is seen.
            For I As Integer = 0 To floorList.Count - 1
                Dim Item As Element = floorList(I)
                Dim level As Level = RevitLib.RevitFloorClass.GetElemLevel(doc, Item)
                If level Is Nothing Then
                    Continue For
                End If
                If levelElementList.ContainsKey(level.Id) = False Then
                    levelElementList.Add(level.Id, New List(Of Element)())
                End If
                levelElementList(level.Id).Add(Item)
            Next
            Dim activeView As View = Nothing
            Dim selCount As Integer = 0
            activeView = uiDoc.ActiveView
            Dim logoVi As New logoViewClass
            Dim floorReflist As New List(Of Reference)
            ' Levels absent from the grouping are skipped, so floorReflist keeps the last batch
            ' built; any level in the grouping always has at least one floor.
            For Each levelIdItem As ElementId In frm.SelectLevelList
                If Not levelElementList.ContainsKey(levelIdItem) Then
                    selCount += 1
                    Continue For
                End If

                floorReflist = New List(Of Reference)
                For Each item As Element In levelElementList(levelIdItem).ToList()
                    floorReflist.Add(New Reference(item))
                Next
                TagName = doc.GetElement(levelIdItem).Name & " 板平法标注图"

                ' The sixth CalcNewVt argument is the inverse of frm.iscreatetag; for a level
                ' named "F2" the label is "F2 板平法标注图" in both branches.
                If frm.iscreatetag = True Then
                    logoVi.CalcNewVt(doc, uiDoc, floorReflist, TagName, "板", False, levelIdItem)
                Else
                    logoVi.CalcNewVt(doc, uiDoc, floorReflist, TagName, "板", True, levelIdItem)
                End If

            Next
            ' floorReflist is only replaced for levels that have floors, so it is empty here just
            ' when no chosen level had any floor, including when no level was chosen.
            If floorReflist.Count = 0 Then
                MsgBox("选择的标高不存在楼板实体。", MsgBoxStyle.OkOnly, "提示")
            End If


            Return Result.Succeeded
        End Function


    End Class
