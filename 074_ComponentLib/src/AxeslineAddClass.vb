' Adds a new axis offset from a picked reference. A left click stores the reference geometry. Two
' text entries then give the offset and the new axis number, and the line, direction line or arc
' is created. The reference kind decides which field is filled: SelectLine for a regular axis
' (axestype 1), SelectOriLine for a direction axis (axestype 2), otherwise SelectArc. TextEnter
' dispatches on whichever is set. EnterCount tracks which input comes next, and SetInitState
' clears everything after each addition.
Option Strict Off
Option Explicit On
Public Class AxeslineAddClass
    Inherits AxesClass
    ''' <summary>
    ''' Offset from the first text entry; CInt rounds, so "12.6" becomes 13.
    ''' </summary>
    Dim Length As Integer = 0
    Dim NewAxesNum As String = Nothing
    ''' <summary>
    ''' 0 while waiting for the offset, 1 while waiting for the new axis number.
    ''' </summary>
    Dim EnterCount As Integer = 0

    Dim SelectLine() As CadLib.PointDouble = Nothing
    Dim SelectArc As ArcShape = Nothing

    Dim SelectOriLine() As CadLib.PointDouble = Nothing

    Dim SelectFid As Integer = 0
    Dim SelectFids() As Integer = Nothing
    Dim AxesType As Integer = 0
    Dim axesinfo As AXES = Nothing
    Public Sub New()

    End Sub

    Public Overrides Sub Init()
        SetInitState()

    End Sub

    Private Sub SetInitState()
        CadObj.SetTipInfo(CadLib.TipType.Tip1, "请选择参考轴线", "")
        CNOArry = Nothing
        ReDim CNOArry(0)
        CNOArry(0) = GetRealCNO(FNO)
        CadObj.SetTool(CadLib.ToolInfo.entrytool, CNOArry, True)
        CadObj.SetCursor(CadLib.CursorType.selectobj)

        CadObj.ClearSelected(True)

        SelectLine = Nothing
        SelectArc = Nothing
        SelectOriLine = Nothing
        SelectFids = Nothing
        EnterCount = 0
    End Sub

    ''' <summary>
    ''' Compares the wanted number with the caption of each object of that type on the axis layer;
    ''' returns False when the type has no objects.
    ''' </summary>
    Private Function IsSameAxesNum(ByVal Axestype As Integer, ByVal AxesNum As String) As Boolean
        Dim fids() As Integer = Nothing
        GetFidsByType(Me.RealFNO, CadObj, Axestype, fids)

        If fids Is Nothing Then Return False

        Dim rec As New CadLib.GraphyRec
        For i As Integer = 0 To fids.Length - 1
            CadObj.GetRecByfid(RealFNO, fids(i), rec)
            If rec.caption = AxesNum Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Overrides Sub TextEnter(Value1 As String, Value2 As String)
        If EnterCount = 0 Then
            ' A non-numeric offset is ignored and the prompt stays on the offset.
            If IsNumeric(Value1) = False Then Exit Sub
            Length = CInt(Value1)
            CadObj.SetTipInfo(CadLib.TipType.Tip2, "请输入新轴号", "")
            EnterCount = 1
        Else
            NewAxesNum = Value1
            ' The type is passed negated; a duplicate number leaves EnterCount at 1 so another
            ' number can be typed.
            If IsSameAxesNum(-AxesType, NewAxesNum) Then
                MsgBox("轴网号重复！")
                Exit Sub
            End If
            CadObj.NewStep()
            ' Which selection field is set picks the shape; the arc branch runs when neither
            ' line array is set and a reference has been picked.
            If SelectLine IsNot Nothing Then
                AddAxesLine(SelectLine(0), SelectLine(1), SelectFids(0), Length, AxesType, NewAxesNum)
            ElseIf SelectOriLine IsNot Nothing Then
                AddOriLine(SelectOriLine(0), SelectOriLine(1), Length, SelectFid, AxesType, NewAxesNum)
            ElseIf SelectFids IsNot Nothing Then
                AddAxesArc(SelectArc.OriginPt, SelectArc.Radius, SelectArc.StartAngle, SelectArc.EndAngle, Length, SelectFid, AxesType, NewAxesNum)
            End If
            ' Whichever branch ran, the picks and EnterCount are cleared, ready for the next
            ' reference.
            SetInitState()
        End If
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        KeyPress(0)

    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' CNOArry stays Nothing until Init has run, so earlier clicks are ignored.
        If CNOArry Is Nothing Then Exit Sub
        CadObj.GetSelectedObj()
        If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length <= 0 Then Exit Sub
        SelectFids = CadObj.SelectFid
        SelectFid = CadObj.SelectFid(0)
        ' Type and axis info come from the first selected fid only.
        AxesType = GetAxesTypeByfid(RealFNO, SelectFid)
        GetAxesInfoById(AxesType, axesinfo)
        Dim a As CadLib.GraphicsBlock = CadObj.GetObjValue(RealFNO, SelectFid)

        If TypeOf a Is CadLib.PolyLineBlock Then
            Dim pl As New CadLib.PolyLineBlock
            CadObj.GetObjValue(pl, RealFNO, SelectFid)
            ' A polyline whose axestype is neither 1 nor 2 fills neither line field, so TextEnter
            ' reaches the arc branch once SelectFids is set.
            If axesinfo.axestype = 1 Then '常规轴线
                ReDim SelectLine(1)
                ' Only the first two points of the array are used later.
                SelectLine = pl.ps
                CadObj.SetTipInfo(CadLib.TipType.Tip2, "请输入要偏移的距离", "")
            ElseIf axesinfo.axestype = 2 Then  '方向轴线
                ReDim SelectOriLine(1)
                SelectOriLine = pl.ps
                CadObj.SetTipInfo(CadLib.TipType.Tip2, "请输入要偏移的角度", "")
            End If
        Else
            Dim arc As New CadLib.ArcBlock
            CadObj.GetObjValue(arc, RealFNO, SelectFid)
            SelectArc.OriginPt = Func.ComponentMath.GetOriginPtByMbr(arc.DblMbr)
            SelectArc.Radius = Func.ComponentMath.GetRadiusByMbr(arc.DblMbr)
            ' Start and end are swapped and taken from 360: an arc block from 30 to 90 degrees is
            ' stored as 270 to 330.
            SelectArc.StartAngle = 360 - arc.EndAng
            SelectArc.EndAngle = 360 - arc.StartAng
            CadObj.SetTipInfo(CadLib.TipType.Tip2, "请输入要偏移的距离", "")
        End If
    End Sub

End Class
