' Reacts to model-change notifications for the inspection form. An inspection row makes it zoom to
' the Revit element that the row's Elem text refers to, or draw a temporary marker for that row: a
' revision cloud, or a group of model lines with a label. An integer code runs one of seven
' actions: refresh and save, clear markers then return or close, restore overrides, recolour rows,
' merge rooms, or post a Revit command. Temporary markers are kept in GroupEleDic, keyed by row
' ID, and every drawing path deletes the old ones first. Coordinates in the text are millimetres
' and are divided by 304.8 to get Revit feet.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Windows
Imports CadLib
Imports GraphicsMathLib
Imports FuncIxreVik
Imports RevitLibIxreVik.RevitClass
Imports RevitLibIxreVik.RevitVersionClass
Imports AnalogButton.AnalogButton
Imports CADIntoLibIxreVik.RevitCPUClass
Imports CADIntoLibIxreVik.AZFMCommMethod

Partial Public Class InspectForm
    Inherits System.Windows.Forms.Form
    Implements BaseFormInterFace, IModelChangeUpdata

    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        ' A row is routed by substrings of its Elem text, and the order of the tests matters. Text
        ' containing both "List" and "id" takes the list branch. Text containing "Union" and
        ' "Line" goes to DrawNonLine either way. Every exception in this branch is swallowed.
        If TypeOf obj Is InspectRowClass Then
            Try
                Dim inspectRow As InspectRowClass = obj
                Dim elem = inspectRow.Elem

                If elem Is Nothing Then Exit Sub
                If elem.ToString().Contains("List") Then
                    ' For example, "List:12,34" yields {"12","34"}, and only the first id is
                    ' zoomed to.
                    Dim eleids As String() = elem.ToString().Replace("List:", "").Split(",")
                    Dim ele As Element = m_doc.GetElement(New ElementId(CInt(eleids(0))))
                    ' If GetElement finds no element, this line throws, the Catch below swallows
                    ' it, and the view does not move.
                    If ele.IsValidObject = False Then Exit Sub
                    CenterInView(commandData.Application.ActiveUIDocument, ele, 15)
                ElseIf elem.ToString().Contains("id") Then
                    ' Removes every non-digit, so "id:12345" becomes 12345. Separate digit runs
                    ' are joined together, so "id:12,34" would become 1234.
                    Dim eleid1 As String = System.Text.RegularExpressions.Regex.Replace(elem.ToString(), "[^0-9]+", "")
                    Dim ele As Element = m_doc.GetElement(New ElementId(CInt(eleid1)))
                    If ele.IsValidObject = False Then Exit Sub
                    CenterInView(commandData.Application.ActiveUIDocument, ele, 15)
                ElseIf elem.ToString().Contains("XY") Then
                    DrawRedClound(inspectRow)
                ElseIf elem.ToString().Contains("Union") OrElse elem.ToString().Contains("Ellipse") OrElse elem.ToString().Contains("Arc") OrElse elem.ToString().Contains("Line") Then
                    DrawNonLine(inspectRow)
                End If
            Catch ex As Exception

            End Try
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = 1 Then
            ' When Types is False, the working row list is replaced by newRowList before the
            ' elements are updated and the data is saved.
            If Types = False Then
                rowList = newRowList
            End If
            UpdataElem()
            SaveDataOnSql()
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = 2 Then
            If Types = False Then
                rowList = newRowList
            End If
            UpdataElem()
            ' Codes 2 and 3 both delete every marker in GroupEleDic. Code 3 does this without
            ' calling UpdataElem first.
            Dim tran As New Transaction(m_doc, "updata")
            Try
                tran.Start()
                For Each ele In GroupEleDic.Values
                    If ele.IsValidObject = False Then
                        Continue For
                    Else
                        m_doc.Delete(ele.Id)
                    End If
                Next
                GroupEleDic.Clear()
            Catch ex As Exception
            Finally
                ' The commit sits in Finally, so deletions made before an error are still
                ' committed and the dictionary may remain uncleared.
                tran.Commit()
            End Try
            SaveDataOnSql()
            ' After saving, the form either raises the InspectList event or closes itself,
            ' depending on Types.
            If Types = False Then
                m_Handler.EventRaise(EnumButtonType.InspectList)
            Else
                Me.Close()
            End If
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = 3 Then
            If Types = False Then
                rowList = newRowList
            End If
            Dim tran As New Transaction(m_doc, "updata")
            Try
                tran.Start()
                For Each ele In GroupEleDic.Values
                    If ele.IsValidObject = False Then
                        Continue For
                    Else
                        m_doc.Delete(ele.Id)
                    End If
                Next
                GroupEleDic.Clear()
            Catch ex As Exception
            Finally
                tran.Commit()
            End Try
            SaveDataOnSql()
            If Types = False Then
                m_Handler.EventRaise(EnumButtonType.InspectList)
            Else
                Me.Close()
            End If
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = 4 Then
            ' Code 4 restores the saved graphics overrides for the selected rows and removes their
            ' markers.
            Dim selectRows = GridView1.GetSelectedRows()
            If selectRows Is Nothing OrElse selectRows.Length = 0 Then Exit Sub

            For Each selrows In selectRows
                Dim inspectRow As InspectRowClass = GridView1.GetRow(CInt(selrows))
                If inspectRow Is Nothing Then Continue For
                If inspectRow.Elem.ToString().Contains("id") Then
                    Dim eleids As String = System.Text.RegularExpressions.Regex.Replace(inspectRow.Elem.ToString(), "[^0-9]+", "")
                    Dim ele As Element = m_doc.GetElement(New ElementId(CInt(eleids)))
                    Dim OverrideGraphic As New OverrideGraphicSettings
                    ' OverrideGraphicDic holds saved settings keyed by integer element id. Only
                    ' elements that have an entry there are restored.
                    If OverrideGraphicDic.TryGetValue(ele.Id.IntegerValue, OverrideGraphic) Then
                        Using otran As New Transaction(m_doc, "updata")
                            otran.Start()
                            m_doc.ActiveView.SetElementOverrides(ele.Id, OverrideGraphic)
                            otran.Commit()
                        End Using
                    End If
                End If
                ' restoreList records restored rows so that code 5's recolouring skips them later.
                If restoreList.Contains(inspectRow.ID) = False Then
                    restoreList.Add(inspectRow.ID)
                End If
                ' Each selected row gets its own transaction, which deletes only that row's
                ' marker.
                Dim tran As New Transaction(m_doc, "updata")
                Try
                    tran.Start()
                    Dim temele As Element = Nothing
                    If GroupEleDic.TryGetValue(inspectRow.ID, temele) Then
                        m_doc.Delete(temele.Id)
                        GroupEleDic.Remove(inspectRow.ID)
                    End If
                Catch ex As Exception
                Finally
                    tran.Commit()
                End Try
            Next
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = 5 Then
            ' Code 5 depends on chbResColor. When it is checked, markers are cleared and saved
            ' overrides are restored. When it is unchecked, elements are coloured by the row's
            ' issue text.
            If chbResColor.Checked Then
                Dim tran As New Transaction(m_doc, "updata")
                Try
                    tran.Start()
                    For Each ele In GroupEleDic.Values
                        If ele.IsValidObject = False Then
                            Continue For
                        Else
                            m_doc.Delete(ele.Id)
                        End If
                    Next
                    GroupEleDic.Clear()
                Catch ex As Exception
                Finally
                    tran.Commit()
                End Try
            End If
            For i = 0 To GridView1.RowCount - 1
                Dim inspectRow As InspectRowClass = GridView1.GetRow(i)
                If inspectRow Is Nothing Then Continue For
                ' Only rows whose Elem text names a single element id are processed. List, XY and
                ' shape rows are skipped.
                If inspectRow.Elem.ToString().Contains("id") = False Then Continue For
                Dim eleids As String = System.Text.RegularExpressions.Regex.Replace(inspectRow.Elem.ToString(), "[^0-9]+", "")
                Dim ele As Element = m_doc.GetElement(New ElementId(CInt(eleids)))
                If chbResColor.Checked Then
                    Dim OverrideGraphic As New OverrideGraphicSettings
                    If OverrideGraphicDic.TryGetValue(ele.Id.IntegerValue, OverrideGraphic) Then
                        Using otran As New Transaction(m_doc, "updata")
                            otran.Start()
                            m_doc.ActiveView.SetElementOverrides(ele.Id, OverrideGraphic)
                            otran.Commit()
                        End Using
                    End If
                Else
                    If restoreList.Contains(inspectRow.ID) Then Continue For
                    ' Issues mentioning 尺寸 (size) or 图形 (graphic) turn purple, and 无名称构件 (unnamed
                    ' component) turns blue. Any other issue leaves the element unchanged.
                    If inspectRow.Issue.Contains("尺寸") OrElse inspectRow.Issue.Contains("图形") Then
                        SetElemColor(ele, New Color(Drawing.Color.Purple.R, Drawing.Color.Purple.G, Drawing.Color.Purple.B))
                    ElseIf inspectRow.Issue.Contains("无名称构件") Then
                        SetElemColor(ele, New Color(Drawing.Color.Blue.R, Drawing.Color.Blue.G, Drawing.Color.Blue.B))
                    End If
                End If
            Next
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = 6 Then  '房间布置-合并房间
            Dim selectRows = GridView1.GetSelectedRows()
            If selectRows Is Nothing OrElse selectRows.Length = 0 Then Exit Sub
            ' This value is overwritten on the first loop pass. It only gives curRow a starting
            ' value.
            Dim curRow As InspectRowClass = GridView1.GetRow(selectRows(0))
            ' All selected rows share one transaction, committed in Finally even if a rename
            ' throws.
            Dim tran As New Transaction(m_doc, "mergeroom")
            tran.Start()
            Try
            For Each selrow In selectRows
                curRow = GridView1.GetRow(selrow)
                ' For a "List:" row, the first id keeps the element, which is renamed to the row
                ' name with "/" replaced by "-". Every other id is deleted.
                If curRow.Elem.ToString.Contains("List") Then
                    Dim eleids As String() = curRow.Elem.ToString().Replace("List:", "").Split(",")
                    curRow.Name = curRow.Name.Replace("/", "-")
                    For i = 0 To eleids.Length - 1
                        Dim idall As New ElementId(CInt(eleids(i)))
                        If i = 0 Then
                            Dim elem As Element = m_doc.GetElement(idall)
                            elem.Name = curRow.Name
                        Else
                            Try
                                ' A failed deletion of one id is ignored, and the remaining ids
                                ' are still processed.
                                m_doc.Delete(idall)
                            Catch ex As Exception

                            End Try
                        End If
                    Next
                    ' The row now points at the surviving element in the "id:" form, so later
                    ' clicks zoom to it. Its issue becomes "无问题，正确布置房间" (no problem, room placed
                    ' correctly).
                    curRow.Elem = "id:" & eleids(0)
                    curRow.Issue = "无问题，正确布置房间"
                End If
            Next
            Finally
                tran.Commit()
            End Try
            GridView1.RefreshData()
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = 7 Then
            ' Posts the command with postable id 33318. Revit runs it after this call returns, and
            ' then the Revit main window is brought to the front.
            Dim proxy As RevitCommandId = RevitCommandId.LookupPostableCommandId(33318)
            commandData.Application.PostCommand(proxy)
            SetForegroundWindow(ComponentManager.ApplicationWindow)
        End If
    End Sub
    ''' <summary>
    ''' Clears old markers, then draws a revision cloud for an "XY" row. Elem text is
    ''' comma-separated: field 0 is X in mm, field 1 is Y in mm, field 2 is an integer angle, and
    ''' field 3 is a size in mm halved for the radius. Each number is the first match of
    ''' regexNumber.
    ''' </summary>
    Private Sub DrawRedClound(inspectRow As InspectRowClass)
        Dim tran As New Transaction(m_doc, "Create Cloud")
        Try
            tran.Start()
            For Each ele In GroupEleDic.Values
                If ele.IsValidObject = False Then
                    Continue For
                Else
                    m_doc.Delete(ele.Id)
                End If
            Next
            GroupEleDic.Clear()
        Catch ex As Exception
        Finally
            ' Deletions are committed before the cloud is drawn, so the same transaction can be
            ' started again below.
            tran.Commit()
        End Try
        Dim elem = inspectRow.Elem
        Dim sArr As String() = elem.ToString().Split(",")
        ' The level comes from the active view's level. A view without one ends here with nothing
        ' drawn.
        Dim preLevel As Level = GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        If preLevel Is Nothing Then Exit Sub
        Dim nextLevel As Level = GetNextFloorLevel(m_doc, preLevel)
        ' heightFt is the storey height to the next floor level. It is used as the Z of the
        ' cloud's reference point, not as an elevation.
        Dim heightFt As Double = nextLevel.Elevation - preLevel.Elevation
        ' Example: (1000, 2000) mm becomes (3.281, 6.562) ft at the base level's elevation.
        Dim centerPt As New XYZ(CDbl(regexNumber.Match(sArr(0)).Value) / 304.8, CDbl(regexNumber.Match(sArr(1)).Value) / 304.8, preLevel.Elevation)
        CenterInView(commandData.Application.ActiveUIDocument, centerPt, 15)
        ' Example: a field-3 value of 600 gives 300 mm, about 0.984 ft. A value of 6 mm or less
        ' gives at most 0.01 ft and falls back to 150 mm (0.492 ft).
        Dim radiusFt As Double = CDbl(regexNumber.Match(sArr(3)).Value) / 2 / 304.8
        If radiusFt <= 0.01 Then radiusFt = 300 / 2 / 304.8
        Dim xyz As XYZ
        ' Angles within 5 of 180 or within 5 of 0 offset the point along Y by the radius. Any
        ' other angle offsets it along X. For example, 178 and 3 use Y, while 90 uses X. Field 2
        ' must be a plain integer for CInt.
        If Math.Abs(CInt(sArr(2)) - 180) <= 5 Then
            xyz = New XYZ(centerPt.X, centerPt.Y + radiusFt, heightFt)
        ElseIf Math.Abs(CInt(sArr(2)) - 0) > 5 Then
            xyz = New XYZ(centerPt.X + radiusFt, centerPt.Y, heightFt)
        Else
            xyz = New XYZ(centerPt.X, centerPt.Y + radiusFt, heightFt)
        End If
        Dim revcld As RevisionCloud = Nothing
        Try
            tran.Start()
            revcld = DrawRevisionCloud(xyz, radiusFt)
        Catch ex As Exception
        Finally
            tran.Commit()
        End Try
        If revcld Is Nothing Then Exit Sub
        ' The cloud is stored under the row ID so that the next draw or a reset code deletes it.
        GroupEleDic.Add(inspectRow.ID, revcld)
    End Sub
    ''' <summary>
    ''' Rebuilds the row's shape from its Elem text as a GraphicsBlock and creates model lines on
    ''' the active view's level. It adds a text note of the row name's digits above the shape,
    ''' groups everything under the row name, stores the group, then zooms to it and selects it. The
    ''' deletion and all creation happen in one transaction.
    ''' </summary>
    Private Sub DrawNonLine(inspectRow As InspectRowClass)
        Dim elem = inspectRow.Elem
        Dim grp As Group = Nothing
        Dim tran As New Transaction(m_doc, "Create")
        Try
            tran.Start()
            For Each ele In GroupEleDic.Values
                If ele.IsValidObject = False Then
                    Continue For
                Else
                    m_doc.Delete(ele.Id)
                End If
            Next
            GroupEleDic.Clear()
            Dim allltarr As GraphicsBlock() = Nothing
            Dim libk2 As GraphicsBlock = Nothing
            ' Union text holds several shapes separated by ";". Each one is parsed as Line, Arc or
            ' Ellipse and appended, and the array grows by one slot per shape through ReDim
            ' Preserve.
            If elem.ToString().Contains("Union") Then
                Dim ltall = elem.ToString().Split(";").ToList()
                For Each llt In ltall
                    If llt.Contains("Line") Then
                        Dim sArr As String() = llt.Split(",")
                        If sArr Is Nothing OrElse sArr.Length < 2 Then Continue For
                        ' Line format is "x/y,x/y". Each coordinate is the first regexNumber match
                        ' on its side of "/", converted implicitly to Double by PointDouble.
                        Dim startpt As New PointDouble(regexNumber.Match(sArr(0).Split("/")(0)).Value, regexNumber.Match(sArr(0).Split("/")(1)).Value)
                        Dim endpt As New PointDouble(regexNumber.Match(sArr(1).Split("/")(0)).Value, regexNumber.Match(sArr(1).Split("/")(1)).Value)
                        '兼容一个字符串 多个构件的描述方式-------------------------------------------------------------
                        If allltarr Is Nothing Then
                            ReDim allltarr(0)
                        Else
                            ReDim Preserve allltarr(allltarr.Length)
                        End If
                        allltarr(allltarr.Length - 1) = LayerObjectClass.ConstructGraphy(startpt, endpt)
                    ElseIf llt.Contains("Arc") Then
                        ' Arc fields: 0 is the centre "x/y", 1 is the radius, 2 is the end angle,
                        ' and 3 is the total angle. All values are passed in millimetres.
                        Dim sArr As List(Of String) = llt.Split(",").ToList()
                        Dim startpt As String() = sArr(0).Split("/")
                        Dim pt As New PointDouble(regexNumber.Match(startpt(0)).Value, regexNumber.Match(startpt(1)).Value)
                        startpt = sArr(1).Split("/")
                        Dim radius As Double = regexNumber.Match(sArr(1)).Value
                        Dim endAngle As Double = regexNumber.Match(sArr(2)).Value
                        Dim totalangle As Double = regexNumber.Match(sArr(3)).Value
                        If allltarr Is Nothing Then
                            ReDim allltarr(0)
                        Else
                            ReDim Preserve allltarr(allltarr.Length)
                        End If
                        allltarr(allltarr.Length - 1) = LayerObjectClass.ConstructGraphy(pt, totalangle, radius, endAngle)
                    ElseIf llt.Contains("Ellipse") Then
                        ' Ellipse fields: 0 is the centre, and 1 and 2 are axis points. Only the
                        ' centre and field 3 reach ConstructGraphy.
                        Dim sArr As List(Of String) = llt.Split(",").ToList()
                        Dim startpt As String() = sArr(0).Split("/")
                        Dim pt As New PointDouble(regexNumber.Match(startpt(0)).Value, regexNumber.Match(startpt(1)).Value)
                        startpt = sArr(1).Split("/")
                        Dim ptshortaxis As New PointDouble(regexNumber.Match(startpt(0)).Value, regexNumber.Match(startpt(1)).Value)
                        startpt = sArr(2).Split("/")
                        Dim ptlongaxis As New PointDouble(regexNumber.Match(startpt(0)).Value, regexNumber.Match(startpt(1)).Value)
                        Dim totalangle As Double = regexNumber.Match(sArr(3)).Value
                        If allltarr Is Nothing Then
                            ReDim allltarr(0)
                        Else
                            ReDim Preserve allltarr(allltarr.Length)
                        End If
                        allltarr(allltarr.Length - 1) = LayerObjectClass.ConstructGraphy(pt, totalangle)
                    End If
                Next
                ' Exit Sub inside the Try still runs Finally, so the marker deletions above are
                ' committed even when nothing is drawn.
                If allltarr Is Nothing Then Exit Sub
                ' The parsed pieces are combined into one block.
                libk2 = LayerObjectClass.ConstructGraphy(allltarr)
            ElseIf elem.ToString().Contains("Line") Then
                Dim sArr As String() = elem.ToString().Split(",")
                If sArr Is Nothing OrElse sArr.Length < 2 Then Exit Sub
                Dim startpt As New PointDouble(regexNumber.Match(sArr(0).Split("/")(0)).Value, regexNumber.Match(sArr(0).Split("/")(1)).Value)
                Dim endpt As New PointDouble(regexNumber.Match(sArr(1).Split("/")(0)).Value, regexNumber.Match(sArr(1).Split("/")(1)).Value)
                libk2 = LayerObjectClass.ConstructGraphy(startpt, endpt)
            ElseIf elem.ToString().Contains("Ellipse") Then
                Dim sArr As List(Of String) = elem.ToString().Split(",").ToList()
                Dim startpt As String() = sArr(0).Split("/")
                Dim pt As New PointDouble(regexNumber.Match(startpt(0)).Value, regexNumber.Match(startpt(1)).Value)
                startpt = sArr(1).Split("/")
                Dim ptshortaxis As New PointDouble(regexNumber.Match(startpt(0)).Value, regexNumber.Match(startpt(1)).Value)
                startpt = sArr(2).Split("/")
                Dim ptlongaxis As New PointDouble(regexNumber.Match(startpt(0)).Value, regexNumber.Match(startpt(1)).Value)
                Dim totalangle As Double = regexNumber.Match(sArr(3)).Value
                libk2 = LayerObjectClass.ConstructGraphy(pt, totalangle)
            ElseIf elem.ToString().Contains("Arc") Then
                Dim sArr As List(Of String) = elem.ToString().Split(",").ToList()
                Dim startpt As String() = sArr(0).Split("/")
                Dim pt As New PointDouble(regexNumber.Match(startpt(0)).Value, regexNumber.Match(startpt(1)).Value)
                startpt = sArr(1).Split("/")
                Dim radius As Double = regexNumber.Match(sArr(1)).Value
                Dim endAngle As Double = regexNumber.Match(sArr(2)).Value
                Dim totalangle As Double = regexNumber.Match(sArr(3)).Value
                libk2 = LayerObjectClass.ConstructGraphy(pt, totalangle, radius, endAngle)
            End If
            If libk2 Is Nothing Then Exit Sub
            Dim preLevel As Level = GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
            If preLevel Is Nothing Then Exit Sub
            ' The shape's bounding rectangle gives a centre and a radius, with 100 mm added as
            ' margin. Example: a radius of 500 gives 600 mm, so the label sits 600/304.8 ≈ 1.969
            ' ft above the centre.
            Dim raducss = OverlayClass.GetMbrByAreaObj(libk2)
            Dim m_Pt As PointDouble = ComponentMath.GetOriginPtByMbr(raducss)
            Dim m_Radia As Double = ComponentMath.GetRadiusByMbr(raducss) + 100
            Dim centerPt As New XYZ(m_Pt.X / 304.8, m_Pt.Y / 304.8, preLevel.Elevation)
            ' A Nothing result means no lines were created, and the method leaves with only the
            ' deletions committed.
            Dim mc = PublicMethod.CreateModelLine(libk2, m_doc.ActiveView.GenLevel)
            If mc Is Nothing Then Exit Sub
            Dim txnotetyparr = New FilteredElementCollector(m_doc).OfClass(GetType(TextNoteType)).ToList()
            ' Uses the first TextNoteType in the document. Its text size is in feet, about 0.9 mm,
            ' and changes every note of that type.
            Dim TextNoteType As TextNoteType = m_doc.GetElement(txnotetyparr.First.Id)
            If TextNoteType.Parameter(BuiltInParameter.TEXT_SIZE) IsNot Nothing Then
                TextNoteType.Parameter(BuiltInParameter.TEXT_SIZE).Set(0.003) '设置字大小 0.003
            End If
            Dim ptnt As New XYZ(centerPt.X, centerPt.Y + m_Radia / 304.8, centerPt.Z)
            Dim basex1 As XYZ = XYZ.BasisX
            Dim basey1 As XYZ = XYZ.BasisY
            ' The label keeps only the digits of the row name. Its width is 0.005 ft per digit, so
            ' "R12" gives "12" at 0.01 ft.
            Dim str As String = System.Text.RegularExpressions.Regex.Replace(inspectRow.Name.ToString(), "[^0-9]+", "")
            Dim flagtext As TextNote = Nothing
            flagtext = NewTextNote(m_doc, m_doc.ActiveView, TextNoteType, ptnt, basex1, basey1, str.Length * 0.005, TextAlignFlags.TEF_ALIGN_CENTER, str)
            If flagtext Is Nothing Then Exit Sub
            Dim eleraddw As New List(Of Element)
            eleraddw.Add(flagtext)
            For Each mcx As ModelCurve In mc
                eleraddw.Add(mcx)
            Next
            ' The label and every created model curve are grouped together so that the marker can
            ' be deleted as one element.
            grp = CreatGroup(eleraddw, inspectRow.Name.ToString())
        Catch ex As Exception

        Finally
            ' Commits even after an exception, so a partially drawn marker may remain without
            ' being recorded in GroupEleDic.
            tran.Commit()
        End Try
        If grp Is Nothing Then Exit Sub
        ' Recorded under the row ID so that the next draw, code 4, or a reset removes this group.
        GroupEleDic.Add(inspectRow.ID, grp)
        ' Zooms to the group with margin 6 and then selects it, so the user sees the highlighted
        ' marker.
        CenterInView(commandData.Application.ActiveUIDocument, grp, 6)
        Dim idlista As New List(Of ElementId)
        idlista.Add(grp.Id)
        commandData.Application.ActiveUIDocument.Selection.SetElementIds(idlista)
    End Sub

End Class
