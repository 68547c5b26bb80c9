' Computes, for a wall element and a bay-window family instance, a sum of plan overlap lengths
' times vertical overlap heights between the window's footprint and the current outline held in
' CurGraphy. Each area function reads the window type's dimensions from Revit parameters, converts
' them from feet to whole millimetres, and splits the window into up to three elevation bands: one
' rising from the insertion point, an optional one above it when the type's include-hole parameter
' is nonzero, and one below the insertion point. For each band it builds a plan outline, with
' test2 (L-shape) in GetSubBayWindowsArea5 and test1 (rectangle) in GetSubBayWindowsArea6. It then
' asks IsCross whether the band meets the wall's elevation range and by how much, and multiplies
' each overlapping piece's length by that height. GetSubQQ separately narrows the elements in
' colQQ to those whose line graphics overlap CurGraphy.
Imports CPTCalc
Imports Autodesk.Revit.DB

Namespace Global.WeltaTec
Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Elements that GetSubQQ scans; each one whose component line graphics overlap CurGraphy is
    ''' copied into the caller's collection.
    ''' </summary>
    Private colQQ As Collection

    ''' <summary>
    ''' Returns the sum over three elevation bands of (overlap length with CurGraphy) × (height
    ''' reported by IsCross), using L-shaped footprints from test2. The bands are [windowZ, windowZ
    ''' + windowRStepLen], then optionally [that top, top + windowHStepLen], then [windowZ −
    ''' windowVStepLen, windowZ]. The result is 0 when no band crosses the wall's range or no
    ''' footprint overlaps.
    ''' </summary>
    Private Function GetSubBayWindowsArea5(elem As Element, bayWindow As FamilyInstance) As Double
        Dim sum As Double = 0.0
        Dim curElevZ As Integer = 0, curUDZ As Integer = 0

        ' curElevZ and curUDZ are filled here and passed unchanged to every IsCross call below to
        ' describe the wall's vertical range.
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, elem, curElevZ, curUDZ)

        Dim bayLP As Autodesk.Revit.DB.LocationPoint
        bayLP = bayWindow.Location
        ' Mirrored decides which side of the wall line test2 draws the L-shape's leg on.
        Dim mirror As Boolean = bayWindow.Mirrored

        '找出窗尺寸
        Dim windowSize As Double = 0.0
        Dim windowLeft As Double = 0.0
        Dim windowRight As Double = 0.0
        Dim windowUp As Double = 0.0
        Dim windowDown As Double = 0.0
        Dim topWidth As Double = 0.0
        Dim bottomWidth As Double = 0.0

        ' All of these dimensions come from the window's type element, not the instance; a missing
        ' parameter leaves its variable at 0.
        Dim paraWidth As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7310))
        Dim paraHeight As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7320))
        Dim para3 As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7330))
        Dim para4 As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7340))

        Dim ParaBottomSillHeight As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7080))
        Dim ParaTopth As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7116))
        Dim ParaBottomth As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7128))
        Dim paraHasTopth As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7166))
        Dim paraHasBottomth As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7176))

        Dim paraDBHoleWidth1 As Double = 0
        Dim paraDBHoleWidth1Param As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7350))
        If paraDBHoleWidth1Param IsNot Nothing Then
            ' Revit stores lengths in feet, so × 304.8 gives millimetres, and CInt rounds to a
            ' whole millimetre, e.g. 3.937 ft → 1199.9976 → 1200.
            paraDBHoleWidth1 = CInt(paraDBHoleWidth1Param.AsDouble() * 304.8)
        End If

        If paraWidth IsNot Nothing Then
            windowSize = CInt(paraWidth.AsDouble() * 304.8)
        End If

        If paraHeight IsNot Nothing Then
            windowLeft = CInt(paraHeight.AsDouble() * 304.8)
        End If

        If para3 IsNot Nothing Then
            windowRight = CInt(para3.AsDouble() * 304.8)
        End If

        If para4 IsNot Nothing Then
            windowUp = CInt(para4.AsDouble() * 304.8)
        End If

        If ParaBottomSillHeight IsNot Nothing Then
            windowDown = CInt(ParaBottomSillHeight.AsDouble() * 304.8)
        End If

        ' Each thickness is only read when its flag parameter is nonzero; otherwise it stays 0 and
        ' the height fallbacks further down apply.
        If paraHasTopth IsNot Nothing Then
            If paraHasTopth.AsInteger() <> 0 Then
                If ParaTopth IsNot Nothing Then
                    topWidth = CInt(ParaTopth.AsDouble() * 304.8)
                End If
            End If
        End If

        If paraHasBottomth IsNot Nothing Then
            If paraHasBottomth.AsInteger() <> 0 Then
                If ParaBottomth IsNot Nothing Then
                    bottomWidth = CInt(ParaBottomth.AsDouble() * 304.8)
                End If
            End If
        End If

        ' After these subtractions windowSize is the strip length passed to test2 as lenght1 and
        ' windowRight the leg length passed as lenght2, e.g. 1800 − 300 = 1500.
        windowSize -= windowUp
        windowRight -= windowLeft

        Dim windowHStepLen As Double = 0.0
        Dim windowVStepLen As Double = 0.0
        Dim windowRStepLen As Double = 0.0
        Dim isIncludeHole As Boolean = False

        Dim lenOfStep1 As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7096))
        Dim lenOfStep2 As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7106))
        Dim paraHasTanPai As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7280))
        Dim paraIsIncludeHole As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7156))

        If Not lenOfStep1 Is Nothing Then
            windowHStepLen = CInt(lenOfStep1.AsDouble() * 304.8)
        End If

        If Not lenOfStep2 Is Nothing Then
            windowVStepLen = CInt(lenOfStep2.AsDouble() * 304.8)
        End If

        Dim paraAddBarHeight As Double = 0.0
        Dim paraAddBarWidth As Double = 0.0
        Dim paraAddBarWidth1 As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7186))
        Dim paraAddBarHeight1 As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7196))

        If Not paraAddBarWidth1 Is Nothing Then
            paraAddBarWidth = CInt(paraAddBarWidth1.AsDouble() * 304.8)
        End If
        If Not paraAddBarHeight1 Is Nothing Then
            paraAddBarHeight = CInt(paraAddBarHeight1.AsDouble() * 304.8)
        End If
        ' Both extra-bar values must be nonzero to count; if either is 0 both are cleared, so
        ' windowRStepLen then equals windowDown alone.
        If paraAddBarHeight = 0 OrElse paraAddBarWidth = 0 Then
            paraAddBarHeight = 0
            paraAddBarWidth = 0
        End If

        ' Height of the lowest band above the window's insertion point.
        windowRStepLen = paraAddBarWidth + windowDown

        If paraIsIncludeHole IsNot Nothing Then
            isIncludeHole = (paraIsIncludeHole.AsInteger() <> 0)
        End If

        Dim wallThick As Double = 0
        Dim wallHeight As Double = 0
        ' Unlike the others, this parameter is read from the instance itself; its value becomes
        ' the L-shape's leg width (wallply2) in every test2 call.
        Dim para2020When402 As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(bayWindow, StringTable.GetString(7366))

        If para2020When402 IsNot Nothing Then
            wallHeight = para2020When402.AsDouble() * 304.8
        End If

        Dim hostWall As Element = bayWindow.Host
        If Not hostWall Is Nothing AndAlso TypeOf hostWall Is Wall Then
            ' The host wall's thickness in millimetres becomes the footprint's depth across the
            ' wall line; a host that is not a Wall leaves it 0.
            wallThick = DirectCast(hostWall, Wall).Width * 304.8
        End If

        Dim hightwindow1 As Double = 0
        Dim hightwindow As Double = 0
        Dim leftwindowheight As Double = 0
        Dim rightwindowheight As Double = 0
        Dim rightwindowheight1 As Double = 0

        Dim paraBayWindowHeight1 As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7374))
        Dim paraBayWindowHeight As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7206))
        If Not paraBayWindowHeight1 Is Nothing Then
            hightwindow1 = paraBayWindowHeight1.AsDouble() * 304.8
        End If
        If Not paraBayWindowHeight Is Nothing Then
            hightwindow = paraBayWindowHeight.AsDouble() * 304.8
        End If

        ' Each value falls back to a bay-window height parameter when its thickness is not
        ' positive, e.g. bottomWidth = 0 and hightwindow1 = 500 give realCalcHeight = 500. These
        ' values extend the middle and lower band footprints.
        Dim realCalcHeight As Double = CDbl(IIf(bottomWidth > 0, bottomWidth, hightwindow1))
        leftwindowheight = CDbl(IIf(bottomWidth > 0, bottomWidth, hightwindow))
        rightwindowheight = CDbl(IIf(topWidth > 0, topWidth, hightwindow1))
        rightwindowheight1 = CDbl(IIf(topWidth > 0, topWidth, hightwindow))

        ' Insertion point elevation in millimetres; wottom is the top of the first band.
        Dim windowZ As Double = bayLP.Point.Z * 304.8
        Dim wottom As Double = windowZ + windowRStepLen

        ' The first band's footprint uses the raw thicknesses, not the fallback heights.
        Dim graphy1 As CadLib.GraphicsBlock = test2(bayLP, mirror, windowSize, windowRight, paraDBHoleWidth1, wallThick, wallHeight, topWidth, bottomWidth)
        Dim crossFloorHeight As Double = 0

        ' IsCross receives the band's top, then its bottom elevation; when it returns True it has
        ' set crossFloorHeight, which multiplies every overlap length of this band.
        If IsCross(curElevZ, curUDZ, wottom, windowZ, crossFloorHeight) Then
            Dim costCrossGraphy() As CadLib.GraphicsBlock = Nothing
            ' GetOverObj1Graphy returns, in costCrossGraphy, the pieces of graphy1 that overlap
            ' CurGraphy; Nothing means no overlap and adds nothing.
            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, graphy1, _
                                         costCrossGraphy)
            If Not costCrossGraphy Is Nothing Then
                ' Each overlapping piece adds its length times the band's crossed height, so sum
                ' accumulates length × height.
                For Each cross1Graphy In costCrossGraphy
                    Dim len As Double = cross1Graphy.CalcLen()
                    sum += len * crossFloorHeight
                Next
            End If
        End If

        ' The middle band starts at wottom and rises by windowHStepLen; it is only counted when
        ' the include-hole parameter is nonzero.
        If isIncludeHole Then
            Dim wottom1 As Double = wottom
            Dim windowZ1 As Double = wottom + windowHStepLen
            Dim graphyofmiddle As CadLib.GraphicsBlock = test2(bayLP, mirror, windowSize, windowRight, paraDBHoleWidth1, wallThick, wallHeight, rightwindowheight1, leftwindowheight)
            Dim CrossFloor1 As Double = 0

            If IsCross(curElevZ, curUDZ, windowZ1, wottom1, CrossFloor1) Then
                Dim costCrossGraphy() As CadLib.GraphicsBlock = Nothing
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, graphyofmiddle, costCrossGraphy)
                If Not costCrossGraphy Is Nothing Then
                    For Each cross1Graphy In costCrossGraphy
                        Dim len As Double = cross1Graphy.CalcLen()
                        sum += len * CrossFloor1
                    Next
                End If
            End If
        End If

        ' The lower band hangs windowVStepLen below the insertion point, with windowZ as its top.
        Dim bottomHole As Double = windowZ - windowVStepLen

        Dim lastHeight As Double = windowZ
        ' The lower footprint takes its extensions from rightwindowheight and realCalcHeight, so
        ' either thickness or the hightwindow1 fallback applies.
        Dim graphy3 As CadLib.GraphicsBlock = test2(bayLP, mirror, windowSize, windowRight, paraDBHoleWidth1, wallThick, wallHeight, rightwindowheight, realCalcHeight)

        Dim crossBottom As Double = 0
        If IsCross(curElevZ, curUDZ, lastHeight, bottomHole, crossBottom) Then

            Dim costCrossGraphy3() As CadLib.GraphicsBlock = Nothing
            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, graphy3, costCrossGraphy3)
            If Not costCrossGraphy3 Is Nothing Then
                For Each cross3Graphy In costCrossGraphy3
                    Dim len As Double = cross3Graphy.CalcLen()
                    sum += len * crossBottom

                Next
            End If
        End If

        ' The three band contributions are simply added; overlapping bands are not deduplicated.
        Return sum
    End Function

    ''' <summary>
    ''' Computes the same three-band sum as GetSubBayWindowsArea5, but with straight rectangular
    ''' footprints from test1 and parameters read under different string IDs. The bands are
    ''' [windowZ, windowZ + stepHeight], then optionally [that top, top + windowUp], then [windowZ −
    ''' windowDown, windowZ].
    ''' </summary>
    Private Function GetSubBayWindowsArea6(elem As Element, bayWindow As FamilyInstance) As Double
        Dim sum As Double = 0.0
        Dim curElevZ As Integer = 0, curUDZ As Integer = 0

        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, elem, curElevZ, curUDZ)

        Dim bayLP As Autodesk.Revit.DB.LocationPoint
        bayLP = bayWindow.Location

        '找出窗尺寸
        Dim windowSize As Double = 0.0
        Dim windowLeft As Double = 0.0
        Dim windowRight As Double = 0.0
        Dim windowUp As Double = 0.0
        Dim windowDown As Double = 0.0
        Dim stepHeight As Double = 0.0
        Dim topWidth As Double = 0.0
        Dim bottomWidth As Double = 0.0
        Dim isHaveTopth As Boolean = False
        Dim isIncludeHole As Boolean = False

        ' A string ID can feed a different variable here than in GetSubBayWindowsArea5, e.g. 7080
        ' fills windowLeft here but windowDown there, so keep each method's mapping separate.
        Dim paraWidth As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7072))
        Dim paraHeight As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7080))
        Dim para3 As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7088))
        Dim para4 As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7096))

        Dim ParaBottomSillHeight As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7106))
        Dim ParaTopth As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7116))
        Dim ParaBottomth As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7128))
        Dim paraHasTanPai As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7280))
        Dim paraIsIncludeHole As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7156))
        Dim paraHasTopth As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7166))
        Dim paraHasBottomth As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7176))

        If paraWidth IsNot Nothing Then
            windowSize = CInt(paraWidth.AsDouble() * 304.8)
        End If

        If paraHeight IsNot Nothing Then
            windowLeft = CInt(paraHeight.AsDouble() * 304.8)
        End If

        If para3 IsNot Nothing Then
            windowRight = CInt(para3.AsDouble() * 304.8)
        End If

        If para4 IsNot Nothing Then
            windowUp = CInt(para4.AsDouble() * 304.8)
        End If

        If ParaBottomSillHeight IsNot Nothing Then
            windowDown = CInt(ParaBottomSillHeight.AsDouble() * 304.8)
        End If

        Dim windowHStepLen As Double = 0.0
        Dim windowVStepLen As Double = 0.0

        Dim lenOfStep1 As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7186))
        Dim lenOfStep2 As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7196))

        ' The first parameter fills the vertical step and the second the horizontal one.
        If Not lenOfStep1 Is Nothing Then
            windowVStepLen = CInt(lenOfStep1.AsDouble() * 304.8)
        End If
        If Not lenOfStep2 Is Nothing Then
            windowHStepLen = CInt(lenOfStep2.AsDouble() * 304.8)
        End If

        ' Both steps must be nonzero; if either is 0 both are cleared, so stepHeight then equals
        ' windowLeft alone.
        If windowHStepLen = 0 OrElse windowVStepLen = 0 Then
            windowHStepLen = 0
            windowVStepLen = 0
        End If

        ' Height of the lowest band above the insertion point, e.g. windowVStepLen 200 +
        ' windowLeft 600 = 800.
        stepHeight = windowVStepLen + windowLeft

        ' topWidth stays 0 unless the flag is nonzero and the thickness parameter exists;
        ' isHaveTopth also selects the middle and lower footprint extensions below.
        If paraHasTopth IsNot Nothing Then
            isHaveTopth = (paraHasTopth.AsInteger() <> 0)
            If isHaveTopth AndAlso ParaTopth IsNot Nothing Then
                topWidth = CInt(ParaTopth.AsDouble() * 304.8)
            End If
        End If

        ' AndAlso short-circuits, so AsInteger and AsDouble are never called on a missing
        ' parameter.
        If paraHasBottomth IsNot Nothing AndAlso paraHasBottomth.AsInteger() <> 0 AndAlso ParaBottomth IsNot Nothing Then
            bottomWidth = CInt(ParaBottomth.AsDouble() * 304.8)
        End If

        If paraIsIncludeHole IsNot Nothing Then
            isIncludeHole = (paraIsIncludeHole.AsInteger() <> 0)
        End If

        Dim wallThick As Double = 0
        Dim hostWall As Element = bayWindow.Host
        If Not hostWall Is Nothing AndAlso TypeOf hostWall Is Wall Then
            wallThick = DirectCast(hostWall, Wall).Width * 304.8
        End If

        Dim hightwindow As Double = 0
        Dim hightwindow1 As Double = 0

        Dim paraBayWindowHeight As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7206))
        If Not paraBayWindowHeight Is Nothing Then
            hightwindow = paraBayWindowHeight.AsDouble() * 304.8
        End If

        Dim paraBayWindowHeight1 As Autodesk.Revit.DB.Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId()), StringTable.GetString(7382))
        If Not paraBayWindowHeight1 Is Nothing Then
            hightwindow1 = paraBayWindowHeight1.AsDouble() * 304.8
        End If

        ' Insertion point elevation in millimetres; wottom is the top of the first band.
        Dim windowZ As Double = bayLP.Point.Z * 304.8
        Dim wottom As Double = windowZ + stepHeight
        ' The first band's rectangle is extended by topWidth on one end and bottomWidth on the
        ' other.
        Dim graphy1 As CadLib.GraphicsBlock = test1(bayLP, windowSize, wallThick, topWidth, bottomWidth)
        Dim crossFloorHeight As Double = 0

        If IsCross(curElevZ, curUDZ, wottom, windowZ, crossFloorHeight) Then
            Dim costCrossGraphy() As CadLib.GraphicsBlock = Nothing
            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, graphy1, _
                                         costCrossGraphy)
            If Not costCrossGraphy Is Nothing Then
                For Each cross1Graphy In costCrossGraphy
                    Dim len As Double = cross1Graphy.CalcLen()
                    sum += len * crossFloorHeight
                Next
            End If
        End If

        ' The middle band runs from wottom up by windowUp, and only when the include-hole
        ' parameter is nonzero.
        If isIncludeHole Then
            Dim bottomup As Double = wottom
            Dim topup As Double = wottom + windowUp
            ' The rectangle is extended on one end only: by topWidth when the flag is set,
            ' otherwise by hightwindow1. IIf evaluates both branches, which is harmless here
            ' because both are plain values.
            Dim graphyofmiddle As CadLib.GraphicsBlock = test1(bayLP, windowSize, wallThick, CDbl(IIf(Not isHaveTopth, hightwindow1, topWidth)), 0)
            Dim CrossFloor1 As Double = 0

            If IsCross(curElevZ, curUDZ, topup, bottomup, CrossFloor1) Then
                Dim costCrossGraphy() As CadLib.GraphicsBlock = Nothing
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, graphyofmiddle, costCrossGraphy)
                If Not costCrossGraphy Is Nothing Then
                    For Each cross1Graphy In costCrossGraphy
                        Dim len As Double = cross1Graphy.CalcLen()
                        sum += len * CrossFloor1
                    Next
                End If
            End If
        End If

        ' The lower band spans windowDown below the insertion point.
        Dim bottomHole As Double = windowZ - windowDown

        Dim lastHeight As Double = windowZ
        ' Same shape as the middle footprint, but falling back to hightwindow instead of
        ' hightwindow1.
        Dim graphy3 As CadLib.GraphicsBlock = test1(bayLP, windowSize, wallThick, CDbl(IIf(Not isHaveTopth, hightwindow, topWidth)), 0)

        Dim crossBottom As Double = 0

        If IsCross(curElevZ, curUDZ, lastHeight, bottomHole, crossBottom) Then

            Dim costCrossGraphy3() As CadLib.GraphicsBlock = Nothing
            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, graphy3, costCrossGraphy3)
            If Not costCrossGraphy3 Is Nothing Then
                For Each cross3Graphy In costCrossGraphy3
                    Dim len As Double = cross3Graphy.CalcLen()
                    sum += len * crossBottom

                Next
            End If
        End If

        ' The sum of the bands' length × height products, or 0 when nothing crosses.
        Return sum
    End Function

    ''' <summary>
    ''' Builds a closed five-point rectangle in plan: length lenght along local X centred on the
    ''' insertion point, extended by leftwidth at the negative end and rightwidth at the positive
    ''' end, with thickness wallply centred across it. E.g. point (0,0), lenght 1200, wallply 200,
    ''' leftwidth 100, rightwidth 0 give (−700,−100), (500,−100), (500,100), (−700,100) before
    ''' rotation.
    ''' </summary>
    Private Function test1(ByVal point As Autodesk.Revit.DB.LocationPoint, ByVal lenght As Double, _
                                    ByVal wallply As Double, ByVal leftwidth As Double, _
                                    ByVal rightwidth As Double) As CadLib.GraphicsBlock
        Dim p0 As New CadLib.PointDouble(point.Point.X * 304.8, point.Point.Y * 304.8)
        ' Location rotation is in radians; it is converted to degrees for RotatePoint, and each
        ' corner is turned about p0 so the outline follows the instance's orientation.
        Dim angle As Double = (point.Rotation / Math.PI) * 180
        Dim halfLen As Double = lenght / 2
        Dim halfWallPly As Double = wallply / 2

        Dim pts(4) As CadLib.PointDouble
        pts(0) = New CadLib.PointDouble(p0.X - (halfLen + leftwidth), p0.Y - halfWallPly)
        pts(1) = New CadLib.PointDouble(pts(0).X + (lenght + leftwidth + rightwidth), pts(0).Y)
        pts(2) = New CadLib.PointDouble(pts(1).X, pts(1).Y + wallply)
        pts(3) = New CadLib.PointDouble(pts(0).X, pts(2).Y)
        ' Repeating the first point closes the outline for ConstructGraphy.
        pts(4) = pts(0)

        For i As Integer = 0 To pts.Length - 1
            GraphicsMathLib.ComponentMath.RotatePoint(pts(i), angle, p0)
        Next
        ' ConstructGraphy turns the point list into the GraphicsBlock that the overlay routines
        ' compare with CurGraphy.
        Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(pts)

    End Function

    ''' <summary>
    ''' Builds a closed seven-point L-shaped outline: a strip of thickness wallply1 along local X,
    ''' plus a leg of width wallply2 running across it, toward +Y when mirrored and −Y otherwise.
    ''' rightwidth lengthens the strip and leftwidth lengthens the leg.
    ''' </summary>
    Private Function test2(ByVal point As Autodesk.Revit.DB.LocationPoint, _
                                   ByVal isMirrored As Boolean, _
                                   ByVal lenght1 As Double, ByVal lenght2 As Double, ByVal holelenght1 As Double, _
                                   ByVal wallply1 As Double, ByVal wallply2 As Double, _
                                   ByVal leftwidth As Double, ByVal rightwidth As Double)
        Dim p0 As New CadLib.PointDouble(point.Point.X * 304.8, point.Point.Y * 304.8)
        Dim angle As Double = (point.Rotation / Math.PI) * 180
        ' Computed as lenght1 minus half of holelenght1; it places the strip's far end relative to
        ' the point, e.g. lenght1 1000 and holelenght1 200 give 900.
        Dim halfLen1 As Double = (lenght1 - holelenght1 / 2)
        Dim halfWallPly1 As Double = wallply1 / 2

        Dim pts(6) As CadLib.PointDouble
        ' Mirroring flips every Y offset, so the strip starts on the +Y face and the leg runs
        ' toward +Y.
        If isMirrored Then
            pts(0) = New CadLib.PointDouble(p0.X + (halfLen1 + rightwidth), p0.Y + halfWallPly1)
            pts(1) = New CadLib.PointDouble(pts(0).X, pts(0).Y - wallply1)
            pts(2) = New CadLib.PointDouble(pts(1).X - (lenght1 + rightwidth), pts(1).Y)
            pts(3) = New CadLib.PointDouble(pts(2).X, pts(2).Y + (lenght2 + leftwidth))
            pts(4) = New CadLib.PointDouble(pts(3).X + wallply2, pts(3).Y)
            pts(5) = New CadLib.PointDouble(pts(4).X, pts(0).Y)
            pts(6) = pts(0)
        Else
            ' E.g. p0 (0,0), lenght1 1000, holelenght1 200, wallply1 200, lenght2 600, wallply2
            ' 100, both widths 0 give (900,−100), (900,100), (−100,100), (−100,−500), (0,−500),
            ' (0,−100), then back to the start.
            pts(0) = New CadLib.PointDouble(p0.X + (halfLen1 + rightwidth), p0.Y - halfWallPly1)
            pts(1) = New CadLib.PointDouble(pts(0).X, pts(0).Y + wallply1)
            pts(2) = New CadLib.PointDouble(pts(1).X - (lenght1 + rightwidth), pts(1).Y)
            pts(3) = New CadLib.PointDouble(pts(2).X, pts(2).Y - (lenght2 + leftwidth))
            pts(4) = New CadLib.PointDouble(pts(3).X + wallply2, pts(3).Y)
            pts(5) = New CadLib.PointDouble(pts(4).X, pts(0).Y)
            pts(6) = pts(0)
        End If
        ' Every vertex is rotated about the insertion point by the instance's rotation in degrees.
        For i As Integer = 0 To pts.Length - 1
            GraphicsMathLib.ComponentMath.RotatePoint(pts(i), angle, p0)
        Next
        Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(pts)

    End Function

    ''' <summary>
    ''' Replaces whatever colCrossQQ held with a new Collection of the colQQ elements whose
    ''' component line graphics overlap CurGraphy, in colQQ order.
    ''' </summary>
    Private Sub GetSubQQ(ByRef colCrossQQ As Collection)
        colCrossQQ = New Collection
        For Each e As Element In Me.colQQ
            ' Each element's line graphics are rebuilt from the document and application on every
            ' call.
            Dim graphy As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, e)
            If GraphicsMathLib.OverlayClass.IsOverLineGraphy(graphy, CurGraphy) Then
                colCrossQQ.Add(e)
            End If
        Next
    End Sub

    Private Sub GetSubTJX(ByRef colCrossTJX As Collection)
    End Sub

End Class
End Namespace
