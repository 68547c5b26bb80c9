' Re-hosts a railing onto a floor found just above or below it. MoveRailingCmd takes the first
' segment of the railing path and probes up and down from its midpoint with two solids to collect
' intersecting floors. It keeps the floors that can host the railing and picks the one GetFloorZ
' puts highest. It then assigns that floor as host in its own transaction. Problems found while
' searching are written into the caller's CheckResult rather than thrown.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports ComponentFunctionLib
Imports FuncIxreVik
Imports RevitLibIxreVik


Public Class MoveRailing

    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public m_uiapp As Autodesk.Revit.UI.UIApplication

    ''' <summary>
    ''' cr is filled only when no path, no floor or no hostable floor is found. It stays untouched
    ''' on success, on a failed probe solid and on a transaction error.
    ''' </summary>
    Public Sub MoveRailingCmd(ByVal elem As Element, ByRef cr As ComponentFunctionLib.CheckResult)
        ' elem must be a Railing; the implicit conversion throws for any other type.
        Dim rail As Railing = elem
        ' Only the first curve of the path is used for locating floors.
        Dim path As Curve = rail.GetPath.FirstOrDefault()
        If path Is Nothing Then
            cr.FunctionName = ResourceStrings.StringTable.GetString(4288)
            cr.FailReason = ResourceStrings.StringTable.GetString(4288)
            cr.ProcessingMode = ResourceStrings.StringTable.GetString(4308)
            cr.ElemID = elem.Id.ToString()
        Else
            Dim a = path.Clone()
            Dim topP = a.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, 1)))
            ' The upward probe starts at the curve midpoint (normalized parameter 0.5). If no
            ' solid is produced, the method returns without recording anything in cr.
            Dim solid1 = GeometryClass.CreateSolidFormPt(doc, a.Evaluate(0.5, True), 0.5, 4000, New XYZ(0, 0, 1))
            If solid1 Is Nothing Then
                Return
            End If
            Dim eles1 As List(Of Element) = Nothing
            RevitIntersectClass.GetElementByInteserct(doc, GetType(Floor), solid1, eles1)

            ' Same probe pointing down, so floors under the railing are found as well as those
            ' above it.
            Dim solid2 = GeometryClass.CreateSolidFormPt(doc, a.Evaluate(0.5, True), 0.5, 4000, New XYZ(0, 0, -1))
            If solid2 Is Nothing Then
                Return
            End If
            Dim eles2 As List(Of Element) = Nothing
            RevitIntersectClass.GetElementByInteserct(doc, GetType(Floor), solid2, eles2)

            ' Both hit lists are combined. A floor hit by both probes appears twice, which changes
            ' only the ordering work below.
            eles1.AddRange(eles2)
            If eles1.Count = 0 Then
                cr.FunctionName = ResourceStrings.StringTable.GetString(4352)
                cr.FailReason = ResourceStrings.StringTable.GetString(4368)
                cr.ProcessingMode = ResourceStrings.StringTable.GetString(4392)
                cr.ElemID = elem.Id.ToString()
            Else
                Dim canEles As New List(Of Element)
                For Each item In eles1
                    ' Only floors Revit accepts as hosts for this railing remain candidates.
                    If rail.RailingCanBeHostedByElement(item.Id) Then
                        canEles.Add(item)
                    End If
                Next
                If canEles.Count = 0 Then
                    cr.FunctionName = ResourceStrings.StringTable.GetString(4352)
                    cr.FailReason = ResourceStrings.StringTable.GetString(4448)
                    cr.ProcessingMode = ResourceStrings.StringTable.GetString(4476)
                    cr.ElemID = elem.Id.ToString()
                Else
                    Dim hostId As ElementId = Nothing
                    If canEles.Count = 1 Then
                        hostId = canEles.First().Id
                    Else
                        ' Insertion sort by descending mid-height. Each floor goes before the
                        ' first listed floor whose Z is not higher; for Z 3, 7, 5 the list becomes
                        ' [3], [7,3], [7,5,3], so the highest floor is chosen. On equal Z the
                        ' newer floor goes first.
                        Dim ls As New List(Of Element)
                        For Each item In canEles
                            Dim z As Double = GetFloorZ(item)
                            If ls.Count = 0 Then
                                ls.Add(item)
                            Else
                                Dim index As Integer = 0
                                For Each m In ls
                                    Dim temp As Double = GetFloorZ(m)
                                    If z >= temp Then
                                        ls.Insert(index, item)
                                        Exit For
                                    End If
                                    index += 1
                                Next
                                ' index reaches ls.Count only when no insertion happened, i.e. the
                                ' floor is lower than every listed one and is appended.
                                If index = ls.Count Then
                                    ls.Add(item)
                                End If
                            End If
                        Next
                        hostId = ls.First.Id
                    End If
                    Using tran As New Transaction(doc)
                        Try
                            tran.Start(ResourceStrings.StringTable.GetString(4528))
                            ' Any existing host is removed before the new HostId is assigned.
                            If rail.HasHost Then
                                rail.RemoveHost()
                            End If
                            rail.HostId = hostId
                            tran.Commit()
                        Catch ex As Exception
                            ' A failed re-host is rolled back and shown in a message box, not
                            ' reported through cr.
                            tran.RollBack()
                            MsgBox(ex.Message)
                        End Try
                    End Using
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Mid-height of the floor's bounding box in the active view, or of its model bounding box when
    ''' it is not visible there. For example, Min.Z 2.5 and Max.Z
    ''' 3.0 give 2.75.
    ''' </summary>
    Public Function GetFloorZ(ByVal ele As Element) As Double
        ' Every caller passes floors from the Floor-type intersection search, so this cast holds.
        Dim f As Floor = ele
        Dim box = f.BoundingBox(doc.ActiveView)
        If box Is Nothing Then
            box = f.BoundingBox(Nothing)
        End If
        Return (box.Min.Z + box.Max.Z) / 2
    End Function
End Class
