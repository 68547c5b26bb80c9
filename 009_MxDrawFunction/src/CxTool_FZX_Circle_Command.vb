' Runs an interactive command that draws a circle from two picks: the first click fixes the centre
' and the next click or typed point fixes a point on the rim. Picked points go into mMgrOrderData,
' and DynWorldDrawing reads them to preview the circle between picks. After the second point,
' Arrange_FZX_YXBZ turns the stored points into a circle and an outline. It then either rejects
' the circle or hands it to the CAD object for drawing, and clears the points so the loop starts
' over with a new centre.
Imports System.Drawing
Imports RaldaZa.MxBase
Imports MxDrawWrap
Imports MxDrawXLib
Imports RebarEngine
Imports CadLib
Imports RebarFunc
Imports RaldaZa.MxBase.MxGraphic

Public Class CxTool_FZX_Circle_Command
    Inherits CxTool_Base_Command


    ''' <summary>
    ''' Holds the picked points in order, with the centre first; each point is added with a second
    ''' argument of 1. It is emptied after every completed circle.
    ''' </summary>
    Private mMgrOrderData As New ManagerOrderData

    ''' <summary>
    ''' Preview centre, set to the cursor on every redraw while no point is stored. Once the centre
    ''' is picked it stops changing, so the preview circle stays anchored there.
    ''' </summary>
    Private Cpt As MxDrawPoint

    Public Overrides Function GetName() As String
        Return "CxTool_FZX_Circle_Command"
    End Function

    Protected Overrides Sub CommandRunning(id As Short, ParamArray inObjs() As Object)
        MyBase.StartDynDraw(inObjs)

        ' Each pass of the endless loop waits for one pick, and the loop leaves only through
        ' BoolExitCommand.
        Dim pick As New PickPoint(CadObj)
        While (True)
            ' The centre pick hides dynamic input, so only a click is taken; later picks show it
            ' so a point can be typed.
            If mMgrOrderData.Count = 0 Then
                pick.ShowDynInput = False

                Dim status = pick.Go("")

                ' The point is stored before the exit status is checked.
                mMgrOrderData.Add(pick.Value, 1)

                If BoolExitCommand(status, inObjs) Then
                    Return
                End If
            Else
                pick.ShowDynInput = True

                Dim status = pick.Go("")

                If BoolExitCommand(status, inObjs) Then
                    Return
                End If

                Dim TextValue As String = Nothing
                ' Typed text either switches line/arc mode through IsLineOrArc or is read by
                ' GetInputEndPt relative to the last stored point. If the text cannot be read, the
                ' loop asks again without storing anything.
                If IsInputExit(pick, TextValue) Then
                    If Not IsLineOrArc(TextValue) Then
                        Dim endPt As MxDrawPoint = Nothing
                        If Not GetInputEndPt(TextValue, mMgrOrderData.GetEndData.pt, endPt, True) Then
                            Continue While
                        End If

                        mMgrOrderData.Add(endPt, 1)

                        ' The second stored point completes the circle, and Arrange_FZX_YXBZ
                        ' clears the data, so the next pass is back in the centre branch.
                        Arrange_FZX_YXBZ()
                    End If
                Else
                    mMgrOrderData.Add(pick.Value, 1)
                    Arrange_FZX_YXBZ()
                End If
            End If
        End While


    End Sub

    ''' <summary>
    ''' Returns True when the text is a mode letter ("a", "A" or "aA" for arc, "l", "L" or "Ll" for
    ''' line), after setting the mode on both the manager and its last entry. Any other text returns
    ''' False and goes on to be read as a point.
    ''' </summary>
    Private Function IsLineOrArc(textValue As String) As Boolean
        If ("aA".Contains(textValue)) Then
            mMgrOrderData.isArc = True
            mMgrOrderData.GetEndData.IsArc = True
            Return True
        ElseIf ("Ll".Contains(textValue)) Then
            mMgrOrderData.isArc = False
            mMgrOrderData.GetEndData.IsArc = False
            Return True
        End If

        Return False
    End Function


    Protected Overrides Sub DynWorldDrawing(e As AxMXDRAWXLib._DMxDrawXEvents_DynWorldDrawEvent)
        MyBase.DynWorldDrawing(e)

        Dim pWorldDraw As MxDrawWorldDraw = e.pWorldDraw

        pWorldDraw.Layer = CStr(2)
        mMgrOrderData.SetDynCaption(CadObj)

        Dim ConstructColor = System.Drawing.Color.FromArgb(220, 220, 0)
        Dim ptUcs = MxDrawCreate.NewMxDrawPoint(e.dX, e.dY)


        If mMgrOrderData.Count = 0 Then
            CadObj.DynInput.SetTipValue("单击左键指定圆心点，单击右键或按ESC退出")
            Cpt = ptUcs
        Else
            CadObj.DynInput.SetTipValue("单击左键指定圆上一点，单击右键或按ESC结束绘制")
            Dim sldTempPt = ptUcs
            Dim isSldPt As Boolean = False
            ' The preview uses the point returned by GetDynPt instead of the raw cursor, so the
            ' rubber-band curves and the circle follow the same point.
            ptUcs = GetDynPt(sldTempPt, isSldPt)

            '动态绘制数据
            Dim ShowCurves = mMgrOrderData.ToCurves()
            Dim EndCurve = mMgrOrderData.GetEndCurve(ptUcs)
            DrawingDynCurves(ShowCurves, EndCurve, pWorldDraw, Color.White)

            ' With the centre at (0,0) and the cursor at (3,4), the radius is 5 and the circle
            ' call receives 10.
            Dim radius = Cpt.DistanceTo(ptUcs)
            DrawingDynCircle(Cpt, pWorldDraw, Color.White, 2 * radius)

            MyBase.SetDynDrawColor(pWorldDraw, Color.White)

            Dim EndData = mMgrOrderData.GetEndData
            ' The dynamic angle display is measured from the last stored point to the current
            ' preview point.
            SetInputDynAngle(EndData.pt, ptUcs)
        End If

    End Sub


    ''' <summary>
    ''' With a centre and one rim point stored, the first curve runs from the centre to the rim, so
    ''' its length is the radius.
    ''' </summary>
    Private Sub Arrange_FZX_YXBZ()
        If mMgrOrderData.Count = 0 Then Exit Sub

        CadObj.NewStep()
        Dim MxPts = mMgrOrderData.ToPoints

        Dim Curves = mMgrOrderData.ToCurves

        Dim StartCurve = Curves(0)
        Dim R = StartCurve.GetStartPoint.DistanceTo(StartCurve.GetEndPoint)

        Dim mxCircle = GraphicConstruct.ConstructCircle(StartCurve.GetStartPoint, R)
        Dim ArrayCurves = New List(Of MxDrawCurve)

        ArrayCurves.Add(mxCircle)

        ' The polyline through the stored points is used only for the overlap test below; the
        ' geometry actually drawn is the circle in ArrayCurves.
        Dim firePolyline = MxDrawCreate.NewMxPolyLine(MxPts.ToArray)

        If firePolyline Is Nothing Then Return

        '3.获得封闭polyline对应几何体列表
        Dim identifyBlock = TransfromCxAndMxCad.TransMxPolylineToUnionBlock(firePolyline)

        ' When the circle would overlap existing horizontal rebar, nothing is drawn and the points
        ' are cleared, so the next pick sets a new centre.
        If CadObj.IsOverPXGJ(identifyBlock) Then
            MsgBox("此位置已布置水平筋，不允许重复布置。", MsgBoxStyle.OkOnly, "提示")
            mMgrOrderData.Clear()
        Else
            CType(CadObj, CxToolCadObj).Draw_CxTool_FZX(ArrayCurves)


            '6.重置
            mMgrOrderData.Clear()
        End If


    End Sub


End Class
