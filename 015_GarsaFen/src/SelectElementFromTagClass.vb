' Lets the user pick tags in a plan view and highlights the element each tag points at. Execute
' checks the view, switches it to shaded with edges, then hands control to ReSelectTag.
' ReSelectTag keeps asking for picks: each pick clears the previous red override through
' SetOldOsg, paints the new element through RedElem and selects it. The shared fields m_activeDoc,
' oldElem and oldOsg carry that state between picks, so Execute must set them first. The file also
' holds helpers that build blend families from curve outlines and load them into the project,
' create and bind shared parameters, and list an element's parameters as text.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports System.IO
Imports ComponentFunctionLib
Imports GarsaFen.ChangeElementPara
Imports FuncIxreVik.PubModule
Imports RevitLibIxreVik
<Transaction(TransactionMode.Manual)> <Regeneration(RegenerationOption.Manual)> <Journaling(JournalingMode.NoCommandData)>
Public Class SelectElementFromTagClass
    Implements IExternalCommand
    ''' <summary>
    ''' Keeps the command data so ReSelectTag and SelectTag can reach the UI document's selection
    ''' after Execute passes control to them.
    ''' </summary>
    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Application
    Dim m_activeDoc As Document
    ''' <summary>
    ''' The element RedElem last painted; SetOldOsg clears its override before the next pick. It
    ''' stays Nothing until the first successful pick.
    ''' </summary>
    Dim oldElem As Element = Nothing
    ''' <summary>
    ''' A fresh, unmodified OverrideGraphicSettings. Applying it clears an element's overrides
    ''' rather than restoring whatever the element had before.
    ''' </summary>
    Dim oldOsg As New OverrideGraphicSettings
    ''' <summary>
    ''' The three fields are assigned first because every other instance member reads them.
    ''' </summary>
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        ' TryCast yields Nothing for any view that is not a ViewPlan, and those views go to the
        ' floor dialog. For plan views, the view family type decides.
        Dim view = TryCast(m_activeDoc.ActiveView, ViewPlan)
        If view Is Nothing Then
            Dim cfrom As New SelectFloorForm
            cfrom.init(m_revit.Application)
            cfrom.ShowDialog()
            ' Cancelling the dialog ends the command with Succeeded, so Revit reports no failure.
            If cfrom.DialogResult <> Windows.Forms.DialogResult.OK Then
                Return Result.Succeeded
            End If
        Else
            Dim vied = TryCast(m_activeDoc.GetElement(view.GetTypeId()), ViewFamilyType)
            ' Ceiling, area and structural plans are also ViewPlan, so the view family name is
            ' compared and only FloorPlan continues.
            If vied.ViewFamily.ToString <> "FloorPlan" Then
                MsgBox("请在对应的楼层平面中进行绘制。", vbOKOnly, "提示：")
                Return Result.Succeeded
            End If
        End If

        Dim strViewTypes As String() = New String() {
                ViewType.AreaPlan.ToString(),
                ViewType.CeilingPlan.ToString(),
                ViewType.EngineeringPlan.ToString(),
                ViewType.ThreeD.ToString(),
                ViewType.Section.ToString(),
                ViewType.Elevation.ToString()}
        ' Under manual transaction mode the display style change needs its own transaction. It is
        ' committed before picking so the pick loop runs outside any transaction.
        Dim tran As New Transaction(m_activeDoc, "ZS")
        tran.Start()
        m_activeDoc.ActiveView.DisplayStyle = DisplayStyle.ShadingWithEdges
        tran.Commit()
        ' Returns only after the user cancels a pick.
        ReSelectTag()
        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' Moves the outline so its bounding-box centre lies on the origin in XY and adds a copy 1 mm
    ''' higher as the second profile. It builds the blend family, then places one instance back at
    ''' the outline's centre at Z = 0.
    ''' </summary>
    Public Sub CreateBlend(CurveA As CurveArray, height As Double)
        Dim newCurveA As New CurveArray
        Dim midCurveA As New CurveArray
        ' Example: a rectangle from (2,4) to (6,8) gives BasePoint (4,6,z). The shifted outline
        ' spans (-2,-2) to (2,2), and placing the instance at (4,6,0) puts it back.
        Dim BasePoint As XYZ = GetCenterPtForCurveArr(CurveA)
        For Each curve As Curve In CurveA
            Dim moveh As Double = 0
            ' The Z offset is zero, so only the XY position is recentred and the outline keeps its
            ' elevation.
            Dim trf As Transform = Transform.CreateTranslation(New XYZ(-BasePoint.X, -BasePoint.Y, moveh))
            Dim newCurve As Curve = curve.CreateTransformed(trf)
            newCurveA.Append(newCurve)
        Next
        For Each curve As Curve In newCurveA
            ' 1/304.8 is 1 mm expressed in feet, Revit's internal length unit.
            Dim moveh As Double = 1 / 304.8
            Dim trf As Transform = Transform.CreateTranslation(New XYZ(0, 0, moveh))
            Dim newCurve As Curve = curve.CreateTransformed(trf)
            midCurveA.Append(newCurve)
        Next
        ' The height is passed through in internal units (feet).
        Dim newfly As Family = NewBlendFamily(m_activeDoc, m_app, newCurveA, midCurveA, height, "zzz")
        If newfly Is Nothing Then Exit Sub
        ' Takes the first symbol of the freshly loaded family as the type to place.
        Dim flyList As List(Of Element) = (RevitVersionClass.GetFamilySymbols(newfly))
        Dim Snewfly As FamilySymbol = CType(flyList(0), FamilySymbol)

        Dim tran As New Transaction(m_activeDoc, "ZS")
        tran.Start()
        Dim midpoint As New XYZ(BasePoint.X, BasePoint.Y, 0)
        ' A newly loaded symbol must be active before an instance of it can be placed.
        If Not Snewfly.IsActive Then Snewfly.Activate()
        Dim newinstance = doc.Create.NewFamilyInstance(midpoint, Snewfly, Autodesk.Revit.DB.Structure.StructuralType.UnknownFraming)
        tran.Commit()
    End Sub
#Region "方法2"
    ''' <summary>
    ''' Returns the centre of the axis-aligned bounding box of all curve endpoints, not a centroid.
    ''' Only endpoints are read, so the bulge of an arc is ignored. An empty array returns the
    ''' origin.
    ''' </summary>
    Public Shared Function GetCenterPtForCurveArr(ByVal curveArray As CurveArray) As XYZ
        Dim minX As Double = 0
        Dim minY As Double = 0
        Dim minZ As Double = 0
        Dim maxX As Double = 0
        Dim maxY As Double = 0
        Dim maxZ As Double = 0
        Dim n As Integer = 0
        For Each curve As Curve In curveArray
            ' The first curve seeds the minimum from its start point and the maximum from its end
            ' point. Each later endpoint is compared against both, and in a closed loop the first
            ' curve's points return as endpoints of later curves.
            If n = 0 Then
                minX = curve.GetEndPoint(0).X
                minY = curve.GetEndPoint(0).Y
                minZ = curve.GetEndPoint(0).Z
                maxX = curve.GetEndPoint(1).X
                maxY = curve.GetEndPoint(1).Y
                maxZ = curve.GetEndPoint(1).Z
            Else
                minX = Math.Min(curve.GetEndPoint(0).X, minX)
                minY = Math.Min(curve.GetEndPoint(0).Y, minY)
                minZ = Math.Min(curve.GetEndPoint(0).Z, minZ)
                minX = Math.Min(curve.GetEndPoint(1).X, minX)
                minY = Math.Min(curve.GetEndPoint(1).Y, minY)
                minZ = Math.Min(curve.GetEndPoint(1).Z, minZ)

                maxX = Math.Max(curve.GetEndPoint(0).X, maxX)
                maxY = Math.Max(curve.GetEndPoint(0).Y, maxY)
                maxZ = Math.Max(curve.GetEndPoint(0).Z, maxZ)
                maxX = Math.Max(curve.GetEndPoint(1).X, maxX)
                maxY = Math.Max(curve.GetEndPoint(1).Y, maxY)
                maxZ = Math.Max(curve.GetEndPoint(1).Z, maxZ)

            End If
            n = n + 1
        Next
        ' Example: endpoints with x in {0,10} and y in {0,4} give the centre (5,2,z).
        Dim centerPointXYZ As New XYZ((minX + maxX) / 2, (minY + maxY) / 2, (minZ + maxZ) / 2)
        Return centerPointXYZ
    End Function
#End Region
    ''' <summary>
    ''' Opens the template family in RFA\&lt;Revit version&gt;\ next to the assembly and adds one
    ''' blend per loop. Each loop is recentred on its own bounding-box centre, so every blend sits
    ''' at the family origin. The family is saved as TF&lt;suffix&gt;.rfa, loaded into doc in place
    ''' of any same-named family, and the file is then deleted.
    ''' </summary>
    Private Shared Function NewBlendFamily(ByVal doc As Document, app As Application, ByVal curveArrList As List(Of CurveArray), ByVal height As Double, ByVal Suffix As String) As Family
        Dim famDoc As Document
        Try
            ' The folder follows the running Revit's VersionNumber, so each release opens a
            ' template saved for it.
            famDoc = app.OpenDocumentFile(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\RFA\" & doc.Application.VersionNumber & "\" & "CX土方" & ".rfa")
        Catch ex As Exception
            MsgBox(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\RFT\" & doc.Application.VersionNumber & "中未找到‘公制常规模型.rft’文件 ", vbOKOnly + vbDefaultButton1, "提示")
            Return Nothing
        End Try
        Dim mId As ElementId = Nothing
        ' If no material is named CX土方, mId stays Nothing. If several share the name, the last one
        ' wins.
        Dim matCol As IList(Of Element) = New FilteredElementCollector(famDoc).OfClass(GetType(Material)).ToElements()
        For Each mat As Material In matCol
            If mat.Name = "CX土方" Then
                mId = mat.Id
            End If
        Next
        Dim t As Transaction = New Transaction(famDoc, "newBlend")
        t.Start()
        Dim p As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ, XYZ.Zero)
        Dim sp As SketchPlane = SketchPlane.Create(famDoc, p)
        Try
            For Each curveArray As CurveArray In curveArrList
                Dim newcurveArray As New CurveArray
                Dim midcurveArray As New CurveArray
                Dim BasePoint As XYZ = GetCenterPtForCurveArr(curveArray)
                For Each curve As Curve In curveArray
                    Dim moveh As Double = 0
                    Dim trf As Transform = Transform.CreateTranslation(New XYZ(-BasePoint.X, -BasePoint.Y, moveh))
                    Dim newCurve As Curve = curve.CreateTransformed(trf)
                    newcurveArray.Append(newCurve)
                Next
                For Each curve As Curve In newcurveArray
                    ' The top profile is the translated outline raised by 1 mm.
                    Dim moveh As Double = 1 / 304.8
                    Dim trf As Transform = Transform.CreateTranslation(New XYZ(0, 0, moveh))
                    Dim newCurve As Curve = curve.CreateTransformed(trf)
                    midcurveArray.Append(newCurve)
                Next
                ' The 1 mm raised copy goes in as the top profile, and BLEND_END_PARAM below then
                ' moves that top to the requested height.
                Dim blend As Autodesk.Revit.DB.Blend = famDoc.FamilyCreate.NewBlend(True, midcurveArray, newcurveArray, sp)

                Dim matIdparameter As Parameter = blend.Parameter(BuiltInParameter.MATERIAL_ID_PARAM)
                matIdparameter.[Set](mId)
                Dim heightParameter As Parameter = blend.Parameter(BuiltInParameter.BLEND_END_PARAM)
                heightParameter.[Set](height)
            Next

        Catch ex As Exception
            ' A failure on any loop rolls back every blend and closes the file unsaved. Returning
            ' Nothing makes callers stop.
            t.RollBack()
            famDoc.Close(False)
            Return Nothing
        End Try

        t.Commit()

        ' '*' cannot appear in a file name, so "600*400" becomes "600x400". The cleaned suffix is
        ' also used for the family-name lookup below.
        Suffix = Suffix.Replace("*", "x")
        Dim savePath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\RFA\" & "TF" & Suffix & ".rfa"
        Dim options As New SaveAsOptions
        options.OverwriteExistingFile = True
        Try
            ' A failed save is swallowed; LoadFamily then finds no file and resultFamily stays
            ' Nothing.
            famDoc.SaveAs(savePath, options)
            famDoc.Close(False)
        Catch ex As Exception

        End Try

        Dim resultFamily As Family = Nothing
        Dim t1 As Transaction = New Transaction(doc, "Everything")
        Try
            t1.Start()
            Dim fcol As New FilteredElementCollector(doc)
            fcol.OfClass(GetType(Family))
            Dim elelist As IList(Of Element) = fcol.ToElements()
            ' A loaded family takes its file name without the extension, so this matches earlier
            ' loads. Deleting them, and with them their placed instances, lets the new geometry
            ' load.
            Dim results = From element In elelist Where element.Name.Equals("TF" & Suffix) Select element

            Dim originals = From element In results Select element
            If originals.Count <> 0 Then
                For Each e As Family In originals
                    doc.Delete(e.Id)
                Next
            End If
            doc.LoadFamily(savePath, resultFamily)
        Catch ex As Exception

        Finally
            ' Commit sits in Finally, so the deletions and the load are kept even when an
            ' exception was swallowed.
            t1.Commit()
        End Try
        ' The temporary .rfa is removed once loaded; the project keeps its own copy of the family.
        File.Delete(savePath)
        Return resultFamily
    End Function

    ''' <summary>
    ''' Takes both profiles already positioned by the caller and adds a family type named TF. Unlike
    ''' the list overload, it leaves '*' in the suffix and lets save errors propagate.
    ''' </summary>
    Private Shared Function NewBlendFamily(ByVal doc As Document, app As Application, ByVal curveArrayBottom As CurveArray, ByVal curveArrayTop As CurveArray, ByVal height As Double, ByVal Suffix As String) As Family
        Dim famDoc As Document
        Try
            famDoc = app.OpenDocumentFile(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\RFA\" & doc.Application.VersionNumber & "\" & "CX土方" & ".rfa")
        Catch ex As Exception
            MsgBox(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\RFT\" & doc.Application.VersionNumber & "中未找到‘公制常规模型.rft’文件 ", vbOKOnly + vbDefaultButton1, "提示")
            Return Nothing
        End Try
        Dim mId As ElementId = Nothing
        Dim matCol As IList(Of Element) = New FilteredElementCollector(famDoc).OfClass(GetType(Material)).ToElements()
        For Each mat As Material In matCol
            If mat.Name = "CX土方" Then
                mId = mat.Id
            End If
        Next
        Dim t As Transaction = New Transaction(famDoc, "newBlend")
        t.Start()
        Try
            Dim p As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ, XYZ.Zero)
            Dim sp As SketchPlane = SketchPlane.Create(famDoc, p)
            ' NewBlend takes the top profile first and the base profile second.
            ' BLEND_END_PARAM then sets the height of the top profile.
            Dim blend As Autodesk.Revit.DB.Blend = famDoc.FamilyCreate.NewBlend(True, curveArrayTop, curveArrayBottom, sp)

            Dim matIdparameter As Parameter = blend.Parameter(BuiltInParameter.MATERIAL_ID_PARAM)
            matIdparameter.[Set](mId)
            Dim heightParameter As Parameter = blend.Parameter(BuiltInParameter.BLEND_END_PARAM)
            heightParameter.[Set](height)

            ' The saved family then carries a type named TF.
            Dim fmg As FamilyType = famDoc.FamilyManager.NewType("TF")
        Catch ex As Exception
            t.RollBack()
            famDoc.Close(False)
            Return Nothing
        End Try

        t.Commit()

        Dim savePath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\RFA\" & "TF" & Suffix & ".rfa"
        Dim options As New SaveAsOptions
        options.OverwriteExistingFile = True
        famDoc.SaveAs(savePath, options)
        famDoc.Close(False)
        '往文件中加载比较
        Dim resultFamily As Family = Nothing
        Dim t1 As Transaction = New Transaction(doc, "Everything")
        Try
            t1.Start()
            Dim fcol As New FilteredElementCollector(doc)
            fcol.OfClass(GetType(Family))
            Dim elelist As IList(Of Element) = fcol.ToElements()
            Dim results = From element In elelist Where element.Name.Equals("TF" & Suffix) Select element

            Dim originals = From element In results Select element
            If originals.Count <> 0 Then
                For Each e As Family In originals
                    doc.Delete(e.Id)
                Next
            End If
            doc.LoadFamily(savePath, resultFamily)
        Catch ex As Exception

        Finally
            t1.Commit()
        End Try
        File.Delete(savePath)
        Return resultFamily
    End Function

    ''' <summary>
    ''' Creates or empties RevitParameters.txt on the desktop and makes it the session's shared
    ''' parameter file. It adds each name to group 风管计算 and binds it as an instance parameter of the
    ''' category, under analysis results.
    ''' </summary>
    Public Sub SetDefinition(ParaNames As List(Of String), builtInCategory As BuiltInCategory)
        Dim tran As New Transaction(m_activeDoc, "zzz")
        tran.Start()
        Dim paraFilePath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "RevitParameters.txt")
        ' File.CreateText truncates an existing file, so definitions left by earlier calls are
        ' discarded. Changing SharedParametersFilename affects the whole session.
        Dim fs As StreamWriter = File.CreateText(paraFilePath)
        fs.Close()
        m_app.SharedParametersFilename = paraFilePath
        Dim defFile As DefinitionFile = m_app.OpenSharedParameterFile
        If defFile Is Nothing Then
            MsgBox("打开失败。", vbOKOnly, "提示")
            tran.RollBack()
            Exit Sub
        End If

        Dim dgs As DefinitionGroups = defFile.Groups
        Dim dgList As List(Of DefinitionGroup) = dgs.ToList
        ' Item returns Nothing when the group is absent; a freshly emptied file has no groups, so
        ' Create runs.
        Dim dg As DefinitionGroup = dgs.Item("风管计算")
        If dg Is Nothing Then
            dg = dgs.Create("风管计算")
        End If

        For Each paraName As String In ParaNames
            ' dgList is a snapshot taken before the group was created.
            If dgList.Count > 0 Then
                For Each group In dgList
                    Dim defins = group.Definitions.Item(paraName)
                    If defins IsNot Nothing Then
                        MsgBox("项目参数名已存在,请重新命名!", vbOKOnly, "提示")
                        Continue For
                    Else
                    End If
                Next
            End If
            Dim opt As ExternalDefinitionCreationOptions = RevitVersionClass.ExternalDefinitionCreationOptions(paraName)
            opt.UserModifiable = False
            Dim definition As Definition = dg.Definitions.Create(opt)

            Dim newCatSet As CategorySet = New CategorySet()
            Dim catCol As List(Of Element) = New FilteredElementCollector(doc).OfCategory(builtInCategory).ToElements().ToList()

            ' The definition is bound only when the document holds at least one element of the
            ' category. Otherwise it exists only in the file.
            If catCol.Count > 0 Then
                newCatSet.Insert(doc.Settings.Categories.Item(builtInCategory))
                Dim icb As Binding = New InstanceBinding(newCatSet)
                m_activeDoc.ParameterBindings.Insert(definition, icb, BuiltInParameterGroup.PG_ANALYSIS_RESULTS)
            End If
        Next
        tran.Commit()
    End Sub
    ''' <summary>
    ''' Each successful pick clears the previous highlight, paints and selects the element the tag
    ''' refers to, then calls itself for the next pick. Cancelling makes PickObject throw, which
    ''' clears the last highlight and ends the chain. Every pick adds one stack frame.
    ''' </summary>
    Private Sub ReSelectTag()
        Dim it As IndependentTag
        Dim elem As Element
        Try
            Dim reference As Reference = m_revit.Application.ActiveUIDocument.Selection.PickObject(ObjectType.Element, New IndependentTagSelectFilter, "选择标注")
            it = TryCast(m_activeDoc.GetElement(reference.ElementId), IndependentTag)
        Catch ex As Exception
            If oldElem IsNot Nothing Then
                SetOldOsg()
            End If
            Exit Sub
        End Try
        If oldElem IsNot Nothing Then
            SetOldOsg()
        End If
        If it Is Nothing Then
            ReSelectTag()
        End If
        ' The tagged element's id comes from RevitVersionClass.TaggedLoaclElementid.
        elem = m_activeDoc.GetElement(RevitVersionClass.TaggedLoaclElementid(it))
        RedElem(elem)
        RevitVersionClass.SetSelectElemId(m_revit.Application.ActiveUIDocument, elem.Id)
        ReSelectTag()
    End Sub

    ''' <summary>
    ''' Builds "名称:name,类型:type,值:value" entries joined by ';'. Example:
    ''' "名称:A,类型:Double,值:1.5;名称:B,类型:String,值:x". Doubles are in internal units and ids are
    ''' integers. The None storage type falls to AsString.
    ''' </summary>
    Public Function GetElemParameters(ByVal elem As Element) As String
        Dim str As String = ""
        Dim n As Integer = 0
        For Each p As Parameter In elem.Parameters
            Dim pname As String = p.Definition.Name
            Dim ptype As String = p.StorageType.ToString
            Dim pvalue As String = ""
            Select Case ptype
                Case "Double"
                    pvalue = p.AsDouble.ToString
                Case "Integer"
                    pvalue = p.AsInteger.ToString
                Case "ElementId"
                    pvalue = p.AsElementId.IntegerValue.ToString
                Case Else
                    pvalue = p.AsString
            End Select
            n = n + 1
            str = str & "名称:" & pname & "," & "类型:" & ptype & "," & "值:" & pvalue
            ' n is checked against Parameters.Size so no separator follows the last entry.
            If n < elem.Parameters.Size Then
                str = str & ";"
            End If
        Next
        Return str
    End Function
    Public Function GetElemImage(ByVal fy As FamilySymbol, ByVal size As Drawing.Size) As Drawing.Bitmap
        Return fy.GetPreviewImage(size)
    End Function

    ''' <summary>
    ''' Records elem in oldElem before painting so SetOldOsg can undo it. Lines and fills become red
    ''' and the cut line weight becomes 3.
    ''' </summary>
    Private Sub RedElem(ByVal elem As Element)
        oldElem = elem
        Dim newogs As New OverrideGraphicSettings
        newogs.SetProjectionLineColor(New Color(255, 0, 0))
        newogs.SetCutLineColor(New Color(255, 0, 0))
        RevitVersionClass.SetCutFillColor(newogs, New Color(255, 0, 0))
        RevitVersionClass.SetProjectionFillColor(newogs, New Color(255, 0, 0))
        newogs.SetCutLineWeight(3)

        Dim fillPatternColl As IList(Of Element) = (New FilteredElementCollector(m_activeDoc)).OfClass(GetType(FillPatternElement)).ToElements
        Dim fillPatterEle As Element = Nothing
        ' The first solid fill pattern found is used for both cut and projection fills.
        For n As Integer = 0 To fillPatternColl.Count - 1
            ' The first solid fill pattern is used for both cut and projection.
            If CType(fillPatternColl(n), FillPatternElement).GetFillPattern().IsSolidFill Then
                fillPatterEle = fillPatternColl(n)
                Exit For
            End If
        Next
        RevitVersionClass.SetProjectionFillPatternId(newogs, fillPatterEle.Id)
        RevitVersionClass.SetCutFillPatternId(newogs, fillPatterEle.Id)

        Dim av As View = m_activeDoc.ActiveView
        Dim Set_Line_Color As New Transaction(m_activeDoc, "修改图元颜色")
        Set_Line_Color.Start()
        ' Overrides are per view, so the highlight shows only in the active view.
        av.SetElementOverrides(elem.Id, newogs)
        Set_Line_Color.Commit()
    End Sub
    ''' <summary>
    ''' Applying blank settings removes every override on oldElem in the active view, including any
    ''' it had before highlighting. oldElem is not reset, so a later call clears the same element
    ''' again.
    ''' </summary>
    Private Sub SetOldOsg()
        Dim Set_Line_Color As New Transaction(m_activeDoc, "SetOldOsg")
        Set_Line_Color.Start()
        m_activeDoc.ActiveView.SetElementOverrides(oldElem.Id, oldOsg)
        Set_Line_Color.Commit()
    End Sub
    ''' <summary>
    ''' Returns Nothing when the pick is cancelled or the picked element is not an IndependentTag.
    ''' </summary>
    Private Function SelectTag(ByVal doc As Document) As IndependentTag
        Try
            Dim reference As Reference = m_revit.Application.ActiveUIDocument.Selection.PickObject(ObjectType.Element, New IndependentTagSelectFilter, "选择标注")
            Dim it As IndependentTag = TryCast(m_activeDoc.GetElement(reference.ElementId), IndependentTag)
            Return it
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
