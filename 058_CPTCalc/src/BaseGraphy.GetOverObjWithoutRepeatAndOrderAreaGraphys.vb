' Splits a current outline and the outlines that overlap it into closed regions. For each region
' that the current outline and at least one candidate both cover, it returns one record with the
' region shape, one chosen element id and an up/down height pair. The GetOverObjWithoutRepeat
' overloads share one path: they draw every outline into a GraphicsBlockDataClass, remove
' duplicates, and pass its key list and block dictionary to CloseClassNew. They then collect the
' closed point sets, turn each into a UnionBlock and probe it at an interior point. The overloads
' differ in Collection or List input, in hole handling, and in whether the winner comes from Revit
' class-name lists or from each candidate's priority field. The OrderAreaGraphysByElevation
' overloads cut height ranges into bands between neighbouring distinct heights, highest first, and
' copy each item into every band that IsCross accepts.
Imports CadLib.CADOperation
Imports CptLib
Imports System.Drawing.Drawing2D
Imports GraphicsMathLib.CGraphicsMath
Imports CadLib
Imports CadLib.CommonClass
Imports GraphicsMathLib
Imports LockClass
Imports Autodesk.Revit.DB.Analysis
Imports System.Linq
Imports Func
Imports FoundationLib.CommClass
Imports Microsoft.VisualBasic.FileIO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLib
Imports BG.Analytical.CCoord
Imports System.Windows.Forms
Imports BaseControlLib
Imports CptLib.DBOperation
Imports RevitLib.RevitDBOClass
Imports SqlDbOperating
Imports SqlDB
Imports CptLib.BorrowParam

Partial Public Class BaseGraphy
#Region "cpt3爬电"
    ''' <summary>
    ''' 获取重叠物体不重复返回集合对象（图元为union）
    ''' 构件属性值满足相应条件只能返回一个图元（优先返回属性值优先的）
    ''' （类依次：地，边缘，镶嵌带（链条），保温带）
    ''' </summary>
    ''' <param name="curOverObj">当前物体</param>
    ''' <param name="colClassname1">水泥地面</param>
    ''' <param name="colClassname2">边缘</param>
    ''' <param name="colClassname3">镶嵌带（链条）</param>
    ''' <param name="colClassname4">保温带</param>
    ''' <param name="colClassname5">基础梁</param>
    ''' <param name="ObjParam">输入集合对象</param>
    ''' <param name="reObjParam">返回集合对象</param>
    ''' <remarks></remarks>
    Public Sub GetOverObjWithoutRepeat(ByVal curOverObj As OverObjClass, ByVal colClassname1 As Collection, ByVal colClassname2 As Collection, ByVal colClassname3 As Collection, ByVal colClassname4 As Collection, ByVal colClassname5 As Collection, ByVal ObjParam As Collection, ByRef reObjParam As Collection)
        ' An empty or missing input leaves reObjParam exactly as the caller passed it, because the
        ' new Collection is only created further down; a reused variable keeps its old content.
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then Exit Sub
        Call CadObj.GetRealFno(1, 99) '获取实际的最大最小层
        Dim ReOverDataObj As New GraphicsBlockDataClass
        ' The current outline is drawn first under its own id, so its edges cut regions together
        ' with every candidate's edges.
        ReOverDataObj.DrawObj(curOverObj.obj, curOverObj.id)
        For i As Integer = 1 To ObjParam.Count
            Dim ReovObj As OverObjClass = ObjParam.Item(i)
            ReOverDataObj.DrawObj(ReovObj.obj, ReovObj.id)
            ' Hole outlines are drawn with id 0, so their edges also split regions but carry no
            ' element id; only the candidates' holes are drawn here, not those of curOverObj.
            If Not ReovObj.holes Is Nothing AndAlso ReovObj.holes.Length > 0 Then '孔洞
                For Each objhole In ReovObj.holes
                    ReOverDataObj.DrawObj(objhole, 0)
                Next
            End If
        Next

        ' Created only after the input check passes; every region that survives the tests below
        ' appends exactly one record.
        reObjParam = New Collection
        Dim Tclose As New CloseClassNew
        Dim myAllCloseP() As Collection = Nothing
        ' DelSameObj must run after all DrawObj calls and before SetData, so Tclose is built from
        ' the reduced block data rather than from every drawn copy.
        ReOverDataObj.DelSameObj()
        Call Tclose.SetData(ReOverDataObj.Tkeylist, ReOverDataObj.BlockInfoDic)


        ' myAllCloseP receives one Collection of points per closed region; if it stays Nothing the
        ' result is an empty Collection.
        Tclose.GetAllClose(myAllCloseP)

        If Not myAllCloseP Is Nothing Then
            For i As Integer = 0 To myAllCloseP.Length - 1
                Dim Curum As UnionBlock = Nothing
                Dim myid As Integer = 0
                ' Each point set becomes a UnionBlock, and GetUnionIntPt gives the one probe point
                ' used for every visibility test on that region.
                Tclose.UnionPsToUnion(myAllCloseP(i), Curum)
                Dim ptUnion As PointDouble = LayerObjectClass.GetUnionIntPt(Curum)
                ' A region is only reported if the current outline passes IsVisible at the probe
                ' point and IsOverGraphy1 against the region; regions failing either test are
                ' dropped.
                If LayerObjectClass.IsVisible(curOverObj.obj, ptUnion) AndAlso
                   OverlayClass.IsOverGraphy1(curOverObj.obj, Curum) Then
                    Dim myOverObjclass() As OverObjClass = Nothing '保存符合的
                    ' Collects this region's candidates: each must pass IsVisible at the probe
                    ' point plus IsFullContain and IsOverGraphy1 against the region, and in this
                    ' overload none of its holes may pass IsVisible at that point.
                    For uIndex As Integer = 1 To ObjParam.Count
                        Dim isInHole As Boolean = False
                        Dim reov As OverObjClass = ObjParam.Item(uIndex)
                        If LayerObjectClass.IsVisible(reov.obj, ptUnion) AndAlso
                            LayerObjectClass.IsFullContain(reov.obj, Curum) AndAlso
                            OverlayClass.IsOverGraphy1(reov.obj, Curum) Then
                            '不在洞中，重叠才保留下来
                            If Not reov.holes Is Nothing AndAlso reov.holes.Length > 0 Then
                                For Each objhole In reov.holes
                                    If LayerObjectClass.IsVisible(objhole, ptUnion) Then
                                        isInHole = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If isInHole = False Then
                                ' Grows the array by one slot per accepted candidate; the first
                                ' ReDim (0) gives length 1, so the new slot is always Length - 1.
                                If myOverObjclass Is Nothing Then
                                    ReDim myOverObjclass(0)
                                Else
                                    ReDim Preserve myOverObjclass(myOverObjclass.Length)
                                End If
                                myOverObjclass(myOverObjclass.Length - 1) = ObjParam.Item(uIndex)
                            End If
                        End If
                    Next
                    ' A region with no qualifying candidate yields no record, even though the
                    ' current outline covers it.
                    If Not myOverObjclass Is Nothing Then


                        ' The bounds start at the Integer extremes so the first height comparison
                        ' in the fallback branch succeeds; minPriority starts above every class
                        ' rank so any class match can take the first pick.
                        Dim maxupHeight As Integer = Integer.MinValue
                        Dim maxdownHeight As Integer = Integer.MaxValue
                        Dim minPriority As Integer = Integer.MaxValue



                        '添加根据标高范围自动匹配水泥地面
                        For myIndex As Integer = 0 To myOverObjclass.Length - 1
                            Dim reov As OverObjClass = myOverObjclass(myIndex)
                            '获取构件类名
                            Dim classname As String = GetProperValue(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(reov.id)), m_doc, "类名")
                            If classname.Length > 0 Then
                                ' List 1 wins outright: its heights and id replace any earlier
                                ' pick and the scan stops. minPriority is never set to 1 in this
                                ' method, so the minPriority > 1 test always holds.
                                If (Not colClassname1 Is Nothing) AndAlso (colClassname1.Count > 0) AndAlso
                                    colClassname1.Contains(classname) AndAlso minPriority > 1 Then
                                    '水泥地面
                                    maxupHeight = reov.upHeight
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                    Exit For
                                ElseIf (Not colClassname2 Is Nothing) AndAlso (colClassname2.Count > 0) AndAlso
                                    colClassname2.Contains(classname) AndAlso minPriority > 2 Then
                                    '边缘
                                    maxupHeight = reov.upHeight
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                    ' Ranks 2 to 5 work alike: a match is taken only if no better
                                    ' rank was taken before, replacing earlier bounds and id.
                                    ' Example: edge (rank 2, id 7) then insulation (rank 4, id 9)
                                    ' gives id 7, because 2 > 4 fails; in the reverse order id 9
                                    ' is taken first and then replaced by id 7.
                                    minPriority = 2
                                    Continue For
                                ElseIf (Not colClassname3 Is Nothing) AndAlso (colClassname3.Count > 0) AndAlso
                                    colClassname3.Contains(classname) AndAlso minPriority > 3 Then
                                    '镶嵌带（链条）
                                    maxupHeight = reov.upHeight
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                    minPriority = 3
                                    Continue For
                                ElseIf (Not colClassname4 Is Nothing) AndAlso (colClassname4.Count > 0) AndAlso
                                    colClassname4.Contains(classname) AndAlso minPriority > 4 Then
                                    '保温带
                                    maxupHeight = reov.upHeight
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                    minPriority = 4
                                    Continue For
                                ElseIf (Not colClassname5 Is Nothing) AndAlso (colClassname5.Count > 0) AndAlso
                                    colClassname5.Contains(classname) AndAlso minPriority > 5 Then
                                    '基础梁
                                    maxupHeight = reov.upHeight
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                    minPriority = 5
                                    Continue For
                                End If
                            End If
                            ' Fallback for candidates without a matching class, run only while no
                            ' id has been picked. Example: a first unmatched candidate with up 12,
                            ' down 3 and id 5 sets bounds 12/3 and id 5. Because myid is then
                            ' nonzero, later unmatched candidates leave the bounds unchanged,
                            ' though a later class match still replaces them.
                            If myid = 0 Then
                                If reov.upHeight > maxupHeight Then
                                    maxupHeight = reov.upHeight
                                    myid = reov.id
                                End If
                                If reov.downHeight < maxdownHeight Then
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                End If
                            End If
                        Next

                        ' The record carries the region shape, not a candidate outline; id 0 comes
                        ' out only if no branch assigned an id.
                        Dim myovobj As New OverObjClass
                        myovobj.obj = Curum
                        myovobj.id = myid
                        myovobj.upHeight = maxupHeight
                        myovobj.downHeight = maxdownHeight
                        reObjParam.Add(myovobj)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取重叠物体不重复返回集合对象（图元为union）
    ''' 构件属性值满足相应条件只能返回一个图元（优先返回属性值优先的）
    ''' （类依次：地，边缘，镶嵌带（链条），保温带）
    ''' </summary>
    ''' <param name="curOverObj">当前物体</param>
    ''' <param name="colClassname1">水泥地面</param>
    ''' <param name="colClassname2">边缘</param>
    ''' <param name="colClassname3">镶嵌带（链条）</param>
    ''' <param name="colClassname4">保温带</param>
    ''' <param name="colClassname5">基础梁</param>
    ''' <param name="ObjParam">输入集合对象</param>
    ''' <param name="reObjParam">返回集合对象</param>
    ''' <remarks></remarks>
    Public Sub GetOverObjWithoutRepeat(ByVal curOverObj As OverObjClass, ByVal colClassname1 As Collection, ByVal colClassname2 As Collection, ByVal colClassname3 As Collection, ByVal colClassname4 As Collection, ByVal colClassname5 As Collection, ByVal ObjParam As List(Of OverObjClass), ByRef reObjParam As List(Of OverObjClass))
        ' Same contract as the Collection overload with class lists, but for List input and
        ' output; the early exit again leaves reObjParam untouched.
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then Exit Sub
        Call GraphicsMathLib.PubModule.CadObj.GetRealFno(1, 99) '获取实际的最大最小层
        Dim ReOverDataObj As New GraphicsBlockDataClass
        ReOverDataObj.DrawObj(curOverObj.obj, curOverObj.id)
        ' Unlike the Collection overload, candidate holes are neither drawn here nor used to
        ' exclude candidates.
        For Each ReovObj In ObjParam
            ReOverDataObj.DrawObj(ReovObj.obj, ReovObj.id)
        Next
        reObjParam = New List(Of OverObjClass)
        Dim Tclose As New GraphicsMathLib.CloseClassNew
        Dim myAllCloseP() As Collection = Nothing
        ReOverDataObj.DelSameObj()
        Call Tclose.SetData(ReOverDataObj.Tkeylist, ReOverDataObj.BlockInfoDic)

        ' GetAllClose works on data prepared by DelSameObj and then SetData; that order decides
        ' what Tclose sees.
        Tclose.GetAllClose(myAllCloseP)

        If Not myAllCloseP Is Nothing Then
            For i As Integer = 0 To myAllCloseP.Length - 1
                Dim Curum As UnionBlock = Nothing
                Dim myid As Integer = 0
                ' Each closed point set is converted and probed once; the same probe point serves
                ' the current outline and every candidate.
                Tclose.UnionPsToUnion(myAllCloseP(i), Curum)
                Dim ptUnion As PointDouble = LayerObjectClass.GetUnionIntPt(Curum)
                If LayerObjectClass.IsVisible(curOverObj.obj, ptUnion) AndAlso _
                    OverlayClass.IsOverGraphy1(curOverObj.obj, Curum) Then
                    Dim myOverObjclass() As OverObjClass = Nothing '保存符合的
                    For Each reov In ObjParam
                        ' Candidates are kept in input order, which matters below: among equal
                        ' class ranks, and in the fallback, the first one met wins.
                        If LayerObjectClass.IsVisible(reov.obj, ptUnion) AndAlso _
                            LayerObjectClass.IsFullContain(reov.obj, Curum) AndAlso _
                            OverlayClass.IsOverGraphy1(reov.obj, Curum) Then
                            If myOverObjclass Is Nothing Then
                                ReDim myOverObjclass(0)
                            Else
                                ReDim Preserve myOverObjclass(myOverObjclass.Length)
                            End If
                            myOverObjclass(myOverObjclass.Length - 1) = reov
                        End If
                    Next
                    If Not myOverObjclass Is Nothing Then
                        Dim maxupHeight As Integer = Integer.MinValue
                        Dim maxdownHeight As Integer = Integer.MaxValue
                        Dim minPriority As Integer = Integer.MaxValue
                        '添加根据标高范围自动匹配水泥地面
                        For myIndex As Integer = 0 To myOverObjclass.Length - 1
                            Dim reov As OverObjClass = myOverObjclass(myIndex)
                            '获取构件类名
                            Dim classname As String = GetProperValue(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(reov.id)), m_doc, "类名")
                            If classname.Length > 0 Then
                                ' A list-1 match ends the loop at once, so candidates after it are
                                ' never inspected.
                                If (Not colClassname1 Is Nothing) AndAlso (colClassname1.Count > 0) AndAlso
                                    colClassname1.Contains(classname) AndAlso minPriority > 1 Then
                                    '水泥地面
                                    maxupHeight = reov.upHeight
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                    Exit For
                                ElseIf (Not colClassname2 Is Nothing) AndAlso (colClassname2.Count > 0) AndAlso
                                    colClassname2.Contains(classname) AndAlso minPriority > 2 Then
                                    '边缘
                                    maxupHeight = reov.upHeight
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                    minPriority = 2
                                    ' Continue For keeps a class match from also running the
                                    ' height fallback below.
                                    Continue For
                                ElseIf (Not colClassname3 Is Nothing) AndAlso (colClassname3.Count > 0) AndAlso
                                    colClassname3.Contains(classname) AndAlso minPriority > 3 Then
                                    '镶嵌带（链条）
                                    maxupHeight = reov.upHeight
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                    minPriority = 3
                                    Continue For
                                ElseIf (Not colClassname4 Is Nothing) AndAlso (colClassname4.Count > 0) AndAlso
                                    colClassname4.Contains(classname) AndAlso minPriority > 4 Then
                                    '保温带
                                    maxupHeight = reov.upHeight
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                    minPriority = 4
                                    Continue For
                                ElseIf (Not colClassname5 Is Nothing) AndAlso (colClassname5.Count > 0) AndAlso
                                    colClassname5.Contains(classname) AndAlso minPriority > 5 Then
                                    '基础梁
                                    maxupHeight = reov.upHeight
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                    minPriority = 5
                                    Continue For
                                End If
                            End If
                            ' As in the Collection overload, the fallback fills the bounds only
                            ' while myid is 0; a later list-2 to list-5 match still overwrites
                            ' them.
                            If myid = 0 Then
                                If reov.upHeight > maxupHeight Then
                                    maxupHeight = reov.upHeight
                                    myid = reov.id
                                End If
                                If reov.downHeight < maxdownHeight Then
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                End If
                            End If
                        Next
                        ' One record per qualifying region is appended, in the order GetAllClose
                        ' produced the regions.
                        Dim myovobj As New OverObjClass
                        myovobj.obj = Curum
                        myovobj.id = myid
                        myovobj.upHeight = maxupHeight
                        myovobj.downHeight = maxdownHeight
                        reObjParam.Add(myovobj)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取重叠物体不重复返回集合对象（图元为union）
    ''' 构件属性值满足相应条件只能返回一个图元（优先返回属性值优先的）
    ''' （类依次：地，边缘，镶嵌带（链条），保温带）
    ''' </summary>
    ''' <param name="curOverObj">当前物体</param>
    ''' <param name="ObjParam">输入集合对象</param>
    ''' <param name="reObjParam">返回集合对象</param>
    ''' <remarks></remarks>
    Public Sub GetOverObjWithoutRepeat(ByVal curOverObj As OverObjClass, ByVal ObjParam As Collection, ByRef reObjParam As Collection)
        ' Chooses the winner by each candidate's own priority field instead of Revit class names;
        ' a lower number ranks higher.
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then Exit Sub
        Call CadObj.GetRealFno(1, 99) '获取实际的最大最小层
        Dim ReOverDataObj As New GraphicsBlockDataClass
        ReOverDataObj.DrawObj(curOverObj.obj, curOverObj.id)
        For i As Integer = 1 To ObjParam.Count
            Dim ReovObj As OverObjClass = ObjParam.Item(i)
            ReOverDataObj.DrawObj(ReovObj.obj, ReovObj.id)
        Next

        reObjParam = New Collection
        Dim Tclose As New CloseClassNew
        Dim myAllCloseP() As Collection = Nothing
        ReOverDataObj.DelSameObj()
        Call Tclose.SetData(ReOverDataObj.Tkeylist, ReOverDataObj.BlockInfoDic)


        Tclose.GetAllClose(myAllCloseP)

        If Not myAllCloseP Is Nothing Then
            For i As Integer = 0 To myAllCloseP.Length - 1
                Dim Curum As UnionBlock = Nothing
                Dim myid As Integer = 0
                ' minPriority is reset per region here, and its final value is copied into the
                ' output record, so callers can see which rank won.
                Dim minPriority As Integer = Integer.MaxValue
                Tclose.UnionPsToUnion(myAllCloseP(i), Curum)
                Dim ptUnion As PointDouble = LayerObjectClass.GetUnionIntPt(Curum)
                If LayerObjectClass.IsVisible(curOverObj.obj, ptUnion) AndAlso
                   OverlayClass.IsOverGraphy1(curOverObj.obj, Curum) Then
                    Dim myOverObjclass() As OverObjClass = Nothing '保存符合的
                    ' Holes are not considered in this overload; candidates pass on the three
                    ' geometry tests alone.
                    For uIndex As Integer = 1 To ObjParam.Count
                        Dim reov As OverObjClass = ObjParam.Item(uIndex)
                        If LayerObjectClass.IsVisible(reov.obj, ptUnion) AndAlso
                            LayerObjectClass.IsFullContain(reov.obj, Curum) AndAlso
                            OverlayClass.IsOverGraphy1(reov.obj, Curum) Then
                            If myOverObjclass Is Nothing Then
                                ReDim myOverObjclass(0)
                            Else
                                ReDim Preserve myOverObjclass(myOverObjclass.Length)
                            End If
                            myOverObjclass(myOverObjclass.Length - 1) = ObjParam.Item(uIndex)
                        End If
                    Next
                    If Not myOverObjclass Is Nothing Then
                        Dim maxupHeight As Integer = Integer.MinValue
                        Dim maxdownHeight As Integer = Integer.MaxValue

                        '添加根据标高范围自动匹配水泥地面
                        For myIndex As Integer = 0 To myOverObjclass.Length - 1
                            Dim reov As OverObjClass = myOverObjclass(myIndex)
                            ' Priority 1 is taken at once and ends the scan. Its heights
                            ' replace bounds set by earlier, worse picks.
                            If reov.priority = 1 Then
                                minPriority = 1
                                maxupHeight = Integer.MinValue
                                maxdownHeight = Integer.MaxValue
                                myid = reov.id
                                ' Against the freshly reset extremes these comparisons succeed for
                                ' ordinary heights, so the bounds become exactly this candidate's
                                ' up and down heights.
                                If reov.upHeight > maxupHeight Then
                                    maxupHeight = reov.upHeight
                                    myid = reov.id
                                End If
                                If reov.downHeight < maxdownHeight Then
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                End If
                                Exit For
                            ElseIf reov.priority < minPriority Then
                                ' A strictly lower priority discards the earlier pick entirely,
                                ' while an equal priority keeps the first one met. Example: A
                                ' (priority 3, up 10, down 0, id 5) then B (priority 2, up 8, down
                                ' 2, id 7) moves min from 3 to 2 and ends with bounds 8/2 and id
                                ' 7. With B first, A's 3 is not below 2 and is ignored.
                                minPriority = reov.priority
                                maxupHeight = Integer.MinValue
                                maxdownHeight = Integer.MaxValue
                                myid = reov.id
                                If reov.upHeight > maxupHeight Then
                                    maxupHeight = reov.upHeight
                                    myid = reov.id
                                End If
                                If reov.downHeight < maxdownHeight Then
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                End If
                            End If
                            ' Reached only when the priority branches leave myid at 0, for example
                            ' a first candidate whose priority is Integer.MaxValue, which never
                            ' passes the less-than test. The bounds then move towards the highest
                            ' up and lowest down height seen.
                            If myid = 0 Then
                                If reov.upHeight > maxupHeight Then
                                    maxupHeight = reov.upHeight
                                    myid = reov.id
                                End If
                                If reov.downHeight < maxdownHeight Then
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                End If
                            End If
                        Next

                        Dim myovobj As New OverObjClass
                        myovobj.obj = Curum
                        myovobj.id = myid
                        ' If no candidate had a priority below Integer.MaxValue, the record
                        ' carries Integer.MaxValue as its priority.
                        myovobj.priority = minPriority
                        myovobj.upHeight = maxupHeight
                        myovobj.downHeight = maxdownHeight
                        reObjParam.Add(myovobj)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取重叠物体不重复返回集合对象（图元为union）
    ''' 构件属性值满足相应条件只能返回一个图元（优先返回属性值优先的）
    ''' （类依次：地，边缘，镶嵌带（链条），保温带）
    ''' </summary>
    ''' <param name="curOverObj">当前物体</param>
    ''' <param name="ObjParam">输入集合对象</param>
    ''' <param name="reObjParam">返回集合对象</param>
    ''' <remarks></remarks>
    Public Sub GetOverObjWithoutRepeat(ByVal curOverObj As OverObjClass, ByVal ObjParam As List(Of OverObjClass), ByRef reObjParam As List(Of OverObjClass))
        ' List twin of the priority-based overload: same selection, List input and output, no hole
        ' handling.
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then Exit Sub
        Call GraphicsMathLib.PubModule.CadObj.GetRealFno(1, 99) '获取实际的最大最小层
        Dim ReOverDataObj As New GraphicsBlockDataClass
        ReOverDataObj.DrawObj(curOverObj.obj, curOverObj.id)
        For Each ReovObj In ObjParam
            ReOverDataObj.DrawObj(ReovObj.obj, ReovObj.id)
        Next
        reObjParam = New List(Of OverObjClass)
        Dim Tclose As New GraphicsMathLib.CloseClassNew
        Dim myAllCloseP() As Collection = Nothing
        ReOverDataObj.DelSameObj()
        Call Tclose.SetData(ReOverDataObj.Tkeylist, ReOverDataObj.BlockInfoDic)

        Tclose.GetAllClose(myAllCloseP)

        If Not myAllCloseP Is Nothing Then
            For i As Integer = 0 To myAllCloseP.Length - 1
                Dim Curum As UnionBlock = Nothing
                Dim myid As Integer = 0
                ' Declared inside the region loop, so each region starts its rank comparison from
                ' scratch.
                Dim minPriority As Integer = Integer.MaxValue
                Tclose.UnionPsToUnion(myAllCloseP(i), Curum)
                Dim ptUnion As PointDouble = LayerObjectClass.GetUnionIntPt(Curum)
                If LayerObjectClass.IsVisible(curOverObj.obj, ptUnion) AndAlso _
                    OverlayClass.IsOverGraphy1(curOverObj.obj, Curum) Then
                    Dim myOverObjclass() As OverObjClass = Nothing '保存符合的
                    ' Keeps candidates in ObjParam order; with equal priorities the earliest one
                    ' in that order supplies the id and heights.
                    For Each reov In ObjParam
                        If LayerObjectClass.IsVisible(reov.obj, ptUnion) AndAlso _
                            LayerObjectClass.IsFullContain(reov.obj, Curum) AndAlso _
                            OverlayClass.IsOverGraphy1(reov.obj, Curum) Then
                            If myOverObjclass Is Nothing Then
                                ReDim myOverObjclass(0)
                            Else
                                ReDim Preserve myOverObjclass(myOverObjclass.Length)
                            End If
                            myOverObjclass(myOverObjclass.Length - 1) = reov
                        End If
                    Next
                    If Not myOverObjclass Is Nothing Then
                        Dim maxupHeight As Integer = Integer.MinValue
                        Dim maxdownHeight As Integer = Integer.MaxValue
                        '添加根据标高范围自动匹配水泥地面
                        For myIndex As Integer = 0 To myOverObjclass.Length - 1
                            Dim reov As OverObjClass = myOverObjclass(myIndex)
                            ' Priority 1 ends the scan and replaces bounds set by earlier
                            ' picks.
                            If reov.priority = 1 Then
                                minPriority = 1
                                maxupHeight = Integer.MinValue
                                maxdownHeight = Integer.MaxValue
                                myid = reov.id
                                If reov.upHeight > maxupHeight Then
                                    maxupHeight = reov.upHeight
                                    myid = reov.id
                                End If
                                If reov.downHeight < maxdownHeight Then
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                End If
                                Exit For
                            ElseIf reov.priority < minPriority Then
                                ' Strict less-than: a later candidate with the same priority never
                                ' replaces the current pick.
                                minPriority = reov.priority
                                maxupHeight = Integer.MinValue
                                maxdownHeight = Integer.MaxValue
                                myid = reov.id
                                If reov.upHeight > maxupHeight Then
                                    maxupHeight = reov.upHeight
                                    myid = reov.id
                                End If
                                If reov.downHeight < maxdownHeight Then
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                End If
                            End If
                            ' Only candidates that leave myid at 0 reach this, such as one with
                            ' priority Integer.MaxValue and no earlier pick.
                            If myid = 0 Then
                                If reov.upHeight > maxupHeight Then
                                    maxupHeight = reov.upHeight
                                    myid = reov.id
                                End If
                                If reov.downHeight < maxdownHeight Then
                                    maxdownHeight = reov.downHeight
                                    myid = reov.id
                                End If
                            End If
                        Next
                        ' The output copies the region shape, not any candidate outline, together
                        ' with the winning id, rank and bounds.
                        Dim myovobj As New OverObjClass
                        myovobj.obj = Curum
                        myovobj.id = myid
                        myovobj.priority = minPriority
                        myovobj.upHeight = maxupHeight
                        myovobj.downHeight = maxdownHeight
                        reObjParam.Add(myovobj)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 把按层分成一组一组排序
    ''' </summary>
    ''' <param name="colLevelGraphy"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OrderAreaGraphysByElevation(ByVal colLevelGraphy As List(Of LevelAreaGraphy)) As List(Of List(Of LevelAreaGraphy))
        ' A missing list returns Nothing, while an empty list returns an empty list of bands
        ' because no heights are collected.
        If colLevelGraphy Is Nothing Then Return Nothing
        Dim collevelndex As New List(Of List(Of LevelAreaGraphy))
        Dim arr() As Double = Nothing
        For Each kpgraphy As LevelAreaGraphy In colLevelGraphy
            '获取层数据
            If arr Is Nothing Then
                ' The first item adds both its heights without comparing them, so equal up and
                ' down values can enter twice; the dedup pass below removes that.
                ReDim arr(1)
                arr(0) = kpgraphy.upheight
                arr(1) = kpgraphy.downheight
            Else
                Dim myupbool As Boolean = False
                Dim mydownbool As Boolean = False
                ' Later items add each height only if no exactly equal Double is already present.
                For Each myv As Double In arr
                    If myv = kpgraphy.upheight Then
                        myupbool = True

                    End If
                    If myv = kpgraphy.downheight Then
                        mydownbool = True
                    End If

                Next
                If myupbool = False Then
                    ReDim Preserve arr(arr.Length)
                    arr(arr.Length - 1) = kpgraphy.upheight
                End If
                If mydownbool = False Then
                    ReDim Preserve arr(arr.Length)
                    arr(arr.Length - 1) = kpgraphy.downheight
                End If
            End If
        Next
        ' Second pass removes repeats by value and keeps first-seen order before sorting.
        Dim mylist As New ArrayList
        Dim myarr() As Double = Nothing
        If Not arr Is Nothing Then
            For i As Integer = 0 To arr.Length - 1
                If Not mylist.Contains(arr(i)) Then
                    mylist.Add(arr(i))
                    If myarr Is Nothing Then
                        ReDim myarr(0)
                    Else
                        ReDim Preserve myarr(myarr.Length)
                    End If
                    myarr(myarr.Length - 1) = arr(i)
                End If
            Next
        End If
        arr = myarr
        If Not arr Is Nothing Then
            ' Exchange sort into descending order: after pass i, arr(i) holds the largest
            ' remaining value. Example: heights 10, 0, 5 become 10, 5, 0.
            For i As Integer = 0 To arr.Length - 2
                For j As Integer = i + 1 To arr.Length - 1
                    Dim myvalue As Double = 0
                    If arr(i) < arr(j) Then
                        myvalue = arr(i)
                        arr(i) = arr(j)
                        arr(j) = myvalue
                    End If
                Next
            Next
        End If
        If Not arr Is Nothing Then
            Dim indexmax As Integer = 0
            ' Each neighbouring pair forms one band, upper edge first, so n distinct heights give
            ' n - 1 bands. A single distinct height, such as an item with up and down both 3,
            ' gives no bands and an empty result.
            For i As Integer = 0 To arr.Length - 2
                indexmax = i + 1
                Dim UpHeight1 As Double = arr(i)
                Dim DownHeight1 As Double = arr(indexmax)
                Dim ktlist As New List(Of LevelAreaGraphy)
                For Each kpgraphy As LevelAreaGraphy In colLevelGraphy
                    ' Band and item heights are rounded with CInt before IsCross, so fractional
                    ' heights compare at whole-number precision, and values outside the Integer
                    ' range raise an OverflowException.
                    Dim higheobj As Integer = CInt(UpHeight1)
                    Dim downeobj As Integer = CInt(DownHeight1)
                    Dim kugeobj As Integer = CInt(kpgraphy.upheight)
                    Dim kugdemy As Integer = CInt(kpgraphy.downheight)
                    Dim myindex As Integer = 0
                    ' Which items join a band depends wholly on IsCross with these four rounded
                    ' values.
                    If IsCross(higheobj, downeobj, kugeobj, kugdemy, myindex) Then
                        ' Each match is a new object: the band's Double edges replace the item's
                        ' own heights, while areaGraphy and elem are taken from the source item.
                        Dim objkp As New LevelAreaGraphy
                        objkp.upheight = UpHeight1
                        objkp.downheight = DownHeight1
                        objkp.areaGraphy = kpgraphy.areaGraphy
                        objkp.elem = kpgraphy.elem
                        ktlist.Add(objkp)
                    End If
                Next
                ' A band is added even when no item crosses it, so the result count always equals
                ' the number of bands.
                collevelndex.Add(ktlist)
            Next
        End If
        Return collevelndex
    End Function

    ''' <summary>
    ''' 把按层分成一组一组排序
    ''' </summary>
    ''' <param name="colLevelGraphy"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OrderAreaGraphysByElevation(ByVal colLevelGraphy As List(Of OverObjClass)) As List(Of List(Of OverObjClass))
        ' Same banding as the LevelAreaGraphy version, applied to OverObjClass items; an empty
        ' list gives an empty result.
        If colLevelGraphy Is Nothing Then Return Nothing
        Dim collevelndex As New List(Of List(Of OverObjClass))
        Dim arr() As Double = Nothing
        For Each kpgraphy As OverObjClass In colLevelGraphy
            '获取层数据
            If arr Is Nothing Then
                ReDim arr(1)
                arr(0) = kpgraphy.upHeight
                arr(1) = kpgraphy.downHeight
            Else
                Dim myupbool As Boolean = False
                Dim mydownbool As Boolean = False
                For Each myv As Double In arr
                    ' Exact equality is used, so two heights that differ by any amount become
                    ' separate band edges.
                    If myv = kpgraphy.upHeight Then
                        myupbool = True

                    End If
                    If myv = kpgraphy.downHeight Then
                        mydownbool = True
                    End If

                Next
                If myupbool = False Then
                    ReDim Preserve arr(arr.Length)
                    arr(arr.Length - 1) = kpgraphy.upHeight
                End If
                If mydownbool = False Then
                    ReDim Preserve arr(arr.Length)
                    arr(arr.Length - 1) = kpgraphy.downHeight
                End If
            End If
        Next
        Dim mylist As New ArrayList
        Dim myarr() As Double = Nothing
        If Not arr Is Nothing Then
            For i As Integer = 0 To arr.Length - 1
                If Not mylist.Contains(arr(i)) Then
                    mylist.Add(arr(i))
                    If myarr Is Nothing Then
                        ReDim myarr(0)
                    Else
                        ReDim Preserve myarr(myarr.Length)
                    End If
                    myarr(myarr.Length - 1) = arr(i)
                End If
            Next
        End If
        arr = myarr
        If Not arr Is Nothing Then
            For i As Integer = 0 To arr.Length - 2
                For j As Integer = i + 1 To arr.Length - 1
                    Dim myvalue As Double = 0
                    ' Swaps whenever a later value is larger, leaving arr in descending order with
                    ' the highest edge first.
                    If arr(i) < arr(j) Then
                        myvalue = arr(i)
                        arr(i) = arr(j)
                        arr(j) = myvalue
                    End If
                Next
            Next
        End If
        Dim Mycol As New Collection
        If Not arr Is Nothing Then
            Dim indexmax As Integer = 0
            ' Example: items with ranges 10..0 and 5..0 give edges 10, 5, 0 and bands (10, 5) and
            ' (5, 0).
            For i As Integer = 0 To arr.Length - 2
                indexmax = i + 1
                Dim UpHeight1 As Double = arr(i)
                Dim DownHeight1 As Double = arr(indexmax)
                Dim ktlist As New List(Of OverObjClass)
                For Each kpgraphy As OverObjClass In colLevelGraphy
                    ' Band edges go through CInt before IsCross, while item heights are passed as
                    ' they are.
                    Dim higheobj As Integer = CInt(UpHeight1)
                    Dim downeobj As Integer = CInt(DownHeight1)
                    Dim kugeobj As Integer = kpgraphy.upHeight
                    Dim kugdemy As Integer = kpgraphy.downHeight
                    Dim myindex As Integer = 0
                    If IsCross(higheobj, downeobj, kugeobj, kugdemy, myindex) Then
                        ' The copy keeps obj, id and priority from the source item. A record from
                        ' GetOverObjWithoutRepeat therefore keeps its chosen id and rank in every
                        ' band it falls into, with the band's edges as its heights.
                        Dim objkp As New OverObjClass
                        objkp.upHeight = CInt(UpHeight1)
                        objkp.downHeight = CInt(DownHeight1)
                        objkp.obj = kpgraphy.obj
                        objkp.id = kpgraphy.id
                        objkp.priority = kpgraphy.priority
                        ktlist.Add(objkp)
                    End If
                Next
                ' Empty bands are kept, so band k in the result always matches the k-th pair of
                ' sorted edges.
                collevelndex.Add(ktlist)
            Next
        End If
        Return collevelndex
    End Function
#End Region


End Class
