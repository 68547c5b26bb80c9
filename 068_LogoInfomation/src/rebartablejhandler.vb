' Runs rebar-table edits and view actions on Revit's API thread when the paired external event is
' raised, with the mode chosen by enumDwg. Modes 0 and 1 write a style into the 注释 parameter of
' rebar found through getBhList, and re-key the shared dictionaries to match. Mode 4 reloads the
' grid of RebarTableFrm through GetDataByFloor, and modes 5 and 6 hide or unhide elementlist in
' the active view. Callers set the public fields for the chosen mode before raising the event.
' Because getBhList is Shared, its keys reflect every earlier edit made by any instance.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports RevitLib
Imports RevitExtension

Imports BaseControlLib

Public Class rebartablejhandler
    Implements IExternalEventHandler
    Public isChange As Integer
    ''' <summary>
    ''' Each key is a comma-separated string mapped to the rebar ids carrying it. Its first field is
    ''' the number matched against listOfBh or newGrid.REbarID, and its third field is the style.
    ''' Keys therefore need at least three fields.
    ''' </summary>
    Public Shared getBhList As New List(Of Dictionary(Of String, List(Of ElementId)))
    Public newInfo As Dictionary(Of String, List(Of String))
    Public newGrid As RebarDataClass
    Public listOfBh As New List(Of String)
    Public newGridList As List(Of RebarDataClass)
    Public elementlist As New List(Of Autodesk.Revit.DB.ElementId)
    Public Tablename As String
    Public setnewStyle As String
    Public uidoc As UIDocument
    Public enumDwg As Integer

    Public getStyeList As New Dictionary(Of String, List(Of String))
    Public floorInfo As String = ""
    Public oneStyle As String = ""
    Public titleList As New List(Of String)
    Public RebarTableFrm As rebartablej

    ''' <summary>
    ''' Any enumDwg value other than 0, 1, 4, 5 or 6 does nothing. The transaction created here is
    ''' reused by modes 0, 5 and 6, while mode 1 replaces it.
    ''' </summary>
    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute

        Dim doc As Document = app.ActiveUIDocument.Document
        Dim ts As New Transaction(doc, "Eventhingq")
        Dim count As Integer = 0
        ' Mode 0 sets setnewStyle on every rebar whose number is in listOfBh, committing one
        ' transaction per rebar. A failure rolls back the current rebar's transaction and
        ' rethrows, so rebar handled earlier stay changed.
        If enumDwg = 0 Then
            Dim matchedBh As New HashSet(Of String)
            For j As Integer = 0 To getBhList.Count - 1
                Dim gtoList = getBhList(j).Keys.ToList
                For n As Integer = 0 To gtoList.Count - 1
                    ' Keys are copied into gtoList first because the dictionary is modified inside
                    ' the loop. The snapshot also keeps a newly added key from being visited again
                    ' in the same pass.
                    Dim getList As List(Of String) = gtoList(n).Split(",").ToList
                    Dim getBh As String = getList(0)
                    For m As Integer = 0 To listOfBh.Count - 1
                        If getBh = listOfBh(m) Then
                            Dim elementlist As List(Of ElementId) = getBhList(j).Item(gtoList(n))
                            For c As Integer = 0 To elementlist.Count - 1
                                Dim el As Rebar = doc.GetElement(elementlist(c))
                                Try
                                    ts.Start()
                                    If el.GetParameters("注释").Count > 0 Then
                                        el.GetParameters("注释")(0).Set(setnewStyle)
                                    End If
                                    ts.Commit()
                                Catch
                                    If ts.GetStatus() = TransactionStatus.Started Then
                                        ts.RollBack()
                                    End If
                                    Throw
                                End Try
                            Next
                            ' Re-keying moves the ids under the new style. For key "B1,x,old" and
                            ' style "new", the ids go under "B1,x,new", merged into that entry if
                            ' it already exists.
                            getBhList(j).Remove(gtoList(n))
                            getList(2) = setnewStyle
                            Dim newTest As String = String.Join(",", getList)
                            If getBhList(j).ContainsKey(newTest) Then
                                getBhList(j).Item(newTest).AddRange(elementlist)
                            Else
                                getBhList(j).Add(newTest, elementlist)
                            End If
                            count += 1
                            matchedBh.Add(getBh)
                        End If
                    Next
                Next
                ' Checked after each dictionary. Once the match count reaches the number of
                ' requested numbers and every requested number has been matched, later
                ' dictionaries are skipped.
                If count = listOfBh.Count AndAlso matchedBh.SetEquals(listOfBh) Then
                    Exit For
                End If
            Next
            MsgBox("修改成功", vbOKOnly, "提示")
        ElseIf enumDwg = 1 Then
            ' Mode 1 applies the style of the single row in newGrid to rebar with that row's
            ' number. It runs in one transaction, so a failure rolls back every change and shows
            ' the error text instead of rethrowing.
            Dim newGridClass As RebarDataClass = newGrid
            Dim styleName = newGridClass.RebarStyle
            Dim newBh = newGridClass.REbarID

            ts = New Transaction(doc, "Eventhing")
            Try
                ts.Start()
                For j As Integer = 0 To getBhList.Count - 1
                    Dim gtoList = getBhList(j).Keys.ToList
                    For n As Integer = 0 To gtoList.Count - 1
                        Dim getList As List(Of String) = gtoList(n).Split(",").ToList
                        Dim getBh As String = getList(0)
                        If getBh = newBh Then
                            Dim elementlist As List(Of ElementId) = getBhList(j).Item(gtoList(n))
                            For c As Integer = 0 To elementlist.Count - 1
                                Dim el As Rebar = doc.GetElement(elementlist(c))
                                If el.GetParameters("注释").Count > 0 Then
                                    el.GetParameters("注释")(0).Set(styleName)
                                End If
                            Next
                            getBhList(j).Remove(gtoList(n))
                            getList(2) = styleName
                            Dim newTest As String = String.Join(",", getList)
                            If getBhList(j).ContainsKey(newTest) Then
                                getBhList(j).Item(newTest).AddRange(elementlist)
                            Else
                                getBhList(j).Add(newTest, elementlist)
                            End If
                            count += 1
                        End If
                    Next
                    ' Further dictionaries are skipped once the running total of matched keys is
                    ' exactly 1. While nothing has matched, count stays 0 and the next dictionary
                    ' is searched.
                    If count = 1 Then
                        Exit For
                    End If
                Next
                ts.Commit()
                MsgBox("修改成功", vbOKOnly, "提示")
            Catch ex As Exception
                ts.RollBack()
                MsgBox(ex.Message, vbOKOnly, "提示")
            End Try
        ElseIf enumDwg = 4 Then

            ' Mode 4 reads the chosen levels, type and lookup maps from RebarTableFrm, so that
            ' form must be assigned and filled before the event is raised. The same list is also
            ' kept in listDataForExcel.
            Dim newlist As List(Of RebarDataClass) = GetDataByFloor.GetDataByFloorAndTypej(Me.RebarTableFrm.getLevelName, Me.RebarTableFrm.getTypeName, doc, Me.RebarTableFrm.newhostAndElem, Me.RebarTableFrm.newselectForm, Me.RebarTableFrm.newhostAndElem1)
            Me.RebarTableFrm.GridControl2.DataSource = newlist
            Me.RebarTableFrm.listDataForExcel = newlist
            Me.RebarTableFrm.GridControl2.RefreshDataSource()
            Dim hjStr As Double = 0
            ' Each row's Hjzl is rounded to three places before summing, and the total is rounded
            ' again. For example, 0.1236 and 2.0004 become 0.124 and 2.000, giving 2.124.
            For Each hjw As RebarDataClass In newlist
                hjStr += Math.Round(hjw.Hjzl, 3, MidpointRounding.AwayFromZero)
            Next
            Me.RebarTableFrm.Label3.Text = Math.Round(hjStr, 3, MidpointRounding.AwayFromZero)

        ElseIf enumDwg = 5 Then
            '隐藏
            ts.Start()
            ' Modes 5 and 6 act on the uidoc and elementlist fields rather than the app argument,
            ' so both must be set beforehand. The view change is made inside a transaction.
            uidoc.ActiveView.HideElements(elementlist)
            uidoc.RefreshActiveView()
            ts.Commit()
        ElseIf enumDwg = 6 Then
            '恢复
            ts.Start()
            uidoc.ActiveView.UnhideElements(elementlist)
            uidoc.RefreshActiveView()
            ts.Commit()

        End If
    End Sub

    ''' <summary>
    ''' Identifies the handler to Revit; the returned text does not affect which mode Execute runs.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function


End Class
