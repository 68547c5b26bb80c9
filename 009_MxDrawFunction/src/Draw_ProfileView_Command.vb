' Interactive CAD command that draws range lines offset from an existing one in the active profile
' view. The user picks a range line that carries a non-empty "num" attribute, then clicks a side.
' The offset is read from a text box and validated. The first curve of the picked entity is
' shifted that distance toward the clicked side, checked against existing ranges, stored in the
' database under a new "S" name and drawn. CommandRun drives the steps with GoTo, DynWorldDrawing
' feeds it the cursor position through alignPt, and selectEntity and spt carry state between
' passes and are reset after each line. Closing the command always raises a cut view changed
' event.
Imports Func
Imports Transform
Imports System.Math
Imports System.Windows.Forms
Imports BaseControlLib.MessageHelper
Imports CxGeometryLib
Imports RebarEngine.CxTool
Imports RebarEngine
Imports RaldaZa.MxBase

Public Class Draw_ProfileView_Command
    Inherits CxTool_Base_Command
    Protected eleId As Integer = 0
    ''' <summary>
    ''' Text height copied from the document's symbol settings at construction and passed as
    ''' TextHeight in each drawn line's data.
    ''' </summary>
    Protected textSize As Integer = 0

    Protected profileTree As TreeView = Nothing
    ''' <summary>
    ''' Range line currently held as the base; it is coloured cyan while held and set back to yellow
    ''' whenever it is released.
    ''' </summary>
    Dim selectEntity As MxDrawXLib.MxDrawEntity = Nothing
    Dim skewValueText As TextBox
    ''' <summary>
    ''' Offset text as it was at construction; CkeckValue writes it back into the box when the input
    ''' is empty, negative or zero.
    ''' </summary>
    Dim oldSkewValue As String
    ''' <summary>
    ''' Source of the active view whose Id keys the range rows, the duplicate check and the drawn
    ''' line's RebarTypeId.
    ''' </summary>
    Protected profileInfo As CxToolDocument
    ''' <summary>
    ''' Angle of the base line from GeometryMath.GetLineAngle, set in ConfirmPoint and passed on to
    ''' choose the direction of the offset.
    ''' </summary>
    Dim lineAngle As Double
    Private m_Tdoc As CxToolDocument
    ''' <summary>
    ''' Two documents are kept: m_Tdoc supplies the text size and the range-line count behind the
    ''' allNum attribute, while profileInfo supplies the active view.
    ''' </summary>
    Public Sub New(eleId As Integer, m_Tdoc As CxToolDocument, profileTree As TreeView, skewValue As TextBox, profileInfo As CxToolDocument)
        Me.eleId = eleId
        Me.textSize = m_Tdoc.pSymbol.ProfileTextSize
        Me.profileTree = profileTree
        skewValueText = skewValue
        oldSkewValue = skewValue.Text
        Me.profileInfo = profileInfo
        Me.m_Tdoc = m_Tdoc
    End Sub

    Public Overrides Function GetName() As String
        Return "Draw_ProfileView_Command"
    End Function
    ''' <summary>
    ''' Resets the pick state so the next pass of CommandRun asks for a new base line and side
    ''' point; ept is left untouched.
    ''' </summary>
    Private Sub ClearCommand()
        spt = Nothing
        selectEntity = Nothing
    End Sub
    ''' <summary>
    ''' Each pass picks a base line, then a side point, then draws, and the final GoTo starts the
    ''' next pass, so several lines can be made in one run. Esc or a right click ends the command at
    ''' either prompt.
    ''' </summary>
    Protected Overrides Sub CommandRun(id As Short, ParamArray inObjs() As Object)
        MyBase.StartDynDraw(inObjs)
GetSelectEntity:
        ' Skipped while a base line is still held, for example after an invalid offset at the
        ' point step jumps back here, so only the side point is asked for again.
        If selectEntity Is Nothing Then
            Dim pick As New RaldaZa.MxBase.PickObject(CadObj, True)
            Do While selectEntity Is Nothing
                Dim pstatus As MxDrawXLib.MCAD_McUiPrStatus = pick.go("剖线图层")
                If IsEscOrMouseRight(inObjs) OrElse BoolExitCommand(pstatus, inObjs) Then
                    Call DrawCommon.SetNoneState(spt, ept, CadObj, inObjs)
                    Exit Sub
                ElseIf RaldaZa.MxBase.MxCustomMethod.GetExitCommandState(CadObj.MxDraw) = RaldaZa.MxBase.MxExitState.StartCommand Then
                    ClearCommand()
                    Exit Do
                Else
                    If pstatus = MxDrawXLib.MCAD_McUiPrStatus.mcOk Then
                        ' The offset is checked before the pick is accepted, so an invalid value
                        ' keeps the user at the line prompt.
                        If Not CkeckValue(skewValueText) Then
                            Continue Do
                        End If
                        ' Only the first picked entity is used. One whose "num" string is empty is
                        ' dropped and the loop keeps asking, so only named range lines can serve
                        ' as a base.
                        selectEntity = pick.EntityArr(0)
                        Dim customEntity As MxDrawXLib.MxDrawCustomEntity = selectEntity
                        If customEntity.GetString("num") = "" Then
                            selectEntity = Nothing
                        Else
                            selectEntity.colorIndex = MxDrawXLib.MCAD_COLOR.mcCyan
                        End If
                    End If
                End If
            Loop
        End If
        If spt Is Nothing Then
            Dim pick As New RaldaZa.MxBase.PickPoint(CadObj)
            ' The returned click is not read here; the point used is alignPt, the last cursor
            ' position recorded by DynWorldDrawing.
            Dim pstatus As MxDrawXLib.MCAD_McUiPrStatus = pick.go("")
            If IsEscOrMouseRight(inObjs) OrElse BoolExitCommand(pstatus, inObjs) Then
                Call DrawCommon.SetNoneState(spt, ept, CadObj, inObjs)
                selectEntity.colorIndex = MxDrawXLib.MCAD_COLOR.mcYellow
                Exit Sub
            ElseIf Not IsCancelExit(pstatus, inObjs) Then
                If Not CkeckValue(skewValueText) Then
                    GoTo GetSelectEntity
                End If
                If spt Is Nothing Then
                    spt = alignPt
                    ConfirmPoint(spt, selectEntity)
                Else
                    SetNewProfileView(spt, alignPt)
                    ClearCommand()
                End If
            Else
                If selectEntity IsNot Nothing Then selectEntity.colorIndex = MxDrawXLib.MCAD_COLOR.mcYellow
                Exit Sub
            End If
        End If
        GoTo GetSelectEntity
    End Sub
    ''' <summary>
    ''' Accepts only text that CInt turns into a positive integer. CInt rounds, so "2.6" passes as 3
    ''' while "0.4" becomes 0 and is rejected. Empty, negative and zero input restore the old text,
    ''' but text that cannot be converted only shows a message and stays as typed.
    ''' </summary>
    Private Function CkeckValue(skewValueText As TextBox) As Boolean
        Dim result As Boolean
        If skewValueText.Text Is Nothing OrElse skewValueText.Text = "" Then
            MessageBox.Show("偏移值不允许为空")
            skewValueText.Text = oldSkewValue.ToString
            result = False
        Else
            Try
                If CInt(skewValueText.Text) < 0 Then
                    MessageBox.Show("偏移值不允许为负数")
                    skewValueText.Text = oldSkewValue.ToString
                    result = False
                    Return result
                End If
            Catch ex As Exception
                MessageBox.Show("偏移的范围线不能超出剖面外，请输入正确的整数。")
                result = False
                Return result
            End Try
            If CInt(skewValueText.Text) = 0 Then
                MessageBox.Show("偏移值不允许为0")
                skewValueText.Text = oldSkewValue.ToString
                result = False
            Else
                result = True
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Uses only the first curve's endpoints. The result is the cross product of P1→P2 with P1→spt:
    ''' positive when spt lies left of the direction, negative when right, zero on the line.
    ''' Example: P1 (0,0), P2 (10,0), spt (5,3) gives 10*3 - 0*5 = 30.
    ''' </summary>
    Private Sub ConfirmPoint(spt As MxDrawXLib.MxDrawPoint, selectEntity As MxDrawXLib.MxDrawEntity)
        Dim arrayCuvreCustom As New ArrayCuvreCustom(selectEntity)
        Dim allLineArr As List(Of MxDrawXLib.MxDrawCurve) = arrayCuvreCustom.GetArrayCurve()
        If allLineArr.Count = 0 Then Return
        Dim cxPoint1 As MxDrawXLib.MxDrawPoint = allLineArr(0).GetStartPoint()
        Dim cxPoint2 As MxDrawXLib.MxDrawPoint = allLineArr(0).GetEndPoint()
        Dim result = (cxPoint2.x - cxPoint1.x) * (spt.y - cxPoint1.y) - (cxPoint2.y - cxPoint1.y) * (spt.x - cxPoint1.x)
        lineAngle = RaldaZa.MxBase.MxMath.GeometryMath.GetLineAngle(cxPoint1, cxPoint2)
        ' Only an angle of exactly 0 or 90 takes an axis-parallel shift; every other angle goes to
        ' the diagonal case.
        If lineAngle = 0 Then
            DrawingLine(result, cxPoint1, cxPoint2, "y", lineAngle)
        ElseIf lineAngle = 90 Then
            DrawingLine(result, cxPoint1, cxPoint2, "x", lineAngle)
        Else
            DrawingLine(result, cxPoint1, cxPoint2, "", lineAngle)
        End If
        DrawCommon.DrawLineDimession(CadObj, lineAngle)
    End Sub
    ''' <summary>
    ''' Moves both endpoints by the same vector, so the new line stays parallel to the base.
    ''' Continuing the example with offset 10, angle 0 and result 30, the line becomes
    ''' (0,10)-(10,10).
    ''' </summary>
    Private Sub DrawingLine(result As Double, mxPt1 As MxDrawXLib.MxDrawPoint, mxPt2 As MxDrawXLib.MxDrawPoint, direction As String, lineAngle As Double)
        Dim leftPt As MxDrawXLib.MxDrawPoint = Nothing
        Dim rightPt As MxDrawXLib.MxDrawPoint = Nothing

        If result > 0 Then
            If direction = "y" Then

                Dim ptY As Double = mxPt1.y + CInt(skewValueText.Text)
                Dim ptY2 As Double = mxPt2.y + CInt(skewValueText.Text)
                leftPt = MxDrawCreate.NewMxDrawPoint(mxPt1.x, ptY)
                rightPt = MxDrawCreate.NewMxDrawPoint(mxPt2.x, ptY2)
            ElseIf direction = "x" Then
                ' For a vertical line a positive result shifts toward smaller x. P1 (0,0), P2
                ' (0,10) and spt (-3,5) give 0*5 - 10*(-3) = 30, so the line moves left by the
                ' offset.
                Dim ptX As Double = mxPt1.x - CInt(skewValueText.Text)
                Dim ptX2 As Double = mxPt2.x - CInt(skewValueText.Text)
                leftPt = MxDrawCreate.NewMxDrawPoint(ptX, mxPt1.y)
                rightPt = MxDrawCreate.NewMxDrawPoint(ptX2, mxPt2.y)
            Else
                If lineAngle > 90 Then
                    ' The diagonal shift puts offset/√2 on each axis, so the shift vector's length
                    ' equals the offset; with offset 10 each coordinate changes by about 7.07.
                    Dim ptX As Double = mxPt1.x + CInt(skewValueText.Text) / Sqrt(2)
                    Dim ptY As Double = mxPt1.y + CInt(skewValueText.Text) / Sqrt(2)
                    Dim ptX2 As Double = mxPt2.x + CInt(skewValueText.Text) / Sqrt(2)
                    Dim ptY2 As Double = mxPt2.y + CInt(skewValueText.Text) / Sqrt(2)
                    leftPt = MxDrawCreate.NewMxDrawPoint(ptX, ptY)
                    rightPt = MxDrawCreate.NewMxDrawPoint(ptX2, ptY2)
                ElseIf lineAngle < 90 Then
                    Dim ptX As Double = mxPt1.x - CInt(skewValueText.Text) / Sqrt(2)
                    Dim ptY As Double = mxPt1.y + CInt(skewValueText.Text) / Sqrt(2)
                    Dim ptX2 As Double = mxPt2.x - CInt(skewValueText.Text) / Sqrt(2)
                    Dim ptY2 As Double = mxPt2.y + CInt(skewValueText.Text) / Sqrt(2)
                    leftPt = MxDrawCreate.NewMxDrawPoint(ptX, ptY)
                    rightPt = MxDrawCreate.NewMxDrawPoint(ptX2, ptY2)
                End If
            End If
        ElseIf result < 0 Then
            If direction = "y" Then
                Dim ptY As Double = mxPt1.y - CInt(skewValueText.Text)
                Dim ptY2 As Double = mxPt2.y - CInt(skewValueText.Text)
                leftPt = MxDrawCreate.NewMxDrawPoint(mxPt1.x, ptY)
                rightPt = MxDrawCreate.NewMxDrawPoint(mxPt2.x, ptY2)
            ElseIf direction = "x" Then
                Dim ptX As Double = mxPt1.x + CInt(skewValueText.Text)
                Dim ptX2 As Double = mxPt2.x + CInt(skewValueText.Text)
                leftPt = MxDrawCreate.NewMxDrawPoint(ptX, mxPt1.y)
                rightPt = MxDrawCreate.NewMxDrawPoint(ptX2, mxPt2.y)
            Else
                If lineAngle > 90 Then
                    Dim ptX As Double = mxPt1.x - CInt(skewValueText.Text) / Sqrt(2)
                    Dim ptY As Double = mxPt1.y - CInt(skewValueText.Text) / Sqrt(2)
                    Dim ptX2 As Double = mxPt2.x - CInt(skewValueText.Text) / Sqrt(2)
                    Dim ptY2 As Double = mxPt2.y - CInt(skewValueText.Text) / Sqrt(2)
                    leftPt = MxDrawCreate.NewMxDrawPoint(ptX, ptY)
                    rightPt = MxDrawCreate.NewMxDrawPoint(ptX2, ptY2)
                ElseIf lineAngle < 90 Then
                    Dim ptX As Double = mxPt1.x + CInt(skewValueText.Text) / Sqrt(2)
                    Dim ptY As Double = mxPt1.y - CInt(skewValueText.Text) / Sqrt(2)
                    Dim ptX2 As Double = mxPt2.x + CInt(skewValueText.Text) / Sqrt(2)
                    Dim ptY2 As Double = mxPt2.y - CInt(skewValueText.Text) / Sqrt(2)
                    leftPt = MxDrawCreate.NewMxDrawPoint(ptX, ptY)
                    rightPt = MxDrawCreate.NewMxDrawPoint(ptX2, ptY2)
                End If
            End If
        ElseIf result = 0 Then
            ' A point on the line gives no side, so the selection and spt are cleared and the next
            ' pass restarts from line picking.
            BaseControlLib.MessageHelper.MessageBoxEx.ShowMessageBox("点再线上，无法绘制线段", "提示", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            selectEntity.colorIndex = MxDrawXLib.MCAD_COLOR.mcYellow
            selectEntity = Nothing
            spt = Nothing
            Return
        End If

        ' Duplicate check within the active view; on a match nothing is stored or drawn.
        Dim rangeName = DrawCommon.ExistRangeView(leftPt, rightPt, profileInfo.ActivityView.Id)
        If rangeName IsNot Nothing Then
            MessageBox.Show($"此处已存在范围线{rangeName}，不允许重复绘制，请重新绘制", "提示", MessageBoxButtons.OK)
            selectEntity.colorIndex = MxDrawXLib.MCAD_COLOR.mcYellow
            selectEntity = Nothing
            spt = Nothing
            Exit Sub
        End If
        ' The database row is inserted before the line is drawn. Its name comes from GetRangeName
        ' over this view's existing rows, and its id comes from the next-id query.
        Dim tmpDalist = RebarEngine.CxToolDBClass.Get_CxTool_PX_RangeForPXId(profileInfo.ActivityView.Id)
        Dim sName = Me.GetRangeName(tmpDalist)
        Dim id = RebarEngine.CxToolDBClass.Get_CxTool_PX_Range_NextId
        RebarEngine.CxToolDBClass.Insert_CxTool_PX_Range(id, profileInfo.ActivityView.Id, sName, leftPt.x, leftPt.y, rightPt.x, rightPt.y)

        ' TextHeight and RebarTypeId are numbers placed in a String array and converted
        ' implicitly.
        Dim aDrawMapData As New DrawMapData(New String() {"Name", "Color", "Lx", "Info", "TextHeight", "RebarTypeId"}, New String() {"通用工具", "yellow", "剖线", profileInfo.ActivityView.ViewName, textSize, profileInfo.ActivityView.Id})
        aDrawMapData.Add("pmlx", "2")
        ' "small" is chosen when GetViewRangeLine returns more than five entries; five or fewer
        ' give "big".
        If DrawCommon.GetViewRangeLine(m_Tdoc).Count > 5 Then
            aDrawMapData.Add("allNum", "small")
        Else
            aDrawMapData.Add("allNum", "big")
        End If
        ' This attribute is what the pick loop checks for, so the new line can itself be picked as
        ' the base for another offset.
        aDrawMapData.Add("num", sName)
        DirectCast(CadObj, CxToolCadObj).DrawRebarToolProAreaLine(leftPt, rightPt, aDrawMapData)
        selectEntity.colorIndex = MxDrawXLib.MCAD_COLOR.mcYellow
        selectEntity = Nothing
        spt = Nothing
    End Sub
    ''' <summary>
    ''' Points within 50 units of each other, by IsEqualTo's tolerance, are rejected. The cut view
    ''' is always requested under the same name. On an error view its info is shown and nothing is
    ''' drawn; otherwise the profile line carries the new view's name and id.
    ''' </summary>
    Private Sub SetNewProfileView(spt As MxDrawXLib.MxDrawPoint, ept As MxDrawXLib.MxDrawPoint)
        If spt.IsEqualTo(ept, 50) Then
            MsgBox("两个点靠太近无法生成剖面", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If


        Dim leftPt As New CadLib.PointDouble(spt.x, spt.y)
        Dim rightPt As New CadLib.PointDouble(ept.x, ept.y)
        Dim result = DirectCast(CadObj, CxToolCadObj).m_Tdoc.CreateCutView("剖面1", leftPt, rightPt)
        If result.IsErrorView Then
            Call MsgBox(result.InitViewErrorInfo, MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If
        Dim aDrawMapData As New DrawMapData(New String() {"Name", "Color", "Lx", "Info", "TextHeight", "RebarTypeId"}, New String() {"通用工具", "yellow", "剖线", result.Name, textSize, result.Id})
        DirectCast(CadObj, CxToolCadObj).DrawRebarToolProfileLine(spt, ept, aDrawMapData)

    End Sub
    ''' <summary>
    ''' Sets the dynamic-drawing layer and a tip matching the current step. Only while a line is
    ''' held and spt is unset does it record the cursor as alignPt, which CommandRun takes as the
    ''' side point.
    ''' </summary>
    Protected Overrides Sub DynWorldDrawing(e As AxMxDrawXLib._DMxDrawXEvents_DynWorldDrawEvent)
        Dim pWorldDraw As MxDrawXLib.MxDrawWorldDraw = CType(e.pWorldDraw, MxDrawXLib.MxDrawWorldDraw)
        pWorldDraw.Layer = CStr(Layers.Layer剖面)

        If selectEntity Is Nothing Then
            CadObj.DynInput.SetTipValue("请单击左键选择已有的范围线，在偏移值的输入框内输入数值，单击右键或按ESC退出")
        Else

            Dim pt As MxDrawXLib.MxDrawPoint = MxDrawCreate.NewMxDrawPoint(e.dX, e.dY)
            Dim clr As New System.Drawing.Color()
            clr = System.Drawing.Color.FromArgb(180, 180, 0)
            If spt Is Nothing Then
                CadObj.DynInput.SetTipValue("请单击左键确定偏移的方向，单击右键或按ESC退出")
                alignPt = pt
            End If

        End If
    End Sub

    ''' <summary>
    ''' Names are "S" plus one more than the larger of the number of names containing "S" and the
    ''' highest number that follows "S" in those names. A missing table or no
    ''' matching rows gives S1.
    ''' </summary>
    Private Shared Function GetRangeName(rangeDataTable As DataTable) As String
        ' The collected rows are only counted; their content is not used again.
        Dim rows As New List(Of DataRow)
        If rangeDataTable Is Nothing Then
            Return "S1"
        End If
        Dim maxNum As Integer = 0
        For Each row As DataRow In rangeDataTable.Rows
            If row("name").ToString.Contains("S") Then
                rows.Add(row)
                Dim n As Integer
                Dim rowName As String = row("name").ToString
                If Integer.TryParse(rowName.Substring(rowName.IndexOf("S") + 1), n) AndAlso n > maxNum Then maxNum = n
            End If
        Next
        If rows.Count = 0 Then
            Return "S1"
        End If
        ' Example: names S1 and S3 give a count of 2 and a maximum of 3, hence S4; S1 and S2 give
        ' S3. A name such as "AS" adds to the count without supplying a number.
        Return $"S{Math.Max(rows.Count, maxNum) + 1}"
    End Function
    ''' <summary>
    ''' Raised on every close with an Add operation, whether or not any line was drawn.
    ''' </summary>
    Protected Overrides Sub OnClosed()
        MyBase.OnClosed()
        Dim eve As New CutViewChangedEnvent
        eve.OperationType = EChangedType.Add
        Call DirectCast(CadObj, CxToolCadObj).m_Tdoc.RaiseCutViewChanged(Me, eve)
    End Sub
End Class
