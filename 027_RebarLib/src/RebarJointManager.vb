' Splits an existing rebar into shorter bars so joints can be placed along it, then replaces the
' original with those bars. BreakRebarToCreateJoint reads the bar's centerline and captures its
' properties in an RvtRebarData. It cuts the centerline into pieces about 800 mm long and queues
' CreateCurveRebar with the pieces, the captured data and the original's id. Inside one
' transaction, CreateCurveRebar deletes the original and creates one rebar per piece. Only the
' first piece keeps the start hook and only the last keeps the end hook.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports RebarFunc
Imports Func
Imports Autodesk.Revit.DB.Mechanical
Imports RevitLib

Public Class RebarJointManager
    ''' <summary>
    ''' Supplies the hook-type lookup that RvtRebarData uses when it matches the original bar's
    ''' hooks.
    ''' </summary>
    Private mCalParamMgr As CalParamManager = Nothing
    Public Sub New()
        Me.mCalParamMgr = CalParamManager.Create(PubModule.m_doc)
    End Sub


    ''' <summary>
    ''' Does nothing when the rebar yields no centerline curves. Otherwise the work is deferred
    ''' through SendCommand instead of editing the model here.
    ''' </summary>
    Public Sub BreakRebarToCreateJoint(rebar As Rebar)
        Dim reCurveList As List(Of Curve) = RevitVersionClass.GetCenterlineCurves(rebar, True, True, True, MultiplanarOption.IncludeOnlyPlanarCurves, 0).ToList()
        If reCurveList Is Nothing OrElse reCurveList.Count = 0 Then
            Exit Sub
        End If
        ' The properties are captured now because CreateCurveRebar deletes this rebar before it
        ' builds the replacement bars.
        Dim m_rvtRebarData As RvtRebarData = New RvtRebarData(rebar, mCalParamMgr)
        Dim ppp As List(Of List(Of Curve)) = BreakRebarCurves(reCurveList, 800)
        ' The array order of pieces, data and ids to delete must match the indexes that
        ' CreateCurveRebar reads back.
        RevitCommandManager.SendCommand(AddressOf CreateCurveRebar, New Object() {ppp, m_rvtRebarData, New ElementId() {rebar.Id}})
    End Sub
    ''' <summary>
    ''' Deleting the original and creating the new bars happen in one transaction, so a failure
    ''' leaves the model unchanged.
    ''' </summary>
    Private Sub CreateCurveRebar(app As UIApplication, args() As Object)

        Dim p As List(Of List(Of Curve)) = args(0)
        Dim rvtdata As RvtRebarData = args(1)
        Dim del As ElementId() = args(2)
        Dim tran As Transaction = New Transaction(PubModule.m_doc, "" + ControlChars.NullChar)
        tran.Start()
        ' The splitter can leave an empty last piece when a line ends exactly on a piece boundary.
        ' That piece is dropped so no bar is created from zero curves.
        If p(p.Count - 1).Count = 0 Then
            p.RemoveAt(p.Count - 1)
        End If
        Try
            PubModule.m_doc.Delete(del)
            For i As Integer = 0 To p.Count - 1
                Dim leftHook, rightHook As RebarHookType
                leftHook = Nothing
                rightHook = Nothing
                Dim curvelist As List(Of Curve) = p(i)
                ' Middle pieces get Nothing for both hooks, so only the two outer ends of the
                ' original bar keep hooks.
                If i = 0 Then
                    leftHook = rvtdata.StartHook
                End If
                If i = p.Count - 1 Then
                    rightHook = rvtdata.EndHook
                End If

                RebarCreateClass.CreateReBarByCurve(rvtdata.ExtendTypeName, rvtdata.Host, rvtdata.BarType, curvelist, rvtdata.Normal, rvtdata.RebarStyle, leftHook, rightHook, rvtdata.StartHookOrientation, rvtdata.EndHookOrientation, True, True, Nothing)
            Next
        Catch ex As Exception
            ' After a rollback the status is no longer Started, so the Finally block commits only
            ' when no exception occurred.
            tran.RollBack()
        Finally
            If tran.GetStatus() = TransactionStatus.Started Then
                tran.Commit()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Draws each non-empty piece as model lines, using the normal computed from that piece's
    ''' curves.
    ''' </summary>
    Private Sub CreateModelLine(app As UIApplication, args() As Object)
        Dim listCurve As List(Of List(Of Curve)) = args(0)
        For Each item As List(Of Curve) In listCurve
            Dim l As Curve() = item.ToArray
            If item.Count = 0 Then
                Continue For
            End If
            Dim nnn As XYZ = RebarCreateClass.GetLayerNormal(item)

            RebarCreateClass.CreateModelLine(l, nnn)

        Next

    End Sub


    ''' <summary>
    ''' Cuts the curves into pieces whose length is about DCCD millimetres. breakLength is the
    ''' length already gathered in the last piece, and a new empty piece is opened each time one is
    ''' closed.
    ''' </summary>
    Private Function BreakRebarCurves(ByVal listCurve As List(Of Curve), ByVal DCCD As Double) As List(Of List(Of Curve))

        Dim reCurveList As List(Of List(Of Curve)) = New List(Of List(Of Curve)) From {New List(Of Curve)()}
        Dim breakLength As Double = 0.0
        For Each m_oneBar As Curve In listCurve
            ' Revit lengths are in feet, and multiplying by 304.8 converts them to millimetres to
            ' match DCCD.
            Dim m_DCurveLength As Double = m_oneBar.Length * 304.8
            Dim PT0 As XYZ = m_oneBar.GetEndPoint(0)
            ' A line that reaches the piece length is split, and any other curve that reaches it
            ' ends the piece whole; a shorter one is appended whole to the current piece.
            If breakLength + m_DCurveLength >= DCCD Then
                If TypeOf m_oneBar Is Line Then
                    BreakLine(TryCast(m_oneBar, Line), DCCD, breakLength, reCurveList)
                Else
                    reCurveList(reCurveList.Count - 1).Add(m_oneBar)
                    reCurveList.Add(New List(Of Curve)())
                    breakLength = 0.0
                End If
            Else
                reCurveList(reCurveList.Count - 1).Add(m_oneBar)
                breakLength = breakLength + m_DCurveLength
                PT0 = m_oneBar.GetEndPoint(1)
            End If
        Next
        Return reCurveList
    End Function

    ''' <summary>
    ''' Fills the open piece up to DCCD, then emits full DCCD segments, each as its own piece, and
    ''' leaves the remainder open. For example, with DCCD 800, breakLength 0 and a 2000 mm line, the
    ''' pieces are 0–800 and 800–1600, and 1600–2000 stays open with breakLength 400.
    ''' </summary>
    Private Sub BreakLine(ByVal curve As Line, ByVal DCCD As Double, ByRef breakLength As Double, ByRef reCurveList As List(Of List(Of Curve)))

        Dim DCurveLength As Double = curve.Length * 304.8
        Dim RebarDirection As XYZ = curve.Direction
        ' The first cut lies DCCD − breakLength from the start, so it completes the piece that
        ' earlier curves began.
        Dim Pa As XYZ = ThreeDCalcClass.GetExpendPt(curve.GetEndPoint(0), RebarDirection, (DCCD - breakLength) / 304.8)
        Dim lll As Line = Line.CreateBound(curve.GetEndPoint(0), Pa)
        reCurveList(reCurveList.Count - 1).Add(lll)
        reCurveList.Add(New List(Of Curve)())
        ' This uses the length left after the first cut: 2000 − 800 + 0 = 1200 gives one full
        ' segment and a tail of 400. A tail of 0 leaves the last piece empty.
        Dim barCount As Integer = CInt(Math.Floor((DCurveLength - DCCD + breakLength) / DCCD))
        Dim BarTail As Double = (DCurveLength - DCCD + breakLength) Mod DCCD
        For i As Integer = 0 To barCount - 1
            Dim Pstart As XYZ = Pa
            Dim Pend As XYZ = ThreeDCalcClass.GetExpendPt(Pa, RebarDirection, DCCD / 304.8)
            Dim segLine As Line = Line.CreateBound(Pstart, Pend)
            Pa = Pend
            reCurveList(reCurveList.Count - 1).Add(segLine)
            reCurveList.Add(New List(Of Curve)())
        Next
        If BarTail > 0 Then
            Dim Pstart As XYZ = Pa

            Dim Pend As XYZ = ThreeDCalcClass.GetExpendPt(Pa, RebarDirection, BarTail / 304.8)

            Dim tailLine As Line = Line.CreateBound(Pstart, Pend)

            reCurveList(reCurveList.Count - 1).Add(tailLine)

        End If
        ' The tail carries over, so the next curve keeps filling the same piece.
        breakLength = BarTail

    End Sub

    Private Sub BreakArc(ByVal curve As Arc, ByVal DCCD As Double, ByRef breakLength As Double, ByRef reCurveList As List(Of List(Of Curve)))
    End Sub
End Class

''' <summary>
''' Holds a snapshot of an existing rebar's type, host, style, hooks, hook orientations and two
''' custom parameters, so that replacement bars can reproduce them.
''' </summary>
Public Class RvtRebarData
    Public ReadOnly Property RebarStyle As RebarStyle = RebarStyle.Standard
    Public ReadOnly Property BarType As RebarBarType = Nothing
    Public ReadOnly Property StartHook As RebarHookType = Nothing
    Public ReadOnly Property EndHook As RebarHookType = Nothing
    Public ReadOnly Property StartHookOrientation As RebarHookOrientation = RebarHookOrientation.Left
    Public ReadOnly Property EndHookOrientation As RebarHookOrientation = RebarHookOrientation.Left
    Public ReadOnly Property Normal As XYZ = Nothing
    Public ReadOnly Property Host As Element = Nothing
    Public ReadOnly Property ExtendHostID As String = ""
    Public ReadOnly Property ExtendTypeName As String = ""

    Public ReadOnly Property ZJ As String = ""
    Public Sub New(rebar As Rebar, mCalParamMgr As CalParamManager)
        ' Any value string other than this literal is treated as StirrupTie.
        Dim rebarStyleName As String = rebar.Parameter(CType(-1017026, Global.Autodesk.Revit.DB.BuiltInParameter)).AsValueString()
        If rebarStyleName = "标准" Then
            Me._RebarStyle = RebarStyle.Standard
        Else
            Me._RebarStyle = RebarStyle.StirrupTie
        End If

        _BarType = GetRebarBarType(rebar)

        _Host = PubModule.m_doc.GetElement(rebar.GetHostId())
        ' Removes "HRB" from the parameter text and parses the rest as a number. Text that is not
        ' numeric after the removal makes CDbl throw.
        _ZJ = CStr(CDbl(rebar.Parameter(CType(-1017000, Global.Autodesk.Revit.DB.BuiltInParameter)).AsValueString().Replace("HRB", "")))
        _ExtendTypeName = RevitDBOClass.GetProperValue(rebar, PubModule.m_doc, "配筋形状")
        _ExtendHostID = RevitDBOClass.GetProperValue(rebar, PubModule.m_doc, "主体编号")
        InitRebarBendData(rebar, mCalParamMgr)

    End Sub
    ''' <summary>
    ''' Each hook length is expressed as a multiple of the bar diameter. For example, a hook length
    ''' of ten diameters gives a factor of 10. That factor and the hook angle then select a hook
    ''' type.
    ''' </summary>
    Private Sub InitRebarBendData(rebar As Rebar, mCalParamMgr As CalParamManager)
        '获取钢筋弯钩角度
        Dim m_rebarBendData As RebarBendData = rebar.GetBendData()
        _StartHookOrientation = m_rebarBendData.HookOrient0
        _EndHookOrientation = m_rebarBendData.HookOrient1
        Dim startHookAngle As Double = m_rebarBendData.HookAngle0
        Dim endHookAngle As Double = m_rebarBendData.HookAngle1

        Dim rebarDiam As Double = RevitVersionClass.BarDiameter(BarType)
        Dim startHookDia As Double = m_rebarBendData.HookLength0 / rebarDiam
        Dim endHookDia As Double = m_rebarBendData.HookLength1 / rebarDiam
        '寻找满足钢筋弯钩倍数及角度的弯钩类型
        _StartHook = GetRebarHookType(startHookDia, startHookAngle, mCalParamMgr)
        _EndHook = GetRebarHookType(endHookDia, endHookAngle, mCalParamMgr)

    End Sub
    ''' <summary>
    ''' Builds a key of the style label, the factor and the angle joined by "_". The key must match
    ''' an entry in BarHookTypes exactly, otherwise Nothing is returned and the bar is created with
    ''' no hook at that end.
    ''' </summary>
    Private Function GetRebarHookType(ByVal HOOK_LINE_LEN_FACTOR As Double, ByVal hookAngle As Double, ByVal mCalParamMgr As CalParamManager) As RebarHookType
        Dim rebarStyleStr As String = ""
        If RebarStyle = RebarStyle.Standard Then
            rebarStyleStr = "标准"
        Else
            rebarStyleStr = "默认"
        End If
        Dim key As String = rebarStyleStr + "_" + CStr(HOOK_LINE_LEN_FACTOR) + "_" + CStr(hookAngle)
        If mCalParamMgr.RvtRebarParam.BarHookTypes.ContainsKey(key) Then
            Return mCalParamMgr.RvtRebarParam.GetRebarHookType(key)
        End If
        Return Nothing
    End Function
    Private Function GetRebarBarType(rebar As Rebar) As RebarBarType
        Dim rebarTypeid As ElementId = rebar.GetTypeId()
        Dim rebarSymbol As RebarBarType = CType(PubModule.m_doc.GetElement(rebarTypeid), RebarBarType)
        Return rebarSymbol
    End Function
End Class
