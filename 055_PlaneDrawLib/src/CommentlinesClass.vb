' Revit external commands for plan drafting. CommentlinesClass takes two picked points in a floor
' or structural plan and places the first type of the "CX_注释线" family along them at the view's
' level. It then writes the text from the AnnotationLine dialog into the instance and puts the
' text at the line's midpoint. OpenHoleClass lists the existing "CX_开洞符号" instances and hands
' placement of that type to Revit, then waits for a DocumentChanged event followed by an Idling
' event. When both have fired, it redraws each newly placed instance as detail lines and deletes
' the instance. The remaining commands pass the document to a form and show it without blocking,
' and AxisTagClass first checks that the project has grids.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms
Imports System.Windows
Imports RevitLibIxreVik
Imports FuncIxreVik
''' <summary>
''' 添加注释线
''' </summary>
''' <remarks></remarks>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class CommentlinesClass
    Implements IExternalCommand

    ''' <summary>
    ''' Set from the active document at the start of Execute, and every document call in the command
    ''' reads it.
    ''' </summary>
    Public doc As Document
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ''' <summary>
        ''' 添加注释线
        ''' </summary>
        ''' <param name="commandData"></param>
        ''' <param name="message"></param>
        ''' <param name="elements"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        doc = commandData.Application.ActiveUIDocument.Document
        RevitDevHelper.ExterEventHandler.Register()
        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application

        Dim hwnd As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        '详图操作需要在平面视图层才能进行
        Dim planView As Autodesk.Revit.DB.ViewPlan = TryCast(doc.ActiveView, Autodesk.Revit.DB.ViewPlan)
        ' Any active view that is not a ViewPlan, such as a section, 3D view or sheet, stops the
        ' command here, before a transaction exists.
        If planView Is Nothing Then
            MsgBox("请在对应的平面中进行绘制。", , "提示：")
            Return Result.Failed
        Else
            Dim curViewFamilyType As ViewFamilyType = TryCast(doc.GetElement(planView.GetTypeId()), ViewFamilyType)
            ' Compares enum member names as text, so floor and structural plans pass while ceiling
            ' and area plans are turned away.
            If curViewFamilyType.ViewFamily.ToString <> "FloorPlan" _
                AndAlso curViewFamilyType.ViewFamily.ToString <> "StructuralPlan" _
                AndAlso curViewFamilyType.ViewFamily.ToString() <> "EnginneeringPlan" Then
                MsgBox("请在对应的楼层平面或结构平面中进行绘制。", , "提示：")
                Return Result.Failed
            End If
            ' Created here but only started after both picks succeed, so cancelling a pick leaves
            ' nothing to roll back.
            Dim t As New Transaction(doc, "Create Family")
            Dim familyInstance As FamilyInstance
            Dim deleId As New List(Of ElementId)
            Try
                ' With no type given and Nothing as the value, these are Object, so point1.X
                ' further down is resolved late-bound at run time.
                Dim point1 = Nothing
                Dim point2 = Nothing
                ' PickPoint throws when the user cancels with Esc, and either cancel ends the
                ' command as Failed with no changes made.
                Try
                    point1 = uiDoc.Selection.PickPoint("请选择第一个点")
                    point2 = uiDoc.Selection.PickPoint("请选择第二个点")
                Catch ex As Exception
                    Return Result.Failed
                End Try

                t.Start()
                Dim family = CreateDetailElement.GetFamily(doc, "CX_注释线")
                Dim symbolIds = RevitVersionClass.GetFamilySymbols(family)
                ' Uses only the first type of the family; an empty list throws here, and the outer
                ' Catch then rolls back.
                Dim symbol As FamilySymbol = CType(symbolIds(0), FamilySymbol)
                ' An inactive symbol cannot be placed, and activating it must happen inside the
                ' open transaction.
                If Not symbol.IsActive Then
                    symbol.Activate()
                End If
                ' The picked Z is replaced with the generating level's elevation so the line lies
                ' on the level, e.g. a pick at (10, 5, 0.3) with the level at 3.0 becomes (10, 5,
                ' 3.0).
                point1 = New XYZ(point1.X, point1.Y, doc.ActiveView.GenLevel.Elevation)
                point2 = New XYZ(point2.X, point2.Y, doc.ActiveView.GenLevel.Elevation)
                ' CreateBound throws when the two picks are closer than Revit's short-curve
                ' tolerance, which lands in the Catch and rolls back.
                Dim l = Line.CreateBound(point1, point2)
                familyInstance = doc.Create.NewFamilyInstance(l, symbol, doc.ActiveView)

                Dim annoLines As New AnnotationLine
                Dim pName As String = "注释文字"
                ' The dialog opens while the transaction is still running; cancelling it, or
                ' leaving the default text unchanged, keeps "注释文字".
                If annoLines.ShowDialog = Windows.Forms.DialogResult.OK Then
                    If annoLines.str <> "注释文字" Then
                        pName = annoLines.str
                    End If
                End If
                '设置文字
                familyInstance.GetParameters("注释内容")(0).Set(pName)
                ' Half of the placed curve's length, in internal feet, so a 12 ft line gives 6 and
                ' the text sits at the midpoint.
                Dim dis = CType(familyInstance.Location, LocationCurve).Curve.ApproximateLength / 2
                '设置移动值
                familyInstance.GetParameters("文字定位")(0).Set(dis)
                pName = "注释文字"
                t.Commit()
            Catch ex As Exception
                t.RollBack()
                MsgBox(ex.Message)
            End Try
            ' Reached after the Catch as well, so a rolled-back placement still reports Succeeded.
            Return Result.Succeeded
        End If
    End Function

End Class

''' <summary>
''' 开洞符号
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class OpenHoleClass
    Implements IExternalCommand

    ''' <summary>
    ''' Kept so the event handlers can be detached after the command has returned.
    ''' </summary>
    Public m_uiapp As UIApplication
    ''' <summary>
    ''' The document from commandData; the collectors and transactions below use PubModule.doc,
    ''' while the view lookups use this field.
    ''' </summary>
    Public m_udouc As Document
    ''' <summary>
    ''' Set by DocumentChangedForSomething, and IdlingHandler does nothing until it is True.
    ''' </summary>
    Public IdleFlag As Boolean = False
    ''' <summary>
    ''' Ids of the "CX_开洞符号" instances that existed before placement, used to pick out the new ones
    ''' later.
    ''' </summary>
    Public before As New List(Of ElementId)

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_udouc = commandData.Application.ActiveUIDocument.Document
        RevitDevHelper.ExterEventHandler.Register()
        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        m_uiapp = uiDoc.Application
        Dim hwnd As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        Dim t As New Transaction(PubModule.doc, "Create Family")
        ' Sheets and views without a generating level are rejected here. Other views go on to placement.
        If TypeOf PubModule.doc.ActiveView Is ViewSheet OrElse PubModule.doc.ActiveView.GenLevel Is Nothing Then
            MsgBox("请在相应的视图中进行绘制。", MsgBoxStyle.Information, "提示：")
            Return Result.Failed
        Else
            Try
                ' This transaction only activates the symbol and is committed before placement is
                ' requested.
                t.Start()
                Dim family As Family = CreateDetailElement.GetFamily(PubModule.doc, "CX_开洞符号")
                Dim symbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(family)
                Dim symbol As FamilySymbol = CType(symbols(0), FamilySymbol)
                If Not symbol.IsActive Then
                    symbol.Activate()
                End If
                t.Commit()
                ' Taken after the commit and before the placement request, so every instance the
                ' user places afterwards falls outside this list.
                Me.before = New FilteredElementCollector(PubModule.doc).OfCategory(BuiltInCategory.OST_GenericModel).WhereElementIsNotElementType() _
                    .Where(Function(e) e.Name = "CX_开洞符号").Select(Function(e) e.Id).ToList()
                ' Placement runs after Execute returns, so the new instances can only be found
                ' from event handlers.
                uiDoc.PostRequestForElementTypePlacement(symbol)
                ' Both handlers are attached on each run; DocumentChanged raises the flag and
                ' Idling then does the conversion.
                AddHandler m_uiapp.Idling, AddressOf IdlingHandler
                AddHandler m_uiapp.Application.DocumentChanged, AddressOf DocumentChangedForSomething
            Catch ex As Exception
                If t.GetStatus() = TransactionStatus.Started Then
                    t.RollBack()
                End If
                MsgBox(ex.Message)
            End Try
            Return Result.Succeeded
        End If
    End Function

    ''' <summary>
    ''' Fires on the first document change of any kind, sets the flag, and detaches itself so it
    ''' runs once.
    ''' </summary>
    Public Sub DocumentChangedForSomething(ByVal sender As Object, ByVal e As Autodesk.Revit.DB.Events.DocumentChangedEventArgs)
        IdleFlag = True
        RemoveHandler m_uiapp.Application.DocumentChanged, AddressOf DocumentChangedForSomething
    End Sub

    ''' <summary>
    ''' Returns at once on every idle tick until the flag is set, then converts the new instances
    ''' and detaches itself whether or not the transaction commits.
    ''' </summary>
    Public Sub IdlingHandler(ByVal sender As Object, ByVal args As Autodesk.Revit.UI.Events.IdlingEventArgs)
        Dim uiApp As UIApplication = CType(sender, UIApplication)
        If Not IdleFlag Then
            Return
        End If
        Dim after As List(Of ElementId) = New FilteredElementCollector(PubModule.doc).OfCategory(BuiltInCategory.OST_GenericModel).WhereElementIsNotElementType() _
            .Where(Function(e) e.Name = "CX_开洞符号").Select(Function(e) e.Id).ToList()
        ' Set difference on ids, e.g. before {101, 102} and after {101, 102, 205} gives {205};
        ' several instances placed before the idle tick are all converted.
        Dim newIds As List(Of ElementId) = after.Except(before).ToList()
        Dim t As New Transaction(PubModule.doc, "Cx_板洞线")
        Try
            t.Start()
            For i As Integer = 0 To newIds.Count - 1
                Dim hole As FamilyInstance = CType(PubModule.doc.GetElement(newIds(i)), FamilyInstance)
                Dim lines As List(Of Line) = GetLineFromGeo(hole)
                Dim ids As New List(Of ElementId)
                ' TransformLine reads only the first two lines of each instance.
                lines = TransformLine(lines)
                For Each l As Line In lines
                    ids.Add(PubModule.doc.Create.NewDetailCurve(m_udouc.ActiveView, l).Id)
                Next
            Next
            ' Deleting in the same transaction as the curve creation means a rollback restores the
            ' instances and drops the partly drawn lines.
            PubModule.doc.Delete(newIds)
            t.Commit()
        Catch ex As Exception
            t.RollBack()
            MsgBox(ex.Message)
        End Try
        RemoveHandler uiApp.Idling, AddressOf IdlingHandler
    End Sub

    ''' <summary>
    ''' Needs at least two lines, or the index throws into the caller's Catch. It returns the second
    ''' line first, then the first, each moved to the level elevation, e.g. (0,0,2.5)-(1,1,2.5) on a
    ''' level at 0 becomes (0,0,0)-(1,1,0).
    ''' </summary>
    Private Function TransformLine(ByVal lines As List(Of Line)) As List(Of Line)
        Dim newLines As New List(Of Line)
        Dim z0 As Double = lines(0).GetEndPoint(0).Z
        Dim z1 As Double = lines(1).GetEndPoint(0).Z
        Dim elevation As Double = m_udouc.ActiveView.GenLevel.Elevation
        Dim line1 As Line = Line.CreateBound(New XYZ(lines(1).GetEndPoint(0).X, lines(1).GetEndPoint(0).Y, elevation), New XYZ(lines(1).GetEndPoint(1).X, lines(1).GetEndPoint(1).Y, elevation))
        Dim line0 As Line = Line.CreateBound(New XYZ(lines(0).GetEndPoint(0).X, lines(0).GetEndPoint(0).Y, elevation), New XYZ(lines(0).GetEndPoint(1).X, lines(0).GetEndPoint(1).Y, elevation))
        newLines.Add(line1)
        newLines.Add(line0)
        Return newLines
    End Function

    ''' <summary>
    ''' Looks only at GeometryInstance entries. GetInstanceGeometry gives their lines already placed
    ''' at the instance's position in model coordinates. Lines at the top level and non-line curves
    ''' are skipped. With IncludeNonVisibleObjects, hidden lines are collected too, and the list is
    ''' empty if the instance has no geometry.
    ''' </summary>
    Private Function GetLineFromGeo(ByVal banHole As FamilyInstance) As List(Of Line)
        Dim opt As Options = PubModule.doc.Application.Create.NewGeometryOptions()
        opt.ComputeReferences = True
        opt.IncludeNonVisibleObjects = True
        Dim lines As New List(Of Line)
        Dim geoElem As GeometryElement = banHole.Geometry(opt)
        If geoElem IsNot Nothing AndAlso geoElem.Count > 0 Then
            For Each geoObj As GeometryObject In geoElem
                If TypeOf geoObj Is GeometryInstance Then
                    Dim geoInst As GeometryInstance = CType(geoObj, GeometryInstance)
                    Dim instGeo As GeometryElement = geoInst.GetInstanceGeometry()
                    If instGeo IsNot Nothing Then
                        For Each obj As GeometryObject In instGeo
                            If TypeOf obj Is Line Then
                                lines.Add(CType(obj, Line))
                            End If
                        Next
                    End If
                End If
            Next
        End If
        Return lines
    End Function
End Class

''' <summary>
''' 梁柱标记
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class WallAndBeamTagClass
    Implements IExternalCommand
    ''' <summary>
    ''' Gives the document to the form and shows it without blocking, so the command returns
    ''' Succeeded while the form stays open. The form is not shown when
    ''' PlanDrawPublicClass.IsFromOpen returns True.
    ''' </summary>
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ''' <summary>
        ''' 梁柱标记
        ''' </summary>
        ''' <param name="commandData"></param>
        ''' <param name="message"></param>
        ''' <param name="elements"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim frm As New WallAndBeamTag
        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim hwnd As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        frm.doc = doc
        If PlanDrawPublicClass.IsFromOpen(frm) = False Then
            frm.Show(Control.FromHandle(hwnd))
        End If
        Return Result.Succeeded
    End Function
End Class

''' <summary>
''' 轴号标记
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class AxisTagClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ''' <summary>
        ''' 轴号标记
        ''' </summary>
        ''' <param name="commandData"></param>
        ''' <param name="message"></param>
        ''' <param name="elements"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim frm As New AxisDimen
        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument

        ' Collects grid elements in the whole project, not only the active view.
        Dim word = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Grids).OfClass(GetType(Grid))
        Dim frames = word.Select(Function(x) x.Id)
        ' Count is what rejects a project with no grids; the form is then never created or shown.
        If frames Is Nothing OrElse frames.Count = 0 Then
            MsgBox("未在项目中检索到轴网数据，请先补全轴网")
            Return Result.Failed
        End If
        Dim hwnd As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        frm.doc = doc
        ' Unlike WallAndBeamTag, this form also receives the UIDocument.
        frm.uiDoc = uiDoc
        If PlanDrawPublicClass.IsFromOpen(frm) = False Then
            frm.Show(Control.FromHandle(hwnd))
        End If
        Return Result.Succeeded
    End Function
End Class
''' <summary>
''' 图纸明细
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class AssemblyTagClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ''' <summary>
        ''' 图纸目录
        ''' </summary>
        ''' <param name="commandData"></param>
        ''' <param name="message"></param>
        ''' <param name="elements"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
    End Function
End Class
