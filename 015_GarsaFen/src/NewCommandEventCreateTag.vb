' Lets the user window-select elements of the kind chosen by the form's active tab and places
' independent tags on them in the active view. Execute builds a SelectFilterPipe from the tab
' caption and picks the elements. PipeClasify then splits them into vertical and horizontal lists
' by the height change of a location curve; sleeves take that curve from a neighbouring element.
' The Get*TypeName functions turn the form's check boxes into a tag type name. GetTagType finds
' that FamilySymbol or loads the tab's tag family from the add-in's RFA folder, and CreataTag
' places each tag and switches it to that type. The frm field must be set before the event runs,
' and doc is only assigned inside Execute, so the helpers depend on running from it.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports GraphicsMathLib
''' <summary>
''' Runs in Revit's API context when its ExternalEvent is raised, which is what allows Execute to
''' open transactions on the active document.
''' </summary>
Public Class NewCommandEventCreateTag
    Implements IExternalEventHandler

    ''' <summary>
    ''' Supplies the active tab and every option check box and text box read below; it must be
    ''' assigned before the event is raised.
    ''' </summary>
    Public frm As PipeTagCreateFrm
    ''' <summary>
    ''' Active document, assigned at the start of Execute and shared by the lookup, load and tag
    ''' helpers.
    ''' </summary>
    Dim doc As Document

    ''' <summary>
    ''' Chooses placement in CreataTag: HorPipe tags curves at their midpoint with orientation taken
    ''' from the run's angle, VerPipe tags at the start point with a horizontal tag.
    ''' </summary>
    Enum PipeTypeEnum
        HorPipe
        VerPipe
    End Enum

    ''' <summary>
    ''' Cable trays take a separate branch because their tag names come from CableGet*TypeName and
    ''' the form can also write a tray type parameter before tagging.
    ''' </summary>
    Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute

        doc = app.ActiveUIDocument.Document
        ' The tab caption drives the filter type, which check boxes are read, the tag category and
        ' which tag family file is loaded.
        Dim tabname As String = frm.TabControl1.SelectedTab.Text

        Dim selectList As New List(Of Element)
        Dim selectFilter As New SelectFilterPipe
        '选择过滤
        Select Case tabname

            ' Each case pairs the short runtime class name that SelectFilterPipe compares with the
            ' category it also requires; sleeves are pipe accessories, so they match as
            ' FamilyInstance in OST_PipeAccessory.
            Case "管道"
                selectFilter.pipeType = "Pipe"
                selectFilter.category = BuiltInCategory.OST_PipeCurves

            Case "风管"
                selectFilter.pipeType = "Duct"
                selectFilter.category = BuiltInCategory.OST_DuctCurves
            Case "桥架"
                selectFilter.pipeType = "CableTray"
                selectFilter.category = BuiltInCategory.OST_CableTray
            Case "套管"
                selectFilter.pipeType = "FamilyInstance"
                selectFilter.category = BuiltInCategory.OST_PipeAccessory
        End Select


        Dim pipeRef As List(Of Reference) = Nothing
        Try

            ' PickObjects throws when the user cancels the selection, so any exception here ends
            ' the command without changing the model.
            pipeRef = app.ActiveUIDocument.Selection.PickObjects(
            ObjectType.Element, selectFilter, "请窗选要标注的管道").ToList()

        Catch ex As Exception
            Exit Sub
        End Try
        ' An empty pick shows a message and stops before any transaction is created.
        If pipeRef.Count = 0 Then
            System.Windows.MessageBox.Show("未框选构件")
            Exit Sub
        End If
        For Each r As Reference In pipeRef
            Dim elem As Element = doc.GetElement(r)
            selectList.Add(elem)
        Next
        If selectList.Count = 0 Then Return


        ' tr wraps tag creation; in this branch the type lookup and family loading run earlier in
        ' tr2, so the symbols are loaded and activated before any tag uses them.
        Dim tr As New Transaction(doc, "get tag")

        '分类处理
        If selectFilter.pipeType <> "CableTray" Then
            Dim verPipeList As New List(Of Element)
            Dim horizontalPipe As New List(Of Element)
            '管道竖向排序
            PipeClasify(selectList, verPipeList, horizontalPipe)

            '横向管道
            Dim horpipetypeName As String = ""

            horpipetypeName = GetHorTypeName()
            '竖向管道


            Dim valpipetypeName As String = ""
            valpipetypeName = GetVerTypeName()
            Dim tagTypeHorPipe As FamilySymbol = Nothing
            Dim tagTypeVerPipe As FamilySymbol = Nothing

            Dim tr2 As New Transaction(doc, "create tag")
            tr2.Start()
            Dim builtCate As BuiltInCategory
            ' Maps the picked kind to the tag category searched by GetTagType; sleeves use pipe
            ' accessory tags.
            If selectFilter.pipeType Is "Pipe" Then
                builtCate = BuiltInCategory.OST_PipeTags
            ElseIf selectFilter.pipeType Is "Duct" Then
                builtCate = BuiltInCategory.OST_DuctTags
            ElseIf selectFilter.pipeType Is "FamilyInstance" Then
                builtCate = BuiltInCategory.OST_PipeAccessoryTags

            End If

            ' An empty name means no box is ticked for that orientation, so that group gets no tag
            ' type and is skipped below.
            If Not String.IsNullOrEmpty(horpipetypeName) Then
                tagTypeHorPipe = GetTagType(builtCate, horpipetypeName)
            End If
            If Not String.IsNullOrEmpty(valpipetypeName) Then
                tagTypeVerPipe = GetTagType(builtCate, valpipetypeName)
            End If
            tr2.Commit()

            Try

                tr.Start()
                ' Both groups are tagged in one transaction, so an exception in either rolls back
                ' every tag from this run and shows the message with its stack trace.
                If horizontalPipe.Count > 0 AndAlso tagTypeHorPipe IsNot Nothing Then
                    CreataTag(horizontalPipe, tagTypeHorPipe, PipeTypeEnum.HorPipe)
                End If
                If verPipeList.Count > 0 AndAlso tagTypeVerPipe IsNot Nothing Then
                    CreataTag(verPipeList, tagTypeVerPipe, PipeTypeEnum.VerPipe)
                End If

                tr.Commit()
            Catch ex As Exception
                MsgBox(ex.Message + vbLf + ex.StackTrace)
                tr.RollBack()
            End Try

        Else
            '桥架分类处理
            If selectFilter.pipeType Is "CableTray" Then
                Dim verPipeList As New List(Of Element)
                Dim horizontalPipe As New List(Of Element)
                '管道竖向排序
                PipeClasify(selectList, verPipeList, horizontalPipe)


                ' When the box is ticked and text is given, the tray type parameter of each
                ' horizontal tray is overwritten in its own committed transaction before any tag
                ' exists; trays without that parameter are left unchanged.
                If Not String.IsNullOrEmpty(frm.Tbx_CableType.Text) AndAlso frm.cb_CableType.Checked Then
                    Using tras As New Transaction(doc, "Set CableType")
                        tras.Start()
                        For Each elm As Element In horizontalPipe
                            Dim param As Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(elm, "桥架类型")
                            If param IsNot Nothing Then
                                param.Set(frm.Tbx_CableType.Text)
                            End If
                        Next
                        tras.Commit()
                    End Using
                End If

                ' Same write for vertical trays, using TextBox2 and the vertical check box.
                If Not String.IsNullOrEmpty(frm.TextBox2.Text) AndAlso frm.cb_CableVerType.Checked Then
                    '选中后修改竖直参数
                    Using tras As New Transaction(doc, "Set CableType")
                        tras.Start()
                        For Each elm As Element In verPipeList
                            Dim param As Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(elm, "桥架类型")
                            If param IsNot Nothing Then
                                param.Set(frm.TextBox2.Text)
                            End If
                        Next
                        tras.Commit()
                    End Using
                End If


                '桥架标记
                Dim builtCate As BuiltInCategory = BuiltInCategory.OST_CableTrayTags
                '横向管道
                Dim horpipetypeName As String = ""
                '竖向管道
                Dim valpipetypeName As String = ""
                horpipetypeName = CableGetHorTypeName()
                valpipetypeName = CableGetVerTypeName()
                ' Here tr itself holds the type lookup and any family load, is committed, and is
                ' then started again for the tags.
                tr.Start()
                Dim tagTypeHorPipe As FamilySymbol = Nothing
                Dim tagTypeVerPipe As FamilySymbol = Nothing
                If Not String.IsNullOrEmpty(horpipetypeName) Then
                    tagTypeHorPipe = GetTagType(builtCate, horpipetypeName)
                End If
                If Not String.IsNullOrEmpty(valpipetypeName) Then
                    tagTypeVerPipe = GetTagType(builtCate, valpipetypeName)
                End If
                tr.Commit()

                Try
                    tr.Start()
                    If horizontalPipe.Count > 0 AndAlso tagTypeHorPipe IsNot Nothing Then
                        CreataTag(horizontalPipe, tagTypeHorPipe, PipeTypeEnum.HorPipe)
                    End If
                    If verPipeList.Count > 0 AndAlso tagTypeVerPipe IsNot Nothing Then
                        CreataTag(verPipeList, tagTypeVerPipe, PipeTypeEnum.VerPipe)
                    End If

                    tr.Commit()
                Catch ex As Exception
                    MsgBox(ex.Message + vbLf + ex.StackTrace)
                    tr.RollBack()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' 获取数字
    ''' </summary>
    ''' <param name="strp"></param>
    ''' <returns></returns>
    Private Function GetNumbers(ByVal strp As String) As String

        ' Returns the span from the first numeric character to the last one, keeping whatever lies
        ' between them: "DN100-200mm" has st = 2 and et = 8, so Substring(2, 7) gives "100-200".
        ' Null, blank or digit-free input gives an empty string.
        Dim numString As String = String.Empty
        Dim st As Integer = -1              '标记起始位置
        Dim et As Integer = -1              '标记终点为止
        If strp Is Nothing OrElse strp.Trim() = "" Then Return ""

        For i As Integer = 0 To strp.Length - 1
            Dim a As Char = strp.Chars(i)
            If Char.IsNumber(a) Then
                If st = -1 Then st = i      '只记下第一个数字的位置
                et = i              '随时记下数字的位置
            End If
        Next
        If st <> -1 AndAlso et <> -1 Then
            numString = strp.Substring(st, et - st + 1)
        End If
        Return numString

    End Function


    ''' <summary>
    ''' 竖向管道策略
    ''' </summary>
    ''' <returns></returns>
    Private Function GetVerTypeName() As String
        ' The returned text must equal a tag type name exactly, since GetFamilySymbol matches on
        ' name. Both boxes give the two-part name, one box gives that part alone, and none gives
        ' empty. The 桥架 tab also gives empty here because trays use CableGetVerTypeName.
        Dim verpipetypeName As String = ""
        Select Case frm.TabControl1.SelectedTab.Text
            Case "管道"
                If frm.cb_VerPipeSysType.Checked AndAlso frm.cb_VerPipeSize.Checked Then
                    verpipetypeName = "系统类型 尺寸"
                ElseIf frm.cb_VerPipeSysType.Checked Then
                    verpipetypeName = "系统类型"
                ElseIf frm.cb_VerPipeSize.Checked Then
                    verpipetypeName = "尺寸"
                End If

            Case "风管"

                If frm.cb_DuctVerSysType.Checked AndAlso frm.cb_DuctVerSize.Checked Then
                    verpipetypeName = "系统类型 尺寸"
                ElseIf frm.cb_DuctVerSysType.Checked Then
                    verpipetypeName = "系统类型"
                ElseIf frm.cb_DuctVerSize.Checked Then
                    verpipetypeName = "尺寸"
                End If
            Case "套管"

                If frm.cb_PipeAceVerSysType.Checked AndAlso frm.cb_PipeAceVerSize.Checked Then
                    verpipetypeName = "族名称 类型名称"
                ElseIf frm.cb_PipeAceVerSysType.Checked Then
                    verpipetypeName = "族名称"
                ElseIf frm.cb_PipeAceVerSize.Checked Then
                    verpipetypeName = "类型名称"
                End If

        End Select
        Return verpipetypeName
    End Function

    ''' <summary>
    ''' 横向管道策略
    ''' </summary>
    ''' <returns></returns>
    Private Function GetHorTypeName() As String
        ' The three-box combination is tested first, then each pair, then single boxes, so the
        ' fullest name wins. For example, size and offset ticked without system type fail the
        ' first three tests and return "尺寸 端点偏移". Parts always keep the order system type, size,
        ' offset.
        Dim horpipetypeName As String = ""
        Select Case frm.TabControl1.SelectedTab.Text
            Case "管道"
                If frm.cb_PipeSysType.Checked AndAlso frm.cb_PipeLevel.Checked AndAlso frm.cb_PipeSize.Checked Then
                    horpipetypeName = "系统类型 尺寸 端点偏移"

                ElseIf frm.cb_PipeSysType.Checked AndAlso frm.cb_PipeSize.Checked Then
                    horpipetypeName = "系统类型 尺寸"
                ElseIf frm.cb_PipeSysType.Checked AndAlso frm.cb_PipeLevel.Checked Then
                    horpipetypeName = "系统类型 端点偏移"
                ElseIf frm.cb_PipeLevel.Checked AndAlso frm.cb_PipeSize.Checked Then
                    horpipetypeName = "尺寸 端点偏移"
                ElseIf frm.cb_PipeSysType.Checked Then
                    horpipetypeName = "系统类型"
                ElseIf frm.cb_PipeLevel.Checked Then
                    horpipetypeName = "端点偏移"
                ElseIf frm.cb_PipeSize.Checked Then
                    horpipetypeName = "尺寸"
                End If
            Case "风管"
                If frm.cb_DuctSysType.Checked AndAlso frm.cb_DuctLevel.Checked AndAlso frm.cb_DuctSize.Checked Then
                    horpipetypeName = "系统类型 尺寸 端点偏移"

                ElseIf frm.cb_DuctSysType.Checked AndAlso frm.cb_DuctSize.Checked Then
                    horpipetypeName = "系统类型 尺寸"
                ElseIf frm.cb_DuctSysType.Checked AndAlso frm.cb_DuctLevel.Checked Then
                    horpipetypeName = "系统类型 端点偏移"
                ElseIf frm.cb_DuctLevel.Checked AndAlso frm.cb_DuctSize.Checked Then
                    horpipetypeName = "尺寸 端点偏移"
                ElseIf frm.cb_DuctSysType.Checked Then
                    horpipetypeName = "系统类型"
                ElseIf frm.cb_DuctLevel.Checked Then
                    horpipetypeName = "端点偏移"
                ElseIf frm.cb_DuctSize.Checked Then
                    horpipetypeName = "尺寸"
                End If
            Case "套管"

                If frm.cb_PipeAceSysType.Checked AndAlso frm.cb_PipeAceSize.Checked Then
                    horpipetypeName = "族名称 类型名称"
                ElseIf frm.cb_PipeAceSysType.Checked Then
                    horpipetypeName = "族名称"
                ElseIf frm.cb_PipeAceSize.Checked Then
                    horpipetypeName = "类型名称"
                End If

        End Select
        Return horpipetypeName
    End Function


    ''' <summary>
    ''' 桥架竖向管道策略
    ''' </summary>
    ''' <returns></returns>
    Private Function CableGetVerTypeName() As String
        ' Tray names use up to three parts in the fixed order 设备类型, 桥架类型, 尺寸, and the seven
        ' branches cover every non-empty combination of the three boxes, largest first.
        Dim verpipetypeName As String = ""

        ' cb_CableVerType is also the switch in Execute that writes TextBox2 into the trays' type
        ' parameter, so ticking it both sets that value and adds that part to the tag name.
        If frm.cb_CableVerSysType.Checked AndAlso frm.cb_CableVerType.Checked AndAlso frm.cb_CableVerSize.Checked Then
            verpipetypeName = "设备类型 桥架类型 尺寸"

        ElseIf frm.cb_CableVerSysType.Checked AndAlso frm.cb_CableVerType.Checked Then
            verpipetypeName = "设备类型 桥架类型"
        ElseIf frm.cb_CableVerSysType.Checked AndAlso frm.cb_CableVerSize.Checked Then
            verpipetypeName = "设备类型 尺寸"
        ElseIf frm.cb_CableVerType.Checked AndAlso frm.cb_CableVerSize.Checked Then
            verpipetypeName = "桥架类型 尺寸"
        ElseIf frm.cb_CableVerSysType.Checked Then
            verpipetypeName = "设备类型"
        ElseIf frm.cb_CableVerType.Checked Then
            verpipetypeName = "桥架类型"
        ElseIf frm.cb_CableVerSize.Checked Then
            verpipetypeName = "尺寸"
        End If

        Return verpipetypeName
    End Function

    ''' <summary>
    ''' 桥架横向管道策略
    ''' </summary>
    ''' <returns></returns>
    Private Function CableGetHorTypeName() As String
        ' With four boxes there are fifteen non-empty combinations and all fifteen are listed,
        ' from four boxes down to one; each name keeps the order 设备类型, 桥架类型, 尺寸, 端点偏移.
        Dim horpipetypeName As String = ""

        If frm.cb_CableSysType.Checked AndAlso frm.cb_CableType.Checked AndAlso frm.cb_CableSize.Checked AndAlso frm.cb_CableLevel.Checked Then
            horpipetypeName = "设备类型 桥架类型 尺寸 端点偏移"

        ElseIf frm.cb_CableSysType.Checked AndAlso frm.cb_CableType.Checked AndAlso frm.cb_CableSize.Checked Then
            horpipetypeName = "设备类型 桥架类型 尺寸"

        ElseIf frm.cb_CableSysType.Checked AndAlso frm.cb_CableType.Checked AndAlso frm.cb_CableLevel.Checked Then
            horpipetypeName = "设备类型 桥架类型 端点偏移"

        ElseIf frm.cb_CableSysType.Checked AndAlso frm.cb_CableSize.Checked AndAlso frm.cb_CableLevel.Checked Then
            horpipetypeName = "设备类型 尺寸 端点偏移"

        ElseIf frm.cb_CableType.Checked AndAlso frm.cb_CableSize.Checked AndAlso frm.cb_CableLevel.Checked Then
            horpipetypeName = "桥架类型 尺寸 端点偏移"
        ElseIf frm.cb_CableSysType.Checked AndAlso frm.cb_CableType.Checked Then
            horpipetypeName = "设备类型 桥架类型"
        ElseIf frm.cb_CableSysType.Checked AndAlso frm.cb_CableSize.Checked Then
            horpipetypeName = "设备类型 尺寸"
        ElseIf frm.cb_CableSysType.Checked AndAlso frm.cb_CableLevel.Checked Then
            horpipetypeName = "设备类型 端点偏移"
        ElseIf frm.cb_CableType.Checked AndAlso frm.cb_CableSize.Checked Then
            horpipetypeName = "桥架类型 尺寸"
        ElseIf frm.cb_CableType.Checked AndAlso frm.cb_CableLevel.Checked Then
            horpipetypeName = "桥架类型 端点偏移"
        ElseIf frm.cb_CableSize.Checked AndAlso frm.cb_CableLevel.Checked Then
            horpipetypeName = "尺寸 端点偏移"
        ElseIf frm.cb_CableSysType.Checked Then
            horpipetypeName = "设备类型"

        ElseIf frm.cb_CableType.Checked Then
            horpipetypeName = "桥架类型"

        ElseIf frm.cb_CableSize.Checked Then
            horpipetypeName = "尺寸"

        ElseIf frm.cb_CableLevel.Checked Then
            horpipetypeName = "端点偏移"
        End If

        Return horpipetypeName
    End Function

    Private Function GetTagType(ByVal builtCate As BuiltInCategory, ByVal tagName As String) As FamilySymbol

        ' First looks for an already loaded tag type of that category with exactly this name.
        Dim familySymbol = GetFamilySymbol(builtCate, tagName)

        If familySymbol Is Nothing Then
            Dim familu As Family = Nothing

            ' If none exists, loads the tag family file named after the active tab and searches
            ' again, activating the new symbol so tags can use it. Loading and Activate need an
            ' open transaction, which both callers provide. Returns Nothing when the file is
            ' absent or holds no type of that name.
            If frm.TabControl1.SelectedTab.Text = "管道" Then
                familu = GetFamily(Nothing, "管道标注")
            ElseIf frm.TabControl1.SelectedTab.Text = "风管" Then
                familu = GetFamily(Nothing, "风管标注")

            ElseIf frm.TabControl1.SelectedTab.Text = "桥架" Then
                familu = GetFamily(Nothing, "桥架标注")
            ElseIf frm.TabControl1.SelectedTab.Text = "套管" Then
                familu = GetFamily(Nothing, "管道附件标注")
            End If
            If familu IsNot Nothing Then
                familySymbol = GetFamilySymbol(builtCate, tagName)
                If familySymbol IsNot Nothing Then
                    familySymbol.Activate()
                End If
            End If
        End If
        Return familySymbol

    End Function

    Private Function GetFamilySymbol(ByVal builtCate As BuiltInCategory, ByVal tagName As String) As FamilySymbol

        Dim familySymbol As FamilySymbol = Nothing
        ' Scans the tag types of the category and returns the first whose name matches, or Nothing
        ' when none does.
        Dim collector As New FilteredElementCollector(doc)
        collector.OfCategory(builtCate).OfClass(GetType(FamilySymbol))
        For Each fm As FamilySymbol In collector.ToList()
            If fm.Name = tagName Then
                familySymbol = fm
                Exit For
            End If
        Next
        Return familySymbol

    End Function
    Private Function GetFamily(ByVal FileName As String, familyName As String) As Family
        Dim fm As Family = Nothing
        If fm Is Nothing Then
            Dim path As String = ""
            ' Callers pass Nothing, which Visual Basic treats as equal to an empty string, so the
            ' path is the add-in folder\RFA\Revit version number\familyName.rfa; a non-empty
            ' FileName adds one subfolder level.
            If FileName = "" Then
                path = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\RFA\" + doc.Application.VersionNumber + "\" + familyName + ".rfa"

            Else
                path = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\RFA\" + doc.Application.VersionNumber + "\" + FileName + "\" + familyName + ".rfa"
            End If

            ' Dir returns an empty string for a missing file, so this returns Nothing without
            ' calling LoadFamily.
            If Dir(path) = "" Then Return Nothing
            ' fm receives the loaded family through LoadFamily's ByRef argument and is returned as
            ' set there.
            doc.LoadFamily(path, fm)
        End If
        Return fm
    End Function

    Private Sub CreataTag(ByVal elems As List(Of Element), ByVal tagType As FamilySymbol, pipeType As PipeTypeEnum)

        ' Curve-based elements are tagged from their location line, point-based ones such as
        ' sleeves at their insertion point, and elements with neither location are skipped.
        For Each elem As Element In elems
            If TypeOf elem.Location Is LocationCurve Then
                Dim p0 As XYZ
                Dim p1 As XYZ
                Dim locationLine As Curve

                locationLine = DirectCast(elem.Location, LocationCurve).Curve
                p0 = locationLine.GetEndPoint(0)
                p1 = locationLine.GetEndPoint(1)

                Dim pt As XYZ = Nothing
                ' Endpoints are converted from internal feet to millimetres (1 ft = 304.8 mm) in
                ' plan only, since the angle decides only the tag orientation.
                Dim centerPt As New PointDouble(p0.X * 304.8, p0.Y * 304.8)
                Dim pipeEndPt As New PointDouble(p1.X * 304.8, p1.Y * 304.8)
                Dim angle As Double = GraphicsMathLib.ComponentMath.GetLineAngle(centerPt, pipeEndPt)
                If pipeType = PipeTypeEnum.HorPipe Then
                    ' Normalized parameter 0.5 is the midpoint of the curve.
                    pt = locationLine.Evaluate(0.5, True)
                ElseIf pipeType = PipeTypeEnum.VerPipe Then
                    pt = p0
                End If
                Dim menuTag As IndependentTag = Nothing

                If pipeType = PipeTypeEnum.HorPipe Then
                    ' A run whose angle is within 0.1 of 0 or 180 gets a horizontal tag; for
                    ' example, 0.05 or 179.95 stays horizontal, while 45 gets a vertical tag.
                    If Math.Abs(angle) <= 0.1 OrElse Math.Abs(angle - 180) <= 0.1 Then
                        menuTag = IndependentTagCreate(doc.ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, pt)

                    Else
                        menuTag = IndependentTagCreate(
                  doc.ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Vertical, pt)
                    End If

                ElseIf pipeType = PipeTypeEnum.VerPipe Then
                    menuTag = IndependentTagCreate(
              doc.ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, pt)
                End If


                ' A failed creation returns Nothing and the element is left untagged.
                If menuTag Is Nothing Then Continue For
                ' Tags are created by category with that category's default type, then switched to
                ' the requested type only when it differs.
                If tagType IsNot Nothing AndAlso menuTag.GetTypeId() <> tagType.Id Then
                    menuTag.ChangeTypeId(tagType.Id)
                End If
            ElseIf TypeOf elem.Location Is LocationPoint Then

                Dim p As XYZ = (TryCast(elem.Location, LocationPoint)).Point

                Dim menuTag As IndependentTag = Nothing

                ' Point-based elements get a horizontal tag in both groups; the group only changes
                ' which tag type is passed in.
                If pipeType = PipeTypeEnum.HorPipe Then
                    menuTag = IndependentTagCreate(
              doc.ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, p)
                ElseIf pipeType = PipeTypeEnum.VerPipe Then
                    menuTag = IndependentTagCreate(
              doc.ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, p)
                End If


                If menuTag Is Nothing Then Continue For
                If tagType IsNot Nothing AndAlso menuTag.GetTypeId() <> tagType.Id Then
                    menuTag.ChangeTypeId(tagType.Id)
                End If
            End If

        Next
    End Sub

    Private Function IndependentTagCreate(
        ByVal ownerDBView As Autodesk.Revit.DB.Element, ByVal element As Autodesk.Revit.DB.Element, ByVal addLeader As Boolean,
        ByVal tagMode As Autodesk.Revit.DB.TagMode, ByVal tagOrientation As Autodesk.Revit.DB.TagOrientation, ByVal pnt As Autodesk.Revit.DB.XYZ) As Autodesk.Revit.DB.IndependentTag
        'create IndependentTag
        Dim dbView As View = Nothing
        ' The owner must be a View; the only caller passes doc.ActiveView.
        dbView = DirectCast(ownerDBView, Autodesk.Revit.DB.View)

        Dim newIndependentTag As Autodesk.Revit.DB.IndependentTag = Nothing


        Try

            Dim lEleRef As Reference = New Reference(element)

            ' Creation goes through RevitLibIxreVik.RevitVersionClass, and any exception there is
            ' swallowed so Nothing is returned.
            newIndependentTag = RevitLibIxreVik.RevitVersionClass.IndependentTagCreate(doc, dbView.Id, lEleRef, addLeader, tagMode, tagOrientation, pnt)

        Catch ex As Exception

        Finally

        End Try
        Return newIndependentTag
    End Function

    ''' <summary>
    ''' Only appends to the two caller-owned lists, so they should arrive empty.
    ''' </summary>
    Private Sub PipeClasify(ByVal elems As IList(Of Element), ByVal verPipeList As List(Of Element), horizontalPipe As List(Of Element))
        ' Pipes, ducts and trays are classed by their own location curve. An element that is
        ' deleted, has no curve, or throws is placed in neither list and so gets no tag.
        If Not frm.TabControl1.SelectedTab.Text = "套管" Then
            For Each e As Element In elems
                Try
                    If e.IsValidObject = False Then
                        Continue For
                    End If
                    If TryCast((e.Location), LocationCurve) Is Nothing Then
                        Continue For
                    End If
                    Dim locationLine As LocationCurve = TryCast(e.Location, LocationCurve)
                    If locationLine Is Nothing Then Continue For
                    Dim locationCurve As Curve = locationLine.Curve
                    Dim p0 As XYZ = locationCurve.GetEndPoint(0)
                    Dim p1 As XYZ = locationCurve.GetEndPoint(1)


                    ' Endpoint heights differing by more than 0.1 internal units (feet, about 30
                    ' mm) make the element vertical: Z 10.0 to 10.05 stays horizontal, while 10.0
                    ' to 13.0 is vertical.
                    If Math.Abs(p0.Z - p1.Z) > 0.1 Then
                        verPipeList.Add(e)
                    Else
                        horizontalPipe.Add(e)
                    End If

                Catch ex As Exception

                End Try


            Next
        ElseIf frm.TabControl1.SelectedTab.Text = "套管" Then
            ' Sleeves have no curve of their own, so the selected ids are collected to keep
            ' selected sleeves out of each other's neighbour search.
            Dim elemsid As List(Of ElementId) = elems.Select(Function(x) As ElementId
                                                                 Return x.Id
                                                             End Function).ToList()
            For Each e As Element In elems
                Try

                    Dim pipeList As New List(Of Element)
                    ' Any element whose bounding box meets the sleeve's box in the active view is
                    ' a neighbour. A sleeve with no box in the view throws inside the Try and is
                    ' skipped.
                    Dim elobox As BoundingBoxXYZ = e.get_BoundingBox(doc.ActiveView)
                    Dim collector As New FilteredElementCollector(doc)
                    Dim outLine As New Outline(elobox.Min, elobox.Max)
                    Dim boxFilter As New BoundingBoxIntersectsFilter(outLine)
                    Dim sameLayerElems As List(Of Element) = collector.WherePasses(boxFilter).Excluding(elemsid).ToList()
                    ' The first neighbour with a location curve decides, by the same 0.1 height
                    ' test, which list the sleeve joins. Exit For stops it being added twice, and
                    ' a sleeve with no curve-based neighbour joins neither list.
                    For Each el0 As Element In sameLayerElems
                        If (el0.IsValidObject = False) Then
                            Continue For
                        End If
                        If TryCast((el0.Location), LocationCurve) Is Nothing Then
                            Continue For
                        End If
                        Dim locationLine As LocationCurve = TryCast(el0.Location, LocationCurve)
                        If locationLine Is Nothing Then Continue For
                        Dim locationCurve As Curve = locationLine.Curve
                        Dim p0 As XYZ = locationCurve.GetEndPoint(0)
                        Dim p1 As XYZ = locationCurve.GetEndPoint(1)

                        If Math.Abs(p0.Z - p1.Z) > 0.1 Then
                            verPipeList.Add(e)
                        Else
                            horizontalPipe.Add(e)
                        End If
                        Exit For
                    Next
                Catch ex As Exception

                End Try
            Next

        End If
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        ' Name that Revit reports for this external event handler.
        Return "CreateTag"
    End Function
End Class

''' <summary>
''' 管道选择过滤器
''' </summary>
Public Class SelectFilterPipe

    Implements ISelectionFilter
    ''' <summary>
    ''' Short class name to accept, compared with the text after the last dot of the element's
    ''' runtime type name; for example, a runtime type ending in ".Pipe" gives "Pipe".
    ''' </summary>
    Public pipeType As String
    Public category As BuiltInCategory
    Public Function AllowElement(ByVal elem As Element) As [Boolean] Implements ISelectionFilter.AllowElement

        Dim type = elem.[GetType]().ToString()
        type = type.Substring(type.LastIndexOf("."c) + 1)
        ' Both the class name and the category must match, so a FamilyInstance outside the
        ' required category is refused.
        If type = pipeType AndAlso elem.Category.Id.IntegerValue = category Then
            Return True
        End If

        Return False

    End Function

    Public Function AllowReference(ByVal reference As Reference, ByVal position As XYZ) As [Boolean] Implements ISelectionFilter.AllowReference
        ' Execute picks whole elements, and every reference is accepted here, so the element test
        ' above is the only filter.
        Return True
    End Function
End Class
