' Runs as a Revit external event that lets the user window-select pipes and places a pipe tag on
' each one in the active view. Execute reads the form to find the active tab and which label boxes
' are checked, then turns the checked boxes into tag type names. Inside one transaction,
' GetTagType finds each named type in the model, or loads it through GetFamily. CreataTag then
' uses PipeClasify to sort each pipe and tags it through IndependentTagCreate. SelectFilterPipe
' limits the rectangle pick to elements whose runtime type name matches its pipeType field.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB

Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports RevitLibIxreVik
Imports RevitCXConversionLib
Imports FuncIxreVik
Imports System.IO
Imports LockClassGJ
Imports CadLib
Imports GraphicsMathLib
Imports Autodesk.Revit.UI.Events
Public Class NewCommandEventCreateTag
    Implements Autodesk.Revit.UI.IExternalEventHandler
    ''' <summary>
    ''' The form that raises this event; Execute and both type-name helpers read its tab and
    ''' checkbox state directly, so it must be assigned before the event runs.
    ''' </summary>
    Public frm As PipeTagCreateFrm
    ''' <summary>
    ''' Set at the start of each Execute and used by all the helpers, so none of them is valid
    ''' outside an Execute call.
    ''' </summary>
    Private m_doc As Document
    Public Enum PipeTypeEnum
        HorPipe = 0
        VerPipe = 1
    End Enum
    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute
        m_doc = app.ActiveUIDocument.Document
        Dim tabSelected$ = frm.TabControl1.SelectedTab.Text
        Dim pipes As New List(Of Element)
        Dim tmpFilter As New SelectFilterPipe
        ' pipeType is set only for the tab whose title matches this literal. For any other tab the
        ' filter keeps an unset name that no runtime type name equals, so nothing can be picked.
        If tabSelected <> "管道" Then

        Else
            tmpFilter.pipeType = "Pipe"
        End If

        Dim selelist As List(Of Element) = Nothing
        ' A cancelled or failed rectangle pick throws, and the command then ends without a
        ' message.
        Try
            selelist = app.ActiveUIDocument.Selection.PickElementsByRectangle(tmpFilter, "请窗选要标注的管道").ToList()
        Catch ex As Exception
            Return
        End Try
        If selelist Is Nothing Then
            Return
        End If
        For Each e In selelist
            ' Each picked element is fetched again by its Id from the current document before
            ' tagging.
            Dim tmpe As Element = m_doc.GetElement(e.Id)
            pipes.Add(tmpe)
        Next
        If pipes.Count = 0 Then
            Return
        End If

        Dim horTypeName$ = ""
        horTypeName = GetHorTypeName()
        Dim verTypeName$ = ""
        verTypeName = GetVerTypeName()
        Dim horTagType As FamilySymbol = Nothing
        Dim verTagType As FamilySymbol = Nothing
        Dim trans As New Transaction(m_doc, "create tag")


        Try
            trans.Start()
            ' An empty name means no box was checked for that pipe kind, so that lookup is skipped
            ' and the type stays Nothing.
            If Not String.IsNullOrEmpty(horTypeName) Then
                horTagType = GetTagType(BuiltInCategory.OST_PipeTags, horTypeName)
            End If
            If Not String.IsNullOrEmpty(verTypeName) Then
                verTagType = GetTagType(BuiltInCategory.OST_PipeTags, verTypeName)
            End If
            ' With both types Nothing there is nothing to place, and the empty transaction is
            ' committed in Finally.
            If horTagType IsNot Nothing OrElse verTagType IsNot Nothing Then

                CreataTag(pipes, horTagType, verTagType)
            End If

        Catch ex As Exception
            ' After a rollback the status is no longer Started, so the Finally block commits only
            ' when no exception occurred.
            If trans.GetStatus() = TransactionStatus.Started Then
                trans.RollBack()
            End If
            TaskDialog.Show("CreateTag", ex.Message)
        Finally
            If trans.GetStatus() = TransactionStatus.Started Then
                trans.Commit()
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Joins the checked vertical-pipe labels in a fixed order (system type, then size) into the
    ''' tag type name to look for. With none checked it returns an empty string.
    ''' </summary>
    Private Function GetVerTypeName() As String
        Dim strVerTypeName$ = ""
        If frm.cb_VerPipeSysType.Checked AndAlso frm.cb_VerPipeSize.Checked Then
            strVerTypeName = "系统类型 尺寸"
        ElseIf frm.cb_VerPipeSysType.Checked Then
            strVerTypeName = "系统类型"
        ElseIf frm.cb_VerPipeSize.Checked Then
            strVerTypeName = "尺寸"
        End If
        Return strVerTypeName
    End Function
    Private Function GetHorTypeName() As String
        Dim strHorTypeName$ = ""
        If frm.cb_PipeSysType.Checked AndAlso frm.cb_PipeLevel.Checked AndAlso frm.cb_PipeSize.Checked Then
            strHorTypeName = "系统类型 端点偏移 尺寸"
        ElseIf frm.cb_PipeSysType.Checked AndAlso frm.cb_PipeLevel.Checked Then
            strHorTypeName = "系统类型 端点偏移"
        ElseIf frm.cb_PipeLevel.Checked AndAlso frm.cb_PipeSize.Checked Then
            strHorTypeName = "端点偏移 尺寸"
        ElseIf frm.cb_PipeSysType.Checked AndAlso frm.cb_PipeSize.Checked Then
            strHorTypeName = "系统类型 尺寸"
        ElseIf frm.cb_PipeSysType.Checked Then
            strHorTypeName = "系统类型"
        ElseIf frm.cb_PipeLevel.Checked Then
            strHorTypeName = "端点偏移"
        ElseIf frm.cb_PipeSize.Checked Then
            strHorTypeName = "尺寸"
        End If
        Return strHorTypeName
    End Function

    ''' <summary>
    ''' Returns the first loaded FamilySymbol in the category whose name equals tagName. If there is
    ''' none, it loads a family file of that name and returns that family's first symbol. It returns
    ''' Nothing when neither exists, and it must run inside the open transaction because loading
    ''' changes the document.
    ''' </summary>
    Private Function GetTagType(builtCate As BuiltInCategory, tagName As String) As FamilySymbol
        Dim re As FamilySymbol = Nothing
        Dim fil As New FilteredElementCollector(m_doc)
        fil.OfCategory(builtCate).OfClass(GetType(FamilySymbol))
        For Each fa As FamilySymbol In fil.ToList()
            If fa.Name = tagName Then
                re = fa
                Exit For
            End If
        Next
        If re Is Nothing Then
            ' Passing Nothing for FileName makes FileName = "" true in VB, so the path without a
            ' subfolder is used.
            Dim fam As Family = GetFamily(Nothing, tagName)
            If fam IsNot Nothing AndAlso fam.GetFamilySymbolIds().Count > 0 Then
                Dim tmpre As FamilySymbol = m_doc.GetElement(fam.GetFamilySymbolIds().First())
                Return tmpre
            Else
                Return re
            End If

        End If

        Return re
    End Function
    Private Function GetFamily(ByVal FileName As String, ByVal familyName As String) As Family
        Dim re As Family = Nothing
        If re Is Nothing Then
            Dim path As String = ""
            If FileName = "" Then
                ' The path is built as <add-in folder>\RFA\<Revit version
                ' number>\<familyName>.rfa, so each Revit version reads its own family files.
                path = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) + "\RFA\" + m_doc.Application.VersionNumber + "\" + familyName + ".rfa"
            Else
                path = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) + "\RFA\" + m_doc.Application.VersionNumber + "\" + FileName + "\" + familyName + ".rfa"
            End If
            ' Dir returns an empty string when the file does not exist, so a missing file gives
            ' Nothing instead of a failed load.
            If Dir(path) = "" Then
                Return Nothing
            End If

            m_doc.LoadFamily(path, re)

        End If

        Return re
    End Function
    ''' <summary>
    ''' Tags only valid elements that have a curve location. Horizontal pipes are tagged at the
    ''' curve midpoint (normalized parameter 0.5) and vertical pipes at their start point. A pipe
    ''' whose kind has no chosen tag type is skipped.
    ''' </summary>
    Private Sub CreataTag(elems As List(Of Element), ByVal horTagType As FamilySymbol, ByVal verTagType As FamilySymbol)
        For Each elem In elems
            If TypeOf elem.Location Is LocationCurve AndAlso elem.IsValidObject Then
                Dim pipeType As PipeTypeEnum = PipeClasify(elem)
                Dim curve As Curve = CType(elem.Location, LocationCurve).Curve
                Dim sp As XYZ = curve.GetEndPoint(0)
                Dim ep As XYZ = curve.GetEndPoint(1)
                Dim sp2 As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(sp)
                Dim ep2 As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(ep)
                ' The plan angle decides tag orientation below. A line at about 0 or 180 is tagged
                ' horizontally, and any other angle is tagged vertically.
                Dim dir As Double = GraphicsMathLib.ComponentMath.GetLineAngle(sp2, ep2)
                Dim tagPoint As XYZ = Nothing
                If pipeType = PipeTypeEnum.HorPipe Then
                    tagPoint = curve.Evaluate(0.5, True)
                ElseIf pipeType = PipeTypeEnum.VerPipe Then
                    tagPoint = sp
                End If
                Dim indepTag As IndependentTag = Nothing
                If pipeType = PipeTypeEnum.HorPipe AndAlso horTagType IsNot Nothing Then
                    If Math.Abs(dir) <= 0.01 OrElse Math.Abs(dir - 180) <= 0.01 Then

                        indepTag = IndependentTagCreate(m_doc.ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, tagPoint)

                    Else

                        indepTag = IndependentTagCreate(m_doc.ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Vertical, tagPoint)
                    End If

                ElseIf pipeType = PipeTypeEnum.VerPipe AndAlso verTagType IsNot Nothing Then
                    indepTag = IndependentTagCreate(m_doc.ActiveView, elem, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, tagPoint)

                End If

                ' Creation failures come back as Nothing from IndependentTagCreate, so those pipes
                ' are silently skipped.
                If indepTag Is Nothing Then
                    Continue For
                End If
                ' A tag placed by category may carry a different type, so it is switched to the
                ' chosen type. verTagType cannot be Nothing here, because a vertical tag is
                ' created only when it is set.
                If pipeType = PipeTypeEnum.HorPipe Then
                    If indepTag.GetTypeId() <> horTagType.Id Then
                        indepTag.ChangeTypeId(horTagType.Id)
                    End If
                ElseIf pipeType = PipeTypeEnum.VerPipe Then
                    If indepTag.GetTypeId() <> verTagType.Id Then
                        indepTag.ChangeTypeId(verTagType.Id)
                    End If
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' The owner view is cast to View, and the call goes through RevitVersionClass with a reference
    ''' to the whole element. Any exception is swallowed, and Nothing is returned instead.
    ''' </summary>
    Private Function IndependentTagCreate(ownerDBView As Element,
                                              ByVal element As Element,
                                          ByVal addLeader As Boolean,
                                          ByVal tagMode As TagMode,
                                          ByVal tagOrientation As TagOrientation,
                                          ByVal pnt As XYZ) As IndependentTag

        Dim viw As View = Nothing
        viw = CType(ownerDBView, Autodesk.Revit.DB.View)
        Dim tag As IndependentTag = Nothing

        Try

            Dim eltRef As New Reference(element)
            tag = RevitLibIxreVik.RevitVersionClass.IndependentTagCreate(m_doc, viw.Id, eltRef, addLeader, tagMode, tagOrientation, pnt)

        Catch ex As Exception

        Finally


        End Try
        Return tag
    End Function
    ''' <summary>
    ''' Calls a pipe vertical when its endpoints differ in Z by more than 0.1 internal units (feet).
    ''' For example, Z values of 0 and 3 give VerPipe, while a sloped run that drops 0.05 stays
    ''' HorPipe. Invalid elements, non-curve locations and exceptions all fall back to HorPipe.
    ''' </summary>
    Private Function PipeClasify(elem As Element) As PipeTypeEnum
        Dim re = PipeTypeEnum.HorPipe
        Try
            If elem.IsValidObject = False OrElse TypeOf elem.Location Is LocationCurve = False Then
                Return PipeTypeEnum.HorPipe
            End If
            Dim lc As LocationCurve = CType(elem.Location, LocationCurve)
            If lc Is Nothing Then
                Return PipeTypeEnum.HorPipe
            End If

            Dim cur As Curve = lc.Curve
            Dim sp As XYZ = cur.GetEndPoint(0)
            Dim ep As XYZ = cur.GetEndPoint(1)
            If Math.Abs(sp.Z - ep.Z) > 0.1 Then
                re = PipeTypeEnum.VerPipe
            Else
                re = PipeTypeEnum.HorPipe
            End If
        Catch ex As Exception

        End Try


        Return re
    End Function
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "CreateTag"
    End Function
End Class
''' <summary>
''' Lets the rectangle pick keep only elements whose runtime class name, taken after the last dot,
''' equals pipeType. For example, a full name ending in ".Pipe" becomes "Pipe".
''' </summary>
Public Class SelectFilterPipe
    Implements Autodesk.Revit.UI.Selection.ISelectionFilter
    Public pipeType$
    Public Function AllowElement(elem As Autodesk.Revit.DB.Element) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowElement
        Dim strName = elem.GetType().ToString()
        strName = strName.Substring(strName.LastIndexOf("."c) + 1)
        If strName = pipeType Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' References are never filtered, so only AllowElement restricts the pick.
    ''' </summary>
    Public Function AllowReference(reference As Autodesk.Revit.DB.Reference, position As Autodesk.Revit.DB.XYZ) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowReference
        Return True
    End Function
End Class
