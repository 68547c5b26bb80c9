' Lets the user pick one CAD import instance in the active view, checks that it belongs to the
' view's floor level, hands it to a caller-supplied callback, and then hides every other import
' instance in that view. Init must run before ChangeModel, because ChangeModel relies on the
' stored command data for picking and on the stored callback for the go-ahead.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports FuncIxreVik
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik

Public Class HideImprotCADForm
    Implements FuncIxreVik.IModelChangeUpdata
    Private commandData As ExternalCommandData
    Private mElem As Element
    ''' <summary>
    ''' Callback supplied through Init; a False return stops ChangeModel before anything is hidden.
    ''' </summary>
    Private InitF As InitForm
    Public Sub Init(commandData As ExternalCommandData, intform As InitForm)
        Me.commandData = commandData
        InitF = intform
    End Sub
    Private Sub HideImprotCADForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        '用户新版本有默认的【构件显隐】，用户旧版本没有，则默认为【显示隐藏的图元】，提示语：请选择需要转化的图纸，其他图纸将进行隐藏,隐藏的图纸可在'{0}'中进行操作。(老版)
        Dim strDllPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\"
        strDllPath &= "CPTCalc.dll"
        Dim strTemp = "请选择需要转化的图纸，其他图纸将进行隐藏,隐藏的图纸可在'{0}'中进行操作。"

        If IO.File.Exists(strDllPath) = True Then
            Label1.Text = String.Format(strTemp, "构件显隐")
        Else
            Label1.Text = String.Format(strTemp, "显示隐藏的图元")
        End If
    End Sub

    Private Sub btnSure_Click(sender As Object, e As EventArgs) Handles btnSure.Click
        m_RevitHandler.EventRaise(Nothing)
        Me.DialogResult = DialogResult.OK
    End Sub

    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        mElem = Nothing
NextSelect:
        Try
            Dim elemRef As Autodesk.Revit.DB.Reference
            ' Cancelling the pick throws, which the Catch below swallows, so cancelling ends the
            ' loop quietly.
            elemRef = commandData.Application.ActiveUIDocument.Selection.PickObject(ObjectType.Element, "请选择需要转换的CAD图纸")
            mElem = m_doc.GetElement(elemRef)
            If mElem Is Nothing Then
                GoTo NextSelect
            End If
            If TypeOf mElem Is ImportInstance = False Then
                TaskDialog.Show("提示", "您选择的不是CAD图纸")
                GoTo NextSelect
            Else
                ' A valid import was picked; throwing leaves the Try through the empty Catch with
                ' mElem kept.
                Throw New Exception
            End If
        Catch ex As Exception
            '退出取消
        End Try
        ' After a cancel, mElem may be null or the last rejected element, so it is checked again.
        If Not TypeOf mElem Is ImportInstance Then
            Exit Sub
        End If

        Dim level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        ' An element whose level id is -1 has no level and skips this check, but it must still
        ' pass the floor check below.
        If mElem.LevelId.IntegerValue <> -1 AndAlso mElem.LevelId <> level.Id Then
            TaskDialog.Show("提示", "请在正确的楼层进行转化")
            Exit Sub
        End If

        Dim elemFloorLeveL = RevitFloorClass.GetElemFloorLevel(m_doc, mElem)
        If elemFloorLeveL.Id <> level.Id Then
            TaskDialog.Show("提示", "请在正确的楼层进行转化")
            Exit Sub
        End If

        If InitF(mElem) = False Then
            Exit Sub
        End If

        Dim eleFilter = New Autodesk.Revit.DB.FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfClass(GetType(ImportInstance))
        Dim eles = eleFilter.ToElements()
        Dim hideEles As New List(Of Element)
        For Each ele In eles
            If ele.Id <> mElem.Id Then
                hideEles.Add(ele)
            End If
        Next
        ' Hiding changes the model, so it must run inside a started and committed transaction.
        Dim tran As New Transaction(m_doc, "CSS")
        tran.Start()
        RevitCPUClass.HideElems(m_doc, hideEles)
        tran.Commit()
        Me.Close()
    End Sub
    Private Sub InitTableForm(importCad As ImportInstance)

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
        Me.DialogResult = DialogResult.No
    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click

    End Sub
    Public Delegate Function InitForm(ByRef importCad As ImportInstance) As Boolean
End Class
