' Measures Revit elements for elevation work: top and bottom heights, layer thicknesses, opening
' sizes, beam section sizes and reference level elevations. Every length is converted from Revit's
' internal feet to millimetres through MILLIMETERS. Many up/down height methods wrap
' UpDownHeightClass and store results per element id in the shared colComponentProper collection,
' so whichever of them first measures an element decides what the others return for it. Class
' names, outlines and girder sizes follow the same check, compute and store pattern with their own
' shared collections, some of which the caller must create first. Sizes come from Graphics2D and
' TransformGraphy outlines, from solid vertices gathered by GetMaxMinZValue, or from bounding
' boxes as a fallback, and some methods read the shared app, IsbpOffset and BasePtMinZ fields, so
' callers set those before use.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports CadLib
Imports Graphics2DLib
Imports GraphicsMathLib
Imports RevitCXConversionLib
Imports RevitLib
Imports RevitGeometryLib
Public Class MemoryProperDataClass
    Public Shared CurType As String
    Public Shared ProperData As Collection
    Public Shared doc As Document
    ''' <summary>
    ''' GetPoleAbsoluteUDHeight, GetBoardAbsoluteUDHeight and GetGirderWidthHeight read this field
    ''' instead of taking a parameter, so it must be assigned before they are called.
    ''' </summary>
    Public Shared app As Application
    Public Shared IsSingleCalc As Boolean = False
    ''' <summary>
    ''' Millimetres per foot. Revit reports lengths in feet, so every length here is multiplied by
    ''' this value, e.g. 10 ft × 304.8 = 3048 mm.
    ''' </summary>
    Public Const MILLIMETERS As Double = 304.8
    ''' <summary>
    ''' Cache from element id (string key) to ComponentAttribute, shared by all cached up/down
    ''' methods below. It is recreated lazily when Nothing, and entries remain until other code
    ''' replaces it.
    ''' </summary>
    Public Shared colComponentProper As New Collection
    Public Shared colComponentSolid As Collection
    Public Shared colComponentSolids As Collection
    ''' <summary>
    ''' Cache for GetComponentClassName, keyed only by element id and created on first use.
    ''' </summary>
    Public Shared colComponnetType As Collection
    ''' <summary>
    ''' Cache for GetComponentAreaGraphy. Nothing here creates it, so results are stored only after
    ''' other code assigns it.
    ''' </summary>
    Public Shared colComponentAreaGraphy As Collection
    ''' <summary>
    ''' Cache for GetComponentLineGraphy, used without a Nothing check, so it must be assigned
    ''' before that method runs.
    ''' </summary>
    Public Shared colComponentLineGraphy As Collection
    Public Shared colDecorateWallAreaGraphy As Collection
    Public Shared colGirderExtensionAreaGraphy As Collection
    Public Shared colWallExtensionLineGraphy As Collection
    Public Shared colGirderExtensionLineGraphy As Collection
    Public Shared colGirderCrossWallExtensionAreaGraphy As Collection
    ''' <summary>
    ''' Cache for GetGirderWidthHeight, which also uses it without a Nothing check.
    ''' </summary>
    Public Shared colGirderWidthHeight As Collection
    Public Shared colTFSolid As Collection
    ''' <summary>
    ''' IsbpOffset and BasePtMinZ are only forwarded to UpDownHeightClass.GetMCDRealUDHeight;
    ''' nothing in this class sets them.
    ''' </summary>
    Public Shared IsbpOffset As Boolean
    Public Shared BasePtMinZ As Double
    Public Structure ComponentClass
        Dim className As String
    End Structure
    Public Structure ComponentAreaGraphy
        Dim areaGraphy As GraphicsBlock
        Dim IsExist As Boolean
    End Structure
    Public Structure ComponentLineGraphy
        Dim lineGraphy As GraphicsBlock
    End Structure
    Public Structure GirderWidthHeight
        Dim width As Double
        Dim height As Double
    End Structure
    ''' <summary>
    ''' Cached top and bottom heights. Both fields are Integer, so a value stored here comes back as
    ''' a whole number even after callers round to five places; for example 1234.56 is read back as
    ''' 1235.
    ''' </summary>
    Public Structure ComponentAttribute
        Dim upHeight As Integer
        Dim downHeight As Integer
    End Structure
    ''' <summary>
    ''' Returns the element's top and bottom from colComponentProper when present, otherwise
    ''' computes them with UpDownHeightClass.GetComponentElevation and stores them. On the computing
    ''' call the caller keeps the unrounded values, while later calls get the stored whole numbers.
    ''' </summary>
    Public Shared Sub GetComponentElevation(doc As Document, elem As Element, ByRef upheight As Double, ByRef downHeight As Double)
        If colComponentProper Is Nothing Then
            colComponentProper = New Collection
        End If
        ' Contains and Add take a string key, so the integer id is converted implicitly and
        ' matches the CStr key that Item uses.
        If colComponentProper.Contains(elem.Id.IntegerValue) Then
            Dim comp As ComponentAttribute = colComponentProper.Item(CStr(elem.Id.IntegerValue))
            upheight = comp.upHeight
            downHeight = comp.downHeight
            Exit Sub
        Else
            Call UpDownHeightClass.GetComponentElevation(doc, elem, upheight, downHeight)
            Dim comp As New ComponentAttribute
            comp.upHeight = Math.Round(upheight, 5, MidpointRounding.AwayFromZero)
            comp.downHeight = Math.Round(downHeight, 5, MidpointRounding.AwayFromZero)
            colComponentProper.Add(comp, elem.Id.IntegerValue)
        End If
    End Sub
    ''' <summary>
    ''' Goes through the cached GetComponentElevation, and the absolute difference makes the order
    ''' irrelevant: up 3000 and down 0 give 3000, as does the reverse.
    ''' </summary>
    Public Shared Sub GetComponentHeight(doc As Document, elem As Element, ByRef height As Double)
        Dim upHeight As Double = 0
        Dim downHeight As Double = 0
        Call GetComponentElevation(doc, elem, upHeight, downHeight)
        height = Math.Abs(upHeight - downHeight)
    End Sub
    ''' <summary>
    ''' Same cache pattern as GetComponentElevation, computing with the shared app field.
    ''' </summary>
    Public Shared Sub GetPoleAbsoluteUDHeight(doc As Document, elem As Element, ByRef upHeight As Double, ByRef downHeight As Double)
        If colComponentProper Is Nothing Then
            colComponentProper = New Collection
        End If
        If colComponentProper.Contains(elem.Id.IntegerValue) Then
            Dim comp As ComponentAttribute = colComponentProper.Item(CStr(elem.Id.IntegerValue))
            upHeight = comp.upHeight
            downHeight = comp.downHeight
            Exit Sub
        Else
            Call UpDownHeightClass.GetPoleAbsoluteUDHeight(doc, app, elem, upHeight, downHeight)
            Dim comp As New ComponentAttribute
            comp.upHeight = Math.Round(upHeight, 5, MidpointRounding.AwayFromZero)
            comp.downHeight = Math.Round(downHeight, 5, MidpointRounding.AwayFromZero)
            colComponentProper.Add(comp, elem.Id.IntegerValue)
        End If
    End Sub
    ''' <summary>
    ''' Same cache pattern for walls; a wall already measured by any other cached method returns
    ''' that entry here.
    ''' </summary>
    Public Shared Sub GetWallAbsoluteUDHeight(doc As Document, elem As Element, ByRef upHeight As Double, ByRef downHeight As Double)
        If colComponentProper Is Nothing Then
            colComponentProper = New Collection
        End If
        If colComponentProper.Contains(elem.Id.IntegerValue) Then
            Dim comp As ComponentAttribute = colComponentProper.Item(CStr(elem.Id.IntegerValue))
            upHeight = comp.upHeight
            downHeight = comp.downHeight
            Exit Sub
        Else
            Call UpDownHeightClass.GetWallAbsoluteUDHeight(doc, elem, upHeight, downHeight)
            Dim comp As New ComponentAttribute
            comp.upHeight = Math.Round(upHeight, 5, MidpointRounding.AwayFromZero)
            comp.downHeight = Math.Round(downHeight, 5, MidpointRounding.AwayFromZero)
            colComponentProper.Add(comp, elem.Id.IntegerValue)
        End If
    End Sub
    ''' <summary>
    ''' Computes an opening element's bottom as level elevation plus its 底高度 offset and its top as
    ''' that plus the height from GetMCDWH, both relative to RefLevelHeight. Example: level 3000,
    ''' offset 900, height 2100 and reference 3000 give bottom 900 and top 3000. No cache is used.
    ''' </summary>
    Public Shared Sub GetMCDUDHeight(doc As Document, elem As Element, ByRef UHeight As Double, ByRef DHeight As Double)
        Dim refLevelHei As Double = 0
        refLevelHei = RefLevelHeight(doc, elem)

        ' The level comes from the element's 标高 parameter. CInt rounds each millimetre value to a
        ' whole number before summing.
        Dim id As ElementId = RevitVersionClass.GetElemParameter(elem, "标高").AsElementId
        Dim lev As Level = doc.GetElement(id)
        Dim baseOffset As Double = CInt(RevitVersionClass.GetElemParameter(elem, "底高度").AsDouble * MILLIMETERS)
        Dim lev_eleva As Double = CInt(RevitVersionClass.GetElemParameter(lev, "立面").AsDouble * MILLIMETERS)
        Dim height As Double
        ' The width argument is a literal, so only the height result is kept.
        Call GetMCDWH(doc, elem, 0, height)
        Call GetMCDWH(doc, elem, 0, height)
        UHeight = lev_eleva + baseOffset + height - refLevelHei
        DHeight = lev_eleva + baseOffset - refLevelHei
    End Sub
    ''' <summary>
    ''' Reads colComponentProper like its siblings, but a freshly computed result goes straight to
    ''' the caller without being stored. The shared IsbpOffset and BasePtMinZ fields are forwarded.
    ''' </summary>
    Public Shared Sub GetMCDRealUDHeight(doc As Document, elem As Element, ByRef UHeight As Double, ByRef DHeight As Double)
        If colComponentProper Is Nothing Then
            colComponentProper = New Collection
        End If
        If colComponentProper.Contains(elem.Id.IntegerValue) Then
            Dim comp As ComponentAttribute = colComponentProper.Item(CStr(elem.Id.IntegerValue))
            UHeight = comp.upHeight
            DHeight = comp.downHeight
            Exit Sub
        Else
            Call UpDownHeightClass.GetMCDRealUDHeight(doc, elem, UHeight, DHeight, IsbpOffset, BasePtMinZ)
        End If
    End Sub
    ''' <summary>
    ''' GetQFUDHeight takes the bottom before the top, so the arguments are passed in that order.
    ''' </summary>
    Public Shared Sub GetGirderUDHeight(doc As Document, elem As Element, ByRef upHeight As Double, ByRef dowHeight As Double)
        Call GetQFUDHeight(doc, elem, dowHeight, upHeight)
    End Sub
    ''' <summary>
    ''' Takes top and bottom from the element's bounding box, raises the top by the element's Z
    ''' offset parameters, then makes both relative to RefLevelHeight. Example: box Z 3000–3500 mm,
    ''' 统一 offset 50 and reference 3000 give top 550 and bottom 0.
    ''' </summary>
    Public Shared Sub GetQFUDHeight(doc As Document, elem As Element, ByRef downHeight As Double, ByRef upHeight As Double)
        Dim refLevelHei As Double = 0
        refLevelHei = RefLevelHeight(doc, elem)
        ' OwnerViewId names a view only for view-specific elements. For model elements GetElement
        ' yields Nothing, and BoundingBox then returns the model extents.
        Dim bounding As BoundingBoxXYZ = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))
        upHeight = CInt(bounding.Max.Z * MILLIMETERS)
        downHeight = CInt(bounding.Min.Z * MILLIMETERS)
        ' Ensures the top holds the larger value before offsets are applied.
        If upHeight < downHeight Then
            Dim uhe As Double = 0
            uhe = upHeight
            upHeight = downHeight
            downHeight = uhe
        End If
        ' With 统一 a single Z offset applies. With 独立 the larger of the start and end offsets
        ' applies, e.g. start 20 and end 80 add 80. Any other mode adds nothing. Only the top
        ' moves, and the bottom keeps its box value.
        Dim StrAlignMode As String = RevitVersionClass.GetElemParameter(elem, "YZ 轴对正").AsValueString()
        If StrAlignMode = "统一" Then
            Dim AlignValue As Double = CInt(RevitVersionClass.GetElemParameter(elem, "Z 轴偏移值").AsDouble() * MILLIMETERS)
            upHeight += AlignValue
        ElseIf StrAlignMode = "独立" Then
            Dim StartAlignValue As Double = CInt(RevitVersionClass.GetElemParameter(elem, "起点 Z 轴偏移值").AsDouble() * MILLIMETERS)
            Dim EndAlignValue As Double = CInt(RevitVersionClass.GetElemParameter(elem, "终点 Z 轴偏移值").AsDouble() * MILLIMETERS)
            If StartAlignValue > EndAlignValue Then
                upHeight += StartAlignValue
            Else
                upHeight += EndAlignValue
            End If
        End If
        ' Both values end up relative to the reference elevation from RefLevelHeight.
        upHeight -= refLevelHei
        downHeight -= refLevelHei
    End Sub
    ''' <summary>
    ''' Same cache pattern, but computed with the app passed in rather than the shared field.
    ''' </summary>
    Public Shared Sub GetDLCTUpDownHeight(doc As Document, app As Application, dljcElem As Element, ByRef upHeight As Double, ByRef downHeight As Double)
        If colComponentProper Is Nothing Then
            colComponentProper = New Collection
        End If
        If colComponentProper.Contains(dljcElem.Id.IntegerValue) Then
            Dim comp As ComponentAttribute = colComponentProper.Item(CStr(dljcElem.Id.IntegerValue))
            upHeight = comp.upHeight
            downHeight = comp.downHeight
            Exit Sub
        Else
            Call UpDownHeightClass.GetDLCTUpDownHeight(doc, app, dljcElem, upHeight, downHeight)
            Dim comp As New ComponentAttribute
            comp.upHeight = Math.Round(upHeight, 5, MidpointRounding.AwayFromZero)
            comp.downHeight = Math.Round(downHeight, 5, MidpointRounding.AwayFromZero)
            colComponentProper.Add(comp, dljcElem.Id.IntegerValue)
        End If
    End Sub
    ''' <summary>
    ''' Same cache pattern, except the values are stored without five-place rounding; the Integer
    ''' fields still make cached reads whole numbers.
    ''' </summary>
    Public Shared Sub GetMTJUDheight(doc As Document, elem As Element, ByRef upheight As Double, ByRef downHeight As Double)
        If colComponentProper Is Nothing Then
            colComponentProper = New Collection
        End If
        If colComponentProper.Contains(elem.Id.IntegerValue) Then
            Dim comp As ComponentAttribute = colComponentProper.Item(CStr(elem.Id.IntegerValue))
            upheight = comp.upHeight
            downHeight = comp.downHeight
            Exit Sub
        Else
            Call UpDownHeightClass.GetMTJUDheight(doc, elem, upheight, downHeight)
            Dim comp As New ComponentAttribute
            comp.upHeight = upheight
            comp.downHeight = downHeight
            colComponentProper.Add(comp, elem.Id.IntegerValue)
        End If
    End Sub
    ''' <summary>
    ''' Delegates to the cached GetQFAbsoluteUDHeight, which takes bottom before top.
    ''' </summary>
    Public Shared Sub GetJCLUDHeight(doc As Document, app As Application, elem As Element, ByRef upHeight As Double, ByRef downHeight As Double)
        Call GetQFAbsoluteUDHeight(doc, app, elem, downHeight, upHeight)
    End Sub
    ''' <summary>
    ''' Sums the layer widths in mm of the compound structure of a floor, ceiling or footprint roof,
    ''' or of a floor or ceiling type. For instances only structural layers count, while for
    ''' FloorType and CeilingType every layer counts. Example: with a 20 finish and a 120 structure
    ''' layer, a Floor gives 120 and its FloorType gives 140. Other element kinds, or a type without
    ''' a compound structure, give 0.
    ''' </summary>
    Public Shared Function GetBoardPlyByType(doc As Document, elem As Element) As Double
        Dim [structure] As CompoundStructure = Nothing
        If TypeOf elem Is Floor Then
            Dim ft As FloorType = doc.GetElement(elem.GetTypeId())
            [structure] = ft.GetCompoundStructure()
        ElseIf TypeOf elem Is FloorType Then
            Dim ft As FloorType = elem
            [structure] = ft.GetCompoundStructure()
        ElseIf TypeOf elem Is Ceiling Then
            Dim ft As CeilingType = doc.GetElement(elem.GetTypeId())
            [structure] = ft.GetCompoundStructure()
        ElseIf TypeOf elem Is CeilingType Then
            Dim ft As CeilingType = elem
            [structure] = ft.GetCompoundStructure()
        ElseIf TypeOf elem Is FootPrintRoof Then
            Dim ft As RoofType = doc.GetElement(elem.GetTypeId())
            [structure] = ft.GetCompoundStructure()
        End If
        Dim ply As Double = 0
        If [structure] IsNot Nothing Then
            Dim lis As IList(Of CompoundStructureLayer) = [structure].GetLayers()
            If lis IsNot Nothing Then
                For Each it As CompoundStructureLayer In lis
                    ' Non-structural layers are skipped unless elem is itself a FloorType or
                    ' CeilingType; structural layers are always added.
                    If it.Function <> MaterialFunctionAssignment.Structure AndAlso Not TypeOf elem Is CeilingType Then
                        If TypeOf elem Is FloorType Then
                            ply += it.Width * MILLIMETERS
                        End If
                    Else
                        ply += it.Width * MILLIMETERS
                    End If
                Next
            End If
        End If
        Return ply
    End Function
    ''' <summary>
    ''' Splits a wall's layers around its thickest layer. Widths before it, in GetLayers order, are
    ''' added to valueUp and widths after it to valueDown, and the thickest layer counts toward
    ''' neither. Example: layers 20, 200, 15 give valueUp 20 and valueDown 15. Values are added to
    ''' what the caller passes in, so callers start from 0. Non-walls and walls without layers leave
    ''' both outputs untouched.
    ''' </summary>
    Public Shared Sub GetWallUDSurfacePly(doc As Document, elem As Element, ByRef valueUp As Double, ByRef valueDown As Double)
        Dim ply() As Double = Nothing
        Dim ft As WallType = Nothing
        If TypeOf elem Is Wall Then
            ft = doc.GetElement(elem.GetTypeId())
            Dim [structure] As CompoundStructure = ft.GetCompoundStructure()
            If [structure] Is Nothing Then
                Exit Sub
            Else
                Dim lis As IList(Of CompoundStructureLayer) = [structure].GetLayers()
                If lis Is Nothing Then
                    Exit Sub
                Else
                    For Each it As CompoundStructureLayer In lis
                        ' Grows the array by one slot per layer, so ply ends with one width per
                        ' layer in the same order.
                        If ply Is Nothing Then
                            ReDim ply(0)
                        Else
                            ReDim Preserve ply(ply.Length)
                        End If
                        ply(ply.Length - 1) = it.Width * MILLIMETERS
                    Next
                End If
            End If
        End If
        Dim index As Integer = 0
        Dim temp As Double
        If ply Is Nothing Then
            Exit Sub
        Else
            temp = ply(0)
            If ply IsNot Nothing Then
                For i As Integer = 0 To ply.Length - 1
                    ' The strict comparison keeps the first of equally thick layers; for example
                    ' 100, 100 gives index 0, valueUp 0 and valueDown 100.
                    If temp < ply(i) Then
                        temp = ply(i)
                        index = i
                    End If
                Next
                For i As Integer = 0 To index - 1
                    valueUp += ply(i)
                Next
                For i As Integer = index + 1 To ply.Length - 1
                    valueDown += ply(i)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same split as GetWallUDSurfacePly, applied to a Floor's type layers. Any other element
    ''' returns without touching the outputs.
    ''' </summary>
    Public Shared Sub GetBoardUDSurfacePly(doc As Document, elem As Element, ByRef valueUp As Double, ByRef valueDown As Double)
        Dim ply() As Double = Nothing
        Dim ft As FloorType = Nothing
        If TypeOf elem Is Floor Then
            ft = doc.GetElement(elem.GetTypeId())
            Dim [structure] As CompoundStructure = ft.GetCompoundStructure()
            If [structure] Is Nothing Then
                Exit Sub
            Else
                Dim lis As IList(Of CompoundStructureLayer) = [structure].GetLayers()
                If lis Is Nothing Then
                    Exit Sub
                Else
                    For Each it As CompoundStructureLayer In lis
                        If ply Is Nothing Then
                            ReDim ply(0)
                        Else
                            ReDim Preserve ply(ply.Length)
                        End If
                        ply(ply.Length - 1) = it.Width * MILLIMETERS
                    Next
                End If
            End If
        Else
            Exit Sub
        End If
        Dim index As Integer = 0
        Dim temp As Double = ply(0)
        If ply IsNot Nothing Then
            For i As Integer = 0 To ply.Length - 1
                If temp < ply(i) Then
                    temp = ply(i)
                    index = i
                End If
            Next
            For i As Integer = 0 To index - 1
                valueUp += ply(i)
            Next
            For i As Integer = index + 1 To ply.Length - 1
                valueDown += ply(i)
            Next
        End If
    End Sub
    ''' <summary>
    ''' For a wall, returns the sum of its structural layer widths, or the wall's Width when the
    ''' type has no compound structure or no layers; a layered wall with no structural layer gives
    ''' 0. For any other element, returns the shortest straight edge of its 2D outline as its
    ''' thickness; for example a 200 × 3000 outline yields 200. Returns 0 when there is no outline
    ''' or no straight edge.
    ''' </summary>
    Public Shared Function GetWallPlyByType(doc As Document, elem As Element) As Double
        If TypeOf elem Is Wall Then
            Dim ft As WallType = Nothing
            Dim ply As Double = 0
            If TypeOf elem Is Wall Then
                ft = doc.GetElement(elem.GetTypeId())
                Dim [structure] As CompoundStructure = ft.GetCompoundStructure()
                If [structure] Is Nothing Then
                    Return CType(elem, Wall).Width * MILLIMETERS
                Else
                    Dim lis As IList(Of CompoundStructureLayer) = [structure].GetLayers()
                    If lis Is Nothing OrElse lis.Count = 0 Then
                        Return CType(elem, Wall).Width * MILLIMETERS
                    Else
                        For Each it As CompoundStructureLayer In lis
                            If it.Function = MaterialFunctionAssignment.Structure Then ply += it.Width * MILLIMETERS
                        Next
                    End If
                End If
            End If
            Return ply
        Else
            Dim grap As GraphicsBlock = Nothing
            Graphics2D.GetGraphy(doc, doc.Application, elem, grap)
            If grap Is Nothing Then
                Return 0
            Else
                ' Splits the outline into single edges. Arcs are skipped so a curved edge never
                ' becomes the thickness.
                Dim lis As Collection = TransformGraphy.TransAreaobjToLineObj(grap)
                If lis Is Nothing OrElse lis.Count = 0 Then
                    Return 0
                Else
                    Dim col As New Collection
                    For Each it As GraphicsBlock In lis
                        If TypeOf it Is ArcBlock Then
                            Continue For
                        Else
                            col.Add(it)
                        End If
                    Next
                    If col.Count = 0 Then Return 0
                    Dim ply As Double = CType(col.Item(1), GraphicsBlock).CalcLen()
                    For Each it As GraphicsBlock In col
                        If ply > it.CalcLen() Then
                            ply = it.CalcLen()
                        End If
                    Next
                    Return ply
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Reads 高度, 宽度, 粗略高度 and 粗略宽度 from the instance's type. Height prefers 高度, then 粗略高度, then 宽度,
    ''' then 粗略宽度, and width prefers 宽度, then 粗略宽度.
    ''' </summary>
    Public Shared Sub GetMCDWH(doc As Document, elem As Element, ByRef mcdWidth As Double, ByRef mcdHeight As Double)
        Dim ft As FamilySymbol = Nothing
        Dim height As Double = 0
        Dim width As Double = 0
        Dim cHeight As Double = 0
        Dim cWidth As Double = 0
        Dim pName As String = ""
        If TypeOf elem Is FamilyInstance Then
            ft = doc.GetElement(elem.GetTypeId())
            For Each op As Parameter In ft.Parameters
                pName = op.Definition.Name
                Select Case pName
                    Case "高度"
                        height = op.AsDouble * MILLIMETERS
                    Case "宽度"
                        width = op.AsDouble * MILLIMETERS
                    Case "粗略高度"
                        cHeight = op.AsDouble * MILLIMETERS
                    Case "粗略宽度"
                        cWidth = op.AsDouble * MILLIMETERS
                End Select
            Next
        End If
        ' Instance parameters are read only when the type supplied none of the four, so an element
        ' that is not a FamilyInstance always uses its own parameters.
        If height = 0 AndAlso width = 0 AndAlso cHeight = 0 AndAlso cWidth = 0 Then
            For Each op As Parameter In elem.Parameters
                pName = op.Definition.Name
                Select Case pName
                    Case "高度"
                        height = op.AsDouble * MILLIMETERS
                    Case "宽度"
                        width = op.AsDouble * MILLIMETERS
                    Case "粗略高度"
                        cHeight = op.AsDouble * MILLIMETERS
                    Case "粗略宽度"
                        cWidth = op.AsDouble * MILLIMETERS
                End Select
            Next
        End If
        If height = 0 Then
            If cHeight <> 0 Then
                mcdHeight = cHeight
            ElseIf width <> 0 Then
                mcdHeight = width
            Else
                mcdHeight = cWidth
            End If
        Else
            mcdHeight = height
        End If
        If width = 0 Then
            mcdWidth = cWidth
        Else
            mcdWidth = width
        End If
        ' When either 高度 or 宽度 is zero, the values chosen above are replaced by the bounding box:
        ' height is the rounded Z span and width is the larger of the X and Y spans. Example: a
        ' box 900 × 200 in plan and 2100 high gives width 900 and height 2100.
        If (width = 0 OrElse height = 0) Then
            Dim bounding As BoundingBoxXYZ = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))
            Dim maxPT As XYZ = bounding.Max
            Dim minPT As XYZ = bounding.Min
            Dim maxz As Double = CInt(maxPT.Z * MILLIMETERS)
            Dim minz As Double = CInt(minPT.Z * MILLIMETERS)
            mcdHeight = Math.Abs(maxz - minz)
            Dim x As Double = Math.Abs(maxPT.X - minPT.X) * MILLIMETERS
            Dim y As Double = Math.Abs(maxPT.Y - minPT.Y) * MILLIMETERS
            mcdWidth = Math.Max(x, y)
        End If
    End Sub
    ''' <summary>
    ''' Finds a beam-like element's section height and width in mm. Curve-based family instances use
    ''' their type's section, and curve-based walls use the type width with the geometric Z span.
    ''' Other elements use the shortest straight outline edge as width and the Z span as height.
    ''' Curve-based elements of any other kind leave the outputs unchanged.
    ''' </summary>
    Public Shared Sub GetGriderHeight(doc As Document, elem As Element, ByRef gHeight As Double, Optional ByRef gWidth As Double = 0, Optional app As Application = Nothing)
        Dim fixGirderHeiFlag As Boolean = False
        If elem.Location IsNot Nothing AndAlso TypeOf elem.Location Is LocationCurve Then
            If TypeOf elem Is FamilyInstance Then
                Dim curv As Curve = (TryCast(elem.Location, LocationCurve)).Curve
                ' fixGirderHeiFlag records whether the type lookup produced a section size, which
                ' decides below whether the section outline is consulted.
                fixGirderHeiFlag = Graphics2D.GetGirderWidthHeight(doc, app, doc.GetElement(elem.GetTypeId()), gWidth, gHeight, 0)
                '梁的集合线在一个平面上
                If curv.IsBound AndAlso Math.Abs(curv.GetEndPoint(0).Z - curv.GetEndPoint(1).Z) < 0.001 Then
                    '找到与集合线平行的面上最高点和最低点
                    Dim maxGirZ As Double = Integer.MinValue
                    Dim minGirZ As Double = Integer.MaxValue
                    GetMaxMinZValue(doc, app, doc.GetElement(elem.GetTypeId()), maxGirZ, minGirZ)
                    ' gheVal is the vertical extent of the type geometry in mm; GetMaxMinZValue
                    ' returns feet, hence the conversion.
                    Dim gheVal As Double = Math.Abs((maxGirZ - minGirZ) * MILLIMETERS)
                    Dim tempValue As Double = 0
                    ' Values within 1 mm count as equal, e.g. width 300 and extent 300.4.
                    If Math.Abs(gheVal - gWidth) < 1 Then
                        '梁宽的值与梁的拉伸值一样时，认为拉伸方向是高度方向由宽度方向转向高度方向
                        tempValue = gWidth
                        gWidth = gHeight
                        gHeight = tempValue
                    ElseIf Not fixGirderHeiFlag Then
                        '如果没有获取到梁的宽和高
                        '如果获取到的梁的宽和高一样，取默认方向为宽
                        '如果梁不是矩形断面，则以拉伸值为准
                        Dim girderSecGraphy As GraphicsBlock = Graphics2D.GetGirderSectionAreaGraphy(doc, doc.GetElement(elem.GetTypeId()))
                        If Graphics2D.JudgeCircular(girderSecGraphy) Then
                            '如果是圆的话
                            gWidth = gheVal
                            gHeight = gheVal
                        ElseIf girderSecGraphy IsNot Nothing Then
                            Graphics2D.GetSpecialShapeHeightWidth(girderSecGraphy, gHeight, gWidth)
                            If Math.Abs(gheVal - gWidth) < 1 Then
                                tempValue = gWidth
                                gWidth = gHeight
                                gHeight = tempValue
                            End If
                        End If
                    End If
                End If
            ElseIf TypeOf elem Is Wall Then
                ' For curve-based walls the type's Width is the width. Height is the geometric Z
                ' span, falling back to the bounding box when no solid vertex was found.
                gWidth = CType(doc.GetElement(elem.GetTypeId()), WallType).Width * MILLIMETERS
                Dim maxz As Double = Integer.MinValue
                Dim minz As Double = Integer.MaxValue
                GetMaxMinZValue(doc, app, elem, maxz, minz)
                ' GetMaxMinZValue leaves the sentinels untouched when it finds no vertex, which is
                ' how this fallback is detected.
                If maxz = Integer.MinValue OrElse minz = Integer.MaxValue Then
                    Dim bounding As BoundingBoxXYZ = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))
                    Dim maxPT As XYZ = bounding.Max
                    Dim minPT As XYZ = bounding.Min
                    maxz = CInt(maxPT.Z * MILLIMETERS)
                    minz = CInt(minPT.Z * MILLIMETERS)
                Else
                    ' Geometry values are in feet, so they are converted and rounded here just as
                    ' in the bounding box branch.
                    maxz = CInt(maxz * MILLIMETERS)
                    minz = CInt(minz * MILLIMETERS)
                End If
                gHeight = Math.Abs(maxz - minz)
            End If
        Else
            Dim gra As GraphicsBlock = Nothing
            ' Elements without a curve location need app for Graphics2D.GetGraphy; without it the
            ' outputs stay as passed in.
            If app Is Nothing Then
                Exit Sub
            Else
                Graphics2D.GetGraphy(doc, app, elem, gra)
                If gra Is Nothing Then
                    Exit Sub
                Else
                    Dim lis As Collection = TransformGraphy.TransAreaobjToLineObj(gra)
                    If lis Is Nothing OrElse lis.Count = 0 Then
                        Exit Sub
                    Else
                        Dim col As New Collection
                        For Each it As GraphicsBlock In lis
                            If TypeOf it Is ArcBlock Then
                                Continue For
                            Else
                                col.Add(it)
                            End If
                        Next
                        If col.Count = 0 Then Exit Sub
                        Dim width As Double = CType(col.Item(1), GraphicsBlock).CalcLen()
                        For Each it As GraphicsBlock In col
                            If width > it.CalcLen() Then
                                width = it.CalcLen()
                            End If
                        Next
                        gWidth = width
                        Dim maxz As Double = Integer.MinValue
                        Dim minz As Double = Integer.MaxValue
                        GetMaxMinZValue(doc, app, elem, maxz, minz)
                        If maxz = Integer.MinValue OrElse minz = Integer.MaxValue Then
                            Dim bounding As BoundingBoxXYZ = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))
                            Dim maxPT As XYZ = bounding.Max
                            Dim minPT As XYZ = bounding.Min
                            maxz = CInt(maxPT.Z * MILLIMETERS)
                            minz = CInt(minPT.Z * MILLIMETERS)
                        Else
                            maxz = CInt(maxz * MILLIMETERS)
                            minz = CInt(minz * MILLIMETERS)
                        End If
                        gHeight = Math.Abs(maxz - minz)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' For point-based elements, needs app and takes the shortest straight outline edge as width
    ''' and the bounding-box Z span as height. All other elements, including those with no location,
    ''' go straight to Graphics2D.GetGirderWidthHeight with the element as given.
    ''' </summary>
    Public Shared Sub GetGriderHeightByType(doc As Document, elem As Element, ByRef gHeight As Double, Optional ByRef gWidth As Double = 0, Optional app As Application = Nothing)
        If TypeOf elem.Location Is LocationPoint Then
            Dim gra As GraphicsBlock = Nothing
            If app Is Nothing Then
                Exit Sub
            Else
                Graphics2D.GetGraphy(doc, app, elem, gra)
                If gra Is Nothing Then
                    Exit Sub
                Else
                    Dim lis As Collection = TransformGraphy.TransAreaobjToLineObj(gra)
                    If lis Is Nothing OrElse lis.Count = 0 Then
                        Exit Sub
                    Else
                        Dim col As New Collection
                        For Each it As GraphicsBlock In lis
                            If TypeOf it Is ArcBlock Then
                                Continue For
                            Else
                                col.Add(it)
                            End If
                        Next
                        If col.Count = 0 Then Exit Sub
                        Dim width As Double = CType(col.Item(1), GraphicsBlock).CalcLen()
                        For Each it As GraphicsBlock In col
                            If width > it.CalcLen() Then
                                width = it.CalcLen()
                            End If
                        Next
                        gWidth = width
                        Dim bounding As BoundingBoxXYZ = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))
                        Dim maxPT As XYZ = bounding.Max
                        Dim minPT As XYZ = bounding.Min
                        Dim maxz As Double = CInt(maxPT.Z * MILLIMETERS)
                        Dim minz As Double = CInt(minPT.Z * MILLIMETERS)
                        gHeight = Math.Abs(maxz - minz)
                    End If
                End If
            End If
        Else
            Call Graphics2D.GetGirderWidthHeight(doc, app, elem, gWidth, gHeight, 0)
        End If

    End Sub
    ''' <summary>
    ''' Measures a beam's section separately at its left and right points (xyz_Left, xyz_Right). It
    ''' also returns each end's section outline and face from
    ''' Graphics2D.GetGirderSymbolLeftRightObj. Elements without a curve location get one
    ''' outline-based width and Z-span height copied to both sides.
    ''' </summary>
    Public Shared Sub GetGriderLeftRightHeight(doc As Document, app As Application, elem As Element, LeftRightNormal_MidLine As Boolean,
                                               xyz_Left As XYZ, xyz_Right As XYZ, HeightMoveLeft As Double, HeightMoveRight As Double, ByRef gHeight_Left As Double, ByRef gWidth_Left As Double,
                                               ByRef gHeight_Right As Double,
                                               ByRef gWidth_Right As Double, ByRef GraphyLeft As GraphicsBlock,
                                               ByRef GraphyRight As GraphicsBlock, ByRef CorrespondLeft As PlanarFace, ByRef CorrespondRight As PlanarFace)

        If elem.Location IsNot Nothing AndAlso TypeOf elem.Location Is LocationCurve Then
            Dim LocCurve = TryCast(elem.Location, LocationCurve)

            Dim xDirLeft As XYZ = Nothing
            Dim xDirRight As XYZ = Nothing
            ' Each end needs a direction along the beam. For an arc, the segment from the end to
            ' the centre is rotated −90° about the arc normal; for a line, each end points toward
            ' the other. Other curve types pass Nothing directions.
            If TypeOf LocCurve.Curve Is Arc = True Then
                Dim arcCenter As XYZ = CType(LocCurve.Curve, Arc).Center
                xDirLeft = CType(CType(Line.CreateBound(xyz_Left, arcCenter), Curve).CreateTransformed(Transform.CreateRotationAtPoint(CType(LocCurve.Curve, Arc).Normal, -Math.PI / 2, xyz_Left)), Line).Direction
                xDirRight = CType(CType(Line.CreateBound(xyz_Right, arcCenter), Curve).CreateTransformed(Transform.CreateRotationAtPoint(CType(LocCurve.Curve, Arc).Normal, -Math.PI / 2, xyz_Right)), Line).Direction
            ElseIf TypeOf LocCurve.Curve Is Line = True Then
                xDirLeft = xyz_Right.Subtract(xyz_Left).Normalize()
                xDirRight = xyz_Left.Subtract(xyz_Right).Normalize()
            End If

            Dim GroupArray = Graphics2D.GetGirderSymbolLeftRightObj(doc, LeftRightNormal_MidLine, HeightMoveLeft, HeightMoveRight, xyz_Left, xyz_Right, xDirLeft, xDirRight, elem)
            '当弧梁左右集合线与基面不共面时，GetGirderSymbolLeftRightObj方法可能崩溃
            If GroupArray IsNot Nothing Then
                ' Only a result with exactly two entries, left then right, is used; otherwise
                ' every output keeps its incoming value.
                If GroupArray.Count = 2 Then
                    gHeight_Left = GroupArray(0).Height
                    gWidth_Left = GroupArray(0).Width
                    ' The outline is converted into a union block by LayerObjectClass, and
                    ' reordered when it is one, before being returned.
                    Call LayerObjectClass.UionObjToUnion(GroupArray(0).Graphy, GraphyLeft)
                    If TypeOf GraphyLeft Is UnionBlock Then
                        Call LayerObjectClass.UnionTransOrderUnion(GraphyLeft, GraphyLeft)
                    End If
                    CorrespondLeft = GroupArray(0).pf

                    gHeight_Right = GroupArray(1).Height
                    gWidth_Right = GroupArray(1).Width
                    Call LayerObjectClass.UionObjToUnion(GroupArray(1).Graphy, GraphyRight)
                    If TypeOf GraphyRight Is UnionBlock Then
                        Call LayerObjectClass.UnionTransOrderUnion(GraphyRight, GraphyRight)
                    End If
                    CorrespondRight = GroupArray(1).pf
                End If
            End If
        Else
            Dim gra As GraphicsBlock = Nothing
            If app Is Nothing Then
                Exit Sub
            Else
                Graphics2D.GetGraphy(doc, app, elem, gra)
                If gra Is Nothing Then
                    Exit Sub
                Else
                    Dim lis As Collection = TransformGraphy.TransAreaobjToLineObj(gra)
                    If lis Is Nothing OrElse lis.Count = 0 Then
                        Exit Sub
                    Else
                        Dim col As New Collection
                        For Each it As GraphicsBlock In lis
                            If TypeOf it Is ArcBlock Then
                                Continue For
                            Else
                                col.Add(it)
                            End If
                        Next
                        If col.Count = 0 Then Exit Sub
                        Dim width As Double = CType(col.Item(1), GraphicsBlock).CalcLen()
                        For Each it As GraphicsBlock In col
                            If width > it.CalcLen() Then
                                width = it.CalcLen()
                            End If
                        Next
                        ' Without per-end sections, both sides receive the same width and height.
                        gWidth_Left = width
                        gWidth_Right = width
                        Dim maxz As Double = Integer.MinValue
                        Dim minz As Double = Integer.MaxValue
                        GetMaxMinZValue(doc, app, elem, maxz, minz)
                        If maxz = Integer.MinValue OrElse minz = Integer.MaxValue Then
                            Dim bounding As BoundingBoxXYZ = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))
                            Dim maxPT As XYZ = bounding.Max
                            Dim minPT As XYZ = bounding.Min
                            maxz = CInt(maxPT.Z * MILLIMETERS)
                            minz = CInt(minPT.Z * MILLIMETERS)
                        Else
                            maxz = CInt(maxz * MILLIMETERS)
                            minz = CInt(minz * MILLIMETERS)
                        End If
                        gHeight_Left = Math.Abs(maxz - minz)
                        gHeight_Right = Math.Abs(maxz - minz)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Passes the element's type, with len in the slot before width, so Graphics2D's first size
    ''' output lands in len.
    ''' </summary>
    Public Shared Sub GetPoleWidthHeight(doc As Document, app As Application, elem As Element, ByRef width As Double, ByRef len As Double)
        Call Graphics2D.GetPoleWidthHeight(doc, app, doc.GetElement(elem.GetTypeId()), len, width, 0)
    End Sub
    ''' <summary>
    ''' Radius of a circle with the given area, r = √(A/π); an area of 31416 gives about 100.
    ''' </summary>
    Public Shared Function GetPoleRadius(elem As Element, bottomArea As Double) As Double
        Dim r As Double = 0
        r = Math.Abs(Math.Sqrt(bottomArea / (Math.PI)))
        Return r
    End Function
    ''' <summary>
    ''' Returns a reference elevation in mm, converted to Integer on return. Elements with a level,
    ''' other than floors, use that level's 立面 value. Floors and level-less elements use the storey
    ''' below the level named by their 参照标高 or 标高 parameter.
    ''' </summary>
    Public Shared Function RefLevelHeight(doc As Document, elem As Element) As Integer
        Dim height As Integer = 0
        Dim elemlevId As ElementId = elem.LevelId
        If elemlevId.IntegerValue <> -1 AndAlso Not TypeOf elem Is Floor Then
            Dim lev As Element = doc.GetElement(elemlevId)
            For Each pa As Parameter In lev.Parameters
                Dim levname As String = pa.Definition.Name
                Select Case levname
                    Case "立面"
                        height = pa.AsDouble * MILLIMETERS
                        Exit For
                End Select
            Next
            Return height
        Else
            ' Builds the list of storey elevations, skipping levels whose name contains 地坪 or that
            ' have no 楼层编号 value.
            Dim col As New FilteredElementCollector(doc)
            col.OfClass(GetType(Level))
            Dim levArray() As Integer = Nothing
            For Each lev As Element In col.ToElements
                Dim levnam As String = lev.Name
                Dim strJudge As String = "地坪"
                If InStr(levnam, strJudge) <> 0 Then
                    Continue For
                Else
                    Dim val As Object = RevitDBOClass.GetProperValue(lev, doc, "楼层编号")
                    If val Is Nothing Then Continue For
                    For Each pa As Parameter In lev.Parameters
                        Dim levname As String = pa.Definition.Name
                        Select Case levname
                            Case "立面"
                                If levArray Is Nothing Then
                                    ReDim levArray(0)
                                Else
                                    ReDim Preserve levArray(levArray.Length)
                                End If
                                levArray(levArray.Length - 1) = pa.AsDouble * MILLIMETERS
                        End Select
                    Next
                End If
            Next
            ' Sorts the storey elevations ascending with pairwise swaps.
            If levArray IsNot Nothing Then
                Dim tempvalue As Integer = 0
                For i As Integer = 0 To levArray.Length - 1
                    For j As Integer = i + 1 To levArray.Length - 1
                        If i + 1 > levArray.Length - 1 Then
                        Else
                            If levArray(i) > levArray(j) Then
                                tempvalue = levArray(i)
                                levArray(i) = levArray(j)
                                levArray(j) = tempvalue
                            End If
                        End If
                    Next
                Next
            End If

            Dim Elevity As Double = 0
            Dim levId As ElementId = Nothing
            ' 参照标高 is preferred, 标高 is tried only when that is absent or invalid, and with neither
            ' the result is 0.
            For Each pra As Parameter In elem.Parameters
                Dim strName As String = pra.Definition.Name
                Select Case strName
                    Case "参照标高"
                        levId = pra.AsElementId
                        Exit For
                End Select
            Next
            If levId Is Nothing OrElse levId.IntegerValue = -1 Then
                For Each pra As Parameter In elem.Parameters
                    Dim strName As String = pra.Definition.Name
                    Select Case strName
                        Case "标高"
                            levId = pra.AsElementId
                            Exit For
                    End Select
                Next
            End If
            If levId Is Nothing OrElse levId.IntegerValue = -1 Then
                Return 0
            End If
            For Each pra As Parameter In doc.GetElement(levId).Parameters
                Dim strName As String = pra.Definition.Name
                Select Case strName
                    Case "立面"
                        Elevity = pra.AsDouble * MILLIMETERS
                        Exit For
                End Select
            Next

            ' Picks the storey below the exactly matching elevation, or the same storey when it is
            ' the lowest. With no match index stays 0, giving the lowest storey. Example with
            ' storeys 0, 3000, 6000: a floor on 6000 gives 3000, on 0 gives 0, and on 4500 gives
            ' 0.
            Dim index = 0
            If levArray IsNot Nothing Then
                For i As Integer = 0 To levArray.Length - 1
                    If levArray(i) = Elevity Then
                        If i <> 0 Then
                            index = i - 1
                            Exit For
                        Else
                            index = i
                            Exit For
                        End If
                    End If
                Next
                height = levArray(index)
            End If
            Return height
        End If
    End Function
    ''' <summary>
    ''' Returns the highest and lowest vertex Z of the element's solid geometry, in feet, using
    ''' points gathered by GetGeometryObjectVertex. When no vertex is found both outputs keep their
    ''' incoming values, so callers seed Integer.MinValue and Integer.MaxValue to detect that case.
    ''' </summary>
    Public Shared Sub GetMaxMinZValue(doc As Document, app As Application, elm As Element, ByRef maxZ As Double, ByRef minZ As Double)
        Dim opt As Options = Nothing
        If app Is Nothing Then
            opt = RevitGeometryLib.GeometryGraphy.CreateSolidOptions()
        Else
            opt = RevitGeometryLib.GeometryGraphy.CreateSolidOptions(app)
        End If
        Dim elemGeoEle As GeometryElement = elm.Geometry(opt)
        Dim listZpoint As New List(Of XYZ)
        If elemGeoEle IsNot Nothing AndAlso elemGeoEle.Count > 0 Then
            For Each geoObj As GeometryObject In elemGeoEle
                GetGeometryObjectVertex(geoObj, listZpoint)
            Next
        End If
        If listZpoint.Count > 0 Then
            maxZ = listZpoint.Item(0).Z
            minZ = listZpoint.Item(0).Z
            For Each pot As XYZ In listZpoint
                If minZ > pot.Z Then
                    minZ = pot.Z
                End If
                If maxZ < pot.Z Then
                    maxZ = pot.Z
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Appends edge points of solids and recurses into instance geometry. Lines add both ends, and
    ''' arcs add both ends plus their mid-parameter point so an arc's bulge is included; other curve
    ''' types add nothing. Shared edges add the same point more than once, which does not change max
    ''' or min.
    ''' </summary>
    Private Shared Sub GetGeometryObjectVertex(ByVal geometryObj As GeometryObject, ByRef listVertex As List(Of XYZ))
        If geometryObj Is Nothing Then
            Return
        End If

        If TypeOf geometryObj Is Solid Then
            Dim solid As Solid = CType(geometryObj, Solid)
            If solid.Faces.Size > 0 Then
                'Transverse FacePerimeter Curvs convert vertex
                For Each face As Face In solid.Faces
                    Dim faceCurveLop As List(Of CurveLoop) = CType(face.GetEdgesAsCurveLoops, List(Of CurveLoop))
                    For Each curveLoop As CurveLoop In faceCurveLop
                        For Each seg As Curve In curveLoop
                            If TypeOf seg Is Line Then
                                listVertex.Add(seg.GetEndPoint(0))
                                listVertex.Add(seg.GetEndPoint(1))
                            ElseIf TypeOf seg Is Arc Then
                                listVertex.Add(seg.GetEndPoint(0))
                                listVertex.Add(seg.Evaluate(0.5, True))
                                listVertex.Add(seg.GetEndPoint(1))
                            End If
                        Next
                    Next
                Next
            End If
        ElseIf TypeOf geometryObj Is GeometryInstance Then
            Dim geometryinstance As GeometryInstance = CType(geometryObj, GeometryInstance)
            ' GetInstanceGeometry returns the nested geometry already placed in model coordinates,
            ' so its Z values compare directly with the rest.
            Dim instanceGeometry As GeometryElement = geometryinstance.GetInstanceGeometry
            For Each geoobj As GeometryObject In instanceGeometry
                GetGeometryObjectVertex(geoobj, listVertex)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Same cache pattern using the shared app field. Values are stored after Math.Round to whole
    ''' numbers, which rounds halves to even.
    ''' </summary>
    Public Shared Sub GetBoardAbsoluteUDHeight(doc As Document, elem As Element, ByRef upHeight As Double, ByRef downHeight As Double)
        If colComponentProper Is Nothing Then
            colComponentProper = New Collection
        End If
        If colComponentProper.Contains(elem.Id.IntegerValue) Then
            Dim comp As ComponentAttribute = colComponentProper.Item(CStr(elem.Id.IntegerValue))
            upHeight = comp.upHeight
            downHeight = comp.downHeight
            Exit Sub
        Else
            Call UpDownHeightClass.GetBoardAbsoluteUDHeight(doc, app, elem, upHeight, downHeight)
            Dim comp As New ComponentAttribute
            comp.upHeight = Math.Round(upHeight)
            comp.downHeight = Math.Round(downHeight)
            colComponentProper.Add(comp, elem.Id.IntegerValue)
        End If
    End Sub
    ''' <summary>
    ''' Cached wrapper whose parameter order is bottom then top, matching
    ''' UpDownHeightClass.GetQFAbsoluteUDHeight.
    ''' </summary>
    Public Shared Sub GetQFAbsoluteUDHeight(doc As Document, app As Application, elem As Element, ByRef downHeight As Double, ByRef upHeight As Double)
        If colComponentProper Is Nothing Then
            colComponentProper = New Collection
        End If
        If colComponentProper.Contains(elem.Id.IntegerValue) Then
            Dim comp As ComponentAttribute = colComponentProper.Item(CStr(elem.Id.IntegerValue))
            upHeight = comp.upHeight
            downHeight = comp.downHeight
            Exit Sub
        Else
            Call UpDownHeightClass.GetQFAbsoluteUDHeight(doc, app, elem, downHeight, upHeight)
            Dim comp As New ComponentAttribute
            comp.upHeight = Math.Round(upHeight, 5, MidpointRounding.AwayFromZero)
            comp.downHeight = Math.Round(downHeight, 5, MidpointRounding.AwayFromZero)
            colComponentProper.Add(comp, elem.Id.IntegerValue)
        End If
    End Sub
    ''' <summary>
    ''' Caches the first value read for the element's retriveType property; later calls return that
    ''' value even when asked for a different retriveType.
    ''' </summary>
    Public Shared Function GetComponentClassName(elem As Element, doc As Document, retriveType As String) As String
        If colComponnetType Is Nothing Then
            colComponnetType = New Collection
        End If
        If colComponnetType.Contains(elem.Id.IntegerValue) Then
            Dim comp As ComponentClass = colComponnetType.Item(CStr(elem.Id.IntegerValue))
            Return comp.className
        Else
            Dim comp As New ComponentClass
            Dim strName As String = RevitDBOClass.GetProperValue(elem, doc, retriveType)
            comp.className = strName
            colComponnetType.Add(comp, elem.Id.IntegerValue)
            Return strName
        End If
    End Function
    ''' <summary>
    ''' Returns the cached outline and its success flag when present. Otherwise it computes them
    ''' with Graphics2D.GetGraphy and caches them only if colComponentAreaGraphy already exists.
    ''' Failures are cached as well, so a false result is repeated without recomputing.
    ''' </summary>
    Public Shared Function GetComponentAreaGraphy(doc As Document, app As Application, elm As Element, ByRef Obj As GraphicsBlock) As Boolean
        If colComponentAreaGraphy IsNot Nothing AndAlso colComponentAreaGraphy.Contains(elm.Id.IntegerValue) Then
            Dim comp As ComponentAreaGraphy = colComponentAreaGraphy.Item(CStr(elm.Id.IntegerValue))
            Obj = comp.areaGraphy
            Return comp.IsExist

        Else
            Dim comp As New ComponentAreaGraphy
            comp.IsExist = Graphics2D.GetGraphy(doc, app, elm, Obj)
            comp.areaGraphy = Obj
            If colComponentAreaGraphy IsNot Nothing Then
                colComponentAreaGraphy.Add(comp, elm.Id.IntegerValue)
            End If
            Return comp.IsExist
        End If
    End Function
    ''' <summary>
    ''' Cached location outline from Graphics2D.GetLocationGraphy; colComponentLineGraphy must
    ''' already exist.
    ''' </summary>
    Public Shared Function GetComponentLineGraphy(doc As Document, app As Application, elm As Element) As GraphicsBlock
        If colComponentLineGraphy.Contains(elm.Id.IntegerValue) Then
            Dim comp As ComponentLineGraphy = colComponentLineGraphy.Item(CStr(elm.Id.IntegerValue))
            Return comp.lineGraphy
        Else
            Dim comp As New ComponentLineGraphy
            comp.lineGraphy = Graphics2D.GetLocationGraphy(doc, app, elm)
            colComponentLineGraphy.Add(comp, elm.Id.IntegerValue)
            Return comp.lineGraphy
        End If
    End Function
    ''' <summary>
    ''' Cached type section size from Graphics2D.GetGirderWidthHeight, computed with the shared app
    ''' field; colGirderWidthHeight must already exist. Unlike GetGriderHeight, no orientation swap
    ''' is applied.
    ''' </summary>
    Public Shared Sub GetGirderWidthHeight(doc As Document, elem As Element, ByRef gHeight As Double, Optional ByRef gWidth As Double = 0)
        If colGirderWidthHeight.Contains(elem.Id.IntegerValue) Then

            Dim comp As GirderWidthHeight = colGirderWidthHeight.Item(CStr(elem.Id.IntegerValue))
            gHeight = comp.height
            gWidth = comp.width
        Else
            Call Graphics2D.GetGirderWidthHeight(doc, app, doc.GetElement(elem.GetTypeId()), gWidth, gHeight, 0)
            Dim comp As New GirderWidthHeight
            comp.width = gWidth
            comp.height = gHeight
            colGirderWidthHeight.Add(comp, elem.Id.IntegerValue)
        End If
    End Sub

End Class
