' Lets the user pick model elements in Revit and turns them into assembly instances, either one
' assembly per element or one assembly for the whole pick, depending on the radio button. Clicking
' OK hands ExecuteCreate to RevitDevHelper.ExterEventHandler.Raise. ExecuteCreate reads the prefix
' and mode into the shared AssemblyInstanceBLL through RefreshConfig. It then creates the
' assemblies and commits, renames them with the BLL, and has the BLL create views. It then calls
' itself again, so picking repeats until an exception ends it.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection

Public Class AssemblyInstanceForm
    Dim doc As Document
    Dim uiDoc As UIDocument
    Dim bll As AssemblyInstanceBLL

    Public Class NoSelectFilter
        Implements ISelectionFilter

        ''' <summary>
        ''' Rejects assembly instances and any element whose AssemblyInstanceId is set and valid, so
        ''' only elements not yet in an assembly can be picked.
        ''' </summary>
        Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
            If TypeOf elem Is AssemblyInstance Then
                Return False
            ElseIf Not elem.AssemblyInstanceId Is Nothing AndAlso Not elem.AssemblyInstanceId = ElementId.InvalidElementId Then
                Return False
            End If
            Return True
        End Function

        Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
            Return True
        End Function
    End Class

    Public Sub New(assemBll As AssemblyInstanceBLL)
        InitializeComponent()
        bll = assemBll
        doc = bll.doc
        uiDoc = bll.uiDoc
    End Sub

    Private Sub AssemblyInstanceForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    Public Sub ExecuteCreate()
        Try
            Dim noSelectFilter As NoSelectFilter = New NoSelectFilter()
            ' When the user cancels the pick, the Revit API throws an OperationCanceledException,
            ' which the outer empty Catch absorbs; this is what ends the repeated picking.
            Dim selRefList As IList(Of Reference) = uiDoc.Selection.PickObjects(ObjectType.Element, noSelectFilter, "选择构件以生成部件")

            If Not selRefList Is Nothing AndAlso selRefList.Count > 0 Then
                Using trans As Transaction = New Transaction(doc)
                    trans.Start("create assemblyInstance")
                    RefreshConfig()

                    Dim selList As List(Of Element) = New List(Of Element)

                    For Each ref As Reference In selRefList
                        Dim selElement As Element = doc.GetElement(ref)
                        If TypeOf selElement Is AssemblyInstance Then
                            Continue For
                        End If
                        selList.Add(selElement)
                    Next

                    ' The starting number is read before any new instance exists, then passed to
                    ' RenameInstances as the base for numbering under the current prefix.
                    Dim initNumbers As Integer = bll.GetMaxNumber(bll.Prefix)
                    Dim instanceList As List(Of AssemblyInstance) = New List(Of AssemblyInstance)

                    If bll.IsSingleMode Then
                        ' Elements come back as XYZ-keyed pairs, and assemblies are created in
                        ' that order, so the order decides the numbering.
                        Dim elementList = bll.OrderElements(selList)

                        For Each element As KeyValuePair(Of XYZ, Element) In elementList
                            Try
                                ' Each assembly holds one element and takes that element's
                                ' category; an element that fails is skipped without a message.
                                Dim newAssemInstance As AssemblyInstance = AssemblyInstance.Create(doc, {element.Value.Id}, element.Value.Category.Id)
                                instanceList.Add(newAssemInstance)
                            Catch ex As Exception

                            End Try
                        Next
                        ' Creation is committed on its own, and the same Transaction object is
                        ' restarted for renaming and view creation.
                        trans.Commit()
                        trans.Start("rename and view")
                        bll.RenameInstances(instanceList, bll.Prefix, initNumbers)
                    Else
                        Dim idList = selList.Select(Function(e) e.Id).ToList()

                        Try
                            ' The combined assembly takes its category from the first selected
                            ' element.
                            Dim newAssemInstance As AssemblyInstance = AssemblyInstance.Create(doc, idList, selList(0).Category.Id)
                            instanceList.Add(newAssemInstance)
                        Catch ex As Exception
                            MessageBox.Show("组合部件生成失败，请检查是否存在无法生成部件的构件!", "提示")
                            ' Leaving here disposes the started transaction without a commit, so
                            ' Revit rolls back the failed creation.
                            Return
                        End Try

                        trans.Commit()
                        trans.Start("rename and view")
                        bll.RenameInstances(instanceList, bll.Prefix, initNumbers)
                    End If

                    bll.CreateViews(instanceList)

                    trans.Commit()
                End Using
            Else
                MessageBox.Show("未选中构件")
            End If

            ' Calling itself restarts picking after every pass, including the empty-selection
            ' message.
            ExecuteCreate()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RefreshConfig()
        ' An empty prefix is replaced with a default, which is also written back into the text
        ' box.
        If String.IsNullOrEmpty(txtPrefix.Text) Then
            txtPrefix.Text = "部件"
        End If
        bll.Prefix = txtPrefix.Text
        bll.IsSingleMode = IIf(rdoSingle.Checked, True, False)
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        RevitDevHelper.RevitData.SendEscToRevit()

        RevitDevHelper.ExterEventHandler.Raise(Function(uiapp As UIApplication)
            ExecuteCreate()
            Return Nothing
        End Function)

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        RevitDevHelper.RevitData.SendEscToRevit()
        Me.Close()
    End Sub

    Private Sub AssemblyInstanceForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        RevitDevHelper.RevitData.SendEscToRevit()
    End Sub
End Class
