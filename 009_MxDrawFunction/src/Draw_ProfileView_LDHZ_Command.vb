' Draws a profile cut line (剖线) from two mouse picks and stores it as a range record of the active
' view. While the mouse moves, DynWorldDrawing finds the layer "2" entity nearest the cursor. It
' draws a helper line and distance label to it, and sets alignPt to the point a click will use.
' CommandRun stores the first click's alignPt as spt. The second click goes to SetNewProfileView,
' which snaps to the nearest entity, rejects duplicates, inserts a database row, draws the line
' and clears spt for the next pair. spt, alignPt, lineAngle and _rangeView are shared between the
' drawing callback and the click handling. OnClosed raises a cut-view change event of type Add.
Imports Autodesk.Revit.Attributes
Imports System.Collections.Generic
Imports CadLib
Imports RaldaZa.MxBase.MxMath
Imports RaldaZa.MxBase.MxGraphic
Imports MxDrawXLib
Imports RaldaZa.MxBase
Imports RebarEngine
Imports System.Data
Imports AxMxDrawXLib
Imports System.Windows.Forms
Imports System.Drawing
''' <summary>
'''摘要
'''平面钢筋工具-绘制剖面
'''</summary>
Public Class Draw_ProfileView_LDHZ_Command : Inherits CxTool_Base_Command
    Protected textSize As Integer = 0
    Protected m_Tdoc As CxToolDocument
    Protected profileInfo As CxToolDocument
    ''' <summary>
    ''' The angle, in degrees, from DrawCommon.GetLineAngle; only 0 and 90 trigger endpoint snapping
    ''' in SetNewProfileView.
    ''' </summary>
    Dim lineAngle As Double = 0
    Dim _rangeView As MxDrawCustomEntity = Nothing
    Public Sub New(m_Tdoc As CxToolDocument, profileInfo As CxToolDocument)
        textSize = m_Tdoc.pSymbol.ProfileTextSize
        Me.m_Tdoc = m_Tdoc
        Me.profileInfo = profileInfo
    End Sub
    Public Overrides Function GetName() As String
        Return "Draw_ProfileView_LDHZ_Command"
    End Function
    ''' <summary>
    ''' Clearing spt makes the next click start a new line; ept is left as it is.
    ''' </summary>
    Private Sub ClearCommand()
        spt = Nothing
    End Sub
    Protected Overrides Sub CommandRun(id As Short, ParamArray inObjs As Object())
        StartDynDraw(inObjs)
        While True
            Dim ptObj = New PickPoint(CadObj)
            While True
                Dim stue = ptObj.go("")
                ' Esc, a right click or an exit status resets state through SetNoneState before
                ' leaving; the IsCancelExit branch below leaves without that reset.
                If IsEscOrMouseRight(inObjs) OrElse BoolExitCommand(stue, inObjs) Then
                    DrawCommon.SetNoneState(spt, ept, CadObj, inObjs)
                    Exit Sub
                End If
                If Not IsCancelExit(stue, inObjs) Then
                    If spt Is Nothing Then
                        spt = alignPt
                    Else
                        SetNewProfileView(spt, alignPt)
                        DrawCommon.DrawLineDimession(CadObj, lineAngle)
                        ClearCommand()
                    End If
                Else
                    Exit Sub
                End If
            End While
        End While


    End Sub
    Sub SetNewProfileView(ByVal spt As MxDrawXLib.MxDrawPoint, ByVal ept As MxDrawXLib.MxDrawPoint)
        ' Points within 50 drawing units of each other are rejected before any snapping or
        ' database work.
        If spt.IsEqualTo(ept, 50) Then
            MsgBox("两个点靠太近无法生成剖面", , "提示")
            Exit Sub
        End If
        '创建范围线
        Dim checkAngle As Boolean = True
        ' A horizontal line takes its x extents from the guide line's endpoints, and a vertical
        ' line takes its y extents, so the cut spans the whole guide line. Any other angle keeps
        ' the picked points, as does having no guide line.
        If _rangeView IsNot Nothing Then
            ' The first four values are read as start x, start y, end x, end y.
            Dim geoBlock = TransfromCxAndMxCad.TransMxEntityToUnionBlock(_rangeView)
            Dim verts = geoBlock.GetValues()
            Dim bpt As New PointDouble(verts(0), verts(1))
            Dim ept1 As New PointDouble(verts(2), verts(3))
            If lineAngle = 0 Then
                spt.x = bpt.X
                Ept.x = ept1.X
            ElseIf lineAngle = 90 Then
                spt.y = bpt.Y
                Ept.y = ept1.Y
            End If
        End If
        ' A non-Nothing result names an existing range line at this position and is shown in the
        ' message.
        Dim checkRangeLine = DrawCommon.ExistRangeView(spt, Ept, profileInfo.ActivityView.Id)
        If Not checkRangeLine Is Nothing Then
            MessageBox.Show(String.Format("此处已存在范围线{0}，不允许重复绘制，请重新绘制", checkRangeLine), "提示", MessageBoxButtons.OK)
            Exit Sub
        End If
        ' The name is derived from the view's existing ranges before the new row is inserted, so
        ' it does not count itself.
        Dim rangeDatatable = RebarEngine.CxToolDBClass.Get_CxTool_PX_RangeForPXId(profileInfo.ActivityView.Id)
        Dim rangeName = GetRangeName(rangeDatatable)
        Dim id As Integer = RebarEngine.CxToolDBClass.Get_CxTool_PX_Range_NextId()
        RebarEngine.CxToolDBClass.Insert_CxTool_PX_Range(id, profileInfo.ActivityView.Id, rangeName, spt.x, spt.y, Ept.x, Ept.y)
        Dim mapdata As New DrawMapData(New String() {"Name", "Color", "Lx", "Info", "TextHeight", "RebarTypeId"},
                                                    New String() {"通用工具", "yellow", "剖线",
                                                    profileInfo.ActivityView.ViewName, m_Tdoc.pSymbol.ProfileTextSize, profileInfo.ActivityView.Id})
        mapdata.Add("pmlx", "2")
        Dim ViewRange = DrawCommon.GetViewRangeLine(m_Tdoc)
        ' More than 5 view range lines mark the entity "small", otherwise "big".
        If ViewRange.Count > 5 Then
            mapdata.Add("allNum", "small")
        Else
            mapdata.Add("allNum", "big")
        End If
        mapdata.Add("num", rangeName)
        CType(CadObj, CxToolCadObj).DrawRebarToolProAreaLine(spt, ept, mapdata)
    End Sub
    Protected Overrides Sub DynWorldDrawing(e As AxMxDrawXLib._DMxDrawXEvents_DynWorldDrawEvent)
        Dim pDraw = CType(e.pWorldDraw, MxDrawWorldDraw)
        pDraw.Layer = m_Tdoc.pSymbol.ProfileTextSize
        pDraw.LineWidth = 2
        Dim mousePt As MxDrawPoint = MxDrawCreate.NewMxDrawPoint(e.dX, e.dY)
        DrawAssistLine(mousePt, pDraw)
        Dim color1 As Color = Color.FromArgb(180, 180, 0)
        If spt Is Nothing Then
            CadObj.DynInput.SetTipValue("请单击左键确定范围线的起点，单击右键或按ESC退出")
            alignPt = mousePt
        Else
            CadObj.DynInput.SetTipValue("请单击左键确定范围线的终点，单击右键或按ESC退出")
            ' From the second point on, the mouse is projected onto the line through spt at
            ' lineAngle. For example, with lineAngle 0, spt (0,0) and mouse (300,40), EndPt is
            ' (800,0) and alignPt becomes (300,0).
            lineAngle = DrawCommon.GetLineAngle()
            Dim ang As Double = GeometryMath.AngleToRadian(lineAngle)
            alignPt = Nothing
            Dim EndPt As MxDrawPoint = GeometryMath.GetExtendPoint(spt, ang, 800)
            alignPt = GeometryMath.GetPedalPoint(mousePt, spt, EndPt)
            DrawingDynLine({spt, alignPt}, pDraw, color1)
        End If

    End Sub
    ''' <summary>
    ''' The Add event is raised once, when the command closes, not after each line is drawn.
    ''' </summary>
    Protected Overrides Sub OnClosed()
        MyBase.OnClosed()
        Dim ce As CutViewChangedEnvent = New CutViewChangedEnvent()
        ce.OperationType = EChangedType.Add
        CType(CadObj, CxToolCadObj).m_Tdoc.RaiseCutViewChanged(Me, ce)
    End Sub
    ''' <summary>
    ''' The name is S plus one more than the highest number among rows whose name contains "S".
    ''' For example, rows S1 and S3 give "S4". No table, or no such rows, gives "S1".
    ''' </summary>
    Private Shared Function GetRangeName(ByVal rangeDataTable As DataTable) As String
        Dim rangeList As List(Of DataRow) = New List(Of DataRow)
        If rangeDataTable Is Nothing Then
            Return "S1"
        End If

        For Each row As DataRow In rangeDataTable.Rows
            If row.Item("name").ToString.Contains("S") Then
                rangeList.Add(row)
            End If
        Next

        If rangeList.Count = 0 Then
            Return "S1"
        Else
            Dim maxNum As Integer = 0
            For Each row As DataRow In rangeList
                Dim rowName = row.Item("name").ToString
                Dim num As Integer
                ' Only the text after the first "S" is parsed: "AS2" gives 2, while "S2a" fails to
                ' parse and is ignored.
                If Integer.TryParse(rowName.Substring(rowName.IndexOf("S") + 1), num) AndAlso num > maxNum Then
                    maxNum = num
                End If
            Next
            Return $"S{maxNum + 1}"
        End If
    End Function
    ''' <summary>
    ''' Finds the layer "2" entity whose line lies closest to the mouse, then draws a helper line
    ''' and its distance label from the nearest point on that line to the cursor.
    ''' </summary>
    Private Sub DrawAssistLine(ByVal mousePt As MxDrawPoint, ByVal pDraw As MxDrawWorldDraw)
        Dim rslnLineDic As Dictionary(Of MxDrawCustomEntity, Double) = New Dictionary(Of MxDrawCustomEntity, Double)
        Dim pdb As PointDouble = New PointDouble()
        Dim Distance As Double = 0.0
        Dim rslnList = DrawCommon.GetPxLayerEntity("2")
        ' _rangeView is the entity on layer "2" nearest the mouse, or Nothing when there is none.
        ' SetNewProfileView snaps to its endpoints.
        _rangeView = Nothing
        Dim xxEntityColor = Color.FromArgb(225, 225, 225)

        For Each e In rslnList
            Dim rslnEx = CType(e, MxDrawCustomEntity)
            Dim geoBlock = TransfromCxAndMxCad.TransMxEntityToUnionBlock(e)
            Dim verts = geoBlock.GetValues()
            Dim bpt As PointDouble = New PointDouble(verts(0), verts(1))
            Dim ept As PointDouble = New PointDouble(verts(2), verts(3))
            Dim mousePdb As PointDouble = New PointDouble(mousePt.x, mousePt.y)
            ' The distance is measured from the mouse to the foot of its perpendicular on the
            ' entity's line through bpt and ept.
            Dim pPoint As PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(mousePdb, bpt, ept)
            Dim tmpDistance As Double = GraphicsMathLib.ComponentMath.CalcDistance(pPoint, mousePdb)

            ' Distance 0.0 serves as "not set yet", so the first entity seeds it. Because only
            ' strictly larger distances are skipped, a later entity at an equal distance replaces
            ' an earlier one.
            If Distance = 0.0 Then
                Distance = tmpDistance
            End If

            If tmpDistance > Distance Then Continue For

            If rslnLineDic IsNot Nothing Then
                rslnLineDic.Clear()
            End If

            Distance = tmpDistance
            rslnLineDic.Add(rslnEx, tmpDistance)
            _rangeView = rslnEx
            pdb = pPoint
        Next

        If _rangeView Is Nothing Then
            Exit Sub
        End If

        Dim pPoint1 As MxDrawPoint = MxDrawCreate.NewMxDrawPoint(pdb.X, pdb.Y)
        DrawingDynLine({pPoint1, mousePt}, pDraw, xxEntityColor)
        DrawText(pPoint1, mousePt, pDraw, Distance)
    End Sub
    ''' <summary>
    ''' Places the distance label at the segment midpoint, shifted 100 units. A horizontal segment
    ''' from (0,0) to (0,0)+(200,0) puts it at (100,100), angle 0. A vertical one shifts it 100 to
    ''' the right with angle 90. Any other segment shifts it up and left with angle 0.
    ''' </summary>
    Private Sub DrawText(ByVal spt As MxDrawPoint, Ept As MxDrawPoint, ByVal pDraw As MxDrawWorldDraw, ByVal distance As Double)
        Dim textEnt As MxDrawText = New MxDrawText()
        Dim tpt As MxDrawPoint = Nothing
        Dim ang = 0.0
        Dim Xx As Double = (spt.x + Ept.x) / 2
        Dim yy As Double = (spt.y + Ept.y) / 2
        Dim pp As MxDrawPoint = MxDrawCreate.NewMxDrawPoint(Xx, yy)

        If spt.y = Ept.y Then
            tpt = GraphicConstruct.ConstructPoint(pp.x, pp.y + 100, 0)
            ang = 0
        ElseIf spt.x = Ept.x Then
            tpt = GraphicConstruct.ConstructPoint(pp.x + 100, pp.y, 0)
            ang = 90
        Else
            tpt = GraphicConstruct.ConstructPoint(pp.x - 100, pp.y + 100, 0)
        End If

        textEnt = GraphicConstruct.ConstructText(distance, tpt, ang, m_Tdoc.pSymbol.ProfileTextSize)
        textEnt.horizontalMode = MCAD_McHorizontalAlignment.mcHorizontalAlignmentCenter
        textEnt.verticalMode = MCAD_McVerticalAlignment.mcVerticalAlignmentMiddle
        DrawingDynEntity(textEnt, pDraw, Color.White)
    End Sub
End Class
