' Measures how much of the beams meeting the two ends of a given beam overlaps the class's current
' graphic CurGraphy, and sorts that length into running totals passed in by reference.
' SubEndPointGirder walks each end's list of meeting beams, compares their heights from
' MemoryProperDataClass.GetGriderHeight against the current beam's, skips beams parallel to
' CurGraphy, and picks at most one beam per end. GetEqualHeightGirder and GetMaxHeightGirder
' narrow the candidates. subGirderLen computes the overlap length less any parts covered by pole
' areas, and GetCrossGirderParam records an OverObjClass for each beam that added length. Callers
' rely on the ByRef totals and collections, not on the return value.
Imports Autodesk.Revit.DB
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib
Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Both ends go through the same rules. Each end's chosen beam adds its length either to a
    ''' local total for beams higher than the current one or straight into relater for beams of
    ''' equal height. The higher-beam total ends up in cornerBigger, which is overwritten, and in
    ''' bigger, which accumulates across calls. col3DCheckId must be supplied by the caller, since
    ''' unlike the other two collections it is not created here. The Double result is always 0, from
    ''' the early exit or from Return Nothing.
    ''' </summary>
    Public Function SubEndPointGirder(ByVal curGirder As Autodesk.Revit.DB.Element, ByVal poleObjs() As CadLib.GraphicsBlock, ByVal endGirder0 As Autodesk.Revit.DB.ElementArray, ByVal endGirder1 As Autodesk.Revit.DB.ElementArray, ByRef relater As Double, ByRef bigger As Double, ByRef cornerBigger As Double, ByRef girderParam As Microsoft.VisualBasic.Collection, ByRef colGirderSolidElem As Microsoft.VisualBasic.Collection, ByRef col3DCheckId As Microsoft.VisualBasic.Collection) As Double
        ' With no meeting beams at either end the method leaves every ByRef argument untouched, so
        ' cornerBigger keeps whatever value the caller passed in rather than being reset to zero.
        If endGirder0.Size = 0 AndAlso endGirder1.Size = 0 Then Return 0
        If girderParam Is Nothing Then girderParam = New Microsoft.VisualBasic.Collection
        If colGirderSolidElem Is Nothing Then colGirderSolidElem = New Microsoft.VisualBasic.Collection()
        ' yUp is the current beam's up value; every comparison below is against it, and a meeting
        ' beam counts as higher only when its up value is strictly greater.
        Dim yUp As Integer = 0
        Dim yDown As Integer = 0
        MemoryProperDataClass.GetGriderHeight(m_doc, curGirder, yUp, yDown, m_app)
        ' girderLenn collects lengths from the higher-beam branches of both ends; equal-height
        ' lengths bypass it and go into relater.
        Dim girderLenn As Double = 0
        If endGirder0.Size > 0 Then
            ' A single meeting beam is used only if it is not parallel to CurGraphy and stands
            ' strictly higher; an equal-height single beam contributes nothing.
            If endGirder0.Size = 1 Then
                Dim elem As Autodesk.Revit.DB.Element = endGirder0(0)
                Dim g As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)
                If Not LayerObjectClass.IsParallelObj(g, CurGraphy) Then
                    Dim gUp As Integer = 0
                    Dim gDown As Integer = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, elem, gUp, gDown, m_app)
                    If gUp > yUp Then
                        Dim len = subGirderLen(elem, poleObjs)
                        girderLenn = girderLenn + len
                        ' Beams with zero overlap are not recorded, so girderParam,
                        ' colGirderSolidElem and col3DCheckId only gain beams that actually added
                        ' length.
                        If len > 0 Then
                            GetCrossGirderParam(elem, girderParam)
                            colGirderSolidElem.Add(elem)
                            ' The id string is the collection key; checking Contains first avoids
                            ' the exception Collection.Add raises for a duplicate key when the
                            ' same beam was already added at the other end or before this call.
                            If Not col3DCheckId.Contains(elem.Id.IntegerValue.ToString) Then
                                col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                            End If
                        End If
                    End If
                End If
            Else '3个
                ' This branch covers two or more meeting beams. The higher-beam path is taken if
                ' any one of them is strictly higher than the current beam, even if that beam is
                ' parallel to CurGraphy.
                Dim isNeedBig As Boolean = False
                For Each eleme As Autodesk.Revit.DB.Element In endGirder0
                    Dim up As Integer = 0
                    Dim down As Integer = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, eleme, up, down, m_app)
                    If up > yUp Then
                        isNeedBig = True
                        Exit For
                    End If
                Next
                If isNeedBig Then
                    ' col3 keeps every non-parallel beam at this end whatever its height, so the
                    ' beam measured below is the tallest non-parallel one, not necessarily the one
                    ' that set isNeedBig.
                    Dim col3 As New Microsoft.VisualBasic.Collection
                    For Each elem As Autodesk.Revit.DB.Element In endGirder0
                        Dim g As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)
                        If Not LayerObjectClass.IsParallelObj(g, CurGraphy) Then
                            col3.Add(elem)
                        End If
                    Next
                    ' col3 is empty when every beam at this end is parallel to CurGraphy, and then
                    ' this end adds nothing.
                    If Not col3 Is Nothing AndAlso col3.Count > 0 Then
                        If col3.Count = 1 Then
                            Dim len As Double = subGirderLen(col3(1), poleObjs)
                            girderLenn = girderLenn + len
                            If len > 0 Then
                                GetCrossGirderParam(col3(1), girderParam)
                                colGirderSolidElem.Add(col3(1))
                                If Not col3DCheckId.Contains(col3(1).Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(col3(1).Id.IntegerValue, col3(1).Id.IntegerValue.ToString)
                                End If
                            End If
                        ElseIf Not col3 Is Nothing AndAlso col3.Count > 0 Then
                            ' Reached whenever col3 holds more than one beam; GetMaxHeightGirder
                            ' settles which single beam is measured.
                            Dim com As Autodesk.Revit.DB.Element = GetMaxHeightGirder(col3)
                            Dim len As Double = subGirderLen(com, poleObjs)
                            girderLenn = girderLenn + len
                            If len > 0 Then
                                GetCrossGirderParam(com, girderParam)
                                colGirderSolidElem.Add(com)
                                If Not col3DCheckId.Contains(com.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(com.Id.IntegerValue, com.Id.IntegerValue.ToString)
                                End If
                            End If
                        End If
                    End If
                Else
                    ' No meeting beam is higher, so only beams whose up value equals yUp are
                    ' considered, and their length goes into relater instead of girderLenn.
                    Dim col2 As Microsoft.VisualBasic.Collection = GetEqualHeightGirder(yUp, endGirder0)
                    If Not col2 Is Nothing Then
                        ' With exactly two equal-height beams, isParallel ends True only when
                        ' neither is parallel to CurGraphy, and then only the first of the pair,
                        ' col2(1), is measured. Any count other than two or three adds nothing.
                        If col2.Count = 2 Then
                            Dim isParallel As Boolean = True
                            For Each eleme As Autodesk.Revit.DB.Element In col2
                                Dim g As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, eleme)
                                If LayerObjectClass.IsParallelObj(CurGraphy, g) Then
                                    isParallel = False
                                    Exit For
                                End If
                            Next
                            If isParallel Then
                                Dim len = subGirderLen(col2(1), poleObjs)
                                relater = relater + len
                                If len > 0 Then
                                    GetCrossGirderParam(col2(1), girderParam)
                                    colGirderSolidElem.Add(col2(1))
                                    If Not col3DCheckId.Contains(col2(1).Id.IntegerValue.ToString) Then
                                        col3DCheckId.Add(col2(1).Id.IntegerValue, col2(1).Id.IntegerValue.ToString)
                                    End If
                                End If
                            End If
                        ElseIf col2.Count = 3 Then
                            ' With three equal-height beams, those parallel to CurGraphy are
                            ' dropped first.
                            Dim col3 As New Microsoft.VisualBasic.Collection
                            For Each eleme As Autodesk.Revit.DB.Element In col2
                                Dim g As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, eleme)
                                If Not LayerObjectClass.IsParallelObj(CurGraphy, g) Then
                                    col3.Add(eleme)
                                End If
                            Next
                            ' allBigger starts True and the IsBigger check runs only with two or
                            ' more survivors, so a single non-parallel survivor is accepted
                            ' unchecked, while one failing IsBigger call rejects the whole group.
                            ' An empty col3 is caught by the Count test below.
                            Dim allBigger As Boolean = True
                            If col3.Count >= 2 Then
                                For Each ele As Autodesk.Revit.DB.Element In col3
                                    Dim bigFlag As Boolean = False
                                    If Not IsBigger(curGirder, ele, bigFlag) Then
                                        allBigger = False
                                        Exit For
                                    End If
                                Next
                            End If
                            If allBigger Then
                                If Not col3 Is Nothing AndAlso col3.Count > 0 Then
                                    Dim com As Autodesk.Revit.DB.Element = GetMaxHeightGirder(col3)
                                    Dim len = subGirderLen(com, poleObjs)
                                    relater = relater + len
                                    If len > 0 Then
                                        GetCrossGirderParam(com, girderParam)
                                        colGirderSolidElem.Add(com)
                                        If Not col3DCheckId.Contains(com.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(com.Id.IntegerValue, com.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' The second end follows the first end's rules exactly, and its higher-beam lengths add to
        ' the same girderLenn. Example: if end 0 contributes 400 and end 1 contributes 250,
        ' girderLenn is 650.
        If endGirder1.Size > 0 Then
            If endGirder1.Size = 1 Then
                Dim elem As Autodesk.Revit.DB.Element = endGirder1(0)
                Dim g As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)
                If Not LayerObjectClass.IsParallelObj(g, CurGraphy) Then
                    Dim gUp As Integer = 0
                    Dim gDown As Integer = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, elem, gUp, gDown, m_app)
                    If gUp > yUp Then
                        Dim len = subGirderLen(elem, poleObjs)
                        girderLenn = girderLenn + len
                        If len > 0 Then
                            GetCrossGirderParam(elem, girderParam)
                            colGirderSolidElem.Add(elem)
                            If Not col3DCheckId.Contains(elem.Id.IntegerValue.ToString) Then
                                col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                            End If
                        End If
                    End If
                End If
            Else '3个
                Dim isNeedBig As Boolean = False
                For Each eleme As Autodesk.Revit.DB.Element In endGirder1
                    Dim up As Integer = 0
                    Dim down As Integer = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, eleme, up, down, m_app)
                    If up > yUp Then
                        isNeedBig = True
                        Exit For
                    End If
                Next
                If isNeedBig Then
                    Dim col3 As New Microsoft.VisualBasic.Collection
                    For Each elem As Autodesk.Revit.DB.Element In endGirder1
                        Dim g As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)
                        If Not LayerObjectClass.IsParallelObj(g, CurGraphy) Then
                            col3.Add(elem)
                        End If
                    Next
                    If Not col3 Is Nothing AndAlso col3.Count > 0 Then
                        If col3.Count = 1 Then
                            Dim len As Double = subGirderLen(col3(1), poleObjs)
                            girderLenn = girderLenn + len
                            If len > 0 Then
                                GetCrossGirderParam(col3(1), girderParam)
                                colGirderSolidElem.Add(col3(1))
                                If Not col3DCheckId.Contains(col3(1).Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(col3(1).Id.IntegerValue, col3(1).Id.IntegerValue.ToString)
                                End If
                            End If
                        ElseIf Not col3 Is Nothing AndAlso col3.Count > 0 Then
                            Dim com As Autodesk.Revit.DB.Element = GetMaxHeightGirder(col3)
                            Dim len As Double = subGirderLen(com, poleObjs)
                            girderLenn = girderLenn + len
                            If len > 0 Then
                                GetCrossGirderParam(com, girderParam)
                                colGirderSolidElem.Add(com)
                                If Not col3DCheckId.Contains(com.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(com.Id.IntegerValue, com.Id.IntegerValue.ToString)
                                End If
                            End If
                        End If
                    End If
                Else
                    Dim col2 As Microsoft.VisualBasic.Collection = GetEqualHeightGirder(yUp, endGirder1)
                    If Not col2 Is Nothing Then
                        If col2.Count = 2 Then
                            Dim isParallel As Boolean = True
                            For Each eleme As Autodesk.Revit.DB.Element In col2
                                Dim g As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, eleme)
                                If LayerObjectClass.IsParallelObj(CurGraphy, g) Then
                                    isParallel = False
                                    Exit For
                                End If
                            Next
                            If isParallel Then
                                Dim len = subGirderLen(col2(1), poleObjs)
                                relater = relater + len
                                If len > 0 Then
                                    GetCrossGirderParam(col2(1), girderParam)
                                    colGirderSolidElem.Add(col2(1))
                                    If Not col3DCheckId.Contains(col2(1).Id.IntegerValue.ToString) Then
                                        col3DCheckId.Add(col2(1).Id.IntegerValue, col2(1).Id.IntegerValue.ToString)
                                    End If
                                End If
                            End If
                        ElseIf col2.Count = 3 Then
                            Dim col3 As New Microsoft.VisualBasic.Collection
                            For Each eleme As Autodesk.Revit.DB.Element In col2
                                Dim g As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, eleme)
                                If Not LayerObjectClass.IsParallelObj(CurGraphy, g) Then
                                    col3.Add(eleme)
                                End If
                            Next
                            Dim allBigger As Boolean = True
                            If col3.Count >= 2 Then
                                For Each ele As Autodesk.Revit.DB.Element In col3
                                    Dim bigFlag As Boolean = False
                                    If Not IsBigger(curGirder, ele, bigFlag) Then
                                        allBigger = False
                                        Exit For
                                    End If
                                Next
                            End If
                            If allBigger Then
                                If Not col3 Is Nothing AndAlso col3.Count > 0 Then
                                    Dim com As Autodesk.Revit.DB.Element = GetMaxHeightGirder(col3)
                                    Dim len = subGirderLen(com, poleObjs)
                                    relater = relater + len
                                    If len > 0 Then
                                        GetCrossGirderParam(com, girderParam)
                                        colGirderSolidElem.Add(com)
                                        If Not col3DCheckId.Contains(com.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(com.Id.IntegerValue, com.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' cornerBigger reports only this call's higher-beam total, while bigger keeps a running
        ' sum; with 650 from above and bigger entering at 1000, they leave as 650 and 1650.
        cornerBigger = girderLenn
        bigger = bigger + girderLenn


        ' Return Nothing in a Double function yields 0.
        Return Nothing
    End Function
   
    ''' <summary>
    ''' Appends one OverObjClass per call with no duplicate check of its own, unlike the keyed
    ''' col3DCheckId in the caller.
    ''' </summary>
    Private Sub GetCrossGirderParam(ByVal girder As Autodesk.Revit.DB.Element, ByRef girderParam As Microsoft.VisualBasic.Collection)
        If girderParam Is Nothing Then girderParam = New Microsoft.VisualBasic.Collection
        ' The same area graphic that subGirderLen overlays is stored as the record's object.
        Dim b As CadLib.GraphicsBlock = ConstructGirderAreaObj(girder)
        Dim upHeight As Double = 0
        Dim downHeight As Double = 0
        ' The down height is filled by the fourth argument and the up height by the fifth.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, downHeight, upHeight)
        Dim bb As New CptLib.OverObjClass
        bb.obj = b
        bb.id = girder.Id.IntegerValue
        ' CInt rounds the Double heights to the nearest integer, with halves going to the even
        ' neighbour, so 2.5 becomes 2 and 3.5 becomes 4.
        bb.upHeight = CInt(upHeight)
        bb.downHeight = CInt(downHeight)
        girderParam.Add(bb)

    End Sub

    ''' <summary>
    ''' Returns a new collection, never Nothing, holding the beams whose up value equals
    ''' curGirderHeight exactly, in the order of endGirder; it is empty when none match.
    ''' </summary>
    Private Function GetEqualHeightGirder(ByVal curGirderHeight As Integer, ByVal endGirder As Autodesk.Revit.DB.ElementArray) As Microsoft.VisualBasic.Collection
        Dim result As New Microsoft.VisualBasic.Collection
        For Each ele As Autodesk.Revit.DB.Element In endGirder
            Dim up As Integer = 0
            Dim down As Integer = 0
            MemoryProperDataClass.GetGriderHeight(m_doc, ele, up, down, m_app)
            If up = curGirderHeight Then
                result.Add(ele)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Requires a non-empty one-based collection, since colGirder(1) is read unconditionally. The
    ''' first pass finds the first beam with the strictly largest up value; the later passes gather
    ''' beams that tie on that value and prefer a larger down value. Example: up values 800, 900,
    ''' 900 pick the second beam first and put the third in greaterGirder.
    ''' </summary>
    Private Function GetMaxHeightGirder(ByVal colGirder As Microsoft.VisualBasic.Collection) As Autodesk.Revit.DB.Element
        Dim maxGirder As Autodesk.Revit.DB.Element = colGirder(1)
        Dim maxUp As Integer = 0
        Dim maxDown As Integer = 0
        MemoryProperDataClass.GetGriderHeight(m_doc, colGirder(1), maxUp, maxDown, m_app)
        For i As Integer = 2 To colGirder.Count
            Dim tempUp As Integer = 0
            Dim tempDown As Integer = 0
            MemoryProperDataClass.GetGriderHeight(m_doc, colGirder(i), tempUp, tempDown, m_app)
            If tempUp > maxUp Then
                maxGirder = colGirder(i)
                maxUp = tempUp
                maxDown = tempDown
            End If
        Next
        Dim greaterGirder As New Microsoft.VisualBasic.Collection
        For Each ele As Autodesk.Revit.DB.Element In colGirder
            ' Skipping by id keeps the current pick out of the tie list, so greaterGirder holds
            ' only rivals.
            If ele.Id = maxGirder.Id Then Continue For
            Dim tempUp As Integer = 0
            Dim tempDown As Integer = 0
            MemoryProperDataClass.GetGriderHeight(m_doc, ele, tempUp, tempDown, m_app)
            If tempUp = maxUp Then
                greaterGirder.Add(ele)
            End If
        Next
        ' Without a tie on the up value the first pass's pick stands.
        If greaterGirder.Count = 0 Then Return maxGirder
        For Each ele As Autodesk.Revit.DB.Element In greaterGirder
            Dim tempUp As Integer = 0
            Dim tempDown As Integer = 0
            MemoryProperDataClass.GetGriderHeight(m_doc, ele, tempUp, tempDown, m_app)
            ' maxDown follows the current pick in this loop, so the tied beam with the highest
            ' bottom wins. Example: bottoms 100, 300, 200 with equal tops gives the one with 300.
            If tempDown > maxDown Then
                maxGirder = ele
                maxDown = tempDown
            End If
        Next
        Return maxGirder
    End Function

    ''' <summary>
    ''' Returns the length of the beam's overlap with CurGraphy, minus the parts of that overlap
    ''' lying over pole areas, never below zero.
    ''' </summary>
    Private Function subGirderLen(ByVal tempElem As Autodesk.Revit.DB.Element, ByVal poleObjs() As CadLib.GraphicsBlock) As Double
        Dim result As Double = 0
        ' The beam is turned into an area graphic so it can be overlaid on CurGraphy; overBlocks
        ' receives the resulting pieces, or stays Nothing when there is no overlap, giving 0.
        Dim elemObj As CadLib.GraphicsBlock = ConstructGirderAreaObj(tempElem)
        Dim overBlocks() As CadLib.GraphicsBlock = Nothing
        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, elemObj, overBlocks)
        If overBlocks Is Nothing Then Return result
        For Each b As CadLib.GraphicsBlock In overBlocks
            ' Each piece's full length is added in both branches; with poles, the length of any
            ' part inside a pole is then taken back off.
            If poleObjs Is Nothing Then
                result = result + b.CalcLen
            Else
                result = result + b.CalcLen
                For Each p As CadLib.GraphicsBlock In poleObjs
                    ' Example: a piece of length 500 crossing one pole over 120 contributes 380; a
                    ' piece crossing two poles loses both overlaps.
                    If OverlayClass.IsLineOverAreaGraphy(b, p) Then
                        Dim subOver() As CadLib.GraphicsBlock = Nothing
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, b, p, subOver)
                        ' A pole that touches the piece but yields no overlap pieces subtracts
                        ' nothing.
                        If subOver Is Nothing Then Continue For
                        For Each subone As CadLib.GraphicsBlock In subOver '如果梁重叠，减去重叠部分
                            result = result - subone.CalcLen
                        Next
                    End If
                Next
            End If
        Next
        ' The floor at zero applies to the total over all pieces, not per piece, so one piece's
        ' subtraction can cancel another piece's length before the clamp is reached.
        If result <= 0 Then result = 0
        Return result
    End Function
End Class
