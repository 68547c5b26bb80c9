' Turns a plank's detail line into bar graphics. Calc runs NewArrFj only when DetailLineData is
' set. NewArrFj builds the net areas for this line and splits each area by the supports it
' crosses. It then draws bar lines with anchoring parameters and hands them to FjSubSection, which
' cuts them at holes and girders before the rebars and their details are created. GetNetCurves
' reads the slope flag that NewArrFj stores, so NewArrFj has to set it before any net curves are
' requested. NoSupport and ComeAcrossSupport write end-anchorage vectors and lengths into the bvc
' they receive.
Imports CxGeometryLib
Imports CadLib
Imports CXSolidClass

Public Class PlankFjByLine
    Inherits FjByLine

    Public Sub New()
        ' This name is passed to PlankQbjl and FjSubSection as the rebar name for every bar laid
        ' out here.
        arrRebarName = "板负筋"
    End Sub

#Region "负筋布置"
    Public Overrides Sub Calc()
        If DetailLineData IsNot Nothing Then
            NewArrFj()
        End If
    End Sub

    Private _selfBoardList As List(Of RebarEngine.Calculate.CalBase)

    Sub NewArrFj()
        ' Both are set before the early exit so later GetNetCurves calls read the current slope
        ' flag.
        HostDeductCxOutLine = GetDeductBhcCxOutLine(Position, Nothing)
        Me._isDifferentSlope = IsNeedPiecewiseInverseProjection(Me.ActualBoardList)
        ' A line with no rebar text produces no bars.
        If Me.RebarInforData.OriginalRebarInfor = "" Then
            Exit Sub
        End If
        ' fjQbjl is passed to PlankQbjl together with TempFJM, then copied into the qbjl of every
        ' anchoring parameter below.
        Dim fjQbjl As Integer = 0
        PlankQbjl(arrRebarName, TempFJM, fjQbjl)
        'First Step 生成钢筋的俯视图形
        Dim lineGetNetObj As New LineGetNetObj(Me)
        Dim netBoardInformation As CompoBoardInformation = lineGetNetObj.GetNetObj
        Dim netObjAry() As GraphicsBlock = netBoardInformation.NetObjs  '生成钢筋的范围
        ' With no net areas from LineGetNetObj, nothing is drawn.
        If netObjAry Is Nothing Then
            Exit Sub
        End If
        ' The group's parallel graphic block from the detail line is the reference used to split
        ' each net area by supports.
        Dim detailLineObj As GraphicsBlock = CType(DetailLineData, Calculate.CalFjDetailLine).GetGroupParallelGraphBlock
        '第二步,根据原理图钢筋的范围，演算出到底生成多少根钢筋
        'Parallel:LineDirection
        'Vertical:扫描方向

        For j As Integer = 0 To netObjAry.Length - 1
            Dim netObject As GraphicsBlock
            Dim notCrossGirders As List(Of SupportInformation)
            Dim orignalVerOverGirders As List(Of SupportInformation)
            Dim drawOperatioSupportCol As Collection
            Dim drawReferData As List(Of SupportInformation) = Nothing
            netObject = netObjAry(j)

            notCrossGirders = New List(Of SupportInformation)
            orignalVerOverGirders = New List(Of SupportInformation)
            drawOperatioSupportCol = New Collection
            ' The New Collection on the line above is replaced by this result. notCrossGirders and
            ' orignalVerOverGirders start empty for each net area and go both here and to
            ' FjSubSection for that area's graphs.
            drawOperatioSupportCol = InsideSupportFgFace(detailLineObj, Me.OverSifs, netObject, notCrossGirders, orignalVerOverGirders, False, drawReferData)
            Dim rebarFjGraphCol As New Collection
            ' Each support-split graph is anchored and then cut into sections on its own.
            ' rebarFjGraphCol holds only the current graph's lines.
            For Each rebarFjGraph As GraphicsBlock In drawOperatioSupportCol
                Dim areaFjFormInformation As New FjAnchoringAdditionParameter
                areaFjFormInformation.arrangeNetGraph = rebarFjGraph
                ' Every split graph gets the edge supports of the whole line, not only those of
                ' its own area.
                areaFjFormInformation.edgeSupports = netBoardInformation.LineSifs
                areaFjFormInformation.qbjl = fjQbjl
                rebarFjGraphCol = DrawRebarLine(areaFjFormInformation)
                FjSubSection(rebarFjGraphCol, rebarFjGraph, notCrossGirders, orignalVerOverGirders, arrRebarName)
            Next
        Next
    End Sub

    Private _isDifferentSlope As Boolean

    Public Overrides Function GetNetCurves(objs() As GraphicsBlock) As List(Of CxCurve)
        Dim retList As List(Of CxCurve) = Nothing
        ' Boards at different slopes need the curves projected back piece by piece onto each
        ' board.
        If _isDifferentSlope Then
            ' retList stays Nothing unless PiecewiseInverseProjection assigns it.
            PiecewiseInverseProjection(objs, Me.ActualBoardList, retList)
        Else
            retList = MyBase.GetNetCurves(objs)
        End If
        Return retList
    End Function

    Public Overrides Sub NoSupport(ByRef nsap As NoSupportAnchoringParameter)
        ' Requires a FjNoSupportAnchoringParameter. A board without an up face leaves bvc
        ' unchanged.
        Dim wzlen As String = CBase.GetCalcSetValueByName("负筋_ZZFJBNWZCD")
        Dim tempBoard As RebarEngine.Calculate.CalBase = CType(nsap, FjNoSupportAnchoringParameter).TargetBoard
        Dim tempFace As CxFace = tempBoard.UpFace
        If tempFace Is Nothing Then
            Exit Sub
        End If
        If nsap.IsLeft Then
            ' The free-end bend points opposite to the top-face normal of the board at that end.
            nsap.bvc.LeftWzVector = -tempFace.ComputeNormal(Nothing)
        Else
            nsap.bvc.RightWzVector = -tempFace.ComputeNormal(Nothing)
        End If
        Dim expression As New BoardExPression(Me)
        ' Runs after the bend vector is set, with the same side flag and bvc.
        expression.PlankWzMatch(tempBoard, wzlen, nsap.IsLeft, nsap.bvc, "弯折", Nothing)
    End Sub

    Public Overrides Sub ComeAcrossSupport(ByRef sap As SupportAnchoringParameter)
        '按伸入支座直段长度伸入
        If FjIsDtSp Then
            ' Shifts the end point by half the support width along the line between Pt and
            ' OtherPt, so a width of 300 moves it 150. The end is then treated as unsupported.
            sap.Pt = GetPtMovePt(sap.Pt, sap.OtherPt, -sap.TargetSupport.width / 2)
            ConstructNetLong(sap.OtherPt, sap.Pt, sap.bvc)
            Dim targetBoardEle As RebarEngine.Calculate.CalBase = Nothing
            ' The board found under the moved point, not the host, supplies the face used for the
            ' bend in NoSupport.
            BoardGraph.PointMatchBoard(sap.Pt, ActualBoardList, targetBoardEle)
            Dim nsap As New FjNoSupportAnchoringParameter(targetBoardEle, sap.IsLeft, sap.bvc)
            NoSupport(nsap)
        Else
            Dim ver As String = String.Empty
            ' Otherwise the configured setting decides between a straight and a bent anchorage
            ' into the support.
            ver = CBase.GetCalcSetValueByName("负筋_DBZFJMRZZDCD")
            Dim expression As New BoardExPression(Me)
            expression.spOrSpWzMatch(ver, sap.IsLeft, sap.TargetSupport, sap.Pt, sap.OtherPt, HostCxOutLine, sap.bvc, HostCb)
        End If
    End Sub
#End Region

#Region "伸入支座总段长，上部钢筋置于支座边"
    Public Overrides Sub GetSpSectionParameterBoardBhc(isLeft As Boolean, ByRef bvc As BoardValueClass, Optional annotation As String = "-保护层", Optional spVector As CxXYZ = Nothing)
        Dim expression As New BoardExPression(Me)
        ' Delegates to the plank variant, forwarding the annotation and the optional support
        ' vector.
        expression.GetSpSectionParameterPlankBhc(isLeft, bvc, annotation, spVector)
    End Sub


    Sub FjSubSection(objCol As Collection, netArea As GraphicsBlock,
                     notCrossGirders As List(Of SupportInformation),
                     verGirs As List(Of SupportInformation), nameStr As String)
        ' Stages hand dictionaries keyed by integer to each other: hole cuts go into objsDic, then
        ' girder cuts into geldfg. geldfg starts as Nothing, so only GetDllSubSectionCol can
        ' supply it.
        Dim objDic As Dictionary(Of Integer, Collection) = BoardTransForm.ColTransformDic(objCol)
        Dim objsDic As New Dictionary(Of Integer, Collection)
        '跟孔洞相交,需要抠搜钢筋图形,
        GetHoleSubSectionCol(objDic, netArea, objsDic)
        Dim geldfg As Dictionary(Of Integer, Collection) = Nothing
        GetDllSubSectionCol(objsDic, notCrossGirders, verGirs, geldfg, Nothing)
        '第三步生成钢筋图形数据并钢筋标注
        CreateRebarAndRebarDetail(geldfg, nameStr)
    End Sub
#End Region
End Class
