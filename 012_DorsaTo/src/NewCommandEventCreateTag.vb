' Handles a Revit external event that tags the user's picked pipes, ducts, cable trays or pipe
' accessories in the active view, driven by the selected tab and the check boxes of the form held
' in frm. Execute maps the tab text to a selection filter and tag category, lets the user pick
' elements, and PipeClasify splits them into vertical and horizontal groups. The checked boxes
' become tag type names, GetTagType finds or loads a tag family symbol with that name, and
' CreataTag places one tag per element and switches it to that type. For cable trays, text boxes
' on the form can first be written into each tray's parameter so the tags show the new value.
Imports System.IO
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitDevHelper
Imports RevitLibIxreVik
Imports RevitLibIxreVik.RevitVersionClass
''' <summary>
''' Revit runs Execute on its own thread context when the matching ExternalEvent is raised, which is
''' what allows document changes and transactions started from a modeless form.
''' </summary>
Public Class NewCommandEventCreateTag
    Implements IExternalEventHandler
    ''' <summary>
    ''' Must be assigned before the event is raised: every method here reads the selected tab, check
    ''' boxes and text boxes of this form, and Execute dereferences it at once.
    ''' </summary>
    Public frm As PipeTagCreateFrm
    ''' <summary>
    ''' Set at the start of each Execute and then used by all helper methods, so none of them can be
    ''' called before Execute has run.
    ''' </summary>
    Private m_doc As Document
    ''' <summary>
    ''' Chooses the placement rule in CreataTag: horizontal runs are tagged at the curve midpoint,
    ''' vertical runs at the start point.
    ''' </summary>
    Public Enum PipeTypeEnum
        HorPipe = 0
        VerPipe = 1

    End Enum
    ''' <summary>
    ''' Runs the whole tagging pass. It picks, splits, resolves tag types in one transaction and
    ''' then creates the tags in a second one, so the tag types are loaded and committed before any
    ''' tag is placed.
    ''' </summary>
    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute
        m_doc = app.ActiveUIDocument.Document
        ' The tab caption is the only key for the element kind; a caption matching none of the
        ' four cases leaves the filter's pipeType and category unset.
        Dim tabText = frm.TabControl1.SelectedTab.Text
        Dim pipeList As New List(Of Element)
        Dim pipeFilter As New SelectFilterPipe
        ' Each tab pairs a pipeType string, later used to choose the branch and the tag category,
        ' with the element category the selection filter accepts.
        Select Case tabText
            Case "管道"
                pipeFilter.pipeType = "Pipe"
                pipeFilter.category = BuiltInCategory.OST_PipeCurves
            Case "风管"
                pipeFilter.pipeType = "Duct"
                pipeFilter.category = BuiltInCategory.OST_DuctCurves
            Case "桥架"
                pipeFilter.pipeType = "CableTray"
                pipeFilter.category = BuiltInCategory.OST_CableTray
            Case "套管"
                pipeFilter.pipeType = "FamilyInstance"
                pipeFilter.category = BuiltInCategory.OST_PipeAccessory
        End Select
        Dim pickRefs As List(Of Reference) = Nothing
        ' PickObjects throws when the user cancels the box selection, so any exception here ends
        ' the command silently and pickRefs is never read.
        Try
            pickRefs = app.ActiveUIDocument.Selection.PickObjects(Autodesk.Revit.UI.Selection.ObjectType.Element, pipeFilter, "请窗选要标注的管道").ToList
        Catch ex As Exception
            Return
        End Try
        ' Reached only when the pick finished without exception but returned an empty list; the
        ' user is told nothing was selected.
        If pickRefs.Count = 0 Then
            MessageBox.Show("未框选构件")
            Exit Sub
        End If
        ' Turns each picked reference back into its element in the active document, so pipeList
        ' keeps the picking order.
        For Each pipeRef In pickRefs
            Dim elem = m_doc.GetElement(pipeRef)
            pipeList.Add(elem)
        Next

        If pipeList.Count = 0 Then
            Exit Sub
        End If

        ' Created here but started only later; it is reused in the cable tray branch both to
        ' resolve tag types and to place tags, which needs Start again after each Commit.
        Dim startTrans As New Transaction(m_doc, "get tag")
        ''拆开竖向管道和水平管道，否则会报错
        If pipeFilter.pipeType <> "CableTray" Then
            Dim verPipeList As New List(Of Element)
            Dim horizontalPipe As New List(Of Element)

            ' Fills the two empty lists in place. Elements without a curve location, or sleeves
            ' with no curve element around them, land in neither list and are not tagged.
            PipeClasify(pipeList, verPipeList, horizontalPipe)

            ' An empty name means no box was checked for that orientation, and that group is then
            ' skipped because no tag type is looked up.
            Dim verTypeName = ""
            verTypeName = GetVerTypeName()
            Dim horizontalTypeName = ""
            horizontalTypeName = GetHorTypeName()

            Dim horTagType As FamilySymbol = Nothing
            Dim verTagType As FamilySymbol = Nothing

            ' GetTagType may load a family file and activate a symbol, both of which change the
            ' document, so the lookup runs inside this transaction and is committed before tagging
            ' starts.
            Dim createTrans As New Transaction(m_doc, "create tag")
            createTrans.Start()
            ' Picks the tag category that matches the picked elements, so GetFamilySymbol only
            ' searches tag symbols that can tag them.
            Dim builtCategory As BuiltInCategory
            If pipeFilter.pipeType Is "Pipe" Then
                builtCategory = BuiltInCategory.OST_PipeTags
            ElseIf pipeFilter.pipeType Is "Duct" Then
                builtCategory = BuiltInCategory.OST_DuctTags
            ElseIf pipeFilter.pipeType Is "FamilyInstance" Then
                builtCategory = BuiltInCategory.OST_PipeAccessoryTags
            End If
            If Not String.IsNullOrEmpty(horizontalTypeName) Then
                horTagType = GetTagType(builtCategory, horizontalTypeName)
            End If
            If Not String.IsNullOrEmpty(verTypeName) Then
                verTagType = GetTagType(builtCategory, verTypeName)
            End If

            ' Committed even when neither type was found; a group whose type stays Nothing is not
            ' tagged in the next step.
            createTrans.Commit()

            ' Any exception during tag creation shows its message and stack trace and rolls back
            ' the whole batch, so either every tag of this run is kept or none.
            Try
                startTrans.Start()
                If horizontalPipe.Count > 0 AndAlso horTagType IsNot Nothing Then
                    CreataTag(horizontalPipe, horTagType, PipeTypeEnum.HorPipe)
                End If
                ' Vertical runs get their own tag type, so a run can show a different set of
                ' fields than a horizontal one.
                If verPipeList.Count > 0 AndAlso verTagType IsNot Nothing Then
                    CreataTag(verPipeList, verTagType, PipeTypeEnum.VerPipe)
                End If
                startTrans.Commit()
            Catch ex As Exception
                MsgBox(ex.Message + vbLf + ex.StackTrace)
                startTrans.RollBack()

            End Try

        ElseIf pipeFilter.pipeType Is "CableTray" Then
            ' Cable trays take a separate branch because their tag names come from the cable tray
            ' check boxes and because the tray type parameter may be written before tagging.
            Dim verTypeList As New List(Of Element)
            Dim horTypeList As New List(Of Element)

            PipeClasify(pipeList, verTypeList, horTypeList)
            ' Only when the box is checked and the text is not empty is the text written into each
            ' horizontal tray's parameter named "桥架类型"; trays lacking that parameter are skipped.
            If Not String.IsNullOrEmpty(frm.Tbx_CableType.Text) AndAlso frm.cb_CableType.Checked Then
                Using setTrans As New Transaction(m_doc, "Set CableType")
                    setTrans.Start()
                    For Each item In horTypeList
                        Dim hortypePara = RevitLibIxreVik.RevitVersionClass.GetElemParameter(item, "桥架类型")
                        If hortypePara IsNot Nothing Then
                            hortypePara.Set(frm.Tbx_CableType.Text)
                        End If
                    Next
                    setTrans.Commit()
                End Using
            End If

            ' Same write for vertical trays, but their value comes from TextBox2 and is enabled by
            ' cb_CableVerType, the same box that adds that field to the vertical tag name.
            If Not String.IsNullOrEmpty(frm.TextBox2.Text) AndAlso frm.cb_CableVerType.Checked Then

                Using setTrans As New Transaction(m_doc, "Set CableType")
                    setTrans.Start()

                    For Each item In verTypeList
                        Dim hortypePara = RevitLibIxreVik.RevitVersionClass.GetElemParameter(item, "桥架类型")
                        If hortypePara IsNot Nothing Then
                            hortypePara.Set(frm.TextBox2.Text)
                        End If
                    Next
                    setTrans.Commit()
                End Using
            End If
            ' Cable trays always use the cable tray tag category, whatever the tab's filter holds.
            Dim builtCategory As BuiltInCategory

            builtCategory = BuiltInCategory.OST_CableTrayTags

            ' Names are built from the cable tray check boxes, so they may include the tray type
            ' and device fields the other tabs lack.
            Dim verTypeName = ""
            verTypeName = CableGetVerTypeName()
            Dim horizontalTypeName = ""
            horizontalTypeName = CableGetHorTypeName()

            ' Symbol lookup and possible family loading are wrapped in this transaction, as in the
            ' other branch, and committed before the tagging transaction reuses the same object.
            startTrans.Start()
            Dim horTagType As FamilySymbol = Nothing
            If Not String.IsNullOrEmpty(horizontalTypeName) Then
                horTagType = GetTagType(builtCategory, horizontalTypeName)
            End If

            Dim verTagType As FamilySymbol = Nothing
            If Not String.IsNullOrEmpty(verTypeName) Then
                verTagType = GetTagType(builtCategory, verTypeName)
            End If

            startTrans.Commit()
            ' A failure on any tray undoes every tag placed in this run, but the parameter values
            ' written above stay, since those transactions were already committed.
            Try
                startTrans.Start()
                If horTypeList.Count > 0 AndAlso horTagType IsNot Nothing Then
                    CreataTag(horTypeList, horTagType, PipeTypeEnum.HorPipe)
                End If
                If verTypeList.Count > 0 AndAlso verTagType IsNot Nothing Then
                    CreataTag(verTypeList, verTagType, PipeTypeEnum.VerPipe)
                End If

                startTrans.Commit()
            Catch ex As Exception
                MsgBox(ex.Message + vbLf + ex.StackTrace)
                startTrans.RollBack()
            End Try


        End If

    End Sub


    ''' <summary>
    ''' Returns the span from the first to the last numeric character, keeping whatever lies
    ''' between. For "DN100-2" the first digit is at index 2 and the last at index 6, giving
    ''' "100-2".
    ''' </summary>
    Private Function GetNumbers(strp As String) As String
        Dim numStr As String = String.Empty
        Dim startIndex As Integer = -1

        Dim endIndx As Integer = -1

        ' Null, empty or blank input returns an empty string before scanning, and a string with no
        ' numeric characters also ends as empty because startIndex stays -1.
        If strp Is Nothing OrElse strp.Trim() = "" Then
            Return ""
        End If

        ' Char.IsNumber also accepts numeric characters from other scripts, not only 0 to 9.
        For i = 0 To strp.Length - 1

            Dim c = strp.Chars(i)

            If Char.IsNumber(c) Then

                If startIndex = -1 Then startIndex = i

                endIndx = i

            End If

        Next

        ' Both indices are set together on the first match, so testing both only guards the
        ' no-digit case.
        If startIndex <> -1 AndAlso endIndx <> -1 Then

            ' Length is the inclusive distance: first digit at 2 and last at 6 gives a length of
            ' 5.
            numStr = strp.Substring(startIndex, endIndx - startIndex + 1)

        End If

        Return numStr

    End Function
    ''' <summary>
    ''' Builds the vertical tag type name by joining the labels of the checked fields with single
    ''' spaces in a fixed order; the result must equal a symbol name in the document or in the
    ''' loaded family file.
    ''' </summary>
    Private Function GetVerTypeName() As String
        Dim verTypeStr = ""  '构建tag类型

        ' With both pipe boxes checked the name is "系统类型 尺寸"; with one checked it is that label
        ' alone; with none it stays empty and vertical pipes get no tag.
        If frm.TabControl1.SelectedTab.Text = "管道" Then
            If frm.cb_VerPipeSysType.Checked AndAlso frm.cb_VerPipeSize.Checked Then
                verTypeStr = "系统类型 尺寸"
            ElseIf frm.cb_VerPipeSysType.Checked Then
                verTypeStr = "系统类型"
            ElseIf frm.cb_VerPipeSize.Checked Then
                verTypeStr = "尺寸"
            End If

        ElseIf frm.TabControl1.SelectedTab.Text = "风管" Then
            If frm.cb_DuctVerSysType.Checked AndAlso frm.cb_DuctVerSize.Checked Then
                verTypeStr = "系统类型 尺寸"
            ElseIf frm.cb_DuctVerSysType.Checked Then
                verTypeStr = "系统类型"
            ElseIf frm.cb_DuctVerSize.Checked Then
                verTypeStr = "尺寸"
            End If
        ElseIf frm.TabControl1.SelectedTab.Text = "套管" Then
            ' The sleeve tab maps its two boxes to family-name and type-name labels instead of
            ' system and size.
            If frm.cb_PipeAceVerSysType.Checked AndAlso frm.cb_PipeAceVerSize.Checked Then
                verTypeStr = "族名称 类型名称"
            ElseIf frm.cb_PipeAceVerSysType.Checked Then
                verTypeStr = "族名称"
            ElseIf frm.cb_PipeAceVerSize.Checked Then
                verTypeStr = "类型名称"
            End If
        End If

        Return verTypeStr
    End Function
    ''' <summary>
    ''' Same scheme for horizontal runs with a third field, the endpoint offset. Tests go from all
    ''' three down to one, so the first match wins and the labels keep their order.
    ''' </summary>
    Private Function GetHorTypeName() As String
        Dim horizontalTypeStr = ""
        If frm.TabControl1.SelectedTab.Text = "管道" Then
            ' With system type and offset checked but size not, the first two tests fail and the
            ' third yields "系统类型 端点偏移".
            If frm.cb_PipeSysType.Checked AndAlso frm.cb_PipeLevel.Checked AndAlso frm.cb_PipeSize.Checked Then
                horizontalTypeStr = "系统类型 尺寸 端点偏移"
            ElseIf frm.cb_PipeSysType.Checked AndAlso frm.cb_PipeSize.Checked Then
                horizontalTypeStr = "系统类型 尺寸"
            ElseIf frm.cb_PipeSysType.Checked AndAlso frm.cb_PipeLevel.Checked Then
                horizontalTypeStr = "系统类型 端点偏移"
            ElseIf frm.cb_PipeLevel.Checked AndAlso frm.cb_PipeSize.Checked Then
                horizontalTypeStr = "尺寸 端点偏移"

            ElseIf frm.cb_PipeSysType.Checked Then
                horizontalTypeStr = "系统类型"
            ElseIf frm.cb_PipeLevel.Checked Then
                horizontalTypeStr = "端点偏移"
            ElseIf frm.cb_PipeSize.Checked Then
                horizontalTypeStr = "尺寸"
            End If
        ElseIf frm.TabControl1.SelectedTab.Text = "风管" Then
            ' The duct tab repeats the pipe rules with its own boxes, so the names, and thus the
            ' tag symbols, follow the same pattern.
            If frm.cb_DuctSysType.Checked AndAlso frm.cb_DuctLevel.Checked AndAlso frm.cb_DuctSize.Checked Then
                horizontalTypeStr = "系统类型 尺寸 端点偏移"
            ElseIf frm.cb_DuctSysType.Checked AndAlso frm.cb_DuctSize.Checked Then
                horizontalTypeStr = "系统类型 尺寸"
            ElseIf frm.cb_DuctSysType.Checked AndAlso frm.cb_DuctLevel.Checked Then
                horizontalTypeStr = "系统类型 端点偏移"
            ElseIf frm.cb_DuctLevel.Checked AndAlso frm.cb_DuctSize.Checked Then
                horizontalTypeStr = "尺寸 端点偏移"
            ElseIf frm.cb_DuctSysType.Checked Then
                horizontalTypeStr = "系统类型"
            ElseIf frm.cb_DuctLevel.Checked Then
                horizontalTypeStr = "端点偏移"
            ElseIf frm.cb_DuctSize.Checked Then
                horizontalTypeStr = "尺寸"
            End If

        ElseIf frm.TabControl1.SelectedTab.Text = "套管" Then
            ' Sleeves have no offset field here; the horizontal name uses the same two labels as
            ' the vertical one.
            If frm.cb_PipeAceSysType.Checked AndAlso frm.cb_PipeAceSize.Checked Then
                horizontalTypeStr = "族名称 类型名称"
            ElseIf frm.cb_PipeAceSysType.Checked Then
                horizontalTypeStr = "族名称"
            ElseIf frm.cb_PipeAceSize.Checked Then
                horizontalTypeStr = "类型名称"
            End If
        End If
        Return horizontalTypeStr
    End Function
    ''' <summary>
    ''' Builds the vertical cable tray name from three boxes. cb_CableVerType also enables the
    ''' parameter write in Execute, so checking it both writes and shows the tray type.
    ''' </summary>
    Private Function CableGetVerTypeName() As String
        Dim verTypeStr = ""
        If frm.cb_CableVerSysType.Checked AndAlso frm.cb_CableVerType.Checked AndAlso frm.cb_CableVerSize.Checked Then
            verTypeStr = "设备类型 桥架类型 尺寸"
        ElseIf frm.cb_CableVerSysType.Checked AndAlso frm.cb_CableVerType.Checked Then
            verTypeStr = "设备类型 桥架类型"
        ElseIf frm.cb_CableVerSysType.Checked AndAlso frm.cb_CableVerSize.Checked Then
            verTypeStr = "设备类型 尺寸"
        ElseIf frm.cb_CableVerType.Checked AndAlso frm.cb_CableVerSize.Checked Then
            verTypeStr = "桥架类型 尺寸"
        ElseIf frm.cb_CableVerSysType.Checked Then
            verTypeStr = "设备类型"
        ElseIf frm.cb_CableVerType.Checked Then
            verTypeStr = "桥架类型"
        ElseIf frm.cb_CableVerSize.Checked Then
            verTypeStr = "尺寸"
        End If

        Return verTypeStr
    End Function
    ''' <summary>
    ''' Builds the horizontal cable tray name from four boxes; all fifteen non-empty combinations
    ''' are listed, largest first, keeping the order device, tray type, size, offset.
    ''' </summary>
    Private Function CableGetHorTypeName() As String
        Dim horizontalTypeStr = ""
        ' With all four boxes checked the name is "设备类型 桥架类型 尺寸 端点偏移"; with only size and offset
        ' it falls through to "尺寸 端点偏移".
        If frm.cb_CableSysType.Checked AndAlso frm.cb_CableType.Checked AndAlso frm.cb_CableSize.Checked AndAlso frm.cb_CableLevel.Checked Then
            horizontalTypeStr = "设备类型 桥架类型 尺寸 端点偏移"
        ElseIf frm.cb_CableSysType.Checked AndAlso frm.cb_CableType.Checked AndAlso frm.cb_CableSize.Checked Then
            horizontalTypeStr = "设备类型 桥架类型 尺寸"
        ElseIf frm.cb_CableSysType.Checked AndAlso frm.cb_CableType.Checked AndAlso frm.cb_CableLevel.Checked Then
            horizontalTypeStr = "设备类型 桥架类型 端点偏移"
        ElseIf frm.cb_CableSysType.Checked AndAlso frm.cb_CableSize.Checked AndAlso frm.cb_CableLevel.Checked Then
            horizontalTypeStr = "设备类型 尺寸 端点偏移"
        ElseIf frm.cb_CableType.Checked AndAlso frm.cb_CableSize.Checked AndAlso frm.cb_CableLevel.Checked Then
            horizontalTypeStr = "桥架类型 尺寸 端点偏移"

        ElseIf frm.cb_CableSysType.Checked AndAlso frm.cb_CableType.Checked Then
            horizontalTypeStr = "设备类型 桥架类型"
        ElseIf frm.cb_CableSysType.Checked AndAlso frm.cb_CableSize.Checked Then
            horizontalTypeStr = "设备类型 尺寸"
        ElseIf frm.cb_CableSysType.Checked AndAlso frm.cb_CableLevel.Checked Then
            horizontalTypeStr = "设备类型 端点偏移"
        ElseIf frm.cb_CableType.Checked AndAlso frm.cb_CableSize.Checked Then
            horizontalTypeStr = "桥架类型 尺寸"
        ElseIf frm.cb_CableType.Checked AndAlso frm.cb_CableLevel.Checked Then
            horizontalTypeStr = "桥架类型 端点偏移"
        ElseIf frm.cb_CableSize.Checked AndAlso frm.cb_CableLevel.Checked Then
            horizontalTypeStr = "尺寸 端点偏移"
        ElseIf frm.cb_CableSysType.Checked Then
            horizontalTypeStr = "设备类型"
        ElseIf frm.cb_CableType.Checked Then
            horizontalTypeStr = "桥架类型"
        ElseIf frm.cb_CableSize.Checked Then
            horizontalTypeStr = "尺寸"
        ElseIf frm.cb_CableLevel.Checked Then
            horizontalTypeStr = "端点偏移"
        End If

        Return horizontalTypeStr
    End Function

    '获取FamilySymbol
    Private Function GetTagType(builtCate As BuiltInCategory, tagName As String) As FamilySymbol
        ' Looks in the document first, so a family loaded in an earlier run is reused and not
        ' loaded again.
        Dim tagType As FamilySymbol = Nothing


        '获取名字为tagName的FamilySymbol
        tagType = GetFamilySymbol(builtCate, tagName)
        ' Only when no symbol of that name exists is the tab's tag family file loaded from disk.
        If tagType Is Nothing Then
            '若没有，则载入并创建类型
            Dim tagFamily As Family = Nothing

            ' The family file is chosen by tab caption; a caption matching no case leaves
            ' tagFamily Nothing and the method returns Nothing.
            If frm.TabControl1.SelectedTab.Text = "管道" Then
                tagFamily = GetFamily(Nothing, "管道标注")

            ElseIf frm.TabControl1.SelectedTab.Text = "风管" Then
                tagFamily = GetFamily(Nothing, "风管标注")
            ElseIf frm.TabControl1.SelectedTab.Text = "桥架" Then
                tagFamily = GetFamily(Nothing, "桥架标注")
            ElseIf frm.TabControl1.SelectedTab.Text = "套管" Then
                tagFamily = GetFamily(Nothing, "管道附件标注")
            End If

            ' Loading succeeded, so the document is searched again; the symbol is found only if
            ' the family file defines a type with exactly this name.
            If tagFamily IsNot Nothing Then

                '从family中获取所需的名为tagName的类型
                tagType = GetFamilySymbol(builtCate, tagName)
                ' A newly loaded symbol may be inactive, and Activate needs the open transaction
                ' the caller started.
                If tagType IsNot Nothing Then
                    tagType.Activate()
                End If
            End If
        End If
        Return tagType
    End Function
    '从族文件中获取FamilySymbol
    Private Function GetFamilySymbol(builtCate As BuiltInCategory, tagName As String) As FamilySymbol

        ' Returns the first symbol in the category whose Name equals tagName exactly, including
        ' spaces, or Nothing if none matches.
        Dim symbolType As FamilySymbol = Nothing
        Dim symbolFilter As New FilteredElementCollector(m_doc)
        ' OfCategory and OfClass narrow the same collector in place, so the loop sees only family
        ' symbols of the given tag category.
        symbolFilter.OfCategory(builtCate).OfClass(GetType(FamilySymbol))
        For Each tempSym As Element In symbolFilter.ToList
            Dim type = DirectCast(tempSym, FamilySymbol)
            If type.Name = tagName Then
                symbolType = type
                Exit For
            End If
        Next

        Return symbolType
    End Function
    '载入族文件，返回Family对象
    Private Function GetFamily(FileName As String, familyName As String) As Family

        ' family is passed by reference to LoadFamily below and stays Nothing if the file is
        ' missing or loading fails.
        Dim family As Family = Nothing
        If family Is Nothing Then

            Dim fami_path As String = ""
            ' A Nothing FileName compares equal to "" in Visual Basic, so callers passing Nothing
            ' get the path <assembly folder>\RFA\<Revit version>\<familyName>.rfa; a non-empty
            ' FileName adds one subfolder.
            If FileName = "" Then
                fami_path = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\RFA\" + m_doc.Application.VersionNumber + "\" & familyName & ".rfa"
            Else
                fami_path = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\RFA\" + m_doc.Application.VersionNumber + "\" & FileName & "\" & familyName & ".rfa"
            End If
            ' Dir returns an empty string when no file matches the path, so a missing family file
            ' gives Nothing instead of a load error.
            If Dir(fami_path) = "" Then Return Nothing
            ' LoadFamily changes the document and must run inside the caller's open transaction.
            m_doc.LoadFamily(fami_path, family)
        End If

        Return family
    End Function
    ''' <summary>
    ''' Places one tag per element in the active view and then switches it to tagType when the
    ''' created tag's type differs from it.
    ''' </summary>
    Private Sub CreataTag(elems As List(Of Element), tagType As FamilySymbol, pipeType As PipeTypeEnum)

        For Each elem In elems
            ' Curve-located elements such as pipes, ducts and trays take this branch;
            ' point-located ones such as accessories take the next; anything else is skipped.
            If TypeOf elem.Location Is LocationCurve Then
                Dim curve = CType(elem.Location, LocationCurve).Curve
                Dim point1 = curve.GetEndPoint(0)
                Dim point2 = curve.GetEndPoint(1)
                ' Revit stores lengths in feet, so multiplying by 304.8 gives millimetres; only X
                ' and Y are kept, so the angle is measured in plan.
                Dim p1 = New PointDoubleClass.PointDouble(point1.X * 304.8, point1.Y * 304.8)
                Dim p2 = New PointDoubleClass.PointDouble(point2.X * 304.8, point2.Y * 304.8)
                Dim angle = PointFunc.GetLineAngle(p1, p2)

                Dim tagPoint As XYZ = Nothing
                ' Evaluate with normalized parameter 0.5 gives the midpoint of the curve; vertical
                ' runs use the first end point instead.
                If pipeType = PipeTypeEnum.HorPipe Then
                    tagPoint = curve.Evaluate(0.5, True)
                ElseIf pipeType = PipeTypeEnum.VerPipe Then
                    tagPoint = point1
                End If


                Dim tag As IndependentTag = Nothing
                If pipeType = PipeTypeEnum.HorPipe Then
                    ' A horizontal run whose angle is within 0.1 of 0 or 180 lies along the view's
                    ' X axis and gets a horizontal tag; any other direction gets a vertical one.
                    If Math.Abs(angle) <= 0.1 OrElse Math.Abs(angle - 180.0) <= 0.1 Then
                        tag = IndependentTagCreate(m_doc.ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, tagPoint)
                    Else
                        tag = IndependentTagCreate(m_doc.ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Vertical, tagPoint)
                    End If
                ElseIf pipeType = PipeTypeEnum.VerPipe Then
                    tag = IndependentTagCreate(m_doc.ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, tagPoint)
                End If

                ' IndependentTagCreate returns Nothing when creation throws, so that element is
                ' skipped and the loop goes on.
                If tag Is Nothing Then
                    Continue For
                End If

                ' Tags are created by category, which picks the category's default tag type, so
                ' the requested type is applied afterwards.
                If tagType IsNot Nothing AndAlso tag.GetTypeId <> tagType.Id Then
                    tag.ChangeTypeId(tagType.Id)
                End If

            ElseIf TypeOf elem.Location Is LocationPoint Then
                ' Point-located elements are always tagged horizontally at their insertion point,
                ' whichever group they were sorted into.
                Dim point = (CType(elem.Location, LocationPoint)).Point
                Dim tag As IndependentTag = Nothing
                If pipeType = PipeTypeEnum.HorPipe Then
                    tag = IndependentTagCreate(m_doc.ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, point)
                ElseIf pipeType = PipeTypeEnum.VerPipe Then
                    tag = IndependentTagCreate(m_doc.ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, point)
                End If
                If tag Is Nothing Then
                    Continue For
                End If
                If tagType IsNot Nothing AndAlso tag.GetTypeId <> tagType.Id Then
                    tag.ChangeTypeId(tagType.Id)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Wraps the version helper: the owner view must be a View, and any exception during creation
    ''' is swallowed so the caller gets Nothing.
    ''' </summary>
    Private Function IndependentTagCreate(ByVal ownerDBView As Element, ByVal element As Element, ByVal addLeader As Boolean,
                                     ByVal tagMode As TagMode, ByVal tagOrientation As TagOrientation,
                                     ByVal pnt As XYZ) As IndependentTag

        Dim view As Autodesk.Revit.DB.View = Nothing


        view = CType(ownerDBView, Autodesk.Revit.DB.View)
        Dim Tag As IndependentTag = Nothing
        Try
            ' The tag is attached through a reference to the whole element, not to a face or edge.
            Dim ref As Reference = New Reference(element)
            Tag = RevitLibIxreVik.RevitVersionClass.IndependentTagCreate(m_doc, view.Id, ref, addLeader,
                                                                           tagMode, tagOrientation, pnt)

        Catch ex As Exception
            '标记出错
        Finally
        End Try
        Return Tag
    End Function
    '区分水平管道和竖向管道
    Private Sub PipeClasify(elems As IList(Of Element), verPipeList As List(Of Element), horizontalPipe As List(Of Element))
        ' Every tab except the sleeve tab sorts each element by its own location curve.
        If frm.TabControl1.SelectedTab.Text <> "套管" Then
            For Each elem As Element In elems
                Try
                    If Not elem.IsValidObject Then
                        Continue For
                    End If

                    ' Elements without a curve location are dropped here and are never tagged.
                    Dim locationCurve As LocationCurve = TryCast(elem.Location, LocationCurve)
                    If locationCurve Is Nothing Then
                        Continue For
                    End If
                    Dim curve = locationCurve.Curve
                    Dim p1 = curve.GetEndPoint(0)
                    Dim p2 = curve.GetEndPoint(1)
                    ' An end point height difference above 0.1 foot counts as vertical; for
                    ' example ends at Z 3.0 and 3.05 differ by 0.05 and stay horizontal.
                    If Math.Abs(p1.Z - p2.Z) > 0.1 Then
                        verPipeList.Add(elem)
                    Else
                        horizontalPipe.Add(elem)
                    End If

                Catch ex As Exception

                End Try

            Next
        Else



            ' Sleeves have no curve, so each one is sorted by a curve element that passes through
            ' its bounding box.
            If frm.TabControl1.SelectedTab.Text = "套管" Then
                ' The picked sleeves themselves are excluded so that only surrounding elements are
                ' tested.
                Dim linkedIds = elems.Select(Function(x) x.Id).ToList()

                For Each e As Element In elems
                    Try
                        Dim filterElems = New List(Of Element)

                        ' The box is taken in the active view; if it is Nothing the Outline call
                        ' throws and the catch leaves that sleeve in neither list.
                        Dim bbx = e.get_BoundingBox(m_doc.ActiveView)
                        Dim elemFilter = New FilteredElementCollector(m_doc)
                        Dim outline = New Outline(bbx.Min, bbx.Max)
                        Dim boxFilter = New BoundingBoxIntersectsFilter(outline)
                        ' The collector is not limited to any category, so any curve-located
                        ' element in the box, such as a pipe, duct or tray, can decide the
                        ' sleeve's group.
                        filterElems = elemFilter.WherePasses(boxFilter).Excluding(linkedIds).ToList()
                        For Each item As Element In filterElems
                            If Not item.IsValidObject Then
                                Continue For
                            End If

                            ' Elements in the box without a curve location are passed over until
                            ' one with a curve is found.
                            Dim locationCurve As LocationCurve = TryCast(item.Location, LocationCurve)
                            If locationCurve Is Nothing Then
                                Continue For
                            End If
                            Dim curve = locationCurve.Curve
                            Dim p1 = curve.GetEndPoint(0)
                            Dim p2 = curve.GetEndPoint(1)
                            If Math.Abs(p1.Z - p2.Z) > 0.1 Then
                                verPipeList.Add(e)
                            Else
                                horizontalPipe.Add(e)
                            End If

                            ' Only the first curve element found decides, so each sleeve is added
                            ' to at most one list.
                            Exit For
                        Next


                    Catch ex As Exception

                    End Try

                Next
            End If

        End If

    End Sub
    ''' <summary>
    ''' Returns the name Revit uses to identify this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "CreateTag"
    End Function
End Class
