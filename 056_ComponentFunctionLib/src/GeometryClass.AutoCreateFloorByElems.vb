' Builds floors, cut floors and foundation slabs in a Revit document from element edge curves. It
' first redraws those curves in millimetres into a GraphicsBlockDataClass drawing, then lets
' CloseClassNew find the closed regions they enclose. The three floor routines extend each Line or
' Arc with GeometryMath.ExtendCurve and may tag it with its host id and a width. They then call
' SetData and GetAllClose, find the outer regions with GetOutfid or GetOutfid_New, and pass each
' region to a board-creation helper. AutoCreateBaseFloor draws the curves unextended, adds
' foundation edges and level-matched location curves, asks for the maximal closed areas and places
' each one through ApendCreateMTJ1. Where a routine takes a crs list, only non-empty
' CheckResult.FailReason values are appended, and an empty region set shows a message box and
' stops.
Imports System.IO
Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib
Imports RevitGeometryLib
Imports RevitMepPuClass
Imports RevitLibIxreVik
Imports FuncIxreVik
Imports CXSolidClass
Imports RevitCXConversionLib
Imports RevitMtr.EpsMat
Imports ElevationLib

Partial Public Class GeometryClass
    ''' <summary>
    ''' 自动布置楼板 -无洞口 -可支持固定避让
    ''' </summary>
    ''' <param name="doc">项目文档</param>
    ''' <param name="OnLevel">楼板放置标高</param>
    ''' <param name="ClassNames">所有需识别的构件的集族名</param>
    ''' <param name="type">楼板放置的类型</param>
    ''' <param name="CurveDatas">（实体的边缘）线的数据集合</param>
    ''' <param name="bCover">闭合图形范围是否覆盖实体</param>
    Public Shared Sub AutoCreateFloorByElems(app As Autodesk.Revit.UI.UIApplication, doc As Document, OnLevel As Level, ClassNames() As String, type As ElementType, CurveDatas As List(Of CustomCurveData), bCover As Boolean, RuleInt As Integer, Offset As Double, Optional ByRef crs As List(Of CheckResult) = Nothing)
        Dim CADAppPath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\Data\Default\"
        ' CadObj is cancelled on both ways out of this method: the early exit when no region
        ' closes and the Finally block after the region loop.
        Dim CadObj As New CadLib.CadCore
        Dim RealFno As Integer = CadObj.GetRealFno(1, 99)
        Dim bdc As New GraphicsBlockDataClass

        ' Only Line and Arc curves are drawn; any other curve type in CurveDatas is skipped
        ' without notice, so it can never help close a region.
        For Each cd In CurveDatas
            If TypeOf cd.Curve Is Autodesk.Revit.DB.Line Then
                Dim LineOut As Autodesk.Revit.DB.Curve
                ' Each line is extended before drawing so that segments stopping short of a
                ' neighbour still meet. Revit feet become millimetres by the factor 304.8, so X =
                ' 10 ft gives 3048 mm. Only X and Y are kept, which flattens every curve onto
                ' plan.
                LineOut = GeometryMath.ExtendCurve(cd.Curve, m_AutoFloor_RangeValue, 2, -9999)
                Dim startpoint As New PointDouble(LineOut.GetEndPoint(0).X * 304.8, LineOut.GetEndPoint(0).Y * 304.8)
                Dim endpoint As New PointDouble(LineOut.GetEndPoint(1).X * 304.8, LineOut.GetEndPoint(1).Y * 304.8)
                ' RuleInt -1 and 1 tag the line with its host element and width; any other value
                ' draws a line with tag 0 and width 0, which carries no link back to a wall or
                ' beam.
                If RuleInt = -1 OrElse RuleInt = 1 Then
                    ' The host id must resolve to an element in doc, because its runtime type and
                    ' Category are read directly to choose the width source.
                    Dim cateElem = doc.GetElement(cd.HostElemId)
                    Dim b As Double = 0
                    ' Width comes from Wall.Width for walls and from the type parameter named b
                    ' for structural framing. Any other host, or framing without that parameter,
                    ' keeps b = 0. A wall whose Width is about 0.656 ft gives b ≈ 200 mm.
                    If cateElem.GetType() Is GetType(Wall) Then
                        b = CType(cateElem, Wall).Width * 304.8
                    ElseIf (cateElem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming) Then
                        If (RevitVersionClass.GetElemParameter(doc.GetElement(cateElem.GetTypeId()), "b")) IsNot Nothing Then
                            b = RevitVersionClass.GetElemParameter(doc.GetElement(cateElem.GetTypeId()), "b").AsDouble * 304.8
                        End If
                    End If
                    ' The tag is the host element id multiplied by ten, so id 4521 becomes 45210;
                    ' it is paired with the width b in millimetres.
                    bdc.DrawLine(startpoint, endpoint, cd.HostElemId.IntegerValue * 10, b)
                Else
                    bdc.DrawLine(startpoint, endpoint, 0, 0)
                End If
            ElseIf TypeOf cd.Curve Is Autodesk.Revit.DB.Arc Then
                Dim ArcOut As Autodesk.Revit.DB.Curve
                ArcOut = GeometryMath.ExtendCurve(cd.Curve, m_AutoFloor_RangeValue, 2, -9999)
                ' This implicit narrowing to Arc relies on ExtendCurve returning an Arc for an Arc
                ' input; any other curve type would raise InvalidCastException here.
                Dim arc2 As Autodesk.Revit.DB.Arc = ArcOut
                Dim centerpoint As New PointDouble(arc2.Center.X * 304.8, arc2.Center.Y * 304.8)
                ' The angle pair starts at 0 and 90 and is handed to TransAngle together with the
                ' arc, and DrawArc then reads the pair as it stands after that call.
                Dim arcAngle As Double() = New Double() {0, 90}
                TransformGraphy.TransAngle(arc2, arcAngle(0), arcAngle(1))
                ' Same tagging rule as for lines: host id times ten and width b when RuleInt is -1
                ' or 1, otherwise 0 and 0.
                If RuleInt = -1 OrElse RuleInt = 1 Then
                    Dim cateElem = doc.GetElement(cd.HostElemId)
                    Dim b As Double = 0
                    If cateElem.GetType() Is GetType(Wall) Then
                        b = CType(cateElem, Wall).Width * 304.8
                    ElseIf (cateElem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming) Then
                        If (RevitVersionClass.GetElemParameter(doc.GetElement(cateElem.GetTypeId()), "b")) IsNot Nothing Then
                            b = RevitVersionClass.GetElemParameter(doc.GetElement(cateElem.GetTypeId()), "b").AsDouble * 304.8
                        End If
                    End If
                    bdc.DrawArc(centerpoint, arc2.Radius * 304.8, arcAngle(0), arcAngle(1), cd.HostElemId.IntegerValue * 10, b)
                Else
                    bdc.DrawArc(centerpoint, arc2.Radius * 304.8, arcAngle(0), arcAngle(1), 0, 0)
                End If
            End If

        Next
        Dim cls As New CloseClassNew
        Dim Allclose() As Collection = Nothing
        ' SetData must run before GetAllClose, since it loads the key list and block dictionary
        ' that the region search reads; Allclose comes back as an array of Collection, one per
        ' closed region.
        cls.SetData(bdc.Tkeylist, bdc.BlockInfoDic)
        cls.GetAllClose(Allclose)
        '重要过程的代码，不可注释
        Dim Outfids() As Integer = Nothing '最外围闭合区域在数组里面的位置
        GetOutfid(Allclose, Outfids)

        ' A missing or empty region array means the centre lines never closed, so the user is
        ' told, the CAD object is cancelled and no floor is created.
        If Allclose Is Nothing OrElse Allclose.Count = 0 Then
            MsgBox("由梁和墙的中心线未形成一个闭合区间,请核查模型进行调整后重新布置！", vbOKOnly, "提示")
            CadObj.Cancel()
            Exit Sub
        End If

        Try
        For i As Integer = 0 To Allclose.Length - 1
            ' A fresh CheckResult per region keeps one region's failure reason from carrying over
            ' into the next.
            Dim crs1 As New CheckResult
            crs1.FunctionName = "布置楼板"
            ' RuleInt -1 sends each region to CreateOutMidBoard1, which receives the CAD object
            ' and the CloseClassNew instance. Other values use CreateOutMidBoard, which receives
            ' the drawing bdc instead. Both are given the same Outfids array for every region.
            If RuleInt = -1 Then
                CreateOutMidBoard1(app, doc, CadObj, cls, Allclose(i), Outfids, type, OnLevel, 1, True, Offset, bCover, False, crs1)
            Else
                CreateOutMidBoard(app, doc, bdc, Allclose(i), Outfids, type, OnLevel, 1, Offset, bCover, False, crs1)
            End If
            ' VB treats Nothing as equal to "", so this passes only for a non-empty reason. crs
            ' defaults to Nothing, and the result is then not kept.
            If (crs IsNot Nothing AndAlso crs1.FailReason <> Nothing AndAlso crs1.FailReason <> "") Then
                crs.Add(crs1)
            End If

        Next
        ' This runs whether or not a board call throws.
        Finally
        CadObj.Cancel()
        End Try


    End Sub
    ''' <summary>
    ''' 自动布置楼板 -无洞口 -有偏移量，可满足多样化
    ''' </summary>
    Public Shared Sub AutoCreateFloorByElems_New(app As Autodesk.Revit.UI.UIApplication, doc As Document, OnLevel As Level, ClassNames() As String, type As ElementType, CurveDatas As List(Of CustomCurveData), bCover As Boolean, RuleInt As Integer, offset As Integer, Optional ByRef crs As List(Of CheckResult) = Nothing)
        ' Unlike AutoCreateFloorByElems this version makes no local CadCore; the cancel at the end
        ' goes through GraphicsMathLib.PubModule.CadObj.
        Dim bdc As New GraphicsBlockDataClass

        ' The drawing loop follows the same rules as in AutoCreateFloorByElems: extend, convert
        ' feet to millimetres, and tag with host id times ten and width only for RuleInt -1 or 1.
        For Each cd In CurveDatas
            If TypeOf cd.Curve Is Autodesk.Revit.DB.Line Then
                Dim LineOut As Autodesk.Revit.DB.Curve
                LineOut = GeometryMath.ExtendCurve(cd.Curve, m_AutoFloor_RangeValue, 2, -9999)
                Dim startpoint As New PointDouble(LineOut.GetEndPoint(0).X * 304.8, LineOut.GetEndPoint(0).Y * 304.8)
                Dim endpoint As New PointDouble(LineOut.GetEndPoint(1).X * 304.8, LineOut.GetEndPoint(1).Y * 304.8)
                If RuleInt = -1 OrElse RuleInt = 1 Then
                    Dim cateElem = doc.GetElement(cd.HostElemId)
                    Dim b As Double = 0
                    If cateElem.GetType() Is GetType(Wall) Then
                        b = CType(cateElem, Wall).Width * 304.8
                    ElseIf (cateElem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming) Then
                        If (RevitVersionClass.GetElemParameter(doc.GetElement(cateElem.GetTypeId()), "b")) IsNot Nothing Then
                            b = RevitVersionClass.GetElemParameter(doc.GetElement(cateElem.GetTypeId()), "b").AsDouble * 304.8
                        End If
                    End If
                    bdc.DrawLine(startpoint, endpoint, cd.HostElemId.IntegerValue * 10, b)
                Else
                    bdc.DrawLine(startpoint, endpoint, 0, 0)
                End If
            ElseIf TypeOf cd.Curve Is Autodesk.Revit.DB.Arc Then
                Dim ArcOut As Autodesk.Revit.DB.Curve
                ArcOut = GeometryMath.ExtendCurve(cd.Curve, m_AutoFloor_RangeValue, 2, -9999)
                Dim arc2 As Autodesk.Revit.DB.Arc = ArcOut
                Dim centerpoint As New PointDouble(arc2.Center.X * 304.8, arc2.Center.Y * 304.8)
                Dim arcAngle As Double() = New Double() {0, 90}
                TransformGraphy.TransAngle(arc2, arcAngle(0), arcAngle(1))
                If RuleInt = -1 OrElse RuleInt = 1 Then
                    Dim cateElem = doc.GetElement(cd.HostElemId)
                    Dim b As Double = 0
                    If cateElem.GetType() Is GetType(Wall) Then
                        b = CType(cateElem, Wall).Width * 304.8
                    ElseIf (cateElem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming) Then
                        If (RevitVersionClass.GetElemParameter(doc.GetElement(cateElem.GetTypeId()), "b")) IsNot Nothing Then
                            b = RevitVersionClass.GetElemParameter(doc.GetElement(cateElem.GetTypeId()), "b").AsDouble * 304.8
                        End If
                    End If
                    bdc.DrawArc(centerpoint, arc2.Radius * 304.8, arcAngle(0), arcAngle(1), cd.HostElemId.IntegerValue * 10, b)
                Else
                    bdc.DrawArc(centerpoint, arc2.Radius * 304.8, arcAngle(0), arcAngle(1), 0, 0)
                End If
            End If

        Next
        Dim cls As New CloseClassNew
        Dim Allclose() As Collection = Nothing
        cls.SetData(bdc.Tkeylist, bdc.BlockInfoDic)
        cls.GetAllClose(Allclose)
        '重要过程的代码，不可注释
        Dim Outfids() As Integer = Nothing '最外围闭合区域在数组里面的位置
        ' Outer regions are located with GetOutfid_New rather than GetOutfid, and the resulting
        ' Outfids is shared by every board call below.
        GetOutfid_New(Allclose, Outfids)


        If Allclose Is Nothing OrElse Allclose.Count = 0 Then
            ' ClassNames.Contains on the array matches whole entries, so the wall wording appears
            ' only when an entry equals 墙族 exactly. This early exit returns before the PubModule
            ' cancel at the end of the method.
            If ClassNames.Contains("墙族") = True Then
                MsgBox("由梁和墙的中心线未形成一个闭合区间，请核查模型进行调整后重新布置。", vbOKOnly, "提示")
            Else
                MsgBox("由梁中心线未形成一个闭合区间，请核查模型进行调整后重新布置。", vbOKOnly, "提示")
            End If
            Exit Sub
        End If

        For i As Integer = 0 To Allclose.Length - 1
            ' Each region is wrapped on its own. An exception in one is added to crs when a list
            ' was passed, and the loop moves to the next region.
            Try
                Dim crs1 As New CheckResult
                crs1.FunctionName = "布置楼板"
                ' RuleInt -1 selects CreateOutMidBoard1_New with cls, and other values select
                ' CreateOutMidBoard_New with bdc; the Integer offset is passed through unchanged.
                If RuleInt = -1 Then
                    CreateOutMidBoard1_New(app, doc, cls, Allclose(i), Outfids, type, OnLevel, 1, True, offset, bCover, False, crs1)
                Else
                    CreateOutMidBoard_New(app, doc, bdc, Allclose(i), Outfids, type, OnLevel, 1, offset, bCover, False, crs1)
                End If
                If (crs IsNot Nothing AndAlso crs1.FailReason <> Nothing AndAlso crs1.FailReason <> "") Then
                    crs.Add(crs1)
                End If
            Catch ex As Exception
                ' An exception message is stored as its own CheckResult, and only when the caller
                ' supplied a list; with no list the failure leaves no record.
                If crs IsNot Nothing Then
                    Dim crsEx As New CheckResult
                    crsEx.FunctionName = "布置楼板"
                    crsEx.FailReason = ex.Message
                    crs.Add(crsEx)
                End If
            End Try
        Next
        ' Because each region has its own Try, an exception in any region still lets the loop
        ' finish and reach this cancel.
        GraphicsMathLib.PubModule.CadObj.Cancel()

    End Sub
    ''' <summary>
    ''' 自动裁剪楼板
    ''' </summary>
    Public Shared Function AutoCutFloorByElems(app As Autodesk.Revit.UI.UIApplication, doc As Document, OnLevel As Level, type As ElementType,
                                               CurveDatas As List(Of CustomCurveData), RuleInt As Integer, Z As Double, oCurveArrArr As CurveArrArray) As List(Of Element)
        Dim CADAppPath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\Data\Default\"
        ' CadObj is cancelled on both exits: the return when too few regions close and the Finally
        ' block below.
        Dim CadObj As New CadLib.CadCore
        Dim RealFno As Integer = CadObj.GetRealFno(1, 99)
        Dim bdc As New GraphicsBlockDataClass

        ' Curves are drawn with the same extension, unit conversion and RuleInt tagging as in
        ' AutoCreateFloorByElems.
        For Each cd In CurveDatas
            If TypeOf cd.Curve Is Autodesk.Revit.DB.Line Then
                Dim LineOut As Autodesk.Revit.DB.Curve
                LineOut = GeometryMath.ExtendCurve(cd.Curve, m_AutoFloor_RangeValue, 2, -9999)
                Dim startpoint As New PointDouble(LineOut.GetEndPoint(0).X * 304.8, LineOut.GetEndPoint(0).Y * 304.8)
                Dim endpoint As New PointDouble(LineOut.GetEndPoint(1).X * 304.8, LineOut.GetEndPoint(1).Y * 304.8)
                If RuleInt = -1 OrElse RuleInt = 1 Then
                    Dim cateElem = doc.GetElement(cd.HostElemId)
                    Dim b As Double = 0
                    If cateElem.GetType() Is GetType(Wall) Then
                        b = CType(cateElem, Wall).Width * 304.8
                    ElseIf (cateElem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming) Then
                        If (RevitVersionClass.GetElemParameter(doc.GetElement(cateElem.GetTypeId()), "b")) IsNot Nothing Then
                            b = RevitVersionClass.GetElemParameter(doc.GetElement(cateElem.GetTypeId()), "b").AsDouble * 304.8
                        End If
                    End If
                    bdc.DrawLine(startpoint, endpoint, cd.HostElemId.IntegerValue * 10, b)
                Else
                    bdc.DrawLine(startpoint, endpoint, 0, 0)
                End If
            ElseIf TypeOf cd.Curve Is Autodesk.Revit.DB.Arc Then
                Dim ArcOut As Autodesk.Revit.DB.Curve
                ArcOut = GeometryMath.ExtendCurve(cd.Curve, m_AutoFloor_RangeValue, 2, -9999)
                Dim arc2 As Autodesk.Revit.DB.Arc = ArcOut
                Dim centerpoint As New PointDouble(arc2.Center.X * 304.8, arc2.Center.Y * 304.8)
                Dim arcAngle As Double() = New Double() {0, 90}
                TransformGraphy.TransAngle(arc2, arcAngle(0), arcAngle(1))
                If RuleInt = -1 OrElse RuleInt = 1 Then
                    Dim cateElem = doc.GetElement(cd.HostElemId)
                    Dim b As Double = 0
                    If cateElem.GetType() Is GetType(Wall) Then
                        b = CType(cateElem, Wall).Width * 304.8
                    ElseIf (cateElem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming) Then
                        If (RevitVersionClass.GetElemParameter(doc.GetElement(cateElem.GetTypeId()), "b")) IsNot Nothing Then
                            b = RevitVersionClass.GetElemParameter(doc.GetElement(cateElem.GetTypeId()), "b").AsDouble * 304.8
                        End If
                    End If
                    bdc.DrawArc(centerpoint, arc2.Radius * 304.8, arcAngle(0), arcAngle(1), cd.HostElemId.IntegerValue * 10, b)
                Else
                    bdc.DrawArc(centerpoint, arc2.Radius * 304.8, arcAngle(0), arcAngle(1), 0, 0)
                End If
            End If

        Next
        Dim cls As New CloseClassNew
        Dim Allclose() As Collection = Nothing
        cls.SetData(bdc.Tkeylist, bdc.BlockInfoDic)
        cls.GetAllClose(Allclose)
        '重要过程的代码，不可注释
        Dim Outfids() As Integer = Nothing '最外围闭合区域在数组里面的位置
        GetOutfid(Allclose, Outfids)

        Dim oElems As New List(Of Element)
        ' Unlike the placement routines, a single region also counts as failure here: if
        ' GetAllClose returns exactly one region, the message is shown and an empty list is
        ' returned.
        If Allclose Is Nothing OrElse Allclose.Count = 0 OrElse Allclose.Count = 1 Then
            MsgBox("由梁和墙的中心线未形成一个闭合区间,请核查模型进行调整后重新布置！", vbOKOnly, "提示")
            CadObj.Cancel()
            Return oElems
        End If

        Try
        For i As Integer = 0 To Allclose.Length - 1
            Dim crs1 As New CheckResult
            crs1.FunctionName = "布置楼板"

            ' CreateOutMidBoardByCut receives the elevation Z and the caller's CurveArrArray. A
            ' Nothing result is skipped, so the list holds only created floors and can be shorter
            ' than Allclose.
            Dim floor = CreateOutMidBoardByCut(app, doc, CadObj, cls, Allclose(i), Outfids, type, OnLevel, Z, oCurveArrArr)
            If floor IsNot Nothing Then
                oElems.Add(floor)
            End If
        Next
        Finally
        CadObj.Cancel()
        End Try

        ' Floors are returned in region order; an empty list means either that too few regions
        ' closed or that no region produced a floor.
        Return oElems
    End Function

    Public Shared Sub AutoCreateBaseFloor(doc As Document, ClassNames() As String, type As ElementType, deleB As Boolean, Z As Double, CD As List(Of CustomCurveData), le As Level, Optional OutEx As Integer = 0, Optional ByRef crs As List(Of CheckResult) = Nothing)
        ' The slab level is the first entry from GetFloorLevels, which the messages below describe
        ' as the lowest level in the floor settings. The level le is used only to look up
        ' foundation elements.
        Dim bLevel = RevitFloorClass.GetFloorLevels(doc)(0)
        Dim CadObj As New CadLib.CadCore

        '获取边缘线数据
        Dim bdc As New GraphicsBlockDataClass
        Dim curveDatas As List(Of CustomCurveData) = CD

        ' An empty curve list ends the routine before any drawing. The message is picked by the
        ' first matching entry: beam family first, then isolated foundation, then walls only.
        If (curveDatas.Count = 0) Then
            If ClassNames.Contains("梁族") = True Then
                MsgBox("未找到标高在楼层设置中最底层标高的基础梁和独立基础，请核查模型和楼层设置后重新布置。", vbOKOnly, "提示")
            ElseIf ClassNames.Contains("独立基础(桩承台)") = True Then
                MsgBox("未找到底部标高在楼层设置中最底层标高的墙体和标高在最底层的独立基础，请核查模型和楼层设置后重新布置。", vbOKOnly, "提示")
            Else
                MsgBox("未找到底部标高在楼层设置中最底层标高的墙体，请核查模型和楼层设置后重新布置。", vbOKOnly, "提示")
            End If
            CadObj.Cancel()
            Exit Sub
        End If
        ' Unlike the floor routines, these curves are not extended, and each is always tagged with
        ' host id times ten and its width because this routine has no RuleInt switch.
        For Each curveData In curveDatas
            If TypeOf curveData.Curve Is Autodesk.Revit.DB.Line Then
                Dim line As Autodesk.Revit.DB.Line = curveData.Curve
                Dim startpoint As New PointDouble(line.GetEndPoint(0).X * 304.8, line.GetEndPoint(0).Y * 304.8)
                Dim endpoint As New PointDouble(line.GetEndPoint(1).X * 304.8, line.GetEndPoint(1).Y * 304.8)

                Dim cateElem = doc.GetElement(curveData.HostElemId)
                Dim b As Double = 0
                If cateElem.GetType() Is GetType(Wall) Then
                    b = CType(cateElem, Wall).Width * 304.8
                ElseIf (cateElem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming) Then
                    If (RevitVersionClass.GetElemParameter(doc.GetElement(cateElem.GetTypeId()), "b")) IsNot Nothing Then
                        b = RevitVersionClass.GetElemParameter(doc.GetElement(cateElem.GetTypeId()), "b").AsDouble * 304.8
                    End If
                End If
                bdc.DrawLine(startpoint, endpoint, curveData.HostElemId.IntegerValue * 10, b)
            ElseIf TypeOf curveData.Curve Is Autodesk.Revit.DB.Arc Then
                Dim arc2 As Autodesk.Revit.DB.Arc = curveData.Curve
                Dim centerpoint As New PointDouble(arc2.Center.X * 304.8, arc2.Center.Y * 304.8)
                Dim arcAngle As Double() = New Double() {0, 90}
                TransformGraphy.TransAngle(arc2, arcAngle(0), arcAngle(1))
                Dim cateElem = doc.GetElement(curveData.HostElemId)
                Dim b As Double = 0
                If cateElem.GetType() Is GetType(Wall) Then
                    b = CType(cateElem, Wall).Width * 304.8
                ElseIf (cateElem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming) Then
                    If (RevitVersionClass.GetElemParameter(doc.GetElement(cateElem.GetTypeId()), "b")) IsNot Nothing Then
                        b = RevitVersionClass.GetElemParameter(doc.GetElement(cateElem.GetTypeId()), "b").AsDouble * 304.8
                    End If
                End If
                bdc.DrawArc(centerpoint, arc2.Radius * 304.8, arcAngle(0), arcAngle(1), curveData.HostElemId.IntegerValue * 10, b)
            End If

        Next
        ' For isolated foundations, the edges of each element that GetElementListByLevel returns
        ' for le are drawn too. They are tagged with the plain element id rather than id times
        ' ten, and no width is passed.
        If ClassNames.Contains("独立基础(桩承台)") = True Then
            Dim objs = GetElementClass.GetElementListByLevel(5, le.Id)
            If objs IsNot Nothing AndAlso objs.Count > 0 Then
                For Each elem As Element In objs

                    For Each e As Edge In GetPmEdgeArrFromInstance(doc, doc.Application, elem, 1)
                        If TypeOf e.AsCurve Is Autodesk.Revit.DB.Line Then
                            Dim pt1 As New PointDouble(e.AsCurve.GetEndPoint(0).X * 304.8, e.AsCurve.GetEndPoint(0).Y * 304.8)
                            Dim pt2 As New PointDouble(e.AsCurve.GetEndPoint(1).X * 304.8, e.AsCurve.GetEndPoint(1).Y * 304.8)
                            bdc.DrawLine(pt1, pt2, elem.Id.IntegerValue)
                        ElseIf TypeOf e.AsCurve Is Autodesk.Revit.DB.Arc Then
                            Dim arc As Autodesk.Revit.DB.Arc = e.AsCurve
                            Dim pt1 As New PointDouble(arc.Center.X * 304.8, arc.Center.Y * 304.8)
                            Dim arcAngle As Double() = New Double() {0, 90}
                            TransformGraphy.TransAngle(arc, arcAngle(0), arcAngle(1))
                            bdc.DrawArc(pt1, arc.Radius * 304.8, arcAngle(0), arcAngle(1), elem.Id.IntegerValue)
                        End If
                    Next
                Next

            End If

        End If


        ' Elements of this category are drawn only when their LevelId equals the slab level
        ' bLevel. Each must have a LocationCurve, since the CType cast throws InvalidCastException
        ' for any other Location.
        Dim objs1 = New FilteredElementCollector(doc).OfCategory(CType(-2000066, BuiltInCategory)).ToElements()
        If objs1 IsNot Nothing AndAlso objs1.Count > 0 Then
            For Each de As Element In objs1
                If de.LevelId.IntegerValue = bLevel.Id.IntegerValue Then
                    Dim curve1 As Autodesk.Revit.DB.Curve = CType(de.Location, LocationCurve).Curve
                    If TypeOf curve1 Is Autodesk.Revit.DB.Line Then
                        Dim line As Autodesk.Revit.DB.Line = curve1
                        Dim startpoint As New PointDouble(line.GetEndPoint(0).X * 304.8, line.GetEndPoint(0).Y * 304.8)
                        Dim endpoint As New PointDouble(line.GetEndPoint(1).X * 304.8, line.GetEndPoint(1).Y * 304.8)
                        bdc.DrawLine(startpoint, endpoint, de.Id.IntegerValue)
                    ElseIf TypeOf curve1 Is Autodesk.Revit.DB.Arc Then
                        Dim arc2 As Autodesk.Revit.DB.Arc = curve1
                        Dim centerpoint As New PointDouble(arc2.Center.X * 304.8, arc2.Center.Y * 304.8)
                        Dim arcAngle As Double() = New Double() {0, 90}
                        TransformGraphy.TransAngle(arc2, arcAngle(0), arcAngle(1))

                        bdc.DrawArc(centerpoint, arc2.Radius * 304.8, arcAngle(0), arcAngle(1), de.Id.IntegerValue)
                    End If
                End If
            Next
        End If

        Dim cls As New CloseClassNew
        Dim Allclose() As Collection = Nothing
        Dim outcollection() As Collection = Nothing
        cls.SetData(bdc.Tkeylist, bdc.BlockInfoDic)
        ' GetMaxCloseArea fills Allclose, whose regions are converted and placed below, and also
        ' fills outcollection.
        cls.GetMaxCloseArea(Allclose, outcollection)

        ' No region ends the routine, with the message again chosen by beam family first, then
        ' isolated foundation, then walls.
        If Allclose Is Nothing OrElse Allclose.Length = 0 Then
            If ClassNames.Contains("梁族") = True Then
                MsgBox("由基础梁中心线和独立基础外边线未形成闭合区间，请核查模型后重新布置。", vbOKOnly, "提示")
            ElseIf ClassNames.Contains("独立基础(桩承台)") = True Then
                MsgBox("由墙中心线和独立基础外边线未形成闭合区间，请核查模型后重新布置。", vbOKOnly, "提示")
            Else
                MsgBox("由墙中心线未形成闭合区间，请核查模型后重新布置。", vbOKOnly, "提示")
            End If
            CadObj.Cancel()
            Exit Sub
        End If


        ' Each region is passed to TransformIntOutClose as both input and output, with False and
        ' OutEx. The AllIndexs collection it fills then replaces Allclose(i), so ApendCreateMTJ1
        ' only ever sees the transformed form, or Nothing if AllIndexs was left unset.
        For i = 0 To Allclose.Length - 1
            Dim AllIndexs As Collection = Nothing
            cls.TransformIntOutClose(Allclose(i), Allclose(i), AllIndexs, False, OutEx)
            Allclose(i) = AllIndexs
        Next

        Dim SuccessNum As Integer = 0 '布置成功个数
        Dim failNum As Integer = 0 '布置失败个数
        ' Each region is placed on bLevel at elevation Z through ApendCreateMTJ1 with deleB passed
        ' through; a True result counts as a success and False as a failure.
        For i = 0 To Allclose.Length - 1
            Dim pm As New CheckResult
            pm.FunctionName = "布置底板"
            If ApendCreateMTJ1(doc, CadObj, Allclose(i), type, bLevel, Z, deleB, pm) Then
                SuccessNum = SuccessNum + 1
            Else
                failNum = failNum + 1
            End If
            ' A region's failure reason is kept only when it is non-empty and the caller passed a
            ' crs list.
            If (crs IsNot Nothing AndAlso pm.FailReason <> Nothing AndAlso pm.FailReason <> "") Then
                crs.Add(pm)
            End If
        Next

        ' The completion dialog appears only if at least one slab was placed, so three successes
        ' and one failure show 3; the failure count is not shown.
        If (SuccessNum <> 0) Then
            Autodesk.Revit.UI.TaskDialog.Show("布置完成", "已布置筏板基础 " & SuccessNum.ToString & " 个。")
        End If

        cls = Nothing
        ' The early exits above cancel CadObj themselves, so each normal exit from this routine
        ' cancels it once.
        CadObj.Cancel()
    End Sub

End Class
