' Revit command that asks whether elevations should be extracted, fetches points through
' GisUtils.changpt, orders them by nearest neighbour and draws a model line between each
' consecutive pair. OrderXYZList feeds SetDrawing, and OrderLineElementList applies the same
' greedy ordering to LineElement items by curve centre. Both ordering functions consume their
' input list, removing each item as they place it, and both start and close the shared
' SingleProgress bar themselves.
Imports System.IO
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports BaseControlLib
Imports DevControlEx
Imports RebarLib
Imports RevitLib
Imports RevitGeometryLib
Imports DA = RebarLib.DataAnalysis


<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)> _
Public Class SetDrawingClass
    Implements IExternalCommand
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        SetDrawing()
        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' 布线
    ''' </summary>
    Private Sub SetDrawing()
        ' Only a Yes answer sets the flag passed to GisUtils.changpt; any other result leaves it
        ' False.
        Dim result As DialogResult = MessageBox.Show("是否提取高程？", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Dim IsGetHeightDim As Boolean = False
        If result = DialogResult.Yes Then
            IsGetHeightDim = True
        Else
            IsGetHeightDim = False
        End If
        Dim allList As List(Of XYZ) = GisUtils.changpt(IsGetHeightDim)
        ' A Nothing or empty list ends the command before any transaction is built, which also
        ' keeps OrderXYZList from indexing an empty list.
        If allList Is Nothing OrElse allList.Count = 0 Then Return
        '对点排顺序
        Dim allListxyz As List(Of XYZ) = OrderXYZList(allList)
        ' The first ordered point becomes the local origin: every point is shifted by it, e.g.
        ' (105,20,3) with first point (100,20,0) becomes (5,0,3).
        Dim firstXYZ As XYZ = allListxyz(0)
        Dim FirstX As Double = firstXYZ.X
        Dim FirstY As Double = firstXYZ.Y
        Dim FirstZ As Double = firstXYZ.Z
        Dim Trans As New Transaction(m_activeDoc, "SetDrawing")
        Dim FailureHand As New FailureHandler
        Dim FailOpt As FailureHandlingOptions = Trans.GetFailureHandlingOptions()
        ' Failures raised at commit go to FailureHandler, and posted failures are cleared if the
        ' transaction rolls back.
        FailOpt.SetFailuresPreprocessor(FailureHand).SetClearAfterRollback(True)
        Trans.SetFailureHandlingOptions(FailOpt)
        Dim j As Integer = 0
        Try
            Progress.SingleProgress.Start()
            Progress.SingleProgress.SetProgressTipInfo("正在创建线...")
            Dim currBarfloor As Double = 0
            Dim thisbarfloor As Double = 100
            If allListxyz.Count > 1 Then
                ' Each point advances the bar by an equal share, e.g. 4 points add 25 each to
                ' reach 100; the cap keeps floating-point rounding from going past 100.
                thisbarfloor = 100 / allListxyz.Count
            End If

            For j = 0 To allListxyz.Count - 1
                Dim xyz As XYZ = allListxyz(j)
                Dim x As Double = xyz.X - FirstX
                Dim y As Double = xyz.Y - FirstY
                Dim z As Double = xyz.Z - FirstZ
                Dim tempXYZ1 As XYZ = New XYZ(x, y, z)
                ' The last point has no successor, so it only advances the progress bar.
                If j <> allListxyz.Count - 1 Then
                    Dim xyz2 As XYZ = allListxyz(j + 1)
                    Dim x1 As Double = xyz2.X - FirstX
                    Dim y1 As Double = xyz2.Y - FirstY
                    Dim z1 As Double = xyz2.Z - FirstZ
                    Dim tempXYZ2 As XYZ = New XYZ(x1, y1, z1)
                    ' Coincident neighbours are skipped because Line.CreateBound rejects a
                    ' zero-length segment; the skip also bypasses the progress step for that
                    ' point.
                    If tempXYZ1.IsAlmostEqualTo(tempXYZ2) Then Continue For
                    ''创建线
                    Dim lin As Line = Line.CreateBound(tempXYZ1, tempXYZ2)
                    ' Each segment gets its own start and commit, so segments created before a
                    ' later exception stay in the model.
                    Trans.Start()
                    Dim origin As XYZ = New XYZ(0, 0, 0)
                    ' The plane passes through the origin with normal Z × direction, so it
                    ' contains both the segment direction and the vertical axis; the curve is
                    ' built from the origin along that direction with the segment's length.
                    Dim posPlane As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ.CrossProduct(lin.Direction), origin)
                    Dim posCurve As Curve = Line.CreateBound(origin, origin + lin.Direction * lin.Length)
                    Dim axisSketchPlane As SketchPlane = SketchPlane.Create(m_activeDoc, posPlane)
                    If axisSketchPlane Is Nothing Then Continue For
                    Dim posLine As ModelCurve = m_activeDoc.Create.NewModelCurve(posCurve, axisSketchPlane)
                    ' The sketch plane is then moved by the vector from the origin to the segment
                    ' start, tempXYZ1.
                    ElementTransformUtils.MoveElement(m_activeDoc, axisSketchPlane.Id, lin.GetEndPoint(0).Subtract(origin))
                    Trans.Commit()
                End If
                currBarfloor += thisbarfloor
                If currBarfloor > 100 Then currBarfloor = 100
                SingleProgress.SetProgress("正在创建线...", CInt(currBarfloor))
            Next

        Catch ex As Exception
            ' j identifies the point whose segment was being built when the exception occurred.
            MsgBox(j.ToString & " Point " & ex.ToString, MsgBoxStyle.OkOnly, "提示")
        Finally
            SingleProgress.Close()
            ' A transaction left open by an exception between Start and Commit is committed here,
            ' not rolled back.
            If Trans.HasStarted Then
                Trans.Commit()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Greedy nearest-neighbour ordering starting at the list's first element; the input must be
    ''' non-empty and is emptied. Example: (0,0,0),(5,0,0),(1,0,0) gives (0,0,0), then (1,0,0) at
    ''' distance 1, then (5,0,0).
    ''' </summary>
    Public Shared Function OrderXYZList(ByVal templistXYZ As List(Of XYZ)) As List(Of XYZ)
        Dim OrderListXYZ As New List(Of XYZ)
        Dim nearXYZ As XYZ = templistXYZ(0)
        '寻找最近点 若存在则取最近点
        While templistXYZ.Count > 0
            Dim minLength As Double = Double.MaxValue
            Dim currentIndex As Integer = 0
            Dim i As Integer = 0
            For i = 0 To templistXYZ.Count - 1
                Dim otherxyz As XYZ = templistXYZ(i)
                Dim tempdis As Double = nearXYZ.DistanceTo(otherxyz)
                ' Strict less-than keeps the lowest index among equally near points; on the first
                ' pass the start point itself, still in the list, wins at distance 0.
                If tempdis < minLength Then
                    currentIndex = i
                    minLength = tempdis
                End If
            Next
            ' After the For loop i equals Count, so this branch runs on every pass and the While
            ' ends once the list is empty.
            If i > templistXYZ.Count - 1 Then
                Dim currentxyz As XYZ = templistXYZ(currentIndex)
                nearXYZ = currentxyz
                OrderListXYZ.Add(currentxyz)
                templistXYZ.RemoveAt(currentIndex)
            End If
        End While
        Return OrderListXYZ
    End Function
    ''' <summary>
    ''' Walks from firstCenterXYZ to the nearest remaining curve centre each time and returns the
    ''' Ele values in that order, emptying the input list; any exception is swallowed and the
    ''' elements ordered so far are returned.
    ''' </summary>
    Public Shared Function OrderLineElementList(ByVal firstCenterXYZ As XYZ, ByVal AllLineElements As List(Of LineElement)) As List(Of Element)
        Progress.SingleProgress.Start()
        Progress.SingleProgress.SetProgressTipInfo("正在获取线...")
        Dim currBarfloor As Double = 0
        Dim thisbarfloor As Double = 100
        If AllLineElements.Count > 1 Then
            thisbarfloor = 100 / AllLineElements.Count
        End If
        Dim OrderEles As New List(Of Element)
        Try
            While AllLineElements.Count > 0
                Dim minLength As Double = Double.MaxValue
                Dim currentIndex As Integer = 0
                Dim i As Integer = 0
                For i = 0 To AllLineElements.Count - 1
                    Dim otherLineEle As LineElement = AllLineElements(i)
                    Dim tempdis As Double = firstCenterXYZ.DistanceTo(otherLineEle.CurveCenterXYZ)
                    If tempdis < minLength Then
                        currentIndex = i
                        minLength = tempdis
                    End If
                Next
                If i > AllLineElements.Count - 1 Then
                    Dim currentLineEle As LineElement = AllLineElements(currentIndex)
                    firstCenterXYZ = currentLineEle.CurveCenterXYZ
                    OrderEles.Add(currentLineEle.Ele)
                    AllLineElements.RemoveAt(currentIndex)
                    ' Progress is the per-element share times the number placed, e.g. 8 lines give
                    ' 12.5 each and 50 after four.
                    currBarfloor = thisbarfloor * OrderEles.Count
                    If currBarfloor > 100 Then currBarfloor = 100
                    Progress.SingleProgress.SetProgress("正在获取线...", currBarfloor)
                End If
            End While
        Catch ex As Exception

        Finally
            ' The bar is closed in every case; an empty input skips the loop and returns an empty
            ' list.
            Progress.SingleProgress.Close()
        End Try
        Return OrderEles
    End Function

End Class
