' Computes fourteen outline points for a component placed on a curved wall at a picked point, and
' resets the placement tool to its wall-picking state. GetArcTXRPCps and GetArcTXDPCps share the
' same steps: read a size record for the given type, read the wall thickness for fno/fid, turn
' lengths into angles on the arc's radius, then fill ps with endpoint pairs of concentric arcs.
' The two differ only in which record field sets the outer offset and which half-angle each outer
' ring uses. SetInitState clears the lock state that placement works from and returns the tool to
' wall selection.
Imports CadLib, Func, CPTCalc, CADImport

Partial Public Class SetMCDClass
    Inherits DoorClass
    ''' <summary>
    ''' 获取弧型 指定位置的圆形 支持 逃走口的 点
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="Arc"></param>
    ''' <param name="fno">层</param>
    ''' <param name="fid">id</param>
    ''' <param name="ps"></param>
    ''' <param name="type"></param>
    ''' <remarks></remarks>
    Private Sub GetArcTXRPCps(ByVal pt As PointDouble, ByVal Arc As ArcShape, ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As PointDouble, ByVal type As Integer)
        ' If type is -1, the record is missing, or the wall thickness is -1, the method returns
        ' before the ReDim, so the caller's ps is left as it was.
        If type = -1 Then
            Return
        End If
        Dim Angle, lineangle, d As Double
        Dim temlineps(1) As PointDouble
        Dim pubInfo() As Integer = Nothing
        ' Record fields used: 0 and 1 set the angular margins, 1 is also the swing width turned
        ' into HAngle, 2 plus 4 give the radial extension pwid, and 3 is the extra offset in
        ' T3_3d.
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), pubInfo)
        If pubInfo Is Nothing Then Exit Sub
        Dim wallply As Integer = GetWallPlyByFid(fno, fid)
        If wallply = -1 Then Exit Sub
        Dim HAngle As Double '水平角度
        Dim PubWid As Integer
        PubWid = pubInfo(1) '平开宽度
        Dim HT1_3d, T2_3d, T3_3d, T4_3d As Double
        Dim pwid As Integer
        ' Halving gives the distance from the arc's centre line to each wall face. The result is
        ' stored back into an Integer, so a half value is rounded to even: 241 gives 120 and 243
        ' gives 122.
        wallply = wallply / 2
        HT1_3d = pubInfo(2) '含框高度
        pwid = pubInfo(2) + pubInfo(4) '墙厚
        '计算长度对应的水平角度
        HAngle = ComponentMath.GetArcAngleByLength(Arc.Radius, PubWid)
        '' 3d的水平角度  
        T2_3d = (pubInfo(0) - pubInfo(1)) / 2 / pubInfo(1) * HAngle '3d的正梃水平角度的一半
        ' Multiplying by HAngle/pubInfo(1) turns a length into an angle on this radius. For
        ' example, with fields 0, 1 and 3 set to 1000, 900 and 50 and HAngle 0.2, T2_3d =
        ' 50/900*0.2 ≈ 0.0111 and T3_3d = 100/900*0.2 ≈ 0.0222.
        T3_3d = ((pubInfo(0) - pubInfo(1)) / 2 + pubInfo(3)) / pubInfo(1) * HAngle '3d的正梃水平角度的一半 +偏移
        ' Same formula as T2_3d, so the two values are always equal. It is used for the start
        ' angle of ps(10).
        T4_3d = (pubInfo(0) - pubInfo(1)) / 2 / pubInfo(1) * HAngle '3d的正梃水平角度的一半 
        Dim TowArcps(1) As PointDouble, T2 As Double
        '  获取圆弧的两个端点
        ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, TowArcps)
        T2 = ComponentMath.GetTowLinesAngle(TowArcps(0), pt, Arc.OriginPt) '2d两线夹角
        ' T2 is the angle at the centre from the arc's first endpoint to pt. Angle is the arc's
        ' sweep, and half of it decides the direction below.
        Angle = Arc.EndAngle - Arc.StartAngle
        '判断点与两端距离 
        lineangle = ComponentMath.GetLineAngle(pt, Arc.OriginPt)
        ' Allocates 14 new elements. Each pair (0,1), (2,3) … (12,13) is the two endpoints that
        ' GetArcTowPs returns for one arc.
        ReDim ps(13)
        ' When pt is more than half the sweep from the first endpoint, the sector ends at pt's
        ' angle (lineangle - HAngle to lineangle). Otherwise it starts there (lineangle to
        ' lineangle + HAngle). Both branches fill the same slots.
        If T2 > Angle / 2 Then '反向
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - wallply, lineangle - HAngle, lineangle, TowArcps)
            ' Pairs 0–5 are the sector's ends on the inner face, the centre line and the outer
            ' face.
            ps(0) = TowArcps(0)
            ps(1) = TowArcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, lineangle - HAngle, lineangle, TowArcps)
            ps(2) = TowArcps(0)
            ps(3) = TowArcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply, lineangle - HAngle, lineangle, TowArcps)
            ps(4) = TowArcps(0)
            ps(5) = TowArcps(1)
            '扇区起始角度 扇区结束角度=正梃水平角度 
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply, lineangle - HAngle - T2_3d, lineangle + T2_3d, TowArcps)
            ' The outer-face sector is widened by T2_3d at each end.
            ps(6) = TowArcps(0)
            ps(7) = TowArcps(1)
            '扇区起始角度  扇区结束角度=正梃水平角度+锁邦步进=正梃水平角度+L *MIN/MAX(人车)宽度）
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply + pwid, lineangle - HAngle - T3_3d, lineangle + T3_3d, TowArcps) 'pwid 墙线外延
            ' This ring lies pwid beyond the outer face and is widened by T3_3d at each end.
            ps(8) = TowArcps(0)
            ps(9) = TowArcps(1)
            ' The far end adds 100/pubInfo(1)*HAngle, which is 100 length units turned into an
            ' angle. With field 1 = 900 and HAngle 0.2 this adds about 0.0222 beyond T2_3d.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply, lineangle - HAngle - T4_3d, lineangle + T2_3d + 100 / pubInfo(1) * HAngle, TowArcps)
            ps(10) = TowArcps(0)
            ps(11) = TowArcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply + pwid + 100, lineangle - HAngle - T3_3d, lineangle + T3_3d, TowArcps) 'pwid 墙线外延
            ' Same angles as ps(8)/ps(9), but 100 units further out.
            ps(12) = TowArcps(0)
            ps(13) = TowArcps(1)
        Else
            ' Forward case: every angle is measured from lineangle, and HAngle is added to each
            ' end angle.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - wallply, lineangle, lineangle + HAngle, TowArcps)
            ps(0) = TowArcps(0)
            ps(1) = TowArcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, lineangle, lineangle + HAngle, TowArcps)
            ps(2) = TowArcps(0)
            ps(3) = TowArcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply, lineangle, lineangle + HAngle, TowArcps)
            ps(4) = TowArcps(0)
            ps(5) = TowArcps(1)
            '扇区起始角度 扇区结束角度=正梃水平角度 
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply, lineangle - T2_3d, lineangle + T2_3d + HAngle, TowArcps)
            ps(6) = TowArcps(0)
            ps(7) = TowArcps(1)
            '扇区起始角度  扇区结束角度=正梃水平角度+锁邦步进=正梃水平角度+L *MIN/MAX(人车)宽度）
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply + pwid, lineangle - T3_3d, lineangle + T3_3d + HAngle, TowArcps) 'pwid 墙线外延
            ps(8) = TowArcps(0)
            ps(9) = TowArcps(1)
            ' The same 100-unit margin as in the reverse case, added on top of the full sector
            ' angle HAngle.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply, lineangle - T4_3d, lineangle + T2_3d + 100 / pubInfo(1) * HAngle + HAngle, TowArcps)
            ps(10) = TowArcps(0)
            ps(11) = TowArcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply + pwid + 100, lineangle - T3_3d, lineangle + T3_3d + HAngle, TowArcps) 'pwid 墙线外延
            ps(12) = TowArcps(0)
            ps(13) = TowArcps(1)
        End If
    End Sub
    ''' <summary>
    ''' 获取弧型 指定位置的圆形 支持 闭门器的点
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="Arc"></param>
    ''' <param name="fno">层</param>
    ''' <param name="fid">id</param>
    ''' <param name="ps"></param>
    ''' <param name="type"></param>
    ''' <remarks></remarks>
    Private Sub GetArcTXDPCps(ByVal pt As PointDouble, ByVal Arc As ArcShape, ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As PointDouble, ByVal type As Integer)
        ' Guards, record lookup and slots 0–7 match GetArcTXRPCps. The differences are T3_3d and
        ' the half-angles of the three outer rings.
        If type = -1 Then
            Return
        End If
        Dim Angle, lineangle, d As Double
        Dim temlineps(1) As PointDouble
        Dim pubInfo() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), pubInfo)
        If pubInfo Is Nothing Then Exit Sub
        Dim wallply As Integer = GetWallPlyByFid(fno, fid)
        If wallply = -1 Then Exit Sub
        Dim HAngle As Double '水平角度
        Dim PubWid As Integer
        PubWid = pubInfo(1) '平开宽度
        Dim HT1_3d, T2_3d, T3_3d, T4_3d As Double
        Dim pwid As Integer
        wallply = wallply / 2
        HT1_3d = pubInfo(2) '含框高度
        pwid = pubInfo(2) + pubInfo(4) '墙厚
        '计算长度对应的水平角度
        HAngle = ComponentMath.GetArcAngleByLength(Arc.Radius, PubWid)
        '' 3d的水平角度  
        T2_3d = (pubInfo(0) - pubInfo(1)) / 2 / pubInfo(1) * HAngle '3d的正梃水平角度的一半
        ' The offset is taken from field 6 rather than field 3.
        T3_3d = ((pubInfo(0) - pubInfo(1)) / 2 + pubInfo(6)) / pubInfo(1) * HAngle '3d的正梃水平角度的一半 +偏移
        T4_3d = (pubInfo(0) - pubInfo(1)) / 2 / pubInfo(1) * HAngle '3d的正梃水平角度的一半 

        Dim TowArcps(1) As PointDouble, T2 As Double
        '  获取圆弧的两个端点
        ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, TowArcps)
        T2 = ComponentMath.GetTowLinesAngle(TowArcps(0), pt, Arc.OriginPt) '2d两线夹角
        Angle = Arc.EndAngle - Arc.StartAngle
        '判断点与两端距离 
        lineangle = ComponentMath.GetLineAngle(pt, Arc.OriginPt)
        ReDim ps(13)
        If T2 > Angle / 2 Then '反向
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - wallply, lineangle - HAngle, lineangle, TowArcps)
            ps(0) = TowArcps(0)
            ps(1) = TowArcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, lineangle - HAngle, lineangle, TowArcps)
            ps(2) = TowArcps(0)
            ps(3) = TowArcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply, lineangle - HAngle, lineangle, TowArcps)
            ps(4) = TowArcps(0)
            ps(5) = TowArcps(1)
            '扇区起始角度 扇区结束角度=正梃水平角度 
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply, lineangle - HAngle - T2_3d, lineangle + T2_3d, TowArcps)
            ps(6) = TowArcps(0)
            ps(7) = TowArcps(1)
            '扇区起始角度  扇区结束角度=正梃水平角度+锁邦步进=正梃水平角度+L *MIN/MAX(人车)宽度）
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply + pwid, lineangle - HAngle - T4_3d, lineangle + T4_3d, TowArcps) 'pwid 墙线外延
            ps(8) = TowArcps(0)
            ps(9) = TowArcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply, lineangle - HAngle - T3_3d, lineangle + T3_3d, TowArcps)
            ps(10) = TowArcps(0)
            ps(11) = TowArcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply + pwid + 100, lineangle - HAngle - T4_3d, lineangle + T4_3d, TowArcps) 'pwid 墙线外延
            ps(12) = TowArcps(0)
            ' Pair 12,13 ends the reverse layout, 100 units beyond pair 8,9 at the same angles.
            ps(13) = TowArcps(1)
        Else
            ' Forward case, mirroring the reverse one, with HAngle added to each end angle.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - wallply, lineangle, lineangle + HAngle, TowArcps)
            ps(0) = TowArcps(0)
            ps(1) = TowArcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, lineangle, lineangle + HAngle, TowArcps)
            ps(2) = TowArcps(0)
            ps(3) = TowArcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply, lineangle, lineangle + HAngle, TowArcps)
            ps(4) = TowArcps(0)
            ps(5) = TowArcps(1)
            '扇区起始角度 扇区结束角度=正梃水平角度 
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply, lineangle - T2_3d, lineangle + T2_3d + HAngle, TowArcps)
            ps(6) = TowArcps(0)
            ps(7) = TowArcps(1)
            '扇区起始角度  扇区结束角度=正梃水平角度+锁邦步进=正梃水平角度+L *MIN/MAX(人车)宽度）
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply + pwid, lineangle - T4_3d, lineangle + T4_3d + HAngle, TowArcps) 'pwid 墙线外延
            ps(8) = TowArcps(0)
            ps(9) = TowArcps(1)
            ' Outer-face pair widened by T3_3d, matching ps(10)/ps(11) in the reverse case.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply, lineangle - T3_3d, lineangle + T3_3d + HAngle, TowArcps)
            ps(10) = TowArcps(0)
            ps(11) = TowArcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply + pwid + 100, lineangle - T4_3d, lineangle + T4_3d + HAngle, TowArcps) 'pwid 墙线外延
            ps(12) = TowArcps(0)
            ps(13) = TowArcps(1)
        End If
    End Sub


    ''' <summary>
    ''' Returns placement to its first stage. It drops the locked line or arc, zeroes the placement
    ''' count, and restricts picking to wall lines.
    ''' </summary>
    Public Sub SetInitState()
        LockLine = Nothing
        LockArc = Nothing
        SetpCount = 0 '控制放置次数 1--第一次  2---第二次 
        ' Holds four layer numbers, each mapped from a WallClass layer through GetRealCNO. SetTool
        ' receives them so only those wall layers can be picked.
        ReDim CNOArry(3)
        CNOArry(0) = GetRealCNO(WallClass.QCNO)
        CNOArry(1) = GetRealCNO(WallClass.QCNO1)
        CNOArry(2) = GetRealCNO(WallClass.QCNO2)
        CNOArry(3) = GetRealCNO(WallClass.QFCNO)
        CadObj.SetTool(ToolInfo.Wall, CNOArry, True)
        ' The prompt asks the user to select a wall line. It is shown both as a tip and on the
        ' status bar.
        CadObj.SetTipInfo(TipType.NormalTip, "请选择墙线", "")
        CadObj.SetStatusTip("请选择墙线")
        CadObj.SetCursor(CursorType.QPick)
        ' Clears trace points left from an earlier placement.
        CadObj.ResetTracePS()
    End Sub
    
End Class
