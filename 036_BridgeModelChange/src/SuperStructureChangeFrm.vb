' Drives a Revit form that builds a bridge superstructure solid by sweeping adaptive profile
' family types along a picked 3D path. Rows in GridView1 hold stations, profile types, offsets,
' names and comments, kept in either a two-section list or a multi-section list chosen by radio
' buttons and recorded in sweepType. Handlers that need a document change set m_RevitHandler.mIObj
' to this form and raise an integer code, and ChangeModel switches on that code. Generation
' resolves each selected row into planes and curve loops, builds swept-blend or loft geometry in a
' family document opened from a template, subtracts hollow solids and loads the result through
' RoadCommonClass. familyNameDic and familyDatas cache the project's adaptive families and are
' rebuilt by GetFamily whenever a family is loaded while the form is open.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports FuncIxreVik
Imports System.Windows.Forms

''' <summary>
''' Implements IModelChangeUpdata so the form can be assigned to m_RevitHandler.mIObj before each
''' EventRaise call made by its handlers.
''' </summary>
Public Class SuperStructureChangeFrm
    Implements IModelChangeUpdata

    ''' <summary>
    ''' Dispatches on the code passed to EventRaise: 1 comes from a type-combo change, 2 from
    ''' btnLoadFamily, 3 from btnOnlineFamily, 4 from btnGenerateModel, 5 from Button1, 6 from
    ''' btnSelect and 7 from FormClosing. Non-integer objects fall through every branch.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        If TypeOf obj Is Integer AndAlso CInt(obj) = 1 Then

            ' The indexer throws KeyNotFoundException if the family combo text is not a key of
            ' familyNameDic, so the combo must hold a name filled in by GetFamily.
            Dim sectionFamily As Family = familyNameDic(cbeSetionFamily.Text)
            ' The combo choice is written into a row only when a StartSection or EndSection cell
            ' of a real row is focused; otherwise the parameter grid just previews the chosen
            ' family's data.
            If GridView1.FocusedRowHandle >= 0 AndAlso GridView1.FocusedColumn IsNot Nothing AndAlso (GridView1.FocusedColumn.FieldName = "StartSection" OrElse GridView1.FocusedColumn.FieldName = "EndSection") Then
                Dim sectionSettingComaringData As SectionSettingDataClass = TryCast(GridView1.GetRow(GridView1.FocusedRowHandle), SectionSettingDataClass)
                ' LoadFamilyParatemerData returns True only when the focused row and side already
                ' cache data for this family and type; when it returns False it has already
                ' created, attached and bound new data itself, so nothing more is done here.
                Dim Enable As Boolean = LoadFamilyParatemerData(sectionFamily, cbeFamilySymbol.Text)
                If Enable Then
                    Dim sectionEnumType As SectionEnumType = If(GridView1.FocusedColumn.FieldName = "StartSection", SectionEnumType.StartSection, SectionEnumType.EndSection)
                    Dim bridgeFamilyDataComaring As BridgeFamilyDataClass = Nothing
                    If GridView1.FocusedColumn.FieldName = "StartSection" Then
                        sectionSettingComaringData.StartSection = cbeFamilySymbol.Text
                    ElseIf GridView1.FocusedColumn.FieldName = "EndSection" Then
                        sectionSettingComaringData.EndSection = cbeFamilySymbol.Text
                    End If

                    ' This Find matches the same family and type pair that made Enable True, so it
                    ' finds the cached entry; binding its ParameterizationDatas lets GridView2
                    ' edit the row's own copy.
                    bridgeFamilyDataComaring = sectionSettingComaringData.BridgeFamilyDatas(sectionEnumType).Find(Function(x) x.FamilyName = cbeSetionFamily.Text AndAlso x.FamilyTypeName = cbeFamilySymbol.Text)
                    gcParameterrDatas.DataSource = bridgeFamilyDataComaring.ParameterizationDatas
                    cbHollow.Checked = sectionSettingComaringData.IsHollow
                    If sweepType = SweepEnumType.BothSection Then
                        gcSectionDatas.DataSource = BothSectionDatas
                    ElseIf sweepType = SweepEnumType.MuchSection Then
                        gcSectionDatas.DataSource = MuchSectionDatas
                    End If
                    GridView1.RefreshData()
                End If
            Else
                ' With no section cell focused, the grid shows the family's parameter data from
                ' FindProjectPara, and nothing is stored in any row.
                Dim bridgeFamilyDataClass As BridgeFamilyDataClass = RoadCommonClass.FindProjectPara(doc, sectionFamily)
                If bridgeFamilyDataClass IsNot Nothing Then
                    gcParameterrDatas.DataSource = bridgeFamilyDataClass.ParameterizationDatas
                End If
                ' The handler is detached while the checkbox is reset, otherwise
                ' cbHollow_CheckedChanged would write False into the focused row's IsHollow.
                RemoveHandler cbHollow.CheckedChanged, AddressOf cbHollow_CheckedChanged
                cbHollow.Checked = False
                AddHandler cbHollow.CheckedChanged, AddressOf cbHollow_CheckedChanged
            End If

            GridView2.RefreshData()
            GridView2.ExpandAllGroups()
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = 2 Then
            RoadCommonClass.RevitLoadFamily(commandData)
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = 3 Then

        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = 4 Then
            ' Detaching FamilyLoadedIntoDocument during generation keeps
            ' DocumentChangedForSomething from running GetFamily mid-run, which would clear
            ' familyNameDic and reset the combo boxes if a family is loaded while CreateSweepSolid
            ' works; the handler is reattached afterwards.
            RemoveHandler commandData.Application.Application.FamilyLoadedIntoDocument, AddressOf DocumentChangedForSomething
            CreateSweepSolid()
            AddHandler commandData.Application.Application.FamilyLoadedIntoDocument, AddressOf DocumentChangedForSomething
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = 5 Then
            Dim message As String = ""
            ' Unlike SelectPathCurve, the curve from PickDwgCurve is stored without reversing it;
            ' whatever message holds after the call is shown in txteName.
            hermiteSpline = RoadCommonClass.PickDwgCurve(message)
            txteName.Text = message
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = 6 Then
            SelectPathCurve()
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = 7 Then
            ' Code 7 is raised from FormClosing and undoes the AddHandler done in the form's Load
            ' handler.
            RemoveHandler commandData.Application.Application.FamilyLoadedIntoDocument, AddressOf DocumentChangedForSomething
        End If
    End Sub

    ''' <summary>
    ''' One swept-blend solid built from a two-section row, together with the raw path parameters of
    ''' its profiles and the row's hollow flag; CreateSweepSolid compares these parameter ranges to
    ''' decide which hollow solid cuts which base solid.
    ''' </summary>
    Public Class SweepSolidDataClass
        Public sweepSolid As Solid
        Public pathAttachmentParams As New List(Of Double)
        Public isHollow As Boolean
    End Class
    ''' <summary>
    ''' A group of sections swept together: one group per selected row in BothSection mode, and a
    ''' single group holding every selected row in MuchSection mode.
    ''' </summary>
    Public Class SweepParameterDataClass
        Public SweepSectionDatas As New List(Of SweepSectionDataClass)
    End Class
    ''' <summary>
    ''' Geometry for one section from GetFamilySymbolCurves: plane and curveArray feed the loft in
    ''' MuchSection mode, loops and pathAttachmentParams feed the swept blend in BothSection mode,
    ''' and name, comment and IsHollow are copied from the grid row.
    ''' </summary>
    Public Class SweepSectionDataClass
        Public IsHollow As Boolean
        Public name As String
        Public comment As String
        Public plane As Plane
        Public curveArray As New CurveArray
        Public pathAttachmentParams As New List(Of Double)
        Friend loops As List(Of CurveLoop)
    End Class

    ''' <summary>
    ''' Rebuilds the family caches and the family combo whenever a family is loaded into the
    ''' application, from form load until code 7 detaches the handler.
    ''' </summary>
    Private Sub DocumentChangedForSomething(sender As Object, e As FamilyLoadedIntoDocumentEventArgs)
        GetFamily()
    End Sub

    ''' <summary>
    ''' Runs the whole generation: refresh the caches, turn selected rows into sections, write back
    ''' the captured type parameters, build geometry in a template family document, cut hollows and
    ''' load the result. Exceptions inside the Try are shown with their stack trace instead of being
    ''' rethrown.
    ''' </summary>
    Private Sub CreateSweepSolid()
        ' Same rebuild as GetFamily, except that invalid families and types are skipped and the
        ' combo boxes are left untouched, so the section search below works on current elements.
        Dim familyList As List(Of Family) = RoadCommonClass.GetAdaptiveFamily(doc)
        familyNameDic.Clear()
        familyDatas = New Dictionary(Of String, List(Of Element))

        For Each family As Family In familyList
            If Not family.IsValidObject Then Continue For
            If Not familyNameDic.ContainsKey(family.Name) Then
                familyNameDic.Add(family.Name, family)
            End If
            If Not familyDatas.ContainsKey(family.Name) Then
                Dim elementList As New List(Of Element)
                For Each elementId As ElementId In family.GetFamilySymbolIds()
                    Dim ele As Element = doc.GetElement(elementId)
                    If Not ele.IsValidObject Then Continue For
                    elementList.Add(ele)
                Next
                familyDatas.Add(family.Name, elementList)
            End If
        Next

        ' Without a path nothing is built; btnGenerateModel_Click checks the same field before
        ' raising code 4.
        If hermiteSpline Is Nothing Then
            Return
        End If
        Try
            Dim sectionDatas As New List(Of SectionSettingDataClass)
            sectionDatas = If(sweepType = SweepEnumType.BothSection, BothSectionDatas, MuchSectionDatas)
            Dim pathSweepData As New List(Of SweepParameterDataClass)
            Dim sourceFamilyDataDic As New Dictionary(Of Integer, BridgeFamilyDataClass)
            ' ApproximateLength is in Revit's internal feet, and 304.8 turns it into millimetres,
            ' the scale that station values are divided by below. Example: a 100 ft path gives
            ' 30480.
            Dim hermiteSplineLength As Double = hermiteSpline.ApproximateLength * 304.8
            Dim centerLine As Curve = Nothing
            '多截面处理设置定位线
            If cbCrooked.Checked AndAlso sweepType = SweepEnumType.MuchSection Then
                Dim sectionsTemp As List(Of SectionSettingDataClass) = sectionDatas.FindAll(Function(x) x.Selection).ToList
                '只获取第一组和最后一组计算变坡点(全部)
                Dim firstSec As SectionSettingDataClass = sectionsTemp.First
                Dim lastSec As SectionSettingDataClass = sectionsTemp.Last

                Dim firstStation As Double = RoadCommonClass.ConvertPileMarkerToMeters(firstSec.StartStation)
                Dim offset As String = firstSec.Offset
                ' The station is turned into a fraction of the path length, e.g. 15240 on a 30480
                ' path gives 0.5; a negative fraction gets no point here.
                Dim value As Double = firstStation / hermiteSplineLength
                Dim offsetPoint As XYZ = Nothing
                If value >= 0 Then
                    offsetPoint = GetXyzOffsetOnCurve(hermiteSpline, value, offset * 1000)
                End If
                firstStation = RoadCommonClass.ConvertPileMarkerToMeters(lastSec.StartStation)
                offset = lastSec.Offset
                value = firstStation / hermiteSplineLength
                If value >= 0 Then
                    Dim offsetPoint1 As XYZ = GetXyzOffsetOnCurve(hermiteSpline, value, offset * 1000)
                    centerLine = Line.CreateBound(offsetPoint, offsetPoint1)
                End If
            End If

            ' Unselected rows are skipped; rows keep grid order, which in MuchSection mode becomes
            ' the order of the loft profiles.
            For Each sectionSelectData In sectionDatas
                If Not sectionSelectData.Selection Then Continue For
                Dim sweepSection As SweepParameterDataClass = Nothing
                ' BothSection makes a new group per row; MuchSection reuses the first group so
                ' every row's section lands in one list.
                If sweepType = SweepEnumType.BothSection Then
                    sweepSection = New SweepParameterDataClass
                    pathSweepData.Add(sweepSection)
                ElseIf sweepType = SweepEnumType.MuchSection Then
                    If pathSweepData.Count > 0 Then
                        sweepSection = pathSweepData.First
                    Else
                        sweepSection = New SweepParameterDataClass
                        pathSweepData.Add(sweepSection)
                    End If
                End If
                ' The start section is resolved for every selected row and in MuchSection mode it
                ' is a row's only section; sections that resolve to Nothing are dropped without a
                ' message.
                Dim sweepSectionData As Object = GetSweepSectionData(SectionEnumType.StartSection, hermiteSpline, sourceFamilyDataDic, sectionSelectData, centerLine)
                If sweepSectionData IsNot Nothing Then
                    sweepSection.SweepSectionDatas.Add(sweepSectionData)
                End If
                If sweepType = SweepEnumType.BothSection Then
                    sweepSectionData = GetSweepSectionData(SectionEnumType.EndSection, hermiteSpline, sourceFamilyDataDic, sectionSelectData, centerLine)
                    If sweepSectionData IsNot Nothing Then
                        sweepSection.SweepSectionDatas.Add(sweepSectionData)
                    End If
                End If
            Next
            '轮廓设置参数
            For Each kvs As KeyValuePair(Of Integer, BridgeFamilyDataClass) In sourceFamilyDataDic
                Using trans As New Transaction(doc, "paratemer")
                    trans.Start()
                    Dim oriFamilySymbol As Element = doc.GetElement(New ElementId(kvs.Key))
                    Dim parameterizationDatas As List(Of ParameterizationDataClass) = kvs.Value.ParameterizationDatas
                    SetParameterValue(oriFamilySymbol, parameterizationDatas)
                    trans.Commit()
                End Using
            Next
            ' The template name is passed to GetFamilyDocument, and all generated geometry goes
            ' into that one family document.
            Dim templatePath As String = "自适应公制常规模型"
            Dim templateDoc As Document = RoadCommonClass.GetFamilyDocument(templatePath)
            Dim sweepSolidDatas As New List(Of SweepSolidDataClass)
            ' BMofstrc and Comments end up holding the name and comment of the last section
            ' processed; they are passed to RevitDocLoadFamily and to the loaded instance's
            ' comment parameter.
            Dim BMofstrc As String = ""
            Dim Comments As String = ""
            For Each sweepParams In pathSweepData
                Dim loops As List(Of CurveLoop)
                Dim sweepSectionDatas As List(Of SweepSectionDataClass) = sweepParams.SweepSectionDatas
                ' MuchSection: each section's curves become model curves on a sketch plane at its
                ' station, and the curve references form one profile of a single loft; NewLoftForm
                ' with True asks for a solid form.
                If sweepType = SweepEnumType.MuchSection Then
                    Dim multipleProfiles As New ReferenceArrayArray
                    For Each sect In sweepSectionDatas
                        BMofstrc = sect.name
                        Comments = sect.comment
                        Dim secPlane As Plane = sect.plane
                        Dim sectionCrvAry = sect.curveArray
                        ' Each section gets its own transaction, so the model curves of earlier
                        ' profiles are committed before the next profile is drawn.
                        Using trans As New Transaction(templateDoc, "sweep section")
                            trans.Start()
                            Dim sp As SketchPlane = SketchPlane.Create(templateDoc, secPlane)
                            Dim crvArray As ModelCurveArray = templateDoc.FamilyCreate.NewModelCurveArray(sectionCrvAry, sp)
                            Dim refArray As ReferenceArray = New ReferenceArray
                            For Each mdlCrv As ModelCurve In crvArray
                                refArray.Append(mdlCrv.GeometryCurve.Reference)
                            Next
                            multipleProfiles.Append(refArray)
                            trans.Commit()
                        End Using
                    Next
                    ' The loft is only attempted when at least one profile was collected.
                    If multipleProfiles.Size > 0 Then
                        Using trans As New Transaction(templateDoc, "sweep section")
                            trans.Start()
                            templateDoc.FamilyCreate.NewLoftForm(True, multipleProfiles)
                            trans.Commit()
                        End Using
                    End If
                Else
                    ' BothSection: the start and end loops of one row are concatenated in that
                    ' order and paired with their raw path parameters for
                    ' CreateSweptBlendGeometry; IsHollow ends as the last section's flag, which is
                    ' the same row's flag for both sections.
                    loops = New List(Of CurveLoop)
                    Dim pathAttachmentParams As New List(Of Double)
                    Dim IsHollow As Boolean = True
                    For Each sect In sweepSectionDatas
                        BMofstrc = sect.name
                        Comments = sect.comment
                        IsHollow = sect.IsHollow
                        loops.AddRange(sect.loops)
                        pathAttachmentParams.AddRange(sect.pathAttachmentParams)
                    Next

                    ' A row whose sections yielded fewer than two loops in total produces no
                    ' solid, and a Nothing result is skipped.
                    If loops.Count > 1 Then
                        Dim sweepSolid As Solid = CreateSweepBlendFamily(templateDoc, hermiteSpline, loops, pathAttachmentParams)
                        If sweepSolid Is Nothing Then Continue For
                        Dim sweepSolidDataClass As New SweepSolidDataClass
                        sweepSolidDataClass.sweepSolid = sweepSolid
                        sweepSolidDataClass.isHollow = IsHollow
                        sweepSolidDataClass.pathAttachmentParams = pathAttachmentParams
                        sweepSolidDatas.Add(sweepSolidDataClass)
                    End If
                End If

            Next
            ' Rows not marked hollow give base solids. Each hollow solid is subtracted from the
            ' first base, in list order, whose path parameter range contains its own, then removed
            ' so it cuts one base only. Example: base params {2, 8} and hollow {3, 5} are cut;
            ' hollow {1, 5} is not. Iterating backwards keeps RemoveAt from shifting entries not
            ' yet visited; hollows that fit no base never become elements.
            If sweepSolidDatas.Count > 0 Then
                Dim baseSolidList As List(Of SweepSolidDataClass) = sweepSolidDatas.FindAll(Function(x) Not x.isHollow)
                Dim hollowSolidList As List(Of SweepSolidDataClass) = sweepSolidDatas.FindAll(Function(x) x.isHollow)
                For Each Base As SweepSolidDataClass In baseSolidList
                    Dim basepathAttachmentParams As List(Of Double) = Base.pathAttachmentParams
                    Dim solid As Solid = Base.sweepSolid
                    Using trans As New Transaction(templateDoc, "create solid")
                        trans.Start()
                        For htIndex As Integer = hollowSolidList.Count - 1 To 0 Step -1
                            Dim hollow As SweepSolidDataClass = hollowSolidList(htIndex)
                            Dim htpathAttachmentParams As List(Of Double) = hollow.pathAttachmentParams
                            If Not IsBMinMaxWithinAMinMax(basepathAttachmentParams, htpathAttachmentParams) Then Continue For
                            solid = BooleanOperationsUtils.ExecuteBooleanOperation(solid, hollow.sweepSolid, BooleanOperationsType.Difference)
                            hollowSolidList.RemoveAt(htIndex)
                        Next
                        ' Only the base solid, after cutting, becomes a FreeFormElement in the
                        ' family document.
                        Dim sweptForm As FreeFormElement = FreeFormElement.Create(templateDoc, solid)
                        trans.Commit()
                    End Using
                Next
            End If
            ' When RevitDocLoadFamily returns an instance, its parameter named 注释 (comments) is
            ' set in the project document if that parameter exists.
            Dim loadedFamily As FamilyInstance = RoadCommonClass.RevitDocLoadFamily(templateDoc, BMofstrc)
            If loadedFamily IsNot Nothing Then
                Using trans As New Transaction(doc, "Set comment")
                    trans.Start()
                    If Not loadedFamily.LookupParameter("注释") Is Nothing Then
                        loadedFamily.LookupParameter("注释").Set(Comments)
                    End If
                    trans.Commit()
                End Using
            End If
            ' The completion message is shown whenever no exception reached the Catch, including
            ' when no solid was produced.
            MessageBox.Show("生成完成", "提示")
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString & vbCrLf & ex.StackTrace.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes grid parameter values onto a family type; the caller must have a transaction open on
    ''' the type's document. Parameters that are missing, read-only or have blank values are
    ''' skipped.
    ''' </summary>
    Private Shared Sub SetParameterValue(elem As Element, parameterizationDatas As List(Of ParameterizationDataClass))
        '设置轮廓参数
        For Each paraData In parameterizationDatas
            If elem.LookupParameter(paraData.ParameterName) Is Nothing OrElse elem.LookupParameter(paraData.ParameterName).IsReadOnly Then
                Continue For
            End If
            If String.IsNullOrEmpty(paraData.ParameterValue) Then Continue For
            ' Names containing 坡 or 角 (slope, angle) are written through SetValueString after
            ' rounding to five decimals, so Revit parses them in the document's display units;
            ' names with the (0隐藏/1显示) suffix are stored as integers.
            If paraData.ParameterName.Contains("坡") OrElse paraData.ParameterName.Contains("角") Then
                elem.LookupParameter(paraData.ParameterName).SetValueString(Math.Round(CDbl(paraData.ParameterValue), 5).ToString)
            ElseIf paraData.ParameterName.Contains("(0隐藏/1显示)") Then
                elem.LookupParameter(paraData.ParameterName).Set(CInt(paraData.ParameterValue))
            Else
                ' Other double parameters are taken as millimetres and divided by 304.8 into feet,
                ' e.g. 1500 becomes about 4.921; other storage types get an integer. CDbl and CInt
                ' throw on non-numeric text, which ends the caller's work.
                If elem.LookupParameter(paraData.ParameterName).StorageType = StorageType.Double Then
                    elem.LookupParameter(paraData.ParameterName).Set(CDbl(paraData.ParameterValue) / 304.8)
                Else
                    elem.LookupParameter(paraData.ParameterName).Set(CInt(paraData.ParameterValue))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' True when B's range lies within A's inclusive range; only the extremes are compared, e.g. A
    ''' {2, 8} contains B {3, 5} but not {1, 5}. Both lists must be non-empty, as Min and Max throw
    ''' InvalidOperationException on an empty sequence.
    ''' </summary>
    Private Function IsBMinMaxWithinAMinMax(ByVal setA As List(Of Double), ByVal setB As List(Of Double)) As Boolean
        Dim AMin As Double = setA.Min()
        Dim AMax As Double = setA.Max()

        Dim BMin As Double = setB.Min()
        Dim BMax As Double = setB.Max()

        ' 判断B集合的最小值和最大值都在A集合的范围内  
        If BMin >= AMin AndAlso BMax <= AMax Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds a hollow swept blend from the first and last loop lists: in each list the loop with
    ''' the greatest total curve length is the outer profile, and the remaining loops are paired by
    ''' position and subtracted as inner swept blends. Example: first-list loop lengths 40, 10 and
    ''' 12 give outer index 0 and inner loops 10 and 12. The last list must hold at least as many
    ''' inner loops as the first, and pathAttachmentParams must give one raw path parameter per
    ''' profile.
    ''' </summary>
    Public Sub CreateSweepBlendHollowSolid(familyDoc As Document, hermiteSpline As Curve, profilesList As List(Of List(Of CurveLoop)), pathAttachmentParams As List(Of Double))
        Using trans As New Transaction(familyDoc, "放样")
            trans.Start()
            Dim solid As Solid = Nothing
            Dim baseInnerProfiles As New List(Of CurveLoop)
            baseInnerProfiles.AddRange(profilesList.First)
            Dim maxLength As Double = 0.0
            Dim maxLengthIndex As Integer = 0
            For i As Integer = 0 To baseInnerProfiles.Count - 1
                Dim ba As CurveLoop = baseInnerProfiles(i)
                Dim sumLength As Double = ba.Sum(Function(x) x.Length)
                ' The comparison is strict, so on equal lengths the earliest loop stays the outer
                ' profile.
                If sumLength > maxLength Then
                    maxLength = sumLength
                    maxLengthIndex = i
                End If
            Next
            Dim baseProfile As New List(Of CurveLoop)
            baseProfile.Add(baseInnerProfiles(maxLengthIndex))
            Dim lastProfiles As New List(Of CurveLoop)
            lastProfiles.AddRange(profilesList.Last)
            maxLength = 0.0
            Dim maxLasIndex As Integer = 0
            For i As Integer = 0 To lastProfiles.Count - 1
                Dim ba As CurveLoop = lastProfiles(i)
                Dim sumLength As Double = ba.Sum(Function(x) x.Length)
                If sumLength > maxLength Then
                    maxLength = sumLength
                    maxLasIndex = i
                End If
            Next
            baseProfile.Add(lastProfiles(maxLasIndex))

            Dim InnerProfilesList As New List(Of List(Of CurveLoop))
            Dim baseInnProfile As New List(Of CurveLoop)
            For baseIndex As Integer = 0 To baseInnerProfiles.Count - 1
                If baseIndex = maxLengthIndex Then Continue For
                Dim ba As CurveLoop = baseInnerProfiles(baseIndex)
                baseInnProfile.Add(ba)
            Next
            Dim lastInnProfile As New List(Of CurveLoop)
            For lastIndex As Integer = 0 To lastProfiles.Count - 1
                If lastIndex = maxLasIndex Then Continue For
                Dim ba As CurveLoop = lastProfiles(lastIndex)
                lastInnProfile.Add(ba)
            Next
            ' The outer solid is blended between the two longest loops before any inner solid is
            ' removed.
            solid = GeometryCreationUtilities.CreateSweptBlendGeometry(hermiteSpline, pathAttachmentParams, baseProfile, Nothing)

            For baseIndex As Integer = 0 To baseInnProfile.Count - 1
                Dim InnerProfile As CurveLoop = baseInnProfile(baseIndex)
                Dim ilastrofile As CurveLoop = lastInnProfile(baseIndex)
                Dim hollowSolidCurves As New List(Of CurveLoop)
                hollowSolidCurves.Add(InnerProfile)
                hollowSolidCurves.Add(ilastrofile)
                Dim InnerSolid As Solid = GeometryCreationUtilities.CreateSweptBlendGeometry(hermiteSpline, pathAttachmentParams, hollowSolidCurves, Nothing)
                solid = BooleanOperationsUtils.ExecuteBooleanOperation(solid, InnerSolid, BooleanOperationsType.Difference)
            Next
            ' The finished solid becomes a single FreeFormElement inside the same transaction.
            Dim sweptForm As FreeFormElement = FreeFormElement.Create(familyDoc, solid)
            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Returns swept-blend geometry only; CreateSweepSolid makes it an element after hollow
    ''' cutting. profiles and pathAttachmentParams pair up one to one, with raw parameters on
    ''' pathCurve.
    ''' </summary>
    Public Function CreateSweepBlendFamily(familyDoc As Document, pathCurve As Curve, profiles As List(Of CurveLoop), pathAttachmentParams As List(Of Double)) As Solid
        Dim solid As Solid = Nothing
        Using trans As New Transaction(familyDoc, "放样")
            trans.Start()
            solid = GeometryCreationUtilities.CreateSweptBlendGeometry(pathCurve, pathAttachmentParams, profiles, Nothing)
            trans.Commit()
        End Using
        Return solid
    End Function

    ''' <summary>
    ''' Selection filter that admits only family instance elements and passes every reference on
    ''' them.
    ''' </summary>
    Public Class SelectFilterCurve
        Implements ISelectionFilter

        Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
            Return TypeOf elem Is FamilyInstance
        End Function

        Public Function AllowReference(ByVal reference As Reference, ByVal position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Resolves one side of a grid row into a SweepSectionDataClass: picks station and type name by
    ''' sectionType, finds the row's cached parameter data and the type element by name, records the
    ''' family's project data in sourceFamilyDataDic once per type, then builds the geometry.
    ''' Returns Nothing when the type or family is not cached or no section geometry results.
    ''' </summary>
    Private Function GetSweepSectionData(sectionType As SectionEnumType, hermiteSpline As Curve, sourceFamilyDataDic As Dictionary(Of Integer, BridgeFamilyDataClass), sectionSettingData As SectionSettingDataClass, centerLine As Curve) As Object
        Dim sectionName As String
        Dim stationValue As String
        If sectionType = SectionEnumType.StartSection Then
            sectionName = sectionSettingData.StartSection
            stationValue = sectionSettingData.StartStation
        Else
            sectionName = sectionSettingData.EndSection
            stationValue = sectionSettingData.EndStation
        End If

        Dim offsetValue As String = sectionSettingData.Offset

        '根据选择参数获取族内实例
        Dim elementProjectData As BridgeFamilyDataClass = Nothing
        Dim familySymbol As Element = Nothing
        Dim familyIns As Family = Nothing
        ' The row must already hold data for this side, added by LoadGcSectionDatas,
        ' GridView1_Click, ChangeModel or LoadFamilyParatemerData, because its
        ' ParameterizationDatas are read from the match; the match is by type name only.
        elementProjectData = sectionSettingData.BridgeFamilyDatas(sectionType).Find(Function(x) x.FamilyTypeName = sectionName)
        Dim parameterizationDatas As List(Of ParameterizationDataClass) = elementProjectData.ParameterizationDatas
        ' Types are matched by name across all cached families and the first hit wins, so equal
        ' type names in two families resolve to whichever family familyDatas enumerates first;
        ' exceptions while reading a type are swallowed and the search goes on.
        For Each elementsList As List(Of Element) In familyDatas.Values
            For Each sym As Element In elementsList
                Try
                    If Not sym.IsValidObject Then Continue For
                    If sym.Name <> sectionName Then Continue For
                    familySymbol = sym
                    Exit For
                Catch ex As Exception
                End Try
            Next
            If familySymbol IsNot Nothing Then Exit For
        Next
        If familySymbol Is Nothing Then Return Nothing

        If Not familyNameDic.ContainsKey(elementProjectData.FamilyName) Then Return Nothing
        familyIns = familyNameDic(elementProjectData.FamilyName)
        ' Recorded only the first time a type is seen and before GetFamilySymbolCurves applies
        ' this row's values, so CreateSweepSolid later writes back the values from before
        ' generation.
        If Not sourceFamilyDataDic.ContainsKey(familySymbol.Id.IntegerValue) Then
            Dim bridgeFamilyDataClass As BridgeFamilyDataClass = RoadCommonClass.FindProjectPara(doc, familyIns)
            sourceFamilyDataDic.Add(familySymbol.Id.IntegerValue, bridgeFamilyDataClass)
        End If

        Dim sectionClassData As SweepSectionDataClass = GetFamilySymbolCurves(hermiteSpline, stationValue, familySymbol, familyIns, parameterizationDatas, offsetValue, centerLine)
        If sectionClassData IsNot Nothing Then
            sectionClassData.name = sectionSettingData.Name
            sectionClassData.comment = sectionSettingData.Comment
            sectionClassData.IsHollow = sectionSettingData.IsHollow
        End If

        Return sectionClassData
    End Function

    ''' <summary>
    ''' Places one profile at a station: converts the station into a fraction of the path length,
    ''' offsets the point from the path, builds a section plane against the tangent, applies the
    ''' row's parameters to the type and turns its curves into loops on that plane. Returns Nothing
    ''' when the station lies beyond the path or no loop forms.
    ''' </summary>
    Private Function GetFamilySymbolCurves(hermiteSpline As Curve, stationValue As String, familySymbol As FamilySymbol, family As Family, parameterizationDatas As List(Of ParameterizationDataClass), offsetValue As Double, centerLine As Curve) As SweepSectionDataClass
        Dim sectionData As SweepSectionDataClass = Nothing
        Dim hermiteSplineLength As Double = hermiteSpline.ApproximateLength * 304.8
        Using trans As New Transaction(doc, "Get curves")
            ' Example: with a 30480 path, station 15240 gives ratio 0.5, while 31000 returns
            ' Nothing; values below zero are not rejected here.
            Dim length As Double = RoadCommonClass.ConvertPileMarkerToMeters(stationValue)
            If length > hermiteSplineLength Then
                Return sectionData
            End If
            Dim ratio As Double = length / hermiteSplineLength
            ' With normalized set to True the ratio is read on a 0 to 1 scale of the curve; BasisX
            ' of the returned transform is the first derivative, normalized here to a unit
            ' tangent.
            Dim vector As XYZ = hermiteSpline.ComputeDerivatives(ratio, True).BasisX.Normalize()
            Dim hermitePoint As XYZ = GetXyzOffsetOnCurve(hermiteSpline, ratio, offsetValue * 1000)
            ' With a crooked centre line the point is projected onto it; only when Parameter
            ' divided by the line length falls between 0.01 and 0.99 are the point and tangent
            ' replaced, so sections projecting near its ends keep the spline values.
            If centerLine IsNot Nothing Then
                Dim interResult As IntersectionResult = centerLine.Project(hermitePoint)
                If interResult IsNot Nothing Then
                    Dim interRatio As Double = interResult.Parameter / centerLine.Length
                    If interRatio > 0.01 AndAlso interRatio < 0.99 Then
                        vector = centerLine.ComputeDerivatives(interResult.Parameter / centerLine.Length, True).BasisX.Normalize()
                        hermitePoint = interResult.XYZPoint
                    End If
                End If
            End If
            Dim plane As Plane = Nothing

            ' The plane is built from the reversed tangent and the section point, using a
            ' different RoadCommonClass helper per sweep mode.
            If sweepType = SweepEnumType.BothSection Then
                plane = RoadCommonClass.CreatePlaneByOriginAndBasis(-vector, hermitePoint)
            Else
                plane = RoadCommonClass.CreatePlaneByOriginAndBasisZero(-vector, hermitePoint)
            End If

            ' An inactive type is activated in its own transaction before its parameters are set
            ' and its geometry is read.
            If Not familySymbol.IsActive Then
                trans.Start()
                familySymbol.Activate()
                trans.Commit()
            End If

            '设置轮廓参数
            trans.Start()
            SetParameterValue(familySymbol, parameterizationDatas)
            trans.Commit()

            Dim familyCurveDatas As List(Of CurveElement) = RoadCommonClass.GetFamilyCurveDatas(family)
            ' Curves are read from the type after its parameters were set, so the profile reflects
            ' the row's values; SortCurves returns a list of curve lists that CreateProfileLoop
            ' turns into loops on the section plane.
            Dim familySymbolCurves As List(Of Curve) = RoadCommonClass.GetFamilySymbolCurves(familySymbol)
            Dim sortCurves As List(Of List(Of Curve)) = RoadCommonClass.SortCurves(familySymbolCurves)
            Dim loops As List(Of CurveLoop) = RoadCommonClass.CreateProfileLoop(plane, sortCurves)
            If loops.Count = 0 Then
                Return sectionData
            End If

            sectionData = New SweepSectionDataClass
            sectionData.loops = loops
            ' All loops are flattened into one CurveArray, which the MuchSection loft draws as
            ' model curves on the section's sketch plane.
            Dim multipleProfiles As New CurveArray
            For Each baseInnerProfile In loops
                For Each baseCrv As Curve In baseInnerProfile
                    multipleProfiles.Append(baseCrv)
                Next
            Next
            ' ComputeRawParameter turns the normalized ratio into the curve's own parameter, the
            ' form CreateSweptBlendGeometry expects for profile positions.
            Dim path As Double = hermiteSpline.ComputeRawParameter(ratio)
            sectionData.pathAttachmentParams.Add(path)
            sectionData.curveArray = multipleProfiles
            sectionData.plane = plane
        End Using
        Return sectionData
    End Function

    ''' <summary>
    ''' Looks up data for the chosen family and type on the focused row and side. Returns True when
    ''' it is already cached; otherwise builds it from FindProjectPara, stores the type name in the
    ''' row, appends the data to the side's list and rebinds both grids, returning False.
    ''' </summary>
    Private Function LoadFamilyParatemerData(family As Family, FamilySymbol As String) As Boolean
        Dim sectionSetData As SectionSettingDataClass = TryCast(GridView1.GetRow(GridView1.FocusedRowHandle), SectionSettingDataClass)
        Dim bridgeFamilyDataClass As BridgeFamilyDataClass = Nothing
        Dim sectionEnumType As SectionEnumType = If(GridView1.FocusedColumn.FieldName = "StartSection", SectionEnumType.StartSection, SectionEnumType.EndSection)
        Dim bridgeFamilyDataComaringList As Dictionary(Of SectionEnumType, List(Of BridgeFamilyDataClass)) = sectionSetData.BridgeFamilyDatas
        Dim existingList As List(Of BridgeFamilyDataClass) = Nothing
        If bridgeFamilyDataComaringList.TryGetValue(sectionEnumType, existingList) Then
            bridgeFamilyDataClass = existingList.Find(Function(x) x.FamilyName = family.Name AndAlso x.FamilyTypeName = FamilySymbol)
        End If
        If bridgeFamilyDataClass Is Nothing Then
            bridgeFamilyDataClass = RoadCommonClass.FindProjectPara(doc, family)
            If bridgeFamilyDataClass IsNot Nothing Then
                bridgeFamilyDataClass.FamilyName = family.Name
                bridgeFamilyDataClass.FamilyTypeName = FamilySymbol

                If GridView1.FocusedColumn.FieldName = "StartSection" Then
                    sectionSetData.StartSection = FamilySymbol
                ElseIf GridView1.FocusedColumn.FieldName = "EndSection" Then
                    sectionSetData.EndSection = FamilySymbol
                End If

                Dim sectionList As List(Of BridgeFamilyDataClass) = Nothing
                If Not sectionSetData.BridgeFamilyDatas.TryGetValue(sectionEnumType, sectionList) Then
                    sectionList = New List(Of BridgeFamilyDataClass)
                    sectionSetData.BridgeFamilyDatas.Add(sectionEnumType, sectionList)
                End If
                sectionList.Add(bridgeFamilyDataClass)

                gcParameterrDatas.DataSource = bridgeFamilyDataClass.ParameterizationDatas
                GridView2.RefreshData()
                GridView2.ExpandAllGroups()
                If sweepType = SweepEnumType.BothSection Then
                    gcSectionDatas.DataSource = BothSectionDatas
                ElseIf sweepType = SweepEnumType.MuchSection Then
                    gcSectionDatas.DataSource = MuchSectionDatas
                End If
                GridView1.RefreshData()
            End If
            ' False is also returned when FindProjectPara gives Nothing, in which case nothing was
            ' attached to the row.
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Caches are filled before rbBothSection is checked, which runs rbBothSection_CheckedChanged
    ''' and binds the two-section list; the family-load handler stays attached until code 7 at
    ''' closing.
    ''' </summary>
    Private Sub SuperStructureChangeFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        GetFamily()
        rbBothSection.Checked = True
        AddHandler commandData.Application.Application.FamilyLoadedIntoDocument, AddressOf DocumentChangedForSomething
    End Sub

    ''' <summary>
    ''' Rebuilds familyNameDic (family name to Family) and familyDatas (family name to its type
    ''' elements) from the project's adaptive families, keeping the first family per name, then
    ''' refills the family combo and selects its first entry, which cascades into the type combo.
    ''' With no families the combo keeps its old items.
    ''' </summary>
    Private Sub GetFamily()
        Dim familyList As List(Of Family) = RoadCommonClass.GetAdaptiveFamily(doc)
        familyNameDic.Clear()
        familyDatas = New Dictionary(Of String, List(Of Element))

        For Each family As Family In familyList
            If Not familyNameDic.ContainsKey(family.Name) Then
                familyNameDic.Add(family.Name, family)
            End If
            If Not familyDatas.ContainsKey(family.Name) Then
                Dim elementList As New List(Of Element)
                For Each elementId As ElementId In family.GetFamilySymbolIds()
                    Dim ele As Element = doc.GetElement(elementId)
                    elementList.Add(ele)
                Next
                familyDatas.Add(family.Name, elementList)
            End If
        Next

        If familyNameDic.Count > 0 Then
            cbeSetionFamily.Properties.Items.Clear()
            cbeSetionFamily.Properties.Items.AddRange(familyNameDic.Keys.ToList)
            cbeSetionFamily.SelectedIndex = 0
        End If

    End Sub
    ''' <summary>
    ''' Family name to Family for the project's adaptive families, shared by the combos, the grid
    ''' handlers and generation.
    ''' </summary>
    Dim familyNameDic As New Dictionary(Of String, Family)
    ''' <summary>
    ''' Type name to type element for the family currently chosen in cbeSetionFamily only.
    ''' </summary>
    Dim symbolNameDic As New Dictionary(Of String, Element)
    ''' <summary>
    ''' Family name to that family's type elements; searched by type name when rows are resolved.
    ''' </summary>
    Dim familyDatas As New Dictionary(Of String, List(Of Element))
    ''' <summary>
    ''' Fills symbolNameDic and the type combo from the chosen family. Setting SelectedIndex to -1
    ''' and then 0 forces cbeFamilySymbol_SelectedIndexChanged to fire even if index 0 was already
    ''' selected; at -1 the text is empty and that handler returns early.
    ''' </summary>
    Private Sub cbeSetionFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbeSetionFamily.SelectedIndexChanged
        If String.IsNullOrEmpty(cbeSetionFamily.Text) Then Return
        If familyNameDic.ContainsKey(cbeSetionFamily.Text) Then
            Dim family As Family = familyNameDic(cbeSetionFamily.Text)
            Dim familySymbolSet As ISet(Of ElementId) = family.GetFamilySymbolIds()
            symbolNameDic.Clear()
            For Each elementId As ElementId In familySymbolSet
                Dim fam As Element = doc.GetElement(elementId)
                symbolNameDic.Add(fam.Name, fam)
            Next
            cbeFamilySymbol.Properties.Items.Clear()
            cbeFamilySymbol.Properties.Items.AddRange(symbolNameDic.Keys.ToList)
            cbeFamilySymbol.SelectedIndex = -1
            cbeFamilySymbol.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Only a type name of the current family raises code 1, so ChangeModel runs for real choices
    ''' and not for the cleared combo.
    ''' </summary>
    Private Sub cbeFamilySymbol_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbeFamilySymbol.SelectedIndexChanged
        If String.IsNullOrEmpty(cbeFamilySymbol.Text) Then Return
        If symbolNameDic.ContainsKey(cbeFamilySymbol.Text) Then
            m_RevitHandler.mIObj = Me
            m_RevitHandler.EventRaise(1)
        End If
    End Sub

    ''' <summary>
    ''' Two-section rows and multi-section rows are kept apart so switching modes keeps each list;
    ''' sweepType says which one the grid shows.
    ''' </summary>
    Dim BothSectionDatas As New List(Of SectionSettingDataClass)
    Dim MuchSectionDatas As New List(Of SectionSettingDataClass)
    Dim sweepType As SweepEnumType
    ''' <summary>
    ''' Two-section mode hides the crooked option, which CreateSweepSolid honours only in
    ''' multi-section mode.
    ''' </summary>
    Private Sub rbBothSection_CheckedChanged(sender As Object, e As EventArgs) Handles rbBothSection.CheckedChanged
        '双轮廓放样
        If rbBothSection.Checked Then
            cbCrooked.Visible = False
            sweepType = SweepEnumType.BothSection
            LoadGcSectionDatas(SweepEnumType.BothSection, BothSectionDatas)
        End If
    End Sub

    ''' <summary>
    ''' Multi-section mode shows the crooked option and rebinds the multi-section list.
    ''' </summary>
    Private Sub rbMuchSection_CheckedChanged(sender As Object, e As EventArgs) Handles rbMuchSection.CheckedChanged
        '多截面放样
        If rbMuchSection.Checked Then
            cbCrooked.Visible = True
            sweepType = SweepEnumType.MuchSection
            LoadGcSectionDatas(SweepEnumType.MuchSection, MuchSectionDatas)
        End If
    End Sub

    ''' <summary>
    ''' Sets captions, column visibility and order for the mode, then fills each row's missing
    ''' per-side family data before binding the list.
    ''' </summary>
    Private Sub LoadGcSectionDatas(headerType As SweepEnumType, sectionDatas As List(Of SectionSettingDataClass))

        If headerType = SweepEnumType.BothSection Then
            GridView1.Columns("StartStation").Caption = "起点桩号"
            GridView1.Columns("StartSection").Caption = "起点轮廓"
            GridView1.Columns("EndStation").Visible = True
            GridView1.Columns("EndSection").Visible = True
            GridView1.Columns("Selection").VisibleIndex = 0
            GridView1.Columns("Number").VisibleIndex = 1
            GridView1.Columns("Name").VisibleIndex = 2
            GridView1.Columns("StartStation").VisibleIndex = 3
            GridView1.Columns("StartSection").VisibleIndex = 4
            GridView1.Columns("EndStation").VisibleIndex = 5
            GridView1.Columns("EndSection").VisibleIndex = 6
            GridView1.Columns("Offset").VisibleIndex = 7
            GridView1.Columns("Comment").VisibleIndex = 8
        Else
            GridView1.Columns("StartStation").Caption = "桩号信息"
            GridView1.Columns("StartSection").Caption = "轮廓信息"
            GridView1.Columns("EndStation").Visible = False
            GridView1.Columns("EndSection").Visible = False
        End If

        ' Types are found by name across all cached families, first match winning; data already
        ' stored for a side is kept, so switching modes does not discard parameter edits.
        For Each sectionData As SectionSettingDataClass In sectionDatas
            If Not String.IsNullOrEmpty(sectionData.StartSection) Then
                Dim startFamilySymbol As Element = familyDatas.SelectMany(Function(x) x.Value).ToList.Find(Function(x) x.Name = sectionData.StartSection)
                If startFamilySymbol IsNot Nothing Then
                    Dim startFamilyTemp As Family = CType(startFamilySymbol, FamilySymbol).Family
                    Dim projectFamilyData As BridgeFamilyDataClass = RoadCommonClass.FindProjectPara(doc, startFamilyTemp)
                    projectFamilyData.FamilyName = startFamilyTemp.Name
                    projectFamilyData.FamilyTypeName = sectionData.StartSection

                    If Not sectionData.BridgeFamilyDatas.ContainsKey(SectionEnumType.StartSection) Then
                        sectionData.BridgeFamilyDatas.Add(SectionEnumType.StartSection, New List(Of BridgeFamilyDataClass) From {projectFamilyData})
                    End If
                End If
            End If
            If Not String.IsNullOrEmpty(sectionData.EndSection) Then
                Dim endFamilySymbol As Element = familyDatas.SelectMany(Function(x) x.Value).ToList.Find(Function(x) x.Name = sectionData.EndSection)
                If endFamilySymbol IsNot Nothing Then
                    Dim endFamilyTemp As Family = CType(endFamilySymbol, FamilySymbol).Family
                    Dim projectFamilyData As BridgeFamilyDataClass = RoadCommonClass.FindProjectPara(doc, endFamilyTemp)
                    projectFamilyData.FamilyName = endFamilyTemp.Name
                    projectFamilyData.FamilyTypeName = sectionData.EndSection


                    If Not sectionData.BridgeFamilyDatas.ContainsKey(SectionEnumType.EndSection) Then
                        sectionData.BridgeFamilyDatas.Add(SectionEnumType.EndSection, New List(Of BridgeFamilyDataClass) From {projectFamilyData})
                    End If

                End If
            End If
        Next
        gcSectionDatas.DataSource = sectionDatas
        GridView1.RefreshData()
    End Sub

    ''' <summary>
    ''' Code 2 makes ChangeModel call RoadCommonClass.RevitLoadFamily; the resulting
    ''' FamilyLoadedIntoDocument event refreshes the caches through GetFamily if a family gets
    ''' loaded.
    ''' </summary>
    Private Sub btnLoadFamily_Click(sender As Object, e As EventArgs) Handles btnLoadFamily.Click
        '载入族
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub

    Private Sub btnAddData_Click(sender As Object, e As EventArgs) Handles btnAddData.Click
        '添加数据
        If sweepType = SweepEnumType.BothSection Then
            ' New two-section rows start selected with default stations and offset 0; Number is
            ' kept equal to position plus one.
            BothSectionDatas.Add(New SectionSettingDataClass With {.Selection = True, .StartStation = "K0+000.000", .EndStation = "K0+001.000", .Number = BothSectionDatas.Count + 1, .Offset = "0"})
            GridView1.ClearSelection()
            GridView1.FocusedRowHandle = BothSectionDatas.Count - 1
            GridView1.SelectRow(BothSectionDatas.Count - 1)
            GridView1.RefreshData()
        ElseIf sweepType = SweepEnumType.MuchSection Then
            ' A new multi-section row is placed 1000 past the largest existing station value, e.g.
            ' a maximum of 2000 gives 3000, which LC2String formats as a station marker; with no
            ' rows it starts from 0.
            Dim maxStation As Double = If(MuchSectionDatas.Count > 0, MuchSectionDatas.Max(Function(x) RoadCommonClass.ConvertPileMarkerToMeters(x.StartStation)), 0)
            Dim pileValue As String = (maxStation + 1000).ToString
            Dim pileMarker As String = RoadCommonClass.LC2String(pileValue)
            MuchSectionDatas.Add(New SectionSettingDataClass With {.Selection = True, .StartStation = pileMarker, .Number = MuchSectionDatas.Count + 1, .Offset = "0"})
            GridView1.ClearSelection()
            GridView1.FocusedRowHandle = MuchSectionDatas.Count - 1
            GridView1.SelectRow(MuchSectionDatas.Count - 1)
            GridView1.RefreshData()
        End If

    End Sub

    ''' <summary>
    ''' Deletes the focused row and renumbers the active list so Number stays position plus one,
    ''' which the Selection branch of GridView1_CellValueChanged relies on.
    ''' </summary>
    Private Sub btnDeteleData_Click(sender As Object, e As EventArgs) Handles btnDeteleData.Click
        '删除数据
        If GridView1.FocusedColumn IsNot Nothing AndAlso GridView1.FocusedColumn.VisibleIndex >= 0 Then
            If GridView1.FocusedRowHandle < 0 Then Return
            Dim index As Integer = GridView1.FocusedRowHandle
            GridView1.DeleteRow(index)
            GridView1.ClearSelection()
            GridView1.FocusedRowHandle = index
            GridView1.SelectRow(index)

            If sweepType = SweepEnumType.BothSection Then
                For n As Integer = 0 To BothSectionDatas.Count - 1
                    Dim dataMeasure As SectionSettingDataClass = BothSectionDatas(n)
                    dataMeasure.Number = n + 1
                Next
            ElseIf sweepType = SweepEnumType.MuchSection Then
                For n As Integer = 0 To MuchSectionDatas.Count - 1
                    Dim dataMeasure As SectionSettingDataClass = MuchSectionDatas(n)
                    dataMeasure.Number = n + 1
                Next
            End If

            GridView1.RefreshData()
        End If
    End Sub

    Private Sub btnImportData_Click(sender As Object, e As EventArgs) Handles btnImportData.Click
        '导入数据
        Dim sweepType As SweepEnumType
        Try
            Dim sweepData As List(Of SectionSettingDataClass) = ExcelOperation.ImportExcelToList(sweepType)
            ' An empty import leaves the current lists as they are.
            If sweepData.Count > 0 Then
                If sweepType = SweepEnumType.BothSection Then
                    BothSectionDatas = sweepData
                    ' Unchecking and rechecking forces CheckedChanged so LoadGcSectionDatas
                    ' rebinds the imported list even when this mode was already active.
                    rbBothSection.Checked = False
                    rbBothSection.Checked = True
                Else
                    MuchSectionDatas = sweepData
                    rbMuchSection.Checked = False
                    rbMuchSection.Checked = True
                End If
            End If
        Catch ex As Exception
            ' Any failure during import ends here with a generic message and the lists unchanged.
            MessageBox.Show("请检查导入文件是否关闭，且符合数据格式")
        End Try
    End Sub

    Private Sub btnExportData_Click(sender As Object, e As EventArgs) Handles btnExportData.Click
        '导出数据
        ExcelOperation.ExportToExcel(GridView1, "上部结构数据表")
    End Sub

    Private Sub btnCadData_Click(sender As Object, e As EventArgs) Handles btnCadData.Click

    End Sub

    ''' <summary>
    ''' Checks the path and the selected rows before raising code 4: two-section mode needs at least
    ''' one selected row with both sections and a name, multi-section mode at least three selected
    ''' rows with a section and a name.
    ''' </summary>
    Private Sub btnGenerateModel_Click(sender As Object, e As EventArgs) Handles btnGenerateModel.Click
        '生成模型
        If hermiteSpline Is Nothing Then
            MessageBox.Show("请先提取三维曲线", "提示")
            Return
        End If

        If sweepType = SweepEnumType.BothSection Then
            Dim sweepSectionDatas As List(Of SectionSettingDataClass) = BothSectionDatas.Where(Function(x) x.Selection).ToList
            If sweepSectionDatas.Count < 1 Then
                MessageBox.Show("勾选数据不可少于一条", "提示")
                Return
            End If
            Dim result As Boolean = sweepSectionDatas.Exists(Function(x) String.IsNullOrEmpty(x.StartSection) OrElse String.IsNullOrEmpty(x.EndSection))
            If result Then
                MessageBox.Show("轮廓信息不可为空", "提示")
                Return
            End If
            result = sweepSectionDatas.Exists(Function(x) String.IsNullOrEmpty(x.Name))
            If result Then
                MessageBox.Show("名称信息不可为空", "提示")
                Return
            End If
        Else
            Dim sweepSectionDatas As List(Of SectionSettingDataClass) = MuchSectionDatas.Where(Function(x) x.Selection).ToList
            If sweepSectionDatas.Count < 3 Then
                MessageBox.Show("勾选数据不可少于三条", "提示")
                Return
            End If
            Dim result As Boolean = sweepSectionDatas.Exists(Function(x) String.IsNullOrEmpty(x.StartSection))
            If result Then
                MessageBox.Show("轮廓信息不可为空", "提示")
                Return
            End If
            result = sweepSectionDatas.Exists(Function(x) String.IsNullOrEmpty(x.Name))
            If result Then
                MessageBox.Show("名称信息不可为空", "提示")
                Return
            End If
        End If
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(4)
    End Sub

    Private Sub GridView1_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles GridView1.CellValueChanged
        '单元值修改
        If e.Column.FieldName = "Name" Then
            Dim sectionDatas As List(Of SectionSettingDataClass) = If(sweepType = SweepEnumType.BothSection, BothSectionDatas, MuchSectionDatas)
            Dim sectionData As SectionSettingDataClass = TryCast(GridView1.GetRow(e.RowHandle), SectionSettingDataClass)
            If Not sectionData.Selection Then Return
            Dim value As Object = GridView1.GetRowCellValue(e.RowHandle, e.Column.FieldName)
            For Each sectionDataTemp In sectionDatas
                If Not sectionDataTemp.Selection Then Continue For
                sectionDataTemp.Name = value
            Next
            gcSectionDatas.DataSource = sectionDatas
            GridView1.RefreshData()
        ElseIf e.Column.FieldName = "StartStation" OrElse e.Column.FieldName = "EndStation" Then
            If sweepType = SweepEnumType.BothSection Then
                Dim sectionData As SectionSettingDataClass = TryCast(GridView1.GetRow(GridView1.FocusedRowHandle), SectionSettingDataClass)
                ' In two-section mode only the focused row's start and end stations are compared;
                ' when they are equal, the value captured in OldValue when the editor was clicked
                ' is put back.
                If sectionData.StartStation = sectionData.EndStation Then
                    GridView1.Focus()
                    GridView1.FocusedRowHandle = e.RowHandle
                    GridView1.FocusedColumn = e.Column
                    GridView1.SetRowCellValue(e.RowHandle, e.Column.FieldName, OldValue)
                    MessageBox.Show("起终点桩号不可重复，请重新输入")
                End If
            ElseIf sweepType = SweepEnumType.MuchSection Then
                ' In multi-section mode the edited cell is compared against every row; the first
                ' duplicate restores OldValue and stops the check.
                For i As Integer = 0 To GridView1.RowCount - 1
                    Dim Huoud As Boolean = JudgmentRepetition(e, i, GridView1)
                    If Huoud = False Then
                        GridView1.SetRowCellValue(e.RowHandle, e.Column.FieldName, OldValue)
                        MessageBox.Show("桩号不可重复，请重新输入")
                        Exit Sub
                    End If
                Next
            End If
        ElseIf e.Column.FieldName = "Comment" Then
            Dim sectionDatas As List(Of SectionSettingDataClass) = If(sweepType = SweepEnumType.BothSection, BothSectionDatas, MuchSectionDatas)
            Dim sectionData As SectionSettingDataClass = TryCast(GridView1.GetRow(e.RowHandle), SectionSettingDataClass)
            If Not sectionData.Selection Then Return
            Dim value As Object = GridView1.GetRowCellValue(e.RowHandle, e.Column.FieldName)
            For Each sectionDataTemp In sectionDatas
                If Not sectionDataTemp.Selection Then Continue For
                sectionDataTemp.Comment = value
            Next
            gcSectionDatas.DataSource = sectionDatas
            GridView1.RefreshData()
        ElseIf e.Column.FieldName = "Selection" Then
            Dim sectionDatas As List(Of SectionSettingDataClass) = If(sweepType = SweepEnumType.BothSection, BothSectionDatas, MuchSectionDatas)
            If sectionDatas.Count > 1 Then
                Dim sectionData As SectionSettingDataClass = TryCast(GridView1.GetRow(e.RowHandle), SectionSettingDataClass)
                Dim sectionData2 As SectionSettingDataClass = sectionDatas.Find(Function(x) x.Selection AndAlso x.Number <> e.RowHandle + 1)
                If sectionData2 IsNot Nothing AndAlso sectionData.Selection Then
                    sectionData.Name = sectionData2.Name
                    sectionData.Comment = sectionData2.Comment
                End If
                gcSectionDatas.DataSource = sectionDatas
                GridView1.RefreshData()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False only when another row's value in the same column has identical text, and then
    ''' moves focus to the edited cell; the row itself and empty cells on either side never count as
    ''' duplicates.
    ''' </summary>
    Private Function JudgmentRepetition(e As CellValueChangedEventArgs, i As Integer, ByVal gridview As GridView) As Boolean
        If e.RowHandle = i Then Return True
        If gridview.GetRowCellValue(i, e.Column.FieldName) Is Nothing OrElse String.IsNullOrEmpty(gridview.GetRowCellValue(i, e.Column.FieldName).ToString) Then
            Return True
        End If
        If gridview.GetRowCellValue(e.RowHandle, e.Column.FieldName) Is Nothing OrElse String.IsNullOrEmpty(gridview.GetRowCellValue(e.RowHandle, e.Column.FieldName).ToString) Then
            Return True
        End If
        If gridview.GetRowCellValue(i, e.Column.FieldName).ToString = gridview.GetRowCellValue(e.RowHandle, e.Column.FieldName).ToString Then
            gridview.Focus()
            gridview.FocusedRowHandle = e.RowHandle
            gridview.FocusedColumn = e.Column
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Text of the cell before editing, taken when the text editor is clicked; restored by
    ''' GridView1_CellValueChanged when a duplicate station is entered.
    ''' </summary>
    Dim OldValue As String = ""
    Private Sub RepositoryItemTextEdit1_Click(sender As Object, e As EventArgs) Handles RepositoryItemTextEdit1.Click
        OldValue = CStr(CType(sender, DevExpress.XtraEditors.TextEdit).OldEditValue)
    End Sub

    ''' <summary>
    ''' Handles clicks on the grid: a header click on the first column toggles selection for all
    ''' rows, and focusing a section cell loads its family data into the combos, the parameter grid
    ''' and the hollow checkbox.
    ''' </summary>
    Private Sub GridView1_Click(sender As Object, e As EventArgs) Handles GridView1.Click
        If GridView1.FocusedRowHandle < 0 OrElse GridView1.FocusedColumn Is Nothing Then Return
        Dim clickPoint As System.Drawing.Point = gcSectionDatas.PointToClient(Control.MousePosition)
        Dim gridHitInfo As GridHitInfo = GridView1.CalcHitInfo(clickPoint)
        ' A hit outside row cells on the column with absolute index 0 toggles every row's
        ' Selection via CheckedAll.
        If Not gridHitInfo.InRowCell AndAlso gridHitInfo.Column IsNot Nothing AndAlso gridHitInfo.Column.AbsoluteIndex = 0 Then
            CheckedAll(sender, e, YourCheckedState)
        End If

        If GridView1.FocusedColumn.FieldName = "StartSection" OrElse GridView1.FocusedColumn.FieldName = "EndSection" Then
            Dim familyName As String = ""
            Dim sectionSetData As SectionSettingDataClass = TryCast(GridView1.GetRow(GridView1.FocusedRowHandle), SectionSettingDataClass)
            Dim sectionEnumType As SectionEnumType = If(GridView1.FocusedColumn.FieldName = "StartSection", SectionEnumType.StartSection, SectionEnumType.EndSection)
            If sectionEnumType = SectionEnumType.StartSection Then
                familyName = sectionSetData.StartSection
            Else
                familyName = sectionSetData.EndSection
            End If
            Dim bridgeFamilyDataClass As BridgeFamilyDataClass = Nothing
            If Not String.IsNullOrEmpty(familyName) Then
                ' Resolution order: the data the row already caches for this side, else data built
                ' from the current family's type of that name in symbolNameDic; if both give
                ' nothing, the combo choices are used below.
                Dim BFDataList As Dictionary(Of SectionEnumType, List(Of BridgeFamilyDataClass)) = sectionSetData.BridgeFamilyDatas
                If BFDataList.Count <> 0 AndAlso BFDataList.ContainsKey(sectionEnumType) Then
                    bridgeFamilyDataClass = BFDataList(sectionEnumType).Find(Function(x) x.FamilyTypeName = familyName)
                Else
                    Dim library As Element = Nothing
                    If symbolNameDic.TryGetValue(familyName, library) Then
                        Dim libraryFamily As Family = CType(library, FamilySymbol).Family
                        bridgeFamilyDataClass = RoadCommonClass.FindProjectPara(doc, libraryFamily)
                        bridgeFamilyDataClass.FamilyName = libraryFamily.Name
                        bridgeFamilyDataClass.FamilyTypeName = library.Name
                        sectionSetData.BridgeFamilyDatas.Add(sectionEnumType, New List(Of BridgeFamilyDataClass) From {bridgeFamilyDataClass})
                    End If
                End If
            End If

            ' The checkbox handler is detached so setting cbHollow here does not write back into
            ' the row, and reattached at the end.
            RemoveHandler cbHollow.CheckedChanged, AddressOf cbHollow_CheckedChanged
            If bridgeFamilyDataClass IsNot Nothing Then
                cbeSetionFamily.Text = bridgeFamilyDataClass.FamilyName
                cbeFamilySymbol.Text = bridgeFamilyDataClass.FamilyTypeName
                gcParameterrDatas.DataSource = bridgeFamilyDataClass.ParameterizationDatas
                GridView2.RefreshData()
                GridView2.ExpandAllGroups()
                cbHollow.Checked = sectionSetData.IsHollow
            Else
                ' Fallback: the type currently in the combo is written into the empty cell and its
                ' data attached to the row, as LoadFamilyParatemerData does.
                Dim BothSectionFamily As Family = familyNameDic(cbeSetionFamily.Text)
                bridgeFamilyDataClass = RoadCommonClass.FindProjectPara(doc, BothSectionFamily)
                If bridgeFamilyDataClass IsNot Nothing Then
                    If GridView1.FocusedColumn.FieldName = "StartSection" Then
                        sectionSetData.StartSection = cbeFamilySymbol.Text
                    ElseIf GridView1.FocusedColumn.FieldName = "EndSection" Then
                        sectionSetData.EndSection = cbeFamilySymbol.Text
                    End If
                    bridgeFamilyDataClass.FamilyName = BothSectionFamily.Name
                    bridgeFamilyDataClass.FamilyTypeName = cbeFamilySymbol.Text

                    Dim sectionList As List(Of BridgeFamilyDataClass) = Nothing
                    If Not sectionSetData.BridgeFamilyDatas.TryGetValue(sectionEnumType, sectionList) Then
                        sectionList = New List(Of BridgeFamilyDataClass)
                        sectionSetData.BridgeFamilyDatas.Add(sectionEnumType, sectionList)
                    End If
                    sectionList.Add(bridgeFamilyDataClass)
                    gcParameterrDatas.DataSource = bridgeFamilyDataClass.ParameterizationDatas
                    GridView2.RefreshData()
                    GridView2.ExpandAllGroups()
                    If sweepType = SweepEnumType.BothSection Then
                        gcSectionDatas.DataSource = BothSectionDatas
                    ElseIf sweepType = SweepEnumType.MuchSection Then
                        gcSectionDatas.DataSource = MuchSectionDatas
                    End If
                    GridView1.RefreshData()
                    cbHollow.Checked = sectionSetData.IsHollow
                End If
            End If
            AddHandler cbHollow.CheckedChanged, AddressOf cbHollow_CheckedChanged
        End If
    End Sub

    ''' <summary>
    ''' State the next header click applies; CheckedAll flips it so clicks alternate between
    ''' selecting and clearing all rows.
    ''' </summary>
    Dim YourCheckedState As Boolean = True '初始状态设置为已勾选
    ''' <summary>
    ''' Writes checkState into Selection for every data row, each write raising
    ''' GridView1_CellValueChanged, then flips YourCheckedState.
    ''' </summary>
    Private Sub CheckedAll(sender As Object, e As EventArgs, ByRef checkState As Boolean)
        Dim Rows As Integer = GridView1.DataRowCount
        For i As Integer = 0 To Rows - 1
            GridView1.SetRowCellValue(i, GridView1.Columns("Selection"), checkState)
        Next
        '设置状态取反
        YourCheckedState = Not YourCheckedState
        gcSectionDatas.Refresh()
    End Sub

    Private Sub btnOnlineFamily_Click(sender As Object, e As EventArgs) Handles btnOnlineFamily.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(3)
    End Sub

    Private Sub SuperStructureChangeFrm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(7)
    End Sub

    ''' <summary>
    ''' Opens BatchFrm for the selected rows' Offset and Comment. A column whose selected values are
    ''' all equal is prefilled with that value, otherwise with the 不进行替换 placeholder; after OK, a
    ''' field left at the placeholder leaves those rows unchanged.
    ''' </summary>
    Private Sub btnBatch_Click(sender As Object, e As EventArgs) Handles btnBatch.Click
        '批量修改
        Dim paraList As New List(Of List(Of String))
        paraList.Add(New List(Of String))
        paraList.Add(New List(Of String))
        Dim paraNames As String() = New String() {
            "Offset", "Comment"
            }
        Dim selectRows As Integer() = GridView1.GetSelectedRows()
        For Each rowIndex As Integer In selectRows
            For i As Integer = 0 To paraNames.Length - 1
                Dim value As Object = GridView1.GetRowCellValue(rowIndex, paraNames(i))
                If value Is Nothing Then Continue For
                paraList(i).Add(value.ToString)
            Next
        Next
        Dim batchAttributeValues As String() = New String() { _
            "offsetValue", _
            "commentValue" _
            }
        For i As Integer = 0 To batchAttributeValues.Length - 1
            ' With no selected rows a list is empty, Distinct.Count is 0 and the placeholder is
            ' used; If evaluates only the chosen branch, so First is never called on an empty
            ' list.
            batchAttributeValues(i) = If(paraList(i).Distinct.Count = 1, paraList(i).First, "不进行替换")
        Next

        Using batchFrm As New BatchFrm()
            '给弹框赋值
            batchFrm.Init(batchAttributeValues(0), batchAttributeValues(1))
            If batchFrm.ShowDialog() = DialogResult.OK Then
                For Each index As Integer In selectRows
                    Dim sectionData As SectionSettingDataClass = TryCast(GridView1.GetRow(index), SectionSettingDataClass)
                    If Not batchFrm.tbOffset.Text = "不进行替换" Then
                        sectionData.Offset = batchFrm.tbOffset.Text
                    End If
                    If Not batchFrm.tbComment.Text = "不进行替换" Then
                        sectionData.Comment = batchFrm.tbComment.Text
                    End If
                Next
            End If
        End Using
        Dim sectionDatas As List(Of SectionSettingDataClass) = If(sweepType = SweepEnumType.BothSection, BothSectionDatas, MuchSectionDatas)
        gcSectionDatas.DataSource = sectionDatas
        GridView1.RefreshData()
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        '选择路径
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(6)

    End Sub
    Dim hermiteSpline As Curve
    ''' <summary>
    ''' Keeps prompting until a usable path is picked. A cancelled pick makes PickObject throw
    ''' OperationCanceledException, which ends the method; a non-path element asks again; other
    ''' errors are shown and end the loop.
    ''' </summary>
    Public Sub SelectPathCurve()
        While True
            Dim curveReference As Reference = Nothing
            Try
                curveReference = commandData.Application.ActiveUIDocument.Selection.PickObject(ObjectType.Element, "请选择路径")
            Catch ex As Exception
                Return
            End Try
            If curveReference Is Nothing Then Return
            Try
                Dim curveElement As Element = doc.GetElement(curveReference.ElementId)
                hermiteSpline = RoadCommonClass.GetHermiteSpline(curveElement)
                If hermiteSpline Is Nothing Then
                    MessageBox.Show("请重新选择正确的路径")
                    Continue While
                End If
                txteName.Text = curveElement.Name
                ' The path is reversed, so stations are measured from the opposite end of the
                ' picked curve.
                hermiteSpline = hermiteSpline.CreateReversed
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            End Try
            Exit While
        End While
    End Sub

    ''' <summary>
    ''' Code 5 picks a DWG curve through RoadCommonClass.PickDwgCurve as the path.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '提取三维线
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(5)
    End Sub

    ''' <summary>
    ''' Stores the checkbox state in the focused row's IsHollow; other handlers detach this one
    ''' while they set the checkbox themselves.
    ''' </summary>
    Private Sub cbHollow_CheckedChanged(sender As Object, e As EventArgs) Handles cbHollow.CheckedChanged
        If GridView1.FocusedRowHandle < 0 OrElse GridView1.FocusedColumn Is Nothing Then Return
        Dim sectionSetData As SectionSettingDataClass = TryCast(GridView1.GetRow(GridView1.FocusedRowHandle), SectionSettingDataClass)
        sectionSetData.IsHollow = cbHollow.Checked
    End Sub
End Class
