' Lets the user pick levels and their elements in a dialog, then builds one tagged 3D view per
' picked level, first deleting same-named 3D views if the user agrees. It also collects rebar
' grouped by host element for those elements and exports single views to DWG with one shared set
' of export options. The dialog's results feed both the rebar collection and the view creation,
' and the dialog stays open as an object until the end of BathLogo so its controls can still be
' read. A small lookup maps a category code to a sub-collection index for value queries.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitLib.ElementUtils
Imports RevitLib.ElementIdUtils
Imports FamUtils = RevitLib.FamilyUtils
Imports RevitLib
Imports System.IO
Partial Public Class PublicClass

#Region "三维视图标记"
    ''' <summary>   三维视图标记
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="uidoc"></param>
    Public Shared Sub BathLogo(doc As Document, uidoc As UIDocument, ByVal typeIdList As List(Of Integer), ByVal viwename As String)

        ' The dialog is modal, so every result below is read only after the user closes it.
        Dim LogoFrm As New LogoFrm
        LogoFrm.doc = doc
        LogoFrm.TypeIdList = typeIdList
        LogoFrm.ComponentType = viwename
        LogoFrm.ShowDialog()

        ' Each key is passed to GetElement and its element name is joined with the suffix text box
        ' to form the view name. For example, a level named "F1" with suffix "-3D" gives "F1-3D".
        Dim LevelNameDic = LogoFrm.ResultLevelNameDic
        Dim AsDimension = LogoFrm.RadioButton1.Checked   'True 为标注
        Dim viewlists As New List(Of ElementId)
        Dim viewnamelist As New List(Of String)
        Dim viewCollction As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(View3D)).ToElements
        Dim gelnewviewname As New List(Of String)
        Dim PlanneedGet As New List(Of Element)
        For Each item In LevelNameDic

            gelnewviewname.Add(doc.GetElement(item.Key).Name & LogoFrm.TxtViewName.Text.ToString)
            PlanneedGet.AddRange(item.Value)
        Next
        ' Only existing 3D views whose names exactly match a target name count as clashes.
        For Each item As Element In viewCollction
            If gelnewviewname.Contains(item.Name) Then
                viewlists.Add(item.Id)
                viewnamelist.Add(item.Name)
            End If
        Next
        Dim isView = False
        If viewlists.Count > 0 Then
            ' If the user declines, viewnamelist keeps the clashing names, so the loop below skips
            ' those levels and leaves the old views untouched.
            If MsgBox("存在同名称的视图，是否替换？", vbYesNo, "提示") = vbYes Then
                Dim tran As New Transaction(doc, "EvenThing")
                For ii = viewCollction.Count - 1 To 0 Step -1
                    If gelnewviewname.Contains(viewCollction.Item(ii).Name) Then
                        ' Before deleting the view that is currently active, the UI switches to
                        ' the first other 3D view that has a crop box. If none exists, the active
                        ' view is not changed.
                        If viewCollction.Item(ii).Id = doc.ActiveView.Id Then
                            For Each item As View In viewCollction.
                                 Where(Function(n) TypeOf n Is View).ToList
                                If item.CropBox Is Nothing OrElse item.Id = doc.ActiveView.Id Then Continue For
                                uidoc.ActiveView = item
                                Exit For
                            Next
                        End If
                        ' The same Transaction object is started and committed once per deleted
                        ' view.
                        tran.Start()
                        doc.Delete(viewCollction.Item(ii).Id)
                        tran.Commit()
                    End If
                Next
                ' Once the old views are deleted, clearing the list lets every level get a new
                ' view.
                viewnamelist.Clear()
            End If
        End If
        '获取所有专业钢筋 
        GetRebarData(PlanneedGet, ThreeDViewData)
        For Each oneitem In LevelNameDic
            Dim markList As New List(Of ElementId)
            For Each item1 In oneitem.Value
                markList.Add(item1.Id)
            Next
            Dim el = doc.GetElement(oneitem.Key)
            ' JKNum stays 0 when the scale box is empty or not numeric. Text such as "100" becomes
            ' 100 through VB's implicit conversion.
            Dim JKNum As Integer = 0
            If LogoFrm.CmbScale.Text.ToString <> "" Then
                If IsNumeric(LogoFrm.CmbScale.Text.ToString) Then
                    JKNum = LogoFrm.CmbScale.Text.ToString
                End If
            End If

            ' Levels whose view name was kept from a declined replacement are skipped.
            If Not viewnamelist.Contains(el.Name & LogoFrm.TxtViewName.Text.ToString) Then
                CreateIntag(doc, uidoc, markList, el.Name & LogoFrm.TxtViewName.Text.ToString, AsDimension, LogoFrm.CmbTk.Text, JKNum)
            End If
        Next
        LogoFrm.Dispose()

    End Sub
#End Region
    ''' <summary>
    ''' Reads every rebar from FuncIxreVik.PubModule.doc, not from a passed document, and keeps only
    ''' the rebar hosted by elements in EleList. It then runs GetclassDic once per category group
    ''' and stores the results on ThreeDViewData.
    ''' </summary>
    Public Shared Sub GetRebarData(EleList As List(Of Element), ThreeDViewData As ThreeDViewData)
        Dim newhostAndElem As New Dictionary(Of ElementId, List(Of ElementId))
        Dim newhostAndElem1 As New Dictionary(Of ElementId, Dictionary(Of String, List(Of ElementId)))
        Dim bhList As New List(Of Dictionary(Of String, List(Of ElementId)))
        Dim ZjvsBHClassDic As New Dictionary(Of String, Dictionary(Of String, List(Of ElementId)))
        Dim ElementNeedSet As List(Of ElementId) = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType([Structure].Rebar)).ToElementIds '所有钢筋碰撞检测 所有钢筋

        ' A HashSet keeps the host test for each rebar quick even when the model has many rebars.
        Dim needgetHostHashSet As New HashSet(Of ElementId) '需要检测的宿主列表
        For Each element In EleList
            needgetHostHashSet.Add(element.Id)
        Next

        '挨个判断钢筋宿主ID是否在图纸中
        For Each oneELid In ElementNeedSet
            Dim oneREbar As Element = FuncIxreVik.PubModule.doc.GetElement(oneELid)

            Dim ons As [Structure].Rebar = FuncIxreVik.PubModule.doc.GetElement(oneELid)
            ' Rebar whose host is not one of the selected elements is skipped.
            Dim hostid As ElementId = ons.GetHostId
            If Not needgetHostHashSet.Contains(hostid) Then Continue For

            ' Rebar is grouped per host. Two bars on the same beam give one key with a list of two
            ' ids.
            If Not newhostAndElem.ContainsKey(hostid) Then
                newhostAndElem.Add(hostid, New List(Of ElementId))
            End If
            newhostAndElem(hostid).Add(oneELid)
        Next

        '柱 钢筋国标
        Dim EleList2 As List(Of Element) = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfCategory(BuiltInCategory.OST_StructuralColumns).ToElements
        ' Both structural and architectural columns are treated as the "柱" group.
        EleList2.AddRange(New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfCategory(BuiltInCategory.OST_Columns).ToElements)
        ' The same dictionaries and list are passed to every call, so results build up across the
        ' groups in the order 柱, 梁, 墙, 板, 其它.
        GetclassDic(FuncIxreVik.PubModule.doc, "柱", EleList2, needgetHostHashSet, True, newhostAndElem, ZjvsBHClassDic, newhostAndElem1, bhList)
        '梁 钢筋国标
        EleList2 = New List(Of Element)
        EleList2.AddRange(New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements)
        GetclassDic(FuncIxreVik.PubModule.doc, "梁", EleList2, needgetHostHashSet, True, newhostAndElem, ZjvsBHClassDic, newhostAndElem1, bhList)

        '墙 钢筋国标
        EleList2 = New List(Of Element)
        EleList2.AddRange(New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfCategory(BuiltInCategory.OST_Walls).ToElements)
        GetclassDic(FuncIxreVik.PubModule.doc, "墙", EleList2, needgetHostHashSet, True, newhostAndElem, ZjvsBHClassDic, newhostAndElem1, bhList)

        '板 钢筋国标
        EleList2 = New List(Of Element)
        EleList2.AddRange(New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfCategory(BuiltInCategory.OST_Floors).ToElements)
        GetclassDic(FuncIxreVik.PubModule.doc, "板", EleList2, needgetHostHashSet, True, newhostAndElem, ZjvsBHClassDic, newhostAndElem1, bhList)

        '其它 钢筋国标
        EleList2 = New List(Of Element)
        EleList2.AddRange(New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfCategory(BuiltInCategory.OST_GenericModel).ToElements)
        EleList2.AddRange(New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfCategory(BuiltInCategory.OST_StructConnections).ToElements)
        EleList2.AddRange(New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfCategory(BuiltInCategory.OST_StructuralFoundation).ToElements)
        GetclassDic(FuncIxreVik.PubModule.doc, "其它", EleList2, needgetHostHashSet, True, newhostAndElem, ZjvsBHClassDic, newhostAndElem1, bhList)

        Dim ViewList As List(Of Element) = Nothing
        ' All plan views in the model are returned as coll along with the rebar grouping.
        ViewList = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType(ViewPlan)).ToElements
        '返回变量
        ThreeDViewData.newhostAndElem1 = newhostAndElem1
        ThreeDViewData.coll = ViewList
        ThreeDViewData.bhList = bhList
    End Sub

    ''' <summary>
    ''' Exports one view to pathName. Sheets are named sheet number plus sheet name, and other views
    ''' are named view type name plus view name. For example, sheet "A101" named "Plan" becomes
    ''' "A101Plan.dwg".
    ''' </summary>
    Public Shared Sub ExportDWG(ByVal document As Document, ByVal viewId As ElementId, ByVal CadVersion As String, ByVal pathName As String)
        Dim currView As View = document.GetElement(viewId)
        Dim views As List(Of ElementId) = New List(Of ElementId)
        views.Add(viewId)
        Dim dwgOptions As DWGExportOptions = New DWGExportOptions
        ' GetDwgSteeing takes the options ByRef and replaces them with a new object, so the one
        ' created above is discarded.
        GetDwgSteeing(document, CadVersion, dwgOptions)
        ' The target folder is created first if it does not exist yet.
        If (Directory.Exists(pathName) = False) Then
            Directory.CreateDirectory(pathName)
        End If
        Dim xuhao As String = ""
        If TypeOf currView Is ViewSheet Then
            xuhao = CType(currView, ViewSheet).SheetNumber
            ' The full path is built as a string and then split back into a folder and a file name
            ' without extension, which are the two parts Export takes.
            document.Export(IO.Path.GetDirectoryName(pathName & "\" & xuhao & currView.Name & ".dwg"), IO.Path.GetFileNameWithoutExtension(pathName & "\" & xuhao & currView.Name & ".dwg"), views, dwgOptions)
        Else
            xuhao = document.GetElement(currView.GetTypeId).Name
            document.Export(IO.Path.GetDirectoryName(pathName & "\" & xuhao & currView.Name & ".dwg"), IO.Path.GetFileNameWithoutExtension(pathName & "\" & xuhao & currView.Name & ".dwg"), views, dwgOptions)

        End If

    End Sub
    ''' <summary>
    ''' Fills in the DWG options shared by both export methods. The CAD file version comes from the
    ''' version string, units are millimetres, views are merged into one file, and scope boxes are
    ''' hidden.
    ''' </summary>
    Private Shared Sub GetDwgSteeing(ByVal doc As Document, ByVal CadVersion As String, ByRef dwgOptions As DWGExportOptions)
        dwgOptions = New DWGExportOptions

        dwgOptions.FileVersion = RevitVersionClass.GetCADVersion(CadVersion)
        '设置多视图导出为单个的DWG文件 
        dwgOptions.MergedViews = True
        '导出体量，房间图例的面积边界 ExportingAreas
        dwgOptions.ExportingAreas = True
        '设置隐藏参照平面 
        dwgOptions.HideReferencePlane = False
        '隐藏图纸中无参照的图纸 
        dwgOptions.HideUnreferenceViewTags = False
        '设置导出的单位为毫米
        dwgOptions.TargetUnit = ExportUnit.Millimeter
        dwgOptions.HideScopeBox = True

    End Sub
    ''' <summary>
    ''' Same export as ExportDWG, except the caller gives the file name (without ".dwg") instead of
    ''' having it built from the view.
    ''' </summary>
    Public Shared Sub ExportDWG1(ByVal doc As Document, ByVal viewId As ElementId, ByVal CadVersion As String, ByVal pathName As String, ByVal filename As String)

        Dim dwgOptions = New DWGExportOptions
        GetDwgSteeing(doc, CadVersion, dwgOptions)
        If (Directory.Exists(pathName) = False) Then
            Directory.CreateDirectory(pathName)
        End If
        Dim views As List(Of ElementId) = New List(Of ElementId)
        views.Add(viewId)
        doc.Export(IO.Path.GetDirectoryName(pathName & "\" & filename & ".dwg"), IO.Path.GetFileNameWithoutExtension(pathName & "\" & filename & ".dwg"), views, dwgOptions)

    End Sub

    ''' <summary>
    ''' GJBZCol holds sub-collections keyed by zj text, and GetLBNum chooses which one is used
    ''' through its 1-based Collection index. For example, LB "L" gives index 2, where zj "12" is
    ''' looked up. A key that is not found returns "0".
    ''' </summary>
    Public Shared Function GetGJBZValueByZJ(ByVal zj As String, ByVal GJBZCol As Collection, ByVal LB As String) As String
        Dim GJBZCol1 As Collection = GJBZCol.Item(CInt(GetLBNum(LB)))
        If GJBZCol1.Contains(zj.ToString) Then
            Return GJBZCol1.Item(zj.ToString).ToString
        End If
        Return "0"
    End Function
    ''' <summary>
    ''' Unknown codes fall back to "1", the same as the A/B/C/D/E family, so the result is always
    ''' between "1" and "5".
    ''' </summary>
    Private Shared Function GetLBNum(ByVal LB As String) As String

        Select Case LB
            Case "A", "D", "BFE", "B", "BE", "BF", "C", "CE", "CF", "CFE", "E", "EE", "EF", "EFE"
                Return "1"
            Case "L"
                Return "2"
            Case "N"
                Return "3"
            Case "YJ"
                Return "4"
            Case "YS"
                Return "5"

        End Select
        Return "1"
    End Function
End Class
