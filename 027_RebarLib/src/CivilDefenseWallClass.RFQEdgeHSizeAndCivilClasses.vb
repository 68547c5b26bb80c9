' Works out how far a civil defense wall's reinforcement should reach past each end, and how tall
' its top and bottom bands are. End reaches come from how far overlapping poles or walls stretch
' along the wall's own line. Band heights come from the cross members already stored in a
' CivilWallRelation. Size-table values from GetRFQ_H then override these results for each part
' solid of the element. The relation's cross fields and edge-cross lists must be filled before
' GetRFQEdgeHSize runs, because it only reads them.
Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib
Imports RebarEngine.Calculate
Imports RebarFunc

Partial Public Class CivilDefenseWallClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Returns the walls in listWall that are not parallel to mLocation. A wall whose direction is
    ''' within the angle tolerance of the reference line, in either sense, is skipped.
    ''' </summary>
    Private Function ExcludeParaWall(listWall As List(Of NewElementBaseInfo), mLocation As Curve) As List(Of NewElementBaseInfo)
        ' mLocation must be a Line, and so must every wall location curve below; any other curve
        ' type makes the cast throw.
        Dim Obdir As XYZ = CType(mLocation, Line).Direction
        Dim listRe As New List(Of NewElementBaseInfo)
        For Each mInfo As NewElementBaseInfo In listWall
            Dim Loc As Location = mInfo.elem.Location
            ' Elements whose location is not a LocationCurve are dropped from the result, not
            ' kept.
            If TypeOf Loc Is LocationCurve Then
                Dim cc As Curve = CType(Loc, LocationCurve).Curve
                Dim dir As XYZ = CType(cc, Line).Direction
                ' AngleTo returns radians, so the constant is a tolerance in radians. Testing -dir
                ' as well catches walls that point the opposite way along the same axis.
                If Obdir.AngleTo(dir) < 0.08726646259971647 OrElse Obdir.AngleTo(-dir) < 0.08726646259971647 Then
                    Continue For
                End If
                listRe.Add(mInfo)
            End If
        Next
        Return listRe
    End Function


    ''' <summary>
    ''' Fills all four HSize fields of relation. Left and Right come from the overlap of end members
    ''' along the wall axis, and Top and Low from the stored up and down cross members. The size
    ''' table may then replace any of them per part solid.
    ''' </summary>
    Private Sub GetRFQEdgeHSize(ByRef relation As CivilWallRelation)
        Dim VecAngle As Double
        Dim mPointAry = Me.CivilElem.GetLocationPointDouble()
        ' The heading comes from location point 1 to point 0, and both end probes below are built
        ' from it.
        VecAngle = GraphicsMathLib.ComponentMath.GetLineAngle(mPointAry(1), mPointAry(0))


        Dim TopCorss = relation.TopEdgeCorss
        Dim LowCross = relation.LowEdgeCorss

        Dim mListleftPoleList As New List(Of NewElementBaseInfo)
        Dim mListrightPoleList As New List(Of NewElementBaseInfo)
        Dim mListleftWallList As New List(Of NewElementBaseInfo)
        Dim mListrightWallList As New List(Of NewElementBaseInfo)

        ' The top and low edge crosses are pooled per side, so both ends consider members from
        ' both edges. A missing edge just contributes nothing.
        If TopCorss IsNot Nothing Then
            mListleftPoleList.AddRange(TopCorss.leftPoleList)
            mListrightPoleList.AddRange(TopCorss.rightPoleList)
            mListleftWallList.AddRange(TopCorss.leftWallList)
            mListrightWallList.AddRange(TopCorss.rightWallList)
        End If
        If LowCross IsNot Nothing Then
            mListleftPoleList.AddRange(LowCross.leftPoleList)
            mListrightPoleList.AddRange(LowCross.rightPoleList)
            mListleftWallList.AddRange(LowCross.leftWallList)
            mListrightWallList.AddRange(LowCross.rightWallList)
        End If

        '获取左端点外侧边缘
        Dim TopLeftPt As PointDouble = mPointAry(0)
        ' The left probe starts at point 0 and runs a fixed length on the reversed heading, so it
        ' leaves the wall away from point 1. The right probe mirrors this from point 1 on the
        ' plain heading.
        Dim leftExtendPt = GraphicsMathLib.ComponentMath.GetExtendPt(TopLeftPt, VecAngle + 180, 3048000.0)
        relation.LeftConstruct_HSize = Me.GetTheMaxOverLine(TopLeftPt, leftExtendPt, mListleftPoleList, mListleftWallList)

        '获取右端点外侧边缘
        Dim TopRightpt As PointDouble = mPointAry(1)

        Dim RightExtendPt = GraphicsMathLib.ComponentMath.GetExtendPt(TopRightpt, VecAngle, 3048000.0)
        relation.RightConstruct_HSize = Me.GetTheMaxOverLine(TopRightpt, RightExtendPt, mListrightPoleList, mListrightWallList)


        ' Reads LeftConstruct_UpCross and RightConstruct_UpCross, so these must already be set. If
        ' both are Nothing, GetTheMaxH falls back to its default height.
        Dim TopCorssLeftUpCross = relation.LeftConstruct_UpCross
        Dim TopCorssRightUpCross = relation.RightConstruct_UpCross
        relation.TopConstruct_HSize = Me.GetTheMaxH(TopCorssLeftUpCross, TopCorssRightUpCross)


        Dim LowCorssLeftUpCross = relation.LeftConstruct_DownCross
        Dim LowCorssRightUpCross = relation.RightConstruct_DownCross
        relation.LowConstruct_HSize = Me.GetTheMaxH(LowCorssLeftUpCross, LowCorssRightUpCross)

        '确定实体设置的距离
        For Each mPartSolid As CivilPartSolidClass In Me.listSolidClass
            ' i is reset for each solid. When GetRFQ_H matches no key it returns False and leaves
            ' i at 0, and SetHSize receives that pair.
            Dim i As Integer = 0
            ' Solids whose keyName is not one of the four cases below still get a lookup, but its
            ' result is discarded.
            Dim rslt As Boolean = GetRFQ_H(Me.curEle.Name, mPartSolid.keyName, mPartSolid.lx, i)
            Select Case mPartSolid.keyName
                Case "两侧普通墙-下"
                    relation.LeftConstruct_HSize.SetHSize(rslt, i)
                Case "两侧普通墙-上"
                    relation.RightConstruct_HSize.SetHSize(rslt, i)
                Case "顶部梁"
                    relation.TopConstruct_HSize.SetHSize(rslt, i)
                Case "底部梁"
                    relation.LowConstruct_HSize.SetHSize(rslt, i)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Height of each cross member above its crossing point, taking the larger side. Example: left
    ''' 3000 - 2800 = 200 and right 3000 - 2500 = 500 give 500.
    ''' </summary>
    Private Function GetTheMaxH(LeftCross As CrossInfoClass, RightCross As CrossInfoClass) As CivilWallExtendH
        Dim LeftGzH As Double = 0.0
        Dim RightGzH As Double = 0.0

        If LeftCross IsNot Nothing Then
            LeftGzH = LeftCross.eleHeight - LeftCross.crossHeight
        End If
        If RightCross IsNot Nothing Then
            RightGzH = RightCross.eleHeight - RightCross.crossHeight
        End If
        Dim MaxHeigh As Double = System.Math.Max(LeftGzH, RightGzH)
        ' Covers both sides missing, as well as a member that does not rise above the crossing; a
        ' default of 200 is used in either case.
        If MaxHeigh <= 0.0 Then MaxHeigh = 200.0
        Dim re As New CivilWallExtendH(MaxHeigh, Nothing)
        Return re
    End Function

    ''' <summary>
    ''' Poles take priority: walls are only measured when the pole list is empty, even if no pole
    ''' actually overlaps the probe. With nothing overlapping, the result is length 0 with no
    ''' element.
    ''' </summary>
    Private Function GetTheMaxOverLine(oPt As PointDouble, exPt As PointDouble, poleLIst As List(Of NewElementBaseInfo),
                                       wallList As List(Of NewElementBaseInfo)) As CivilWallExtendH
        Dim maxLen As Double = 0.0
        Dim maxInfo As NewElementBaseInfo = Nothing
        If poleLIst.Count > 0 Then
            GetTheOverMaxElementInfo(oPt, exPt, poleLIst, maxLen, maxInfo)
        Else
            GetTheOverMaxElementInfo(oPt, exPt, wallList, maxLen, maxInfo)
        End If
        Dim h As New CivilWallExtendH(maxLen, maxInfo)
        Return h
    End Function

    ''' <summary>
    ''' Intersects the probe segment with each element's outline and keeps the element whose overlap
    ''' reaches farthest from oPt. maxLen and maxInfo are updated in place, so callers pass in a
    ''' starting value of 0.
    ''' </summary>
    Private Sub GetTheOverMaxElementInfo(oPt As PointDouble, exPt As PointDouble, listEle As List(Of NewElementBaseInfo),
                                         ByRef maxLen As Double, ByRef maxInfo As NewElementBaseInfo)
        If listEle Is Nothing OrElse listEle.Count = 0 Then Return

        ' 延长外侧轮廓线 
        Dim mLineObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(oPt, exPt)

        For Each mInfo As NewElementBaseInfo In listEle

            Dim objs() As GraphicsBlock = Nothing
            ' objs stays Nothing when an element's outline does not meet the probe, and that
            ' element is skipped.
            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, mLineObj, mInfo.objGraphy, objs)
            If objs Is Nothing Then Continue For

            For Each subObj As GraphicsBlock In objs
                ' Each overlap piece is assumed to be a PolyLineBlock; any other block type makes
                ' the cast throw.
                Dim ps = (CType(subObj, PolyLineBlock).ps)
                Dim tempLen As Double = GetMaxLenPointDouble(oPt, ps)

                ' The comparison is strict, so among elements that reach equally far, the first
                ' one in the list wins.
                If maxLen < tempLen Then
                    maxLen = tempLen
                    maxInfo = mInfo
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Distance from oPt to the farthest vertex, rounded to a whole number with Math.Round's
    ''' default to-even rule. An empty array returns Double.MinValue, which can never beat a maxLen
    ''' of 0.
    ''' </summary>
    Private Function GetMaxLenPointDouble(oPt As PointDouble, ps() As PointDouble) As Double
        Dim maxLen As Double = Double.MinValue
        For Each psItem As PointDouble In ps
            Dim mLen As Double = System.Math.Round(GraphicsMathLib.ComponentMath.CalcDistance(oPt, psItem))

            If maxLen < mLen Then maxLen = mLen
        Next
        Return maxLen
    End Function

    ''' <summary>
    ''' Looks up a size for a part. The True return means a fixed 200 was used. False means H was
    ''' read from the size array by key, or, if no key matched, H was left as the caller passed it.
    ''' </summary>
    Private Function GetRFQ_H(name As String, gzwz As String, lx As String, ByRef H As Integer) As Boolean
        ' A type lx containing ConstDiZangRebarName short-circuits before the size table is
        ' queried.
        If lx.Contains(ConstDiZangRebarName) Then
            H = 200
            Return True
        End If
        '柱钢筋取值优先级别最高
        Dim listReSize() As String = PolegjzsClass.GetRFQSize(name, gzwz, lx, True)
        Dim IsExistC As Boolean = False
        For Each mC In listReSize
            ' Any single entry equal to ConstSize forces 200 and skips the keyed lookup.
            If mC = ConstSize Then
                IsExistC = True : H = 200 : Exit For
            End If
        Next

        If IsExistC = False Then
            ' The key joins the position and type with "&"; for example, gzwz "顶梁" with lx "上"
            ' gives "顶梁&上", which reads entry 4. The entry is converted with CInt, so a
            ' non-numeric entry throws, and an array shorter than the index throws too.
            Dim mKey As String = gzwz & "&" & lx
            Select Case mKey
            Case "顶梁&上",   "顶梁&上墙"
                H = CInt(listReSize.GetValue(4))
            Case "底梁&下",   "底梁&下墙"
                H = CInt(listReSize.GetValue(8))
            Case "左梁&外"
                H = CInt(listReSize.GetValue(7))
            Case "右梁&外"
                H = CInt(listReSize.GetValue(6))
            Case "左上墙&外"
                H = CInt(listReSize.GetValue(8))
            Case "左下墙&外"
                H = CInt(listReSize.GetValue(8))
            Case "左墙&外"
                H = CInt(listReSize.GetValue(3))
            Case "右墙&中热"
                H = CInt(listReSize.GetValue(5))
            Case "右上墙&外"
                H = CInt(listReSize.GetValue(4))
            Case "右下墙&外"
                H = CInt(listReSize.GetValue(4))
            Case "左&下"
                H = CInt(listReSize.GetValue(0))
            Case "左下&下"
                H = CInt(listReSize.GetValue(0))
            Case "右&下"
                H = CInt(listReSize.GetValue(1))
            Case "右下&下"
                H = CInt(listReSize.GetValue(1))
            Case "左&上"
                H = CInt(listReSize.GetValue(0))
            Case "左上&上"
                H = CInt(listReSize.GetValue(0))
            Case "右&上"
                H = CInt(listReSize.GetValue(2))
            Case "右上&上"
                H = CInt(listReSize.GetValue(2))
            End Select
        End If
        Return IsExistC
    End Function


    ''' <summary>
    ''' Wraps each solid in a CivilPartSolidClass. New never yields Nothing, so every solid produces
    ''' one entry, in input order.
    ''' </summary>
    Private Function TransSolidToSolidClass(solids As Solid()) As List(Of CivilPartSolidClass)
        Dim re As New List(Of CivilPartSolidClass)

        For Each mSolid As Solid In solids
            Dim mClass As New CivilPartSolidClass(m_doc, mSolid)
            If mClass Is Nothing Then Continue For
            re.Add(mClass)
        Next


        Return re
    End Function

    '针对所有顶梁、底梁，获取与中间面的相交边界及竖向构件的信息
    Public Class CivilCrossClass
        ''' <summary>
        ''' Holds a point and a length that are fixed at construction.
        ''' </summary>
        Public ReadOnly nearXyz As Autodesk.Revit.DB.XYZ = Nothing
        Public ReadOnly Len As Double = 0.0
        Public Sub New(nearXyz As XYZ, Len As Double)
            Me.nearXyz = nearXyz
            Me.Len = Len
        End Sub
    End Class

    ''' <summary>
    ''' One part solid of the element. Its keyName and lx are read from the name of the solid's
    ''' graphics style, and it keeps two bounding boxes.
    ''' </summary>
    Public Class CivilPartSolidClass
        Public ReadOnly PartSolid As Autodesk.Revit.DB.Solid = Nothing
        Public ReadOnly keyName As String = Nothing
        Public ReadOnly lx As String = Nothing
        Public ReadOnly box As Autodesk.Revit.DB.BoundingBoxXYZ = Nothing
        Public ReadOnly exBox As Autodesk.Revit.DB.BoundingBoxXYZ = Nothing
        Public Sub New(m_doc As Document, partSolid As Solid)
            Dim name As String = m_doc.GetElement(partSolid.GraphicsStyleId).Name

            ' The style name is split on MidPzwz. The first piece becomes keyName and the second
            ' lx, so a name without the separator makes up(1) throw.
            Dim up = Split(name, MidPzwz, -1, CompareMethod.Binary)

            Me.PartSolid = partSolid
            Me.keyName = up(0)
            Me.lx = up(1)
            Me.box = BoxRelate.GetSolidBox(partSolid, 0)
            ' box and exBox come from the same solid, differing only in the second argument passed
            ' to GetSolidBox (0 versus 10).
            Me.exBox = BoxRelate.GetSolidBox(partSolid, 10)
        End Sub

        Private _mTopObj As GraphicsBlock = Nothing
        Public ReadOnly Property mTopObj As GraphicsBlock
            Get
                ' The top outline is computed on first access and cached. If the computation
                ' returns Nothing, it is simply recomputed on the next access.
                If Me._mTopObj Is Nothing Then
                    Me._mTopObj = GraphicOperation.GetSolidUnionTopObj(Me.PartSolid)
                End If
                Return Me._mTopObj
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Carries per-wall results between steps: cross members and edge crosses are inputs to
    ''' GetRFQEdgeHSize, and the four HSize fields are its outputs.
    ''' </summary>
    Public Class CivilWallRelation

        '左边墙上面与墙搭接的构件信息
        Public LeftConstruct_UpCross As CrossInfoClass = Nothing
        '左边墙下面与墙搭接的构件信息
        Public LeftConstruct_DownCross As CrossInfoClass = Nothing
        '左侧需要根据构件尺寸拉长的值
        Public LeftConstruct_HSize As CivilWallExtendH = Nothing


        ''' <summary>
        ''' The right-side counterparts of the three left fields above.
        ''' </summary>
        Public RightConstruct_UpCross As CrossInfoClass = Nothing
        Public RightConstruct_DownCross As CrossInfoClass = Nothing
        Public RightConstruct_HSize As CivilWallExtendH = Nothing

        '针对两端外包构件的处理，不需要根据距离拉长。
        Public TopEdgeCorss As CivilWallEdgeCrossClass
        ''' <summary>
        ''' Set from the larger of the left and right up crosses; LowConstruct_HSize uses the down
        ''' crosses the same way.
        ''' </summary>
        Public TopConstruct_HSize As CivilWallExtendH = Nothing
        Public LowEdgeCorss As CivilWallEdgeCrossClass
        Public LowConstruct_HSize As CivilWallExtendH = Nothing

    End Class

    '针对两侧外包的搭接墙构件
    Partial Public Class CivilWallEdgeCrossClass
    End Class

End Class
