' Deletes floor tile elements picked by the user, grouped by type prefix, in a repeated pick loop.
' The TileDelete form is shown beside the loop. Each pass groups the picked "DZ" elements by name
' prefix. One group is deleted at once; several groups open the FloorTIleDel dialog so the user
' can choose which groups to delete. The loop repeats until a pick returns no references.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitDevHelper
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class FloorTilesDeleteClass
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim doc As Document = uiDoc.Document
        Dim uiapp As UIApplication = uiDoc.Application
        ExterEventHandler.Register()
        Dim fl As New TileDelete
        Dim isDone As Boolean = False
        Dim WinHandle As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        If PlanDrawPublicClass.IsFromOpen(fl) Then
        Else
            ' Starting at 1 makes the loop run at least once; it stops when a pass picks nothing.
            Dim count = 1
            fl.Show(Control.FromHandle(WinHandle))
            Dim refl As New List(Of Reference)
            While Not count < 1
                refl = New List(Of Reference)
                Try
                    ' Cancelling the pick throws, the exception is swallowed, refl stays empty,
                    ' count becomes 0, and the loop ends after this pass.
                    refl = uiDoc.Selection.PickObjects(ObjectType.Element, "请选择需要区域")
                Catch ex As Exception
                End Try

                count = refl.Count
                Dim dic As New Dictionary(Of String, List(Of Element))

                For Each re In refl
                    Dim ele = doc.GetElement(re.ElementId)
                    ' Only elements whose name contains "DZ" and a hyphen are grouped. The key is the first
                    ' two hyphen-separated parts, e.g. "DZ-600-1" gives "DZ-600".
                    If ele.Name.Contains("DZ") AndAlso ele.Name.Contains("-") Then
                        Dim typeeleName As String = ele.Name.Split("-"c)(0) & "-" & ele.Name.Split("-"c)(1)
                        If Not dic.ContainsKey(typeeleName) Then
                            dic.Add(typeeleName, New List(Of Element))
                        End If
                        dic(typeeleName).Add(ele)
                    End If
                Next
                ' A fresh transaction is created each pass and is started only if something will
                ' be deleted.
                Dim ts As New Transaction(doc, "delete")
                ' When the selection holds only one prefix group, for example only "DZ-600" tiles,
                ' they are deleted with no prompt.
                If dic.Count = 1 Then


                    ts.Start()
                    doc.Delete(dic.Values(0).Select(Function(e) e.Id).ToList)
                    ts.Commit()
                ElseIf dic.Count > 1 Then
                    Dim fd As New FloorTIleDel
                    Dim da As New List(Of DeleTileClass)
                    For Each str As String In dic.Keys
                        ' Each dialog row starts checked and shows the group key and its element
                        ' count as text.
                        Dim dat As New DeleTileClass(True, str, CStr(dic.Item(str).Count))
                        da.Add(dat)
                    Next
                    fd.datasource = da
                    fd.ShowDialog()
                    ' Cancelling the dialog deletes nothing for this pass, but the pick loop
                    ' continues.
                    If fd.DialogResult = DialogResult.OK Then
                        Dim resultList = New List(Of DeleTileClass)
                        resultList = fd.datasource
                        ts.Start()
                        For Each de In resultList
                            If de._SelectB = True Then
                                ' _FloorTileStyle carries the group key back, so it must match a
                                ' key in dic.
                                doc.Delete(dic.Item(de._FloorTileStyle).Select(Function(e) e.Id).ToList)

                            End If
                        Next

                        ts.Commit()
                    End If
                End If
            End While

        End If
        Return Result.Succeeded
    End Function
End Class
