' Joins the geometry of Revit elements level by level, for pairs of element kinds the user picks.
' CutEventHandler runs as an external event: for each level in lv it collects the elements of each
' pair's first kind on that level, finds elements of the second kind whose bounding boxes meet
' theirs, and joins each touching pair. Everything runs in one transaction, so any error that
' reaches the outer catch rolls back all levels. Progress goes through the module-level Pro object
' that Execute replaces each run.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitDevHelper
Imports RevitGeometryLib
Imports RevitLibIxreVik

''' <summary>
''' One join rule: elements of the formerCut kind, found by level, are joined with elements of the
''' latterCut kind that lie in their boxes, and the former element is passed first to
''' JoinTwoElement.
''' </summary>
Public Class CutClass
    Public formerCut As String
    Public latterCut As String
End Class
''' <summary>
''' doc, lv and col must be set before the external event is raised, because Execute reads them but
''' never fills them.
''' </summary>
Public Class CutEventHandler
    Implements IExternalEventHandler
    Public doc As Document
    Public lv As New List(Of Level)
    Public col As New List(Of CutClass)
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute

        Dim dicAll As New Dictionary(Of String, List(Of ElementId))

        ' The transaction wraps every level's joins, so a failure that reaches the outer catch
        ' undoes joins already made on earlier levels too.
        Dim tran As New Transaction(doc, "cut")
        Pro = New ProgressClass2
        Pro.frm.ProClass = Pro
        Pro.StartProgress("开始生成，请稍等...")
        Try
            tran.Start()
            ' Called right after Start, so it is in place before the first join is made.
            RevitDevHelper.FailureProcessor.NoShowErrorOrWarning(tran, doc)

            '计算数据

            Dim n As Integer = 1
            ' Level progress is 100 * n / lv.Count; with 4 levels, the third shows 75.
            For Each lvs In lv
                ' A new cache for each level, so element lists are never reused across levels.
                Dim dic As New Dictionary(Of String, List(Of ElementId))
                Pro.SetProgress("当前楼层:" & lvs.Name, 100 * n / lv.Count)
                Dim i As Integer = 1
                ' Each first-kind name is looked up once per level; a later pair with the same
                ' formerCut reuses the cached list.
                For Each cc In col
                    Dim llc As New List(Of ElementId)
                    If dic.ContainsKey(cc.formerCut) Then
                        llc = dic(cc.formerCut)
                    Else
                        llc = GetElebyName(cc.formerCut, lvs, doc)
                        dic.Add(cc.formerCut, llc)
                    End If
                Next

                ' Counts the elements the loop below will visit, as the denominator for element
                ' progress. If two pairs share formerCut "梁" and that list holds 5 ids, count1
                ' gets 10, matching the 10 visits.
                Dim count1 As Integer = 0
                For Each cc In dic
                    For Each y In col
                        If y.formerCut = cc.Key Then
                            count1 = count1 + cc.Value.Count
                        End If
                    Next
                Next

                ' dic always holds cc.formerCut here, because the loop above added a key for every
                ' pair in col.
                For Each cc In col
                    Dim llc As New List(Of ElementId)
                    llc = dic(cc.formerCut)
                    For Each lcl In llc
                        Dim pEle As Element = doc.GetElement(lcl)
                        Dim boxXyz = RevitLibIxreVik.RevitIntersectClass.GetElementBoundingBoxXYZ(pEle)
                        ' Elements with no bounding box are skipped and do not advance i.
                        If boxXyz Is Nothing Then
                            Continue For
                        Else
                            Dim lct As New List(Of ElementId)
                            lct.AddRange(GetListName(cc.latterCut, boxXyz))
                            If lct.Count > 0 Then
                                Pro.SetProgressCPT("正在连接" & pEle.Name & ",构件ID：" & lcl.ToString, 100 * i / count1)
                            End If
                            i = i + 1
                            Dim solid = RevitGeometryLib.GeometryGraphy.GetSolid(pEle)


                            For Each cl In lct
                                Dim ele As Element = doc.GetElement(cl)
                                Dim ele1 As Element = Nothing
                                Dim ele2 As Element = Nothing
                                ele1 = pEle
                                ele2 = ele
                                ' Ids are compared as text so an element is never joined with
                                ' itself.
                                If ele1.Id.ToString = ele2.Id.ToString Then
                                    Continue For
                                End If
                                Dim eleSolid = RevitGeometryLib.GeometryGraphy.GetSolid(ele2)
                                Dim bl As Boolean = True
                                Dim Joinsolid As Solid = Nothing
                                ' If the Boolean intersection throws, Joinsolid stays Nothing and
                                ' bl stays True.
                                Try
                                    Joinsolid = BooleanOperationsUtils.ExecuteBooleanOperation(solid, eleSolid, BooleanOperationsType.Intersect)
                                Catch ex As Exception
                                End Try

                                ' bl turns False only when the intersection succeeded. A zero
                                ' volume means the solids do not overlap, so the pair is skipped
                                ' without joining.
                                If Not Joinsolid Is Nothing Then
                                    bl = False
                                    If Joinsolid.Volume = 0 Then
                                        Continue For
                                    End If
                                End If
                                Dim ElebtBox = RevitLibIxreVik.RevitIntersectClass.GetElementBoundingBoxXYZ(ele2)
                                If ElebtBox Is Nothing Then
                                    Continue For
                                End If

                                ' With bl True (the intersection failed), JoinTwoElement only
                                ' joins and leaves the join order as it is; with bl False it also
                                ' makes ele1 the cutting element.
                                JoinTwoElement(ele1, ele2, bl)
                            Next
                        End If
                    Next

                Next
                n = n + 1
            Next

            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
            Pro.EndProgress()
            MsgBox("连接失败：" & ex.Message, MsgBoxStyle.Critical, "提示")
            Return
        End Try
        Dim str As String = Pro.frm.LabelTime.Text
        Pro.EndProgress()
        MsgBox("连接用时" & str, MsgBoxStyle.Information, "提示")
    End Sub
    ''' <summary>
    ''' Maps a kind name (column, structural wall, beam, slab, architectural wall, door, window,
    ''' opening) to a library category code and returns the ids inside pbox. An unknown name returns
    ''' an empty list.
    ''' </summary>
    Private Function GetListName(ByVal latterCut As String, ByVal pbox As BoundingBoxXYZ) As List(Of ElementId)

        GetListName = New List(Of ElementId)

        Select Case latterCut
            Case "柱"

                GetListName.AddRange(ComponentFunctionLib.GetElementClass.GetElementIdListByBox(0, pbox))

            Case "结构墙"
                ' Both wall kinds use the same code and are split by the structural flag: 1 for
                ' structural, 0 for architectural.
                GetListName.AddRange((From x As Element In ComponentFunctionLib.GetElementClass.GetElementListByBox(2, pbox)
                                      Where x.Parameter(BuiltInParameter.WALL_STRUCTURAL_SIGNIFICANT).AsInteger = 1
                                      Select x.Id))

            Case "梁"

                GetListName.AddRange(ComponentFunctionLib.GetElementClass.GetElementIdListByBox(1, pbox))

            Case "板"

                GetListName.AddRange(ComponentFunctionLib.GetElementClass.GetElementIdListByBox(4, pbox))

            Case "建筑墙"
                GetListName.AddRange((From x As Element In ComponentFunctionLib.GetElementClass.GetElementListByBox(2, pbox)
                                      Where x.Parameter(BuiltInParameter.WALL_STRUCTURAL_SIGNIFICANT).AsInteger = 0
                                      Select x.Id))

            Case "门"

                GetListName.AddRange(ComponentFunctionLib.GetElementClass.GetElementIdListByBox(8, pbox))

            Case "窗"

                GetListName.AddRange(ComponentFunctionLib.GetElementClass.GetElementIdListByBox(9, pbox))

            Case "洞"

                GetListName.AddRange(ComponentFunctionLib.GetElementClass.GetElementIdListByBox(10, pbox))
        End Select
        Return GetListName
    End Function
    ''' <summary>
    ''' Same name-to-code mapping as GetListName, but it collects by level id instead of by box. An
    ''' unknown name gives an empty list, so that pair joins nothing.
    ''' </summary>
    Private Function GetElebyName(ByVal formerCut As String, ByVal levels As Level, ByVal doc As Document)
        Dim GetElebyNames As New List(Of ElementId)
        Select Case formerCut
            Case "柱"

                GetElebyNames.AddRange(ComponentFunctionLib.GetElementClass.GetElementIdListByLevel(0, levels.Id))

            Case "结构墙"
                GetElebyNames.AddRange((From x As Element In ComponentFunctionLib.GetElementClass.GetElementListByLevel(2, levels.Id)
                                      Where x.Parameter(BuiltInParameter.WALL_STRUCTURAL_SIGNIFICANT).AsInteger = 1
                                      Select x.Id))
            Case "梁"

                GetElebyNames.AddRange(ComponentFunctionLib.GetElementClass.GetElementIdListByLevel(1, levels.Id))

            Case "板"

                GetElebyNames.AddRange(ComponentFunctionLib.GetElementClass.GetElementIdListByLevel(4, levels.Id))

            Case "建筑墙"
                GetElebyNames.AddRange((From x As Element In ComponentFunctionLib.GetElementClass.GetElementListByLevel(2, levels.Id)
                                      Where x.Parameter(BuiltInParameter.WALL_STRUCTURAL_SIGNIFICANT).AsInteger = 0
                                      Select x.Id))

            Case "门"

                GetElebyNames.AddRange(ComponentFunctionLib.GetElementClass.GetElementIdListByLevel(8, levels.Id))

            Case "窗"

                GetElebyNames.AddRange(ComponentFunctionLib.GetElementClass.GetElementIdListByLevel(9, levels.Id))

            Case "洞"

                GetElebyNames.AddRange(ComponentFunctionLib.GetElementClass.GetElementIdListByLevel(10, levels.Id))

        End Select
        Return GetElebyNames
    End Function


    ''' <summary>
    ''' Joins two elements if they are not joined yet, then, unless isOutWall is set, makes
    ''' firstElement the cutting element and allows joins at both ends of beam–beam or wall–wall
    ''' pairs. Any exception is caught here, so one bad pair does not abort the whole transaction.
    ''' </summary>
    Private Sub JoinTwoElement(ByVal firstElement As Element, secondElement As Element, Optional ByVal isOutWall As Boolean = False)
        Try
            If Not JoinGeometryUtils.AreElementsJoined(doc, firstElement, secondElement) Then
                JoinGeometryUtils.JoinGeometry(doc, firstElement, secondElement)
            End If
            If isOutWall Then
                Return
            End If
            ' SwitchJoinOrder runs only when firstElement is not already the cutter, so the former
            ' kind ends up cutting the latter.
            If Not JoinGeometryUtils.IsCuttingElementInJoin(doc, firstElement, secondElement) Then

                JoinGeometryUtils.SwitchJoinOrder(doc, firstElement, secondElement)

            End If

            ' Ends 0 and 1 are both re-allowed on each beam.
            If firstElement.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming AndAlso secondElement.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
                StructuralFramingUtils.AllowJoinAtEnd(firstElement, 1)
                StructuralFramingUtils.AllowJoinAtEnd(secondElement, 1)
                StructuralFramingUtils.AllowJoinAtEnd(firstElement, 0)
                StructuralFramingUtils.AllowJoinAtEnd(secondElement, 0)

            End If

            ' Same as for beams: both ends of each wall get their joins allowed.
            If firstElement.Category.Id.IntegerValue = BuiltInCategory.OST_Walls AndAlso secondElement.Category.Id.IntegerValue = BuiltInCategory.OST_Walls Then
                WallUtils.AllowWallJoinAtEnd(firstElement, 1)
                WallUtils.AllowWallJoinAtEnd(secondElement, 1)
                WallUtils.AllowWallJoinAtEnd(firstElement, 0)
                WallUtils.AllowWallJoinAtEnd(secondElement, 0)

            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "name"
    End Function
End Class


Module PublishModule
    ''' <summary>
    ''' Execute assigns a new ProgressClass2 here at the start of each run.
    ''' </summary>
    Public Pro As New ProgressClass2
    Public Val1 As Double = 100
    Public t1 As String = String.Empty
End Module
