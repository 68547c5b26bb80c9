' Measures how much of a room or floor decoration outline in plan is covered by crossing walls,
' and selects the boards that relate to a decoration outline by both height and plan overlap. The
' three public area functions follow one path. They filter the candidate walls by vertical range,
' build each wall's footprint from its extended midline and thickness, and clip that footprint
' against the outline. The clipped pieces go to AddTwoCollection together with the caller's
' colLdmBoardHoleAndPoleParam, and GetOverObjWithoutRepeat then reads that collection. Finally the
' area is summed over pieces whose element passes IsTWall or IsJBQ. col3DCheckId comes back
' holding each contributing element id once, and the two private board functions test either the
' lower or the upper half of an element.
#Region "Imports"

Option Strict Off
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Creation
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports Autodesk.Revit.DB.Structure
Imports ADWin = AdWindows

Imports ElevationLib.MemoryProperDataClass
Imports CptLib.ControlElementClass
Imports RevitCXConversionLib
Imports RevitCXConversionLib.RevitCXCommon
Imports System.Windows.Forms
Imports ProjectXmlAndImge
Imports BaseControlLib
Imports ElevationLib
Imports System.Windows
Imports System.Windows.Controls
Imports CptLib
Imports DevExpress
Imports DevExpress.XtraTreeList
Imports CptLib.ControlElementClass.MenuFinish
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraPrinting
Imports System.Drawing
Imports CptLib.ControlInterface
Imports CptLib.ComponentSet
Imports CptLib.GlobalEnum
Imports CptLib.ControlElementClass.LdmUpAndDownLine
Imports CadLib
Imports System.Drawing.Drawing2D
Imports Graphics2DLib
Imports CadLib.BaseGraphy
Imports CadLib.RgbLib
Imports DevExpress.Utils
Imports System.Windows.Forms.TreeListView
Imports ComponentLib
Imports GraphicsMathLib

#End Region
Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' Collects, from the cached intersections of a pole, the other elements whose component class
    ''' name equals one of seven fixed strings. When single- or partial-component calculation is
    ''' active it returns before assigning colCrossWallLB, so the caller's value is left as it was.
    ''' Otherwise the caller always receives a fresh collection, which is empty when the pole has no
    ''' cached entry.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub GetLDMPoleCrossWallLB(ByVal pole As Element, ByRef colCrossWallLB As Collection)
        '土建专业才需要处理
        If IsSingleComponentCalc Or IsSomeComponentCalc Then
            Exit Sub
        End If
        colCrossWallLB = New Collection()
        '获取立柱相交相关立板
        If Not colIntersetElems Is Nothing AndAlso colIntersetElems.Count > 0 AndAlso colIntersetElems.Contains(pole.Id.IntegerValue) Then
            ' colIntersetElems is keyed by element id as text. The Contains check above passes the
            ' integer id, which Option Strict Off converts to the same text, so this lookup finds
            ' the entry that check confirmed.
            Dim colIntersetEntity As Collection = colIntersetElems.Item(CStr(pole.Id.IntegerValue))
            If Not colIntersetEntity Is Nothing AndAlso colIntersetEntity.Count > 0 Then
                For Each elem As Element In colIntersetEntity
                    ' A pole can be listed among its own intersections, so its own id is skipped.
                    If elem.Id.IntegerValue <> pole.Id.IntegerValue Then
                        ' The class name is resolved against the element's own Document rather
                        ' than m_doc, using a fixed string argument.
                        Dim strFamilyName = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, elem.Document, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                        Select Case strFamilyName
                            ' Only these seven constants select an element; their order inside the
                            ' Case list has no effect, and anything else is ignored.
                            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4468),
                                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4478),
                                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4488),
                                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4500),
                                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4520),
                                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4512),
                                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4540)
                                colCrossWallLB.Add(elem)
                        End Select
                    End If
                Next
            End If
        End If
    End Sub


    '' <summary>
    ''  获取碰撞区域面积
    ''  最新   2017年6月19日17:24:06
    '' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Function GetRoomTQArea(ByVal room As Element, ByVal roomHeight As Double, ByVal ldmAreaGraphy As GraphicsWithHole,
                                  ByVal colCrossJBQ As Collection, ByRef colLdmBoardHoleAndPoleParam As Collection,
                                  ByRef col3DCheckId As Collection) As Double
        ' Returns the plan area of the room's outline covered by walls that cross the room's
        ' height, counting only pieces whose wall passes IsTWall. With no candidate walls it
        ' returns 0 before touching either ByRef collection.
        If colCrossJBQ Is Nothing OrElse colCrossJBQ.Count = 0 Then
            Return 0
        End If
        '将相交立板界面、开洞以及相交立柱轮廓放入集合 
        Dim colIntersetObj As Collection = New Collection()
        Dim overObj As OverObjClass
        For Each jbq As Element In colCrossJBQ
            Dim upHeight As Integer = 0
            Dim downHeight As Integer = 0
            ' The wall's absolute top and bottom come back through the ByRef integers and are
            ' later stored on every piece cut from this wall.
            GetWallAbsoluteUDHeight(jbq.Document, jbq, upHeight, downHeight)
            Dim jbqgraphy As GraphicsBlock
            Dim midObj As GraphicsBlock
            Dim width As Double
            ' roomHeight is passed as both the upper and lower bound, so the room is tested as a
            ' single level against the wall's span. Unlike the two entity versions below, no wall
            ' is rejected for failing to rise above it.
            If BaseGraphy.IsCross(roomHeight, roomHeight, upHeight, downHeight, 0) Then
                jbqgraphy = BaseGraphy.GetWallGraphy(jbq)
                midObj = BaseGraphy.GetWallMidlineObj(jbq)

                '获取墙的宽度
                width = GetWallPlyByType(m_doc, jbq)

                '用中线获得立板的面
                midObj = GetExtendWallLocation(midObj, jbq, colCrossJBQ)
                ' The footprint is rebuilt from the midline after GetExtendWallLocation has
                ' adjusted it against the other walls in colCrossJBQ, with half the wall thickness
                ' from GetWallPlyByType as the second argument.
                jbqgraphy = BaseGraphy.GetAreaObj(midObj, width / 2)

                ' IsOverGraphy1 is the yes/no overlap test. Only walls that pass it are clipped by
                ' GetOverGraphy, which returns the overlap through objs as an array of pieces.
                If jbqgraphy IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(ldmAreaGraphy.areaObj, jbqgraphy) Then
                    Dim objs() As GraphicsBlock = Nothing
                    Call OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, ldmAreaGraphy.areaObj, jbqgraphy, objs)
                    ' A wall that tests as overlapping but clips to no pieces is skipped, and the
                    ' loop carries on with the next wall.
                    If objs Is Nothing OrElse objs.Length = 0 Then
                        Continue For
                    End If
                    ' One wall can cut the outline into several pieces. Each piece becomes its own
                    ' OverObjClass carrying the wall id and the wall's heights, so later steps
                    ' know which element and level it belongs to.
                    For Each obj As GraphicsBlock In objs
                        overObj = New OverObjClass
                        overObj.obj = obj
                        overObj.id = jbq.Id.IntegerValue
                        overObj.upHeight = upHeight
                        overObj.downHeight = downHeight
                        colIntersetObj.Add(overObj)
                    Next
                End If
            End If

        Next
        ' If no wall overlaps, the covered area is 0 and AddTwoCollection is never called.
        If colIntersetObj.Count = 0 Then
            Return 0
        End If
        ' The clipped pieces are combined into the caller's colLdmBoardHoleAndPoleParam, passed by
        ' reference, which is the collection the overlap step below reads. A Nothing or empty
        ' result ends with 0.
        AddTwoCollection(colIntersetObj, Nothing, colLdmBoardHoleAndPoleParam)
        If colLdmBoardHoleAndPoleParam Is Nothing OrElse colLdmBoardHoleAndPoleParam.Count = 0 Then
            Return 0
        End If

        '2.获取布置区域与开洞、已布立柱的碰撞面积
        Dim jbqOrderId As Collection = New Collection()
        ' jbqOrderId holds five fixed strings, each stored under itself as key, and is handed to
        ' GetOverObjWithoutRepeat. Collection.Add throws on a repeated key, so the five must stay
        ' distinct.
        jbqOrderId.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16506), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16506))
        jbqOrderId.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3796), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3796))
        jbqOrderId.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6850), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6850))
        jbqOrderId.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3334), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3334))
        jbqOrderId.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6860), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6860))
        Dim tqObjCol As Collection = Nothing
        ' ldmObj stands for the decoration outline itself, holes included, and is the object the
        ' pieces are compared against.
        Dim ldmObj As New OverObjClass
        ldmObj.obj = ldmAreaGraphy.areaObj
        ldmObj.holes = ldmAreaGraphy.holeObjs
        '地面的立柱  只和上方的立板有关系
        ldmObj.upHeight = roomHeight
        ldmObj.downHeight = roomHeight
        ' The room's own id tags the outline, so it can be told apart from the wall pieces.
        ldmObj.id = room.Id.IntegerValue
        ' tqObjCol starts as Nothing and is filled by reference. If the call yields nothing, the
        ' loop below is skipped and the result stays 0.
        GetOverObjWithoutRepeat(ldmObj, jbqOrderId, Nothing, colLdmBoardHoleAndPoleParam, tqObjCol)
        Dim tqArea As Double = 0
        Dim mProperData As New Judgement()
        If Not tqObjCol Is Nothing AndAlso tqObjCol.Count > 0 Then
            ' VB Collection indices are 1-based, hence 1 To Count.
            For i As Integer = 1 To tqObjCol.Count
                Dim tqObj As OverObjClass
                tqObj = tqObjCol.Item(i)
                ' Pieces with id 0 are not tied to an element and are skipped. Other ids are
                ' resolved in m_doc before the IsTWall test.
                If Not IsDBNull(tqObj.id) AndAlso tqObj.id <> 0 Then
                    Dim ele As Element = m_doc.GetElement(New ElementId(tqObj.id))
                    If mProperData.IsTWall(m_doc, ele) Then
                        ' Area is summed per piece, so a wall that clips into two pieces
                        ' contributes both; for example, pieces of 1.2 and 0.8 from one wall add
                        ' 2.0.
                        tqArea += tqObj.obj.CalcArea()
                        ' Collection.Add throws on an existing key, so this check records each id
                        ' once even when the same wall yields several pieces.
                        If Not col3DCheckId.Contains(tqObj.id.ToString()) Then
                            col3DCheckId.Add(tqObj.id, tqObj.id.ToString())
                        End If

                    End If
                End If
            Next
        End If

        Return tqArea
    End Function

    '' <summary>
    ''目前立板和静压区都使用这个函数计算  顶棚也这样处理吧
    '' 由于获取立板不再滤过立板的高度 根据高度滤过的函数getLdmRelationJBQ 但是获取相交的的得到的是所有的立板 返回所有相交的立板
    '' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Function GetLDMTQAreaByEntity(ByVal ldm As Element, ByVal ldmAreaGraphy As GraphicsWithHole,
                                          ByVal colCrossJBQ As Collection, ByRef colLdmBoardHoleAndPoleParam As Collection,
                                          ByRef col3DCheckId As Collection) As Double
        ' Same pipeline as GetRoomTQArea, but the element's absolute top and bottom replace the
        ' single room level. Only walls whose top is strictly higher than the element's top are
        ' clipped, and pieces are summed when IsTWall holds.
        If colCrossJBQ Is Nothing OrElse colCrossJBQ.Count = 0 Then
            Return 0
        End If
        Dim upHeight As Integer = 0
        Dim downHeight As Integer = 0
        ' The element's heights come from the board helper, while each wall's heights come from
        ' the wall helper inside the loop.
        GetBoardAbsoluteUDHeight(m_doc, ldm, upHeight, downHeight)

        '将相交立板界面、开洞以及相交立柱轮廓放入集合 
        Dim colIntersetObj As Collection = New Collection()
        Dim overObj As OverObjClass
        For Each jbq As Element In colCrossJBQ
            Dim upHeightJBQ As Integer = 0
            Dim downHeightJBQ As Integer = 0
            GetWallAbsoluteUDHeight(jbq.Document, jbq, upHeightJBQ, downHeightJBQ)
            Dim jbqgraphy As GraphicsBlock
            Dim midObj As GraphicsBlock
            Dim width As Double
            If BaseGraphy.IsCross(upHeight, downHeight, upHeightJBQ, downHeightJBQ, 0) Then
                ' The test is strict. With an element spanning 120 to 0, a wall spanning 3000 to 0
                ' is kept, while a wall whose top is also 120 is dropped even if IsCross accepts
                ' it.
                If upHeightJBQ > upHeight Then
                    jbqgraphy = BaseGraphy.GetWallGraphy(jbq)
                    midObj = BaseGraphy.GetWallMidlineObj(jbq)
                    '获取墙的宽度
                    width = GetWallPlyByType(m_doc, jbq)
                    ' A wall without a midline is skipped here before GetExtendWallLocation is
                    ' called.
                    If midObj Is Nothing Then
                        Continue For
                    End If
                    '用中线获得立板的面
                    midObj = GetExtendWallLocation(midObj, jbq, colCrossJBQ)
                    jbqgraphy = BaseGraphy.GetAreaObj(midObj, width / 2)

                    If jbqgraphy IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(ldmAreaGraphy.areaObj, jbqgraphy) Then
                        Dim objs() As GraphicsBlock = Nothing
                        Call OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, ldmAreaGraphy.areaObj, jbqgraphy, objs)
                        If objs Is Nothing OrElse objs.Length = 0 Then
                            Continue For
                        End If
                        For Each obj As GraphicsBlock In objs
                            overObj = New OverObjClass
                            overObj.obj = obj
                            overObj.id = jbq.Id.IntegerValue
                            ' Pieces keep the wall's heights, while ldmObj below carries the
                            ' element's heights.
                            overObj.upHeight = upHeightJBQ
                            overObj.downHeight = downHeightJBQ
                            colIntersetObj.Add(overObj)
                        Next
                    End If
                End If
            End If

        Next
        If colIntersetObj.Count = 0 Then
            Return 0
        End If
        AddTwoCollection(colIntersetObj, Nothing, colLdmBoardHoleAndPoleParam)
        If colLdmBoardHoleAndPoleParam Is Nothing OrElse colLdmBoardHoleAndPoleParam.Count = 0 Then
            Return 0
        End If

        '2.获取立板布置区域与开洞、已布立柱的碰撞面积
        Dim jbqOrderId As Collection = New Collection()
        jbqOrderId.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16506), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16506))
        jbqOrderId.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3796), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3796))
        jbqOrderId.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6850), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6850))
        jbqOrderId.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3334), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3334))
        jbqOrderId.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6860), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6860))
        Dim tqObjCol As Collection = Nothing
        Dim ldmObj As New OverObjClass
        ldmObj.obj = ldmAreaGraphy.areaObj
        ldmObj.holes = ldmAreaGraphy.holeObjs
        ' The element's absolute range goes on ldmObj here, in place of the room level used in
        ' GetRoomTQArea.
        ldmObj.upHeight = upHeight
        ldmObj.downHeight = downHeight
        ldmObj.id = ldm.Id.IntegerValue
        GetOverObjWithoutRepeat(ldmObj, jbqOrderId, Nothing, colLdmBoardHoleAndPoleParam, tqObjCol)
        Dim tqArea As Double = 0
        Dim mProperData As New Judgement()
        If Not tqObjCol Is Nothing AndAlso tqObjCol.Count > 0 Then
            For i As Integer = 1 To tqObjCol.Count
                Dim tqObj As OverObjClass
                tqObj = tqObjCol.Item(i)
                If Not IsDBNull(tqObj.id) AndAlso tqObj.id <> 0 Then
                    Dim ele As Element = m_doc.GetElement(New ElementId(tqObj.id))
                    ' Only pieces from elements accepted by IsTWall add to the area and to
                    ' col3DCheckId.
                    If mProperData.IsTWall(m_doc, ele) Then
                        tqArea += tqObj.obj.CalcArea()
                        If Not col3DCheckId.Contains(tqObj.id.ToString()) Then
                            col3DCheckId.Add(tqObj.id, tqObj.id.ToString())
                        End If
                    End If
                End If
            Next
        End If

        Return tqArea
    End Function

    '' <summary>
    ''目前立板和静压区都使用这个函数计算  顶棚也这样处理吧
    '' 由于获取立板不再滤过立板的高度 根据高度滤过的函数getLdmRelationJBQ 但是获取相交的的得到的是所有的立板 返回所有相交的立板
    '' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Function GetLDMJBQAreaByEntity(ByVal ldm As Element, ByVal ldmAreaGraphy As GraphicsWithHole,
                                          ByVal colCrossJBQ As Collection,
                                          ByRef colLdmBoardHoleAndPoleParam As Collection,
                                          ByRef col3DCheckId As Collection) As Double
        ' Same pipeline and height filter as GetLDMTQAreaByEntity, but when summing, pieces count
        ' only if their element passes IsJBQ instead of IsTWall.
        If colCrossJBQ Is Nothing OrElse colCrossJBQ.Count = 0 Then
            Return 0
        End If
        Dim upHeight As Integer = 0
        Dim downHeight As Integer = 0
        GetBoardAbsoluteUDHeight(m_doc, ldm, upHeight, downHeight)

        '将相交立板界面、开洞以及相交立柱轮廓放入集合 
        Dim colIntersetObj As Collection = New Collection()
        Dim overObj As OverObjClass
        For Each jbq As Element In colCrossJBQ
            Dim upHeightJBQ As Integer = 0
            Dim downHeightJBQ As Integer = 0
            GetWallAbsoluteUDHeight(jbq.Document, jbq, upHeightJBQ, downHeightJBQ)
            Dim jbqgraphy As GraphicsBlock
            Dim midObj As GraphicsBlock
            Dim width As Double
            ' AndAlso short-circuits, so the top comparison only runs for walls IsCross accepts.
            ' The outcome matches the nested Ifs in GetLDMTQAreaByEntity.
            If BaseGraphy.IsCross(upHeight, downHeight, upHeightJBQ, downHeightJBQ, 0) AndAlso
                upHeightJBQ > upHeight Then
                jbqgraphy = BaseGraphy.GetWallGraphy(jbq)
                midObj = BaseGraphy.GetWallMidlineObj(jbq)
                '获取墙的宽度
                width = GetWallPlyByType(m_doc, jbq)
                '用中线获得立板的面
                midObj = GetExtendWallLocation(midObj, jbq, colCrossJBQ)
                jbqgraphy = BaseGraphy.GetAreaObj(midObj, width / 2)

                If jbqgraphy IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(ldmAreaGraphy.areaObj, jbqgraphy) Then
                    Dim objs() As GraphicsBlock = Nothing
                    Call OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, ldmAreaGraphy.areaObj, jbqgraphy, objs)
                    If objs Is Nothing OrElse objs.Length = 0 Then
                        Continue For
                    End If
                    For Each obj As GraphicsBlock In objs
                        overObj = New OverObjClass
                        overObj.obj = obj
                        overObj.id = jbq.Id.IntegerValue
                        overObj.upHeight = upHeightJBQ
                        overObj.downHeight = downHeightJBQ
                        colIntersetObj.Add(overObj)
                    Next
                End If
            End If

        Next
        If colIntersetObj.Count = 0 Then
            Return 0
        End If
        AddTwoCollection(colIntersetObj, Nothing, colLdmBoardHoleAndPoleParam)
        If colLdmBoardHoleAndPoleParam Is Nothing OrElse colLdmBoardHoleAndPoleParam.Count = 0 Then
            Return 0
        End If

        '2.获取立板布置区域与开洞、已布立柱的碰撞面积
        Dim jbqOrderId As Collection = New Collection()
        jbqOrderId.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16506), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16506))
        jbqOrderId.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3796), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3796))
        jbqOrderId.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6850), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6850))
        jbqOrderId.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3334), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3334))
        jbqOrderId.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6860), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6860))
        Dim tqObjCol As Collection = Nothing
        Dim ldmObj As New OverObjClass
        ldmObj.obj = ldmAreaGraphy.areaObj
        ldmObj.holes = ldmAreaGraphy.holeObjs
        ldmObj.upHeight = upHeight
        ldmObj.downHeight = downHeight
        ldmObj.id = ldm.Id.IntegerValue
        GetOverObjWithoutRepeat(ldmObj, jbqOrderId, Nothing, colLdmBoardHoleAndPoleParam, tqObjCol)
        Dim tqArea As Double = 0
        Dim mProperData As New Judgement()
        If Not tqObjCol Is Nothing AndAlso tqObjCol.Count > 0 Then
            For i As Integer = 1 To tqObjCol.Count
                Dim tqObj As OverObjClass
                tqObj = tqObjCol.Item(i)
                If Not IsDBNull(tqObj.id) AndAlso tqObj.id <> 0 Then
                    Dim ele As Element = m_doc.GetElement(New ElementId(tqObj.id))
                    ' IsJBQ decides which pieces count toward the area and which ids are recorded.
                    If mProperData.IsJBQ(m_doc, ele) Then
                        tqArea += tqObj.obj.CalcArea()
                        ' Guarding on the key keeps one entry per element, because a repeated Add
                        ' would throw.
                        If Not col3DCheckId.Contains(tqObj.id.ToString()) Then
                            col3DCheckId.Add(tqObj.id, tqObj.id.ToString())
                        End If
                    End If
                End If

            Next
        End If

        Return tqArea
    End Function


#Region "内部函数"


    ''' <summary>
    ''' Returns the boards from colCrossFloor that vertically meet the lower half of elem and whose
    ''' bottom footprint overlaps decoAraeGraphy. With no candidates or no outline it returns an
    ''' empty list, never Nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function GetLDMRelationBoard(ByVal colCrossFloor As Collection,
                                         ByVal elem As Element,
                                         ByVal decoAraeGraphy As GraphicsBlock) As List(Of Element)
        Dim listResult As New List(Of Element)
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 OrElse decoAraeGraphy Is Nothing Then
            Return listResult
        End If
        Dim upHeight As Integer = 0
        Dim downHeight As Integer = 0
        GetBoardAbsoluteUDHeight(m_doc, elem, upHeight, downHeight)
        For Each board As Element In colCrossFloor
            Dim upHeightJBQ As Integer = 0
            Dim downHeightJBQ As Integer = 0
            GetBoardAbsoluteUDHeight(m_doc, board, upHeightJBQ, downHeightJBQ)
            ' Each Integer is divided with /, which gives a Double, and the sum is rounded back to
            ' Integer under Option Strict Off with halves going to even. For example, top 3001 and
            ' bottom 2800 give 1500.5 + 1400 = 2900.5, which is stored as 2900.
            Dim halfHeight As Integer = upHeight / 2 + downHeight / 2
            ''有相交的也可以 是顶相交的也可以
            If BaseGraphy.IsCross(halfHeight, downHeight, upHeightJBQ, downHeightJBQ, 0) OrElse (downHeight = upHeightJBQ) Then

                ' Plan overlap uses the board's bottom face footprint, and a board for which none
                ' is built is skipped.
                Dim boundingObj As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(board)
                If boundingObj Is Nothing Then
                    Continue For
                End If
                If OverlayClass.IsOverGraphy1(boundingObj, decoAraeGraphy) Then
                    listResult.Add(board)
                End If
            End If
        Next
        Return listResult
    End Function

    ''' <summary>
    ''' Mirror of GetLDMRelationBoard for the upper half of elem. It returns overlapping boards in
    ''' the same way, and an empty list when there are no candidates or no outline.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function GetTPRelationBoard(ByVal colCrossFloor As Collection,
                                        ByVal elem As Element,
                                        ByVal decoAraeGraphy As GraphicsBlock) As List(Of Element)
        Dim listResult As New List(Of Element)
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 OrElse decoAraeGraphy Is Nothing Then
            Return listResult
        End If
        Dim upHeight As Integer = 0
        Dim downHeight As Integer = 0
        GetBoardAbsoluteUDHeight(m_doc, elem, upHeight, downHeight)
        For Each board As Element In colCrossFloor
            Dim upHeightJBQ As Integer = 0
            Dim downHeightJBQ As Integer = 0
            GetBoardAbsoluteUDHeight(m_doc, board, upHeightJBQ, downHeightJBQ)
            ' Same rounded midpoint as in GetLDMRelationBoard; for example, top 3000 and bottom
            ' 2800 give 2900.
            Dim halfHeight As Integer = upHeight / 2 + downHeight / 2
            ''有相交的也可以 是地相交的也可以
            If BaseGraphy.IsCross(upHeight, halfHeight, upHeightJBQ, downHeightJBQ, 0) OrElse (upHeight = upHeightJBQ) Then

                ' As in the lower-half version, the footprint is the board's bottom face, and a
                ' board with none is skipped.
                Dim boundingObj As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(board)
                If boundingObj Is Nothing Then
                    Continue For
                End If
                If OverlayClass.IsOverGraphy1(boundingObj, decoAraeGraphy) Then
                    listResult.Add(board)
                End If
            End If
        Next
        Return listResult
    End Function

#End Region

End Class
