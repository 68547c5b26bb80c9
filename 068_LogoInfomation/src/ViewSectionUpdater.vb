' Registers a Revit dynamic updater that reacts when a section view is added, then adjusts that
' new view. AnnotationSymbolStart creates the shared instance, registers it and adds a trigger on
' ViewSection additions. Execute proceeds only when the active add-in matches and the shared
' IsOpen flag was set beforehand, and it clears the flag so one addition is handled per arming. It
' shows a rename dialog, applies display settings and a far clip offset, then moves the crop
' region's top and bottom edges to heights from upValue and downValue or from the elements shown
' in both views. Callers set length, upValue and downValue before the view is created.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI.Events
Public Class ViewSectionUpdater
    Implements IUpdater
    Public ppoint As XYZ
    ''' <summary>
    ''' Both ids are Shared, so each new instance overwrites them and GetUpdaterId returns the
    ''' latest.
    ''' </summary>
    Private Shared m_appId As AddInId = Nothing
    Private Shared m_updaterId As UpdaterId
    Public Shared IsOpen As Boolean = False
    ''' <summary>
    ''' Far clip offset in millimetres, converted to feet when applied and reset to 500 after each
    ''' run.
    ''' </summary>
    Public Shared length As Double = 500
    Public Shared elementUpdater As ViewSectionUpdater = Nothing
    ''' <summary>
    ''' Both values follow the same rule: "自动判断" measures element extents, a numeric string is taken
    ''' as millimetres, and anything else keeps the existing crop edge.
    ''' </summary>
    Public Shared upValue As String = "" ''上指定值
    Public Shared downValue As String = "" ''下指定值
    Public Shared ViewName As String = ""
    Public Shared Sub AnnotationSymbolStart(Id As AddInId)
        elementUpdater = New ViewSectionUpdater(Id)
        ' Passing False registers the updater as not optional.
        UpdaterRegistry.RegisterUpdater(elementUpdater, False)
        Dim familyFilter As ElementFilter = New ElementClassFilter(GetType(ViewSection))
        Dim filters As List(Of ElementFilter) = New List(Of ElementFilter)()
        filters.Add(familyFilter)
        ' An OR filter around a single class filter matches exactly what that class filter
        ' matches.
        Dim orFilter As ElementFilter = New LogicalOrFilter(filters)
        UpdaterRegistry.AddTrigger(elementUpdater.GetUpdaterId(), orFilter, Element.GetChangeTypeElementAddition())
    End Sub
    Public Sub New(id As AddInId)
        m_appId = id
        m_updaterId = New UpdaterId(m_appId, New Guid("FBFBF6B2-4C06-42d4-69C4-D1B4EB593EFF"))
    End Sub

    Public Sub Execute(data As UpdaterData) Implements IUpdater.Execute
        ' Additions made while another add-in is active are ignored.
        If data.GetDocument().Application.ActiveAddInId.GetGUID() <> m_appId.GetGUID() Then Return
        If Not IsOpen Then Return
        IsOpen = False
        Dim AddId As List(Of ElementId) = data.GetAddedElementIds()
        If AddId.Count = 0 Then Return
        ' Only the first added element is treated as the new view.
        Dim newView As View = data.GetDocument().GetElement(AddId(0))
        Dim renameForm = New ViewRenameForm(doc, newView)
        renameForm.ShowDialog()

        newView.DetailLevel = ViewDetailLevel.Medium
        newView.DisplayStyle = DisplayStyle.HLR
        Dim EleList As List(Of Element) = (New FilteredElementCollector(doc, newView.Id)).ToList()

        Dim Visibles As List(Of ElementId) = (New FilteredElementCollector(doc, doc.ActiveView.Id)) _
            .ToElementIds().ToList()


        ' Iterates backwards so RemoveAt does not shift indices still to be visited, keeping only
        ' elements that the active view also collects.
        For i As Integer = EleList.Count - 1 To 0 Step -1
            If (Not Visibles.Contains(EleList(i).Id)) Then
                EleList.RemoveAt(i)
            End If
        Next

        Dim listPpc As IList(Of Parameter) = newView.GetParameters("远剪裁偏移")
        If listPpc IsNot Nothing AndAlso listPpc.Count > 0 Then
            ' 304.8 mm per foot, so the default 500 becomes about 1.64 feet.
            listPpc(0).[Set](length / 304.8)
        End If
        length = 500
        '设置视图配置
        Dim setting As DetailViewSetting = New DetailViewSetting(15, ViewDetailLevel.Medium, DisplayStyle.HLR, "当前视图")
        Dim bll As CreateViewBLL = New CreateViewBLL(doc, setting)
        bll.EditViewConfig(newView, False)

        '获取最初的视图范围
        Dim section = newView
        Dim cropManager = section.GetCropRegionShapeManager()
        Dim curveLoops As List(Of CurveLoop) = cropManager.GetCropShape()

        ' Highest and lowest endpoint Z of the first crop loop; they later identify which vertices
        ' lie on the top and bottom edges.
        Dim maxHeight As Double = Double.MinValue
        Dim minHeight As Double = Double.MaxValue
        For Each loopCurve As Curve In curveLoops.Item(0)
            If loopCurve.GetEndPoint(0).Z > maxHeight Then
                maxHeight = loopCurve.GetEndPoint(0).Z
            End If
            If loopCurve.GetEndPoint(1).Z > maxHeight Then
                maxHeight = loopCurve.GetEndPoint(1).Z
            End If
            If loopCurve.GetEndPoint(0).Z < minHeight Then
                minHeight = loopCurve.GetEndPoint(0).Z
            End If
            If loopCurve.GetEndPoint(1).Z < minHeight Then
                minHeight = loopCurve.GetEndPoint(1).Z
            End If
        Next

        ' Drops levels, uncategorised elements, one category by id, elements without a valid type,
        ' and elements whose type is a ViewFamilyType, so the measured extents come from the
        ' remaining content.
        For i As Integer = EleList.Count - 1 To 0 Step -1
            If TypeOf (EleList(i)) Is Level Then
                EleList.RemoveAt(i)
            Else
                If EleList(i).Category Is Nothing Then
                    EleList.RemoveAt(i)
                ElseIf EleList(i).Category.Id.IntegerValue = -2000278 Then
                    EleList.RemoveAt(i)
                ElseIf EleList(i).GetTypeId Is Nothing OrElse EleList(i).GetTypeId.IntegerValue < 0 Then
                    EleList.RemoveAt(i)
                Else
                    If TypeOf (doc.GetElement(EleList(i).GetTypeId)) Is ViewFamilyType Then
                        EleList.RemoveAt(i)
                    End If
                End If
            End If
        Next

        Dim maxz As Double = Double.MinValue
        Dim hasvalue As Boolean = True
        ' Example: upValue "3000" gives maxz = 3000 / 304.8 ≈ 9.84 feet. In auto mode an empty
        ' list falls back to the current top edge.
        If upValue = "自动判断" Then
            For i As Integer = 0 To EleList.Count - 1
                Dim box As BoundingBoxXYZ = EleList(i).get_BoundingBox(section)
                If box Is Nothing Then Continue For
                If box.Max.Z > maxz Then
                    maxz = box.Max.Z
                End If
            Next
            If EleList.Count = 0 Then
                hasvalue = False
            End If

        ElseIf IsNumeric(upValue) Then
            maxz = CDbl(upValue) / 304.8
        Else
            hasvalue = False
        End If
        If hasvalue = False Then maxz = maxHeight


        hasvalue = True
        Dim minz As Double = Double.MaxValue
        If downValue = "自动判断" Then
            For i As Integer = 0 To EleList.Count - 1
                Dim box As BoundingBoxXYZ = EleList(i).get_BoundingBox(section)
                If box Is Nothing Then Continue For
                If box.Min.Z < minz Then
                    minz = box.Min.Z
                End If
            Next
            If EleList.Count = 0 Then
                hasvalue = False
            End If

        ElseIf IsNumeric(downValue) Then
            minz = CDbl(downValue) / 304.8
        Else
            hasvalue = False
        End If
        If hasvalue = False Then minz = minHeight
        ' No change is made unless the bottom lies below the top, e.g. downValue "3000" with
        ' upValue "2000" stops here.
        If minz >= maxz Then Return
        Dim CurveList As New List(Of Curve)
        For Each loopCurve As Curve In curveLoops.Item(0)
            Dim p1 As XYZ = loopCurve.GetEndPoint(0)
            ' Endpoints within 0.001 ft of the old bottom or top are moved and the others keep
            ' their Z. Example: a loop spanning Z 0 to 10 with minz 1 and maxz 9 keeps X and Y and
            ' now spans 1 to 9.
            If Math.Abs(p1.Z - minHeight) < 0.001 Then
                p1 = New XYZ(p1.X, p1.Y, minz)
            End If
            If Math.Abs(p1.Z - maxHeight) < 0.001 Then
                p1 = New XYZ(p1.X, p1.Y, maxz)
            End If
            Dim p2 As XYZ = loopCurve.GetEndPoint(1)
            If Math.Abs(p2.Z - minHeight) < 0.001 Then
                p2 = New XYZ(p2.X, p2.Y, minz)
            End If
            If Math.Abs(p2.Z - maxHeight) < 0.001 Then
                p2 = New XYZ(p2.X, p2.Y, maxz)
            End If

            ' Each edge is rebuilt as a straight line between its endpoints.
            CurveList.Add(Line.CreateBound(p1, p2))
        Next
        Dim newLoop As CurveLoop = New CurveLoop()
        newLoop = Autodesk.Revit.DB.CurveLoop.Create(CurveList)

        ' An invalid shape leaves the original crop region unchanged.
        If Not cropManager.IsCropRegionShapeValid(newLoop) Then Return

        cropManager.SetCropShape(newLoop)
    End Sub

    Public Function GetUpdaterId() As UpdaterId Implements IUpdater.GetUpdaterId
        Return m_updaterId
    End Function

    Public Function GetChangePriority() As ChangePriority Implements IUpdater.GetChangePriority
        Return ChangePriority.DoorsAndWindows
    End Function

    Public Function GetUpdaterName() As String Implements IUpdater.GetUpdaterName
        Return "Annotation Updater ."
    End Function

    Public Function GetAdditionalInformation() As String Implements IUpdater.GetAdditionalInformation
        Return "门窗表"
    End Function

End Class
