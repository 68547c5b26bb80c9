' Computes, for a wall element and a bay window on it, a length-weighted total from up to three
' horizontal bands of the window: the main body, an optional strip above it, and a band below its
' insertion point. Each function reads the window type's parameters in feet and converts them to
' millimetres. Each band becomes a graphics block through test1. IsCross checks the band's height
' range against the ids passed through GetWallAbsoluteUDHeight, and when it reports a crossing,
' the block is overlaid on CurGraphy and each overlap piece's length times the returned factor is
' added. GetSubBayWindowsArea2 and GetSubBayWindowsArea3 have the same steps;
' GetSubBayWindowsArea4 reads 第三窗条偏移量 instead of 第二窗条偏移量 for the strip offset.
Imports Autodesk.Revit.DB
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib.OverlayClass
Imports RevitLib.RevitVersionClass

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

#Region "Other"
    ''' <summary>
    ''' Returns the sum over the three bands. A band adds nothing when IsCross is false or the
    ''' overlay gives no pieces, so a window whose bands meet nothing on the wall returns 0.
    ''' </summary>
    Private Function GetSubBayWindowsArea2(ByVal elem As Element, ByVal bayWindow As FamilyInstance) As Double
        Dim fArea As Double = 0.0#
        Dim nTypeGJID As Integer = 0
        Dim nMojuGJID As Integer = 0

        ' nTypeGJID and nMojuGJID start at 0 and go through GetWallAbsoluteUDHeight before any
        ' band is tested, because every IsCross call below compares heights against them.
        GetWallAbsoluteUDHeight(PubModule.m_doc, elem, nTypeGJID, nMojuGJID)
        ' The location point's Z elevation, in feet, is the datum for all three bands, and the
        ' whole LocationPoint is passed to test1 for each band outline.
        Dim pBayLoc As LocationPoint = bayWindow.Location
        Dim bayHeight As Double = 0.0#
        Dim bayWidth As Double = 0.0#
        Dim bayweight As Double = 0.0#
        Dim bayBottom As Double = 0.0#
        Dim bayTop As Double = 0.0#
        Dim bHasRivet As Boolean = False

        Dim para As Parameter
        ' Every value is read from the window's type element, not the instance, and a parameter
        ' missing from the type leaves its variable at 0.
        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "宽度")
        If para IsNot Nothing Then
            ' Revit lengths are in feet; 304.8 gives millimetres, and CInt rounds to the nearest
            ' whole number with ties to even, e.g. 3.9 ft is 1188.72 mm, stored as 1189.
            bayWidth = CInt(para.AsDouble * 304.8#)
        End If

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "高度")
        If para IsNot Nothing Then
            bayHeight = CInt(para.AsDouble * 304.8#)
        End If

        Dim bayDeep As Double = 0.0#
        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "深度")
        If para IsNot Nothing Then
            bayDeep = CInt(para.AsDouble * 304.8#)
        End If

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "附加窗条")
        If para IsNot Nothing Then
            ' bayweight is the height of the upper strip in section 2, measured upward from the
            ' main band's top.
            bayweight = CInt(para.AsDouble * 304.8#)
        End If

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "底高度")
        If para IsNot Nothing Then
            ' bayBottom is how far the lower band in section 3 reaches below the insertion
            ' elevation.
            bayBottom = CInt(para.AsDouble * 304.8#)
        End If

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "附加窗条宽度")

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "为读数创建积分点")
        If para IsNot Nothing Then
            ' Any non-zero integer turns the upper strip on; when the parameter is absent or 0,
            ' only the main and lower bands are measured.
            bHasRivet = para.AsInteger <> 0
        End If

        Dim bayHeightTop As Double = 0.0#
        Dim bayHeightBottom As Double = 0.0#
        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "插入点的底高度")
        If para IsNot Nothing Then
            bayHeightBottom = CInt(para.AsDouble * 304.8#)
        End If

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "插入点的顶高度")
        If para IsNot Nothing Then
            bayHeightTop = CInt(para.AsDouble * 304.8#)
        End If

        ' Both insertion heights must be set for the offset to count: if either is 0, both are
        ' zeroed and bayTop falls back to the plain height. Example: bottom 600, top 2100 and
        ' height 1500 give bayTop 2100; with top 0 it becomes 1500.
        If bayHeightTop = 0 Or bayHeightBottom = 0 Then
            bayHeightTop = 0
            bayHeightBottom = 0
        End If
        bayTop = bayHeightBottom + bayHeight

        '0.据实例计算墙宽，慎用
        Dim wallWidth As Double = 0.0
        ' wallWidth stays 0 when the window has no host or the host is not a Wall; unlike the type
        ' values, it is not rounded to whole millimetres.
        Dim elemt As Element = bayWindow.Host
        If Not IsNothing(elemt) Then
            If TypeOf elemt Is Wall Then
                wallWidth = DirectCast(elemt, Wall).Width * 304.8
            End If
        End If

        Dim rivetWidth1 As Double = 0.0
        Dim Depth7 As Double = 0.0
        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "第二窗条偏移量")
        If para IsNot Nothing Then
            ' Depth7 and rivetWidth1 go through CDbl, so they keep fractional millimetres. They
            ' are the offsets test1 receives for the strip and for the lower band.
            Depth7 = CDbl(para.AsDouble * 304.8)
        End If
        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "偏移量")
        If para IsNot Nothing Then
            rivetWidth1 = CDbl(para.AsDouble * 304.8)
        End If

        ' From here on, heights are absolute millimetres: the bottom is the insertion elevation
        ' and the top adds bayTop. Example: Z of 10 ft gives 3048, and bayTop 1500 makes the top
        ' 4548.
        Dim bayBashiBootm As Double = pBayLoc.Point.Z * 304.8
        Dim bayBashitop As Double = bayBashiBootm + bayTop

        '1. 转化为墙的上边数据
        Dim tmpGjGra1 As CadLib.GraphicsBlock
        ' The main band passes zero for both offsets, so its outline depends only on the location,
        ' the window width and the wall width.
        tmpGjGra1 = test1(pBayLoc, bayWidth, wallWidth, 0, 0)
        Dim fMianjiL1 As Double = 0.0
        ' IsCross takes the upper edge first and the lower edge second; the value it leaves in
        ' fMianjiL1 multiplies every overlap length of this band.
        If (IsCross(nTypeGJID, nMojuGJID, bayBashitop, bayBashiBootm, fMianjiL1)) Then
            Dim resTmp As CadLib.GraphicsBlock() = Nothing
            ' resTmp starts as Nothing and is checked before the loop, so an overlay that leaves
            ' it unset adds nothing to fArea.
            GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, tmpGjGra1, resTmp)
            If Not resTmp Is Nothing Then
                For Each item In resTmp
                    Dim dpL As Double = item.CalcLen
                    ' Each overlap piece adds its length times the band factor. Example: pieces of
                    ' 800 and 400 with factor 2.1 add 1200 × 2.1 = 2520.
                    fArea += dpL * fMianjiL1
                Next
            End If
        End If
        '2. 窗条
        If bHasRivet Then
            Dim bayBashioutput As Double = bayBashitop '上面窗条的下端
            ' The strip runs from the main band's top up by bayweight; with bayweight 0, its lower
            ' and upper edges coincide.
            Dim bayBashioutput2 As Double = bayBashitop + bayweight
            Dim tmpGjGra3 As CadLib.GraphicsBlock
            tmpGjGra3 = test1(pBayLoc, bayWidth, wallWidth, Depth7, Depth7)
            Dim fMianjiL3 As Double = 0.0
            ' The argument order matches the main band: upper edge bayBashioutput2 first, then
            ' lower edge bayBashioutput.
            If (IsCross(nTypeGJID, nMojuGJID, bayBashioutput2, bayBashioutput, fMianjiL3)) Then
                Dim resTmp5 As CadLib.GraphicsBlock() = Nothing
                GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, tmpGjGra3, resTmp5)
                If Not resTmp5 Is Nothing Then
                    For Each item In resTmp5
                        Dim dpL As Double = item.CalcLen
                        fArea += dpL * fMianjiL3
                    Next
                End If
            End If
        End If

        ' The lower band spans from Z minus bayBottom up to Z. Example: Z 3048 and bayBottom 900
        ' give 2148 to 3048.
        Dim bayBashioutputbottom As Double = bayBashiBootm - bayBottom  '底高度
        Dim bayBashioutputtop As Double = bayBashiBootm

        '3.竖梃
        Dim tmpGjGra4 As CadLib.GraphicsBlock
        ' Both offset arguments are rivetWidth1, the type's 偏移量 value, so this band's outline can
        ' differ from the main band's only through that value.
        tmpGjGra4 = test1(pBayLoc, bayWidth, wallWidth, rivetWidth1, rivetWidth1)
        Dim fMianjiL4 As Double = 0.0
        If (IsCross(nTypeGJID, nMojuGJID, bayBashioutputtop, bayBashioutputbottom, fMianjiL4)) Then
            Dim resTmp1 As CadLib.GraphicsBlock() = Nothing
            GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, tmpGjGra4, resTmp1)
            If Not resTmp1 Is Nothing Then
                For Each item In resTmp1
                    Dim dpL As Double = item.CalcLen
                    fArea += dpL * fMianjiL4
                Next
            End If
        End If
        ' All band totals accumulate in one fArea, each weighted by its own factor from IsCross,
        ' so the result mixes the per-band factors.
        Return fArea
    End Function

    ''' <summary>
    ''' Reads the same parameters and follows the same three-band steps as GetSubBayWindowsArea2,
    ''' including the 第二窗条偏移量 strip offset, so under the same document and CurGraphy state both give
    ''' the same total.
    ''' </summary>
    Private Function GetSubBayWindowsArea3(ByVal elem As Element, ByVal bayWindow As FamilyInstance) As Double
        Dim fArea As Double = 0.0#
        Dim nTypeGJID As Integer = 0
        Dim nMojuGJID As Integer = 0

        ' As in the other variants, this call comes first because every IsCross check below uses
        ' the two ids.
        GetWallAbsoluteUDHeight(PubModule.m_doc, elem, nTypeGJID, nMojuGJID)
        Dim pBayLoc As LocationPoint = bayWindow.Location
        Dim bayHeight As Double = 0.0#
        Dim bayWidth As Double = 0.0#
        Dim bayweight As Double = 0.0#
        Dim bayBottom As Double = 0.0#
        Dim bayTop As Double = 0.0#
        Dim bHasRivet As Boolean = False

        Dim para As Parameter
        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "宽度")
        If para IsNot Nothing Then
            bayWidth = CInt(para.AsDouble * 304.8#)
        End If

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "高度")
        If para IsNot Nothing Then
            bayHeight = CInt(para.AsDouble * 304.8#)
        End If

        Dim bayDeep As Double = 0.0#
        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "深度")
        If para IsNot Nothing Then
            bayDeep = CInt(para.AsDouble * 304.8#)
        End If

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "附加窗条")
        If para IsNot Nothing Then
            bayweight = CInt(para.AsDouble * 304.8#)
        End If

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "底高度")
        If para IsNot Nothing Then
            bayBottom = CInt(para.AsDouble * 304.8#)
        End If

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "附加窗条宽度")

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "为读数创建积分点")
        If para IsNot Nothing Then
            bHasRivet = para.AsInteger <> 0
        End If

        Dim bayHeightTop As Double = 0.0#
        Dim bayHeightBottom As Double = 0.0#
        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "插入点的底高度")
        If para IsNot Nothing Then
            bayHeightBottom = CInt(para.AsDouble * 304.8#)
        End If

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "插入点的顶高度")
        If para IsNot Nothing Then
            bayHeightTop = CInt(para.AsDouble * 304.8#)
        End If

        ' When either insertion height is missing, zeroing both keeps bayTop equal to bayHeight.
        If bayHeightTop = 0 Or bayHeightBottom = 0 Then
            bayHeightTop = 0
            bayHeightBottom = 0
        End If
        bayTop = bayHeightBottom + bayHeight

        '0.据实例计算墙宽，慎用
        Dim wallWidth As Double = 0.0
        Dim elemt As Element = bayWindow.Host
        If Not IsNothing(elemt) Then
            If TypeOf elemt Is Wall Then
                ' Wall.Width is in feet; e.g. 0.656 ft becomes about 200 mm.
                wallWidth = DirectCast(elemt, Wall).Width * 304.8
            End If
        End If

        Dim rivetWidth1 As Double = 0.0
        Dim Depth7 As Double = 0.0
        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "第二窗条偏移量")
        If para IsNot Nothing Then
            Depth7 = CDbl(para.AsDouble * 304.8)
        End If
        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "偏移量")
        If para IsNot Nothing Then
            rivetWidth1 = CDbl(para.AsDouble * 304.8)
        End If

        Dim bayBashiBootm As Double = pBayLoc.Point.Z * 304.8
        ' bayBashitop is also the lower edge of the optional strip, so the main band and the strip
        ' share an edge with no gap between them.
        Dim bayBashitop As Double = bayBashiBootm + bayTop

        '1. 转化为墙的上边数据
        Dim tmpGjGra1 As CadLib.GraphicsBlock
        tmpGjGra1 = test1(pBayLoc, bayWidth, wallWidth, 0, 0)
        Dim fMianjiL1 As Double = 0.0
        If (IsCross(nTypeGJID, nMojuGJID, bayBashitop, bayBashiBootm, fMianjiL1)) Then
            Dim resTmp As CadLib.GraphicsBlock() = Nothing
            GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, tmpGjGra1, resTmp)
            If Not resTmp Is Nothing Then
                For Each item In resTmp
                    Dim dpL As Double = item.CalcLen
                    fArea += dpL * fMianjiL1
                Next
            End If
        End If
        '2. 窗条
        If bHasRivet Then
            Dim bayBashioutput As Double = bayBashitop '上面窗条的下端
            Dim bayBashioutput2 As Double = bayBashitop + bayweight
            Dim tmpGjGra3 As CadLib.GraphicsBlock
            ' This whole strip step is skipped when bHasRivet is False, leaving fArea with only
            ' the main and lower contributions.
            tmpGjGra3 = test1(pBayLoc, bayWidth, wallWidth, Depth7, Depth7)
            Dim fMianjiL3 As Double = 0.0
            If (IsCross(nTypeGJID, nMojuGJID, bayBashioutput2, bayBashioutput, fMianjiL3)) Then
                Dim resTmp5 As CadLib.GraphicsBlock() = Nothing
                GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, tmpGjGra3, resTmp5)
                If Not resTmp5 Is Nothing Then
                    For Each item In resTmp5
                        Dim dpL As Double = item.CalcLen
                        fArea += dpL * fMianjiL3
                    Next
                End If
            End If
        End If

        ' The lower band uses the type's 底高度, not the insertion heights, so it does not depend on
        ' bayTop.
        Dim bayBashioutputbottom As Double = bayBashiBootm - bayBottom  '底高度
        Dim bayBashioutputtop As Double = bayBashiBootm

        '3.竖梃
        Dim tmpGjGra4 As CadLib.GraphicsBlock
        tmpGjGra4 = test1(pBayLoc, bayWidth, wallWidth, rivetWidth1, rivetWidth1)
        Dim fMianjiL4 As Double = 0.0
        ' The argument order matches the other bands: upper edge, which is the insertion
        ' elevation, then lower edge.
        If (IsCross(nTypeGJID, nMojuGJID, bayBashioutputtop, bayBashioutputbottom, fMianjiL4)) Then
            Dim resTmp1 As CadLib.GraphicsBlock() = Nothing
            GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, tmpGjGra4, resTmp1)
            If Not resTmp1 Is Nothing Then
                For Each item In resTmp1
                    Dim dpL As Double = item.CalcLen
                    fArea += dpL * fMianjiL4
                Next
            End If
        End If
        ' The returned value is the sum of every band that IsCross accepted, or 0 if none was
        ' accepted.
        Return fArea
    End Function

    ''' <summary>
    ''' Same steps as GetSubBayWindowsArea2, except that the strip offset Depth7 comes from 第三窗条偏移量,
    ''' so only the strip band's outline can differ.
    ''' </summary>
    Private Function GetSubBayWindowsArea4(ByVal elem As Element, ByVal bayWindow As FamilyInstance) As Double
        Dim fArea As Double = 0.0#
        Dim nTypeGJID As Integer = 0
        Dim nMojuGJID As Integer = 0

        ' The wall ids again have to come before the band checks that use them.
        GetWallAbsoluteUDHeight(PubModule.m_doc, elem, nTypeGJID, nMojuGJID)
        Dim pBayLoc As LocationPoint = bayWindow.Location
        Dim bayHeight As Double = 0.0#
        Dim bayWidth As Double = 0.0#
        Dim bayweight As Double = 0.0#
        Dim bayBottom As Double = 0.0#
        Dim bayTop As Double = 0.0#
        Dim bHasRivet As Boolean = False

        Dim para As Parameter
        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "宽度")
        If para IsNot Nothing Then
            bayWidth = CInt(para.AsDouble * 304.8#)
        End If

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "高度")
        If para IsNot Nothing Then
            bayHeight = CInt(para.AsDouble * 304.8#)
        End If

        Dim bayDeep As Double = 0.0#
        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "深度")
        If para IsNot Nothing Then
            bayDeep = CInt(para.AsDouble * 304.8#)
        End If

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "附加窗条")
        If para IsNot Nothing Then
            bayweight = CInt(para.AsDouble * 304.8#)
        End If

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "底高度")
        If para IsNot Nothing Then
            bayBottom = CInt(para.AsDouble * 304.8#)
        End If

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "附加窗条宽度")

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "为读数创建积分点")
        If para IsNot Nothing Then
            bHasRivet = para.AsInteger <> 0
        End If

        Dim bayHeightTop As Double = 0.0#
        Dim bayHeightBottom As Double = 0.0#
        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "插入点的底高度")
        If para IsNot Nothing Then
            bayHeightBottom = CInt(para.AsDouble * 304.8#)
        End If

        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "插入点的顶高度")
        If para IsNot Nothing Then
            bayHeightTop = CInt(para.AsDouble * 304.8#)
        End If

        If bayHeightTop = 0 Or bayHeightBottom = 0 Then
            bayHeightTop = 0
            bayHeightBottom = 0
        End If
        bayTop = bayHeightBottom + bayHeight

        '0.据实例计算墙宽，慎用
        Dim wallWidth As Double = 0.0
        Dim elemt As Element = bayWindow.Host
        If Not IsNothing(elemt) Then
            If TypeOf elemt Is Wall Then
                wallWidth = DirectCast(elemt, Wall).Width * 304.8
            End If
        End If

        Dim rivetWidth1 As Double = 0.0
        Dim Depth7 As Double = 0.0
        ' If the type lacks this parameter, Depth7 stays 0 and the strip is built with the same
        ' test1 arguments as the main band, differing only in its height range.
        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "第三窗条偏移量")
        If para IsNot Nothing Then
            Depth7 = CDbl(para.AsDouble * 304.8)
        End If
        para = GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "偏移量")
        If para IsNot Nothing Then
            rivetWidth1 = CDbl(para.AsDouble * 304.8)
        End If

        Dim bayBashiBootm As Double = pBayLoc.Point.Z * 304.8
        ' The main band is anchored at the insertion elevation exactly as in the other variants,
        ' so their main and lower band contributions match for the same inputs.
        Dim bayBashitop As Double = bayBashiBootm + bayTop

        '1. 转化为墙的上边数据
        Dim tmpGjGra1 As CadLib.GraphicsBlock
        tmpGjGra1 = test1(pBayLoc, bayWidth, wallWidth, 0, 0)
        Dim fMianjiL1 As Double = 0.0
        If (IsCross(nTypeGJID, nMojuGJID, bayBashitop, bayBashiBootm, fMianjiL1)) Then
            Dim resTmp As CadLib.GraphicsBlock() = Nothing
            GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, tmpGjGra1, resTmp)
            If Not resTmp Is Nothing Then
                For Each item In resTmp
                    Dim dpL As Double = item.CalcLen
                    fArea += dpL * fMianjiL1
                Next
            End If
        End If
        '2. 窗条
        If bHasRivet Then
            Dim bayBashioutput As Double = bayBashitop '上面窗条的下端
            Dim bayBashioutput2 As Double = bayBashitop + bayweight
            Dim tmpGjGra3 As CadLib.GraphicsBlock
            ' Depth7 here carries the 第三窗条偏移量 value into both offset arguments of the strip
            ' outline.
            tmpGjGra3 = test1(pBayLoc, bayWidth, wallWidth, Depth7, Depth7)
            Dim fMianjiL3 As Double = 0.0
            If (IsCross(nTypeGJID, nMojuGJID, bayBashioutput2, bayBashioutput, fMianjiL3)) Then
                Dim resTmp5 As CadLib.GraphicsBlock() = Nothing
                GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, tmpGjGra3, resTmp5)
                If Not resTmp5 Is Nothing Then
                    For Each item In resTmp5
                        Dim dpL As Double = item.CalcLen
                        fArea += dpL * fMianjiL3
                    Next
                End If
            End If
        End If

        ' The lower band is computed as in the other variants, from the type's 底高度 below the
        ' insertion point.
        Dim bayBashioutputbottom As Double = bayBashiBootm - bayBottom  '底高度
        Dim bayBashioutputtop As Double = bayBashiBootm

        '3.竖梃
        Dim tmpGjGra4 As CadLib.GraphicsBlock
        tmpGjGra4 = test1(pBayLoc, bayWidth, wallWidth, rivetWidth1, rivetWidth1)
        Dim fMianjiL4 As Double = 0.0
        ' With bayBottom 0, both edges equal the insertion elevation, and what this band adds
        ' depends on how IsCross treats a zero-height range.
        If (IsCross(nTypeGJID, nMojuGJID, bayBashioutputtop, bayBashioutputbottom, fMianjiL4)) Then
            Dim resTmp1 As CadLib.GraphicsBlock() = Nothing
            GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, tmpGjGra4, resTmp1)
            If Not resTmp1 Is Nothing Then
                For Each item In resTmp1
                    Dim dpL As Double = item.CalcLen
                    fArea += dpL * fMianjiL4
                Next
            End If
        End If
        ' The total combines the main band, the strip when enabled, and the lower band.
        Return fArea
    End Function
#End Region
End Class
