' Splits pile elements into one copy per soil layer, or recolours copies that were split earlier.
' Which of the two runs depends on TypeName, which must be set before Revit calls Execute. Both
' paths do the same setup: they read the match-parameter choice, layer data and colour table from
' pForm, get candidate ids from getEleList, and do all their work in one transaction with warnings
' suppressed. Layered first calls SetDefinition to bind two shared instance parameters with fixed
' GUIDs to generic models. It then replaces each matching pile with per-layer copies that carry
' layer values and colours. UpDateColor only repaints elements whose layer values are already
' filled.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Reflection
Imports System.IO
Imports BaseControlLib
Imports RevitDevHelper
Imports FuncIxreVik
Imports RevitLibIxreVik

Public Class LayeredPileFoundation
    Implements IExternalEventHandler

    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public m_uiapp As Autodesk.Revit.UI.UIApplication
    Public pForm As LayeredPileFoundationFrm
    ''' <summary>
    ''' Picks the operation Execute runs; a value matching neither case makes Execute do nothing.
    ''' </summary>
    Public TypeName As String
    ''' <summary>
    ''' Fixes the GUID of each of the two layer parameters, so every run creates the shared
    ''' definitions with the same identity; SetDefinition looks names up here.
    ''' </summary>
    Public GUIDS As New Dictionary(Of String, Guid)() From {
        {ResourceStrings.StringTable.GetString(2630), New Guid(ResourceStrings.StringTable.GetString(3794))},
        {ResourceStrings.StringTable.GetString(2642), New Guid(ResourceStrings.StringTable.GetString(3874))}
        }

    ''' <summary>
    ''' Stores the application handles before dispatching, because SetDefinition reads m_app to open
    ''' the shared parameter file.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        m_app = app.Application
        m_uiapp = app
        Select Case TypeName
            Case ResourceStrings.StringTable.GetString(3670)
                Layered()
            Case ResourceStrings.StringTable.GetString(3400)
                UpDateColor()
        End Select
    End Sub

    Public Sub Layered()
        SetDefinition({BuiltInCategory.OST_GenericModel}.ToList())
        Dim start = DateTime.Now
        ' The combo index selects by position from MatchNameDic's enumeration order, and that
        ' value is used as a built-in parameter id; with no valid selection it stays -1.
        Dim name As Integer = -1
        If pForm.CbMatchName.SelectedIndex >= 0 AndAlso pForm.CbMatchName.SelectedIndex < pForm.MatchNameDic.Count Then
            name = pForm.MatchNameDic.ToList()(pForm.CbMatchName.SelectedIndex).Value
        End If
        ' Fetched once and passed to SetPoleColor for every copy coloured below.
        Dim xEle = pForm.GetFillEle()
        Dim eids As New List(Of ElementId)
        eids = ComponentFunctionLib.GetElementClass.getEleList(ResourceStrings.StringTable.GetString(3580))
        Dim count = 0
        Dim isSuccessd As Boolean = True
        ' One transaction covers every copy and deletion, so any exception rolls back the whole
        ' run, and the failure message still reports the elapsed time.
        Using tr As New Transaction(doc)
            FailureProcessor.NoShowErrorOrWarning(tr, doc)
            Progress.SingleProgress.Start()
            Progress.SingleProgress.SetProgressTipInfo(ResourceStrings.StringTable.GetString(3954))
            Try
                tr.Start(ResourceStrings.StringTable.GetString(3968))
                Dim index = 0
                For Each eid In eids
                    index += 1
                    ' Percentage of ids visited, e.g. index 3 of 12 gives 25.
                    Progress.SingleProgress.SetProgress(ResourceStrings.StringTable.GetString(3998), index / eids.Count * 100)
                    Dim ele = doc.GetElement(eid)
                    If ele Is Nothing OrElse Not ele.IsValidObject Then
                        Continue For
                    End If
                    Dim para = ele.Parameter(CType(name, BuiltInParameter))
                    If para Is Nothing Then
                        Continue For
                    End If
                    ' Only elements whose match value is a key of PoleDataDic have layer data to
                    ' split by.
                    If para.AsString() Is Nothing OrElse Not pForm.PoleDataDic.ContainsKey(para.AsString()) Then
                        Continue For
                    End If
                    '判断构件是否已添加岩土名称参数
                    Dim NameOfRockSoil As Parameter = RevitVersionClass.GetElemParameter(ele, ResourceStrings.StringTable.GetString(2630))
                    Dim LayerNumber As Parameter = RevitVersionClass.GetElemParameter(ele, ResourceStrings.StringTable.GetString(2642))
                    ' Both layer parameters must exist and be empty; once their values are set, a
                    ' later run leaves the element alone instead of splitting it again.
                    If NameOfRockSoil IsNot Nothing AndAlso NameOfRockSoil.AsString() = "" AndAlso LayerNumber IsNot Nothing AndAlso LayerNumber.AsString() = "" Then
                        Dim BaseData = pForm.PoleDataDic(para.AsString())
                        ' Running bottom depth of the previous layer, so data.BottomDepth -
                        ' LastBottomDepth is this layer's height: bottoms 2, 5, 9 give heights 2,
                        ' 3, 4. The records must be in increasing depth order for the heights to
                        ' stay positive.
                        Dim LastBottomDepth As Double = 0
                        For Each data As GdcDataClass In BaseData
                            Dim oElement As Element = pForm.CopyPole(ele, data.BottomDepth - LastBottomDepth, BaseData(0).Thickness - LastBottomDepth, True)
                            ' Updated only after CopyPole, because the call above needs the
                            ' previous layer's bottom.
                            LastBottomDepth = data.BottomDepth
                            Dim NameOfRockSoilParam As Parameter = RevitVersionClass.GetElemParameter(oElement, ResourceStrings.StringTable.GetString(2630))
                            If NameOfRockSoilParam IsNot Nothing Then
                                ' The parameter is reached again through its id cast to
                                ' BuiltInParameter; the Set result is not checked.
                                Dim failID = oElement.Parameter(CType(NameOfRockSoilParam.Id.IntegerValue, BuiltInParameter)).Set(data.NameOfRockSoil)
                            End If
                            Dim LayerNumberParam As Parameter = RevitVersionClass.GetElemParameter(oElement, ResourceStrings.StringTable.GetString(2642))
                            If LayerNumberParam IsNot Nothing Then
                                Dim failID = oElement.Parameter(CType(LayerNumberParam.Id.IntegerValue, BuiltInParameter)).Set(data.LayerNumber)
                            End If
                            ' The colour key is the rock/soil name followed by the layer number,
                            ' e.g. "Clay" and "2" give "Clay2". The first match wins, and with no
                            ' match the copy keeps its colour.
                            Dim Colors As List(Of DataClass) = pForm.ColorSettingData.Where(Function(x) x.Name = data.NameOfRockSoil + data.LayerNumber).ToList()
                            If Colors IsNot Nothing AndAlso Colors.Count > 0 Then
                                pForm.SetPoleColor(oElement, Colors.First.Fillcolor, xEle)
                            End If
                            If pForm.CheckBox1.Checked Then
                                SetInf(oElement, data)
                            End If
                            ' Counts created copies, not source piles; this is the number shown in
                            ' the success message.
                            count += 1
                        Next
                        ' The source pile is removed only after all of its layer copies exist.
                        doc.Delete(eid)
                    End If
                Next
                ' Shaded display makes the fill colours visible in the active view.
                doc.ActiveView.DisplayStyle = DisplayStyle.Shading
                tr.Commit()
            Catch ex As Exception
                tr.RollBack()
                isSuccessd = False
            Finally
                ' Runs on success and on failure, so the progress window always closes.
                Progress.SingleProgress.SetProgress(ResourceStrings.StringTable.GetString(4012), 100)
                Progress.SingleProgress.Close()
            End Try
        End Using
        Dim endNow = DateTime.Now
        ' The message shows the Hours, Minutes and Seconds parts separately, e.g. 65 s shows as 0,
        ' 1, 5.
        Dim c = endNow.Subtract(start)
        If isSuccessd Then
            MsgBox(ResourceStrings.StringTable.GetString(4026) & count & ResourceStrings.StringTable.GetString(4046) & c.Hours & ResourceStrings.StringTable.GetString(1074) & c.Minutes & ResourceStrings.StringTable.GetString(1080) & c.Seconds & ResourceStrings.StringTable.GetString(1086), MsgBoxStyle.Information, ResourceStrings.StringTable.GetString(950))
        Else
            MsgBox(ResourceStrings.StringTable.GetString(4062) & c.Hours & ResourceStrings.StringTable.GetString(1074) & c.Minutes & ResourceStrings.StringTable.GetString(1080) & c.Seconds & ResourceStrings.StringTable.GetString(1086), MsgBoxStyle.Information, ResourceStrings.StringTable.GetString(950))
        End If
    End Sub

    ''' <summary>
    ''' Writes each column of the layer record onto the element parameter whose name is the column
    ''' header. Columns with no such parameter are skipped, and a null prow writes nothing.
    ''' </summary>
    Public Sub SetInf(ele As Element, data As GdcDataClass)
        If data.prow Is Nothing Then
            Return
        End If
        For i As Integer = 0 To data.prow.Count - 1
            Dim dy As Parameter = RevitVersionClass.GetElemParameter(ele, data.prow(i).HeadStr)
            If dy IsNot Nothing Then
                Dim failID = ele.Parameter(CType(dy.Id.IntegerValue, BuiltInParameter)).Set(data.prow(i).CellValue)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Counterpart to Layered for elements that are already split. It needs no SetDefinition call
    ''' and shows no progress bar.
    ''' </summary>
    Public Sub UpDateColor()
        Dim name As Integer = -1
        If pForm.CbMatchName.SelectedIndex >= 0 AndAlso pForm.CbMatchName.SelectedIndex < pForm.MatchNameDic.Count Then
            name = pForm.MatchNameDic.ToList()(pForm.CbMatchName.SelectedIndex).Value
        End If
        Dim xEle = pForm.GetFillEle()
        Dim eids As New List(Of ElementId)
        eids = ComponentFunctionLib.GetElementClass.getEleList(ResourceStrings.StringTable.GetString(3580))
        Using tr As New Transaction(doc)
            FailureProcessor.NoShowErrorOrWarning(tr, doc)
            Try
                tr.Start(ResourceStrings.StringTable.GetString(4092))
                For Each eid In eids
                    Dim ele = doc.GetElement(eid)
                    If ele Is Nothing OrElse Not ele.IsValidObject Then
                        Continue For
                    End If
                    ' Only the existence of the match parameter is checked here; its value plays
                    ' no part in the colour lookup.
                    Dim para = ele.Parameter(CType(name, BuiltInParameter))
                    If para Is Nothing Then
                        Continue For
                    End If
                    Dim NameOfRockSoil As Parameter = RevitVersionClass.GetElemParameter(ele, ResourceStrings.StringTable.GetString(2630))
                    Dim LayerNumber As Parameter = RevitVersionClass.GetElemParameter(ele, ResourceStrings.StringTable.GetString(2642))
                    ' The opposite test to Layered: both layer values must be non-empty, and
                    ' together they form the same name+number colour key.
                    If NameOfRockSoil IsNot Nothing AndAlso NameOfRockSoil.AsString() <> "" AndAlso LayerNumber IsNot Nothing AndAlso LayerNumber.AsString() <> "" Then
                        Dim Colors As List(Of DataClass) = pForm.ColorSettingData.Where(Function(x) x.Name = NameOfRockSoil.AsString() + LayerNumber.AsString()).ToList()
                        If Colors IsNot Nothing AndAlso Colors.Count > 0 Then
                            pForm.SetPoleColor(ele, Colors.First.Fillcolor, xEle)
                        End If
                    End If
                Next
                doc.ActiveView.DisplayStyle = DisplayStyle.Shading
                tr.Commit()
                ' Shown before leaving the Try; any exception instead rolls back all recolouring
                ' and shows the exception text.
                MsgBox(ResourceStrings.StringTable.GetString(4118), MsgBoxStyle.Information, ResourceStrings.StringTable.GetString(950))
            Catch ex As Exception
                tr.RollBack()
                MsgBox(ex.Message, MsgBoxStyle.Information, ResourceStrings.StringTable.GetString(950))
            End Try
        End Using
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return ResourceStrings.StringTable.GetString(4136)
    End Function

    ''' <summary>
    ''' Creates an empty shared parameter file beside the assembly and makes it the application's
    ''' shared file. It gets or creates the group, then creates each layer definition with its fixed
    ''' GUID and binds it as an instance parameter in the Data group to the given categories.
    ''' </summary>
    Public Sub SetDefinition(builtInCategorys As IList(Of BuiltInCategory))
        Dim defs As New List(Of String) From {ResourceStrings.StringTable.GetString(2630), ResourceStrings.StringTable.GetString(2642)}
        Using tr As New Transaction(doc, ResourceStrings.StringTable.GetString(4182))
            tr.Start()
            ' CreateText creates or truncates the file, so every call starts from an empty shared
            ' parameter file.
            Dim sw As StreamWriter = File.CreateText(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + ResourceStrings.StringTable.GetString(4218))
            sw.Close()
            m_app.SharedParametersFilename = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + ResourceStrings.StringTable.GetString(4218)
            Dim definitionFile As DefinitionFile = m_app.OpenSharedParameterFile()
            If definitionFile Is Nothing Then MsgBox(ResourceStrings.StringTable.GetString(4262), MsgBoxStyle.OkOnly, ResourceStrings.StringTable.GetString(950))
            Dim dGros As DefinitionGroups = definitionFile.Groups
            ' The group list is taken before pubGroup may be created below.
            Dim dGroups = dGros.ToList()
            Dim pubGroup = dGros(ResourceStrings.StringTable.GetString(4276))
            If pubGroup Is Nothing Then pubGroup = dGros.Create(ResourceStrings.StringTable.GetString(4276))
            For Each defName In defs
                If dGroups.Count > 0 Then
                    For Each defGorup In dGroups
                        '当参数已经连接进族才不会再次添加
                        Dim def = defGorup.Definitions(defName)
                        If def IsNot Nothing Then
                            ' Return leaves SetDefinition entirely, skipping the remaining names
                            ' and the commit, not just this name.
                            Return
                        End If
                    Next
                End If
                Dim definitionOptions As ExternalDefinitionCreationOptions = RevitLibIxreVik.RevitVersionClass.ExternalDefinitionCreationOptions(defName)
                ' defs and GUIDS use the same string ids as keys, so each name has a GUID.
                definitionOptions.GUID = GUIDS(defName)
                definitionOptions.UserModifiable = True
                Dim defg As Definition = pubGroup.Definitions.Create(definitionOptions)
                Dim catSet As New CategorySet
                For Each catName In builtInCategorys
                    ' Layered passes only generic models, so the binding is limited to that
                    ' category.
                    catSet.Insert(doc.Settings.Categories(catName))
                Next
                Dim bind As Binding = New InstanceBinding(catSet)
                doc.ParameterBindings.Insert(defg, bind, BuiltInParameterGroup.PG_DATA)
            Next
            tr.Commit()
        End Using
    End Sub

End Class
