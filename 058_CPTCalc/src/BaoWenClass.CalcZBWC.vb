' Computes insulation-layer quantities for curEle once for each class code of the current type,
' producing results at two precisions: DedMcmPRECISION and DedMcmPRECISIONQD. Related walls,
' extension objects, side faces and per-wall opening data are gathered once per precision through
' GetRelationWall, GetDecExtendObj, GetSideFace and GetZBWCParam. When the two precisions are
' equal, the QD variables share the DedMcmPRECISION data instead. A Select Case on each class code
' sends both sides to the matching Calc* area or volume routine, and one result is shared when a
' user rule exists and the inputs agree. The two resulting lists, keyed by class code, then go
' through GetItemResult, GetQDResult and GetEnterpriseResult in that order.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports CPTCalc.PubModule
Imports ElevationLib
Imports Func
Imports RevitLib

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase
#Region "转角窗、变形缝等上的保温层体积的计算"
    ''' <summary>
    ''' 转角窗、变形缝等上的保温层体积的计算
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub CalcZBWC()
        '获取转角窗，变形缝的基本几何绘制信息
        Dim wDel As Double = 0
        ' IsRectangularWall fills PrimaryVal and wDel besides returning its Boolean. PrimaryVal is
        ' passed to the area and volume calculations. In "+000083" it also becomes the effective
        ' length that is multiplied by the thickness when the wall is not rectangular.
        Dim PrimaryVal As Double = 0
        ' bRect goes to every calculation below. In "-000101" a False value replaces the computed
        ' opening figures with zero. In "+000083" it replaces them with a PrimaryVal-based volume.
        Dim bRect = IsRectangularWall(m_Doc, curEle, PrimaryVal, wDel)
        ' Related walls are collected twice, once per precision. The DedMcmPRECISION list feeds
        ' the results later built with Mode.ZDYDE, and the QD list those built with Mode.ZDYQD.
        ' Every per-wall array below is sized from its own list, so the two sides may have
        ' different lengths.
        Dim refWallList = GetRelationWall(m_Doc, colWallLB, curEle, CurGraphy, DedMcmPRECISION)
        Dim refWallListQD = GetRelationWall(m_Doc, colWallLB, curEle, CurGraphy, DedMcmPRECISIONQD)
        ' Each side has its own check-ID holder; colMCD of zmcmzy is later copied into the
        ' deduction check list. The QD instance created here is replaced by zmcmzy itself when the
        ' two precisions are equal.
        Dim zmcmzy As New QM3DCheckIdClass, zmcmzyQD As New QM3DCheckIdClass
        Dim extendObj As GraphicsBlock, extendObjQD As GraphicsBlock
        ' Each extension object is built from its own precision and wall list. The DedMcmPRECISION
        ' one also supplies the centre-line length used by both sides further down.
        extendObj = GetDecExtendObj(curEle, BaoWenPly, DedMcmPRECISION, refWallList, colWallLB, colLineBaowen)
        extendObjQD = GetDecExtendObj(curEle, BaoWenPly, DedMcmPRECISIONQD, refWallListQD, colWallLB, colLineBaowen)
        Dim sideFace As Face = Nothing, qiangSolid As Solid = Nothing
        Dim sideFaceQD As Face = Nothing, qiangSolidQD As Solid = Nothing
        ' GetSideFace returns the face and sets the solid through its second argument, so
        ' qiangSolid and qiangSolidQD remain Nothing until these two calls.
        sideFace = GetSideFace(refWallList, qiangSolid)
        sideFaceQD = GetSideFace(refWallListQD, qiangSolidQD)
        Dim colSub As Collection = Nothing
        Dim colTJX As Collection = Nothing
        GetSubQQ(colSub) '得到所有墙中的墙洞数据
        GetSubTJX(colTJX) '得到所有墙中的跳缝数据
        ' A VB array declaration takes an upper bound, not a length, so each per-wall array has
        ' refWallList.Count + 1 slots. With three related walls the indices run from 0 to 3.
        Dim perimeter(refWallList.Count) As Double
        Dim qtHeight(refWallList.Count) As Double
        Dim arcR(refWallList.Count) As Double
        Dim qtInWindowDoorLen(refWallList.Count) As Double '墙上洞口的长度
        Dim qtInWindowDoorVol(refWallList.Count) As Double
        Dim arydblDataInfo As Collection = Nothing
        Dim InWindowArea(refWallList.Count) As Double
        Dim InWindowAreaTimes(refWallList.Count) As Double
        Dim qtInWindowDoor As Collection = Nothing
        Dim qtCircleAreaTimes(refWallList.Count) As Double
        Dim qtInWindowDoorAreaTimes(refWallList.Count) As Double
        Dim qtTiaoFengArea(refWallList.Count) As Double
        Dim qtInWindowDoorArea(refWallList.Count) As Double '墙上洞口的面积
        Dim qtCircleWallArea(refWallList.Count) As Double
        Dim qtBayBWArea(refWallList.Count) As Double '墙上保温面积
        ' Jagged arrays hold one slot per wall, and each slot is an inner array that stays Nothing
        ' here.
        Dim aryData(refWallList.Count)() As Integer
        Dim aryintData(refWallList.Count)() As Integer
        Dim arydblData(refWallList.Count)() As Double
        Dim arydblDataWin(refWallList.Count)() As Double
        Dim aryData1(refWallList.Count)() As Integer
        Dim aryDataTiaoCou(refWallList.Count)() As Double
        Dim aryDataWall1(refWallList.Count)() As Integer
        Dim aryDataWall2(refWallList.Count)() As Integer
        Dim aryDataWallTiaoCou(refWallList.Count)() As Double
        ' The QD-side arrays mirror the ones above but are sized from refWallListQD, whose count
        ' can differ when the two precisions differ.
        Dim perimeterQD(refWallListQD.Count) As Double
        Dim qtHeightQD(refWallListQD.Count) As Double
        Dim arcRQD(refWallListQD.Count) As Double
        Dim qtInWindowDoorLenQD(refWallListQD.Count) As Double '墙上洞口的长度
        Dim qtInWindowDoorVolQD(refWallListQD.Count) As Double
        Dim arydblDataInfoQD As Collection = Nothing
        Dim InWindowAreaQD(refWallListQD.Count) As Double
        Dim InWindowAreaTimesQD(refWallListQD.Count) As Double
        Dim qtInWindowDoorQD As Collection = Nothing
        Dim qtCircleAreaTimesQD(refWallListQD.Count) As Double
        Dim qtInWindowDoorAreaTimesQD(refWallListQD.Count) As Double
        Dim qtTiaoFengAreaQD(refWallListQD.Count) As Double
        Dim qtInWindowDoorAreaQD(refWallListQD.Count) As Double '墙上洞口的面积
        Dim qtCircleWallAreaQD(refWallListQD.Count) As Double
        Dim qtBayBWAreaQD(refWallListQD.Count) As Double '墙上保温面积
        Dim aryDataQD(refWallListQD.Count)() As Integer
        Dim aryintDataQD(refWallListQD.Count)() As Integer
        Dim arydblDataQD(refWallListQD.Count)() As Double
        Dim arydblDataWinQD(refWallListQD.Count)() As Double
        Dim aryDataQD1(refWallListQD.Count)() As Integer
        Dim aryDataTiaoCouQD(refWallListQD.Count)() As Double
        Dim aryDataWallQD1(refWallListQD.Count)() As Integer
        Dim aryDataWallQD2(refWallListQD.Count)() As Integer
        Dim aryDataWallTiaoCouQD(refWallListQD.Count)() As Double
        Dim bEDZY(refWallList.Count) As Boolean
        Dim qtZMCMZYEX(refWallList.Count) As Double
        ' qtZMCMZYExBb is the array handed to the Area2 and Vol2 calculations. It is not among the
        ' arrays resized after parameter gathering, so it keeps the contents left by GetZBWCParam.
        Dim qtZMCMZYExBb(refWallList.Count) As Double
        Dim qtInWindowDoorList(refWallList.Count)() As Double
        Dim qtInWindowDoorVolList(refWallList.Count)() As Double
        Dim ZmcmzyindexList(refWallList.Count)() As Double
        ' ZmcmzyIndex is declared without a size and gets its first size from the ReDim that
        ' follows parameter gathering.
        Dim ZmcmzyIndex() As Integer
        Dim bEDZYQD(refWallListQD.Count) As Boolean
        Dim qtZMCMZYEXQD(refWallListQD.Count) As Double
        Dim qtZMCMZYExBbQD(refWallListQD.Count) As Double
        Dim qtInWindowDoorListQD(refWallListQD.Count)() As Double
        Dim qtInWindowDoorVolListQD(refWallListQD.Count)() As Double
        Dim ZmcmzyindexListQD(refWallListQD.Count)() As Double
        Dim ZmcmzyIndexQD() As Integer
        '墙的装饰记录
        Dim strCZMCMFormulaLBK As String = ""
        Dim strCZMCMFormulaWindow As String = ""
        Dim strCZMCMFormulaTiaoFeng As String = ""
        Dim strCZMCMFormulaLine As String = "" '线
        Dim strCZMCM As String = "", strCZMMFormulaTJ As String = ""
        Dim strCZMCMFormulaLBKQD As String = ""
        Dim strCZMCMFormulaWindowQD As String = ""
        Dim strCZMCMFormulaTiaoFengQD As String = ""
        Dim strCZMCMFormulaLineQD As String = "" '线
        Dim strCZMCMQD As String = "", strCZMMFormulaTJQD As String = ""
        ' colZMCM is passed to every calculation routine. colZMCMEx goes only to the Area2 and
        ' Vol2 variants, together with the raw opening groups.
        Dim colZMCMEx As Collection = Nothing, colZMCMExQD As Collection = Nothing
        Dim colZMCM As Collection = Nothing, colZMCMQD As Collection = Nothing
        Dim sglBayWindowLen As Double = 0, strBayWindowLen As String = ""
        ' The bay-window length and its text are computed once from curEle and colBayWindow. Both
        ' precision sides receive them unchanged.
        SubBayWindows(curEle, colBayWindow, sglBayWindowLen, strBayWindowLen)
        ' With equal precisions the parameters are gathered once, and the QD variables are pointed
        ' at the same arrays and collections, so a write through either name shows in both.
        ' colZMCMExQD is pointed at colZMCMEx in this branch as well.
        If DedMcmPRECISION = DedMcmPRECISIONQD Then
            ' The arrays, formula strings and collections passed here are the ones every
            ' calculation below reads for the DedMcmPRECISION side. They are built from extendObj
            ' and refWallList.
            GetZBWCParam(extendObj, refWallList, zmcmzy, perimeter, qtHeight, arcR, arydblDataInfo, InWindowArea, InWindowAreaTimes, qtInWindowDoor, qtCircleAreaTimes, qtInWindowDoorAreaTimes, qtTiaoFengArea, qtInWindowDoorArea, qtCircleWallArea, qtBayBWArea, qtZMCMZYEX, qtZMCMZYExBb, strCZMCMFormulaLBK, strCZMCMFormulaWindow, strCZMCMFormulaTiaoFeng, strCZMCMFormulaLine, strCZMMFormulaTJ, colZMCM, colZMCMEx)
            ' Only the per-wall data is borrowed. The QD wall list, extension object, side face
            ' and solid built earlier are not replaced, so the QD calculations still receive those
            ' alongside the shared arrays.
            zmcmzyQD = zmcmzy
            perimeterQD = perimeter
            qtHeightQD = qtHeight
            arcRQD = arcR
            arydblDataInfoQD = arydblDataInfo
            InWindowAreaQD = InWindowArea
            InWindowAreaTimesQD = InWindowAreaTimes
            qtInWindowDoorQD = qtInWindowDoor
            qtCircleAreaTimesQD = qtCircleAreaTimes
            qtInWindowDoorAreaTimesQD = qtInWindowDoorAreaTimes
            qtTiaoFengAreaQD = qtTiaoFengArea
            qtInWindowDoorAreaQD = qtInWindowDoorArea
            qtCircleWallAreaQD = qtCircleWallArea
            qtBayBWAreaQD = qtBayBWArea
            qtZMCMZYEXQD = qtZMCMZYEX
            qtZMCMZYExBbQD = qtZMCMZYExBb
            ' Strings are immutable, so these assignments copy the text as it stands now. The
            ' wrapping step below rewrites each side's variable on its own, starting from
            ' identical text.
            strCZMCMFormulaLBKQD = strCZMCMFormulaLBK
            strCZMCMFormulaWindowQD = strCZMCMFormulaWindow
            strCZMCMFormulaTiaoFengQD = strCZMCMFormulaTiaoFeng
            strCZMCMFormulaLineQD = strCZMCMFormulaLine
            strCZMMFormulaTJQD = strCZMMFormulaTJ
            colZMCMQD = colZMCM
            colZMCMExQD = colZMCMEx
        Else
            ' With different precisions each side gets its own pass, so the QD arrays and
            ' collections stay separate from the DedMcmPRECISION ones.
            GetZBWCParam(extendObj, refWallList, zmcmzy, perimeter, qtHeight, arcR, arydblDataInfo, InWindowArea, InWindowAreaTimes, qtInWindowDoor, qtCircleAreaTimes, qtInWindowDoorAreaTimes, qtTiaoFengArea, qtInWindowDoorArea, qtCircleWallArea, qtBayBWArea, qtZMCMZYEX, qtZMCMZYExBb, strCZMCMFormulaLBK, strCZMCMFormulaWindow, strCZMCMFormulaTiaoFeng, strCZMCMFormulaLine, strCZMMFormulaTJ, colZMCM, colZMCMEx)
            GetZBWCParam(extendObjQD, refWallListQD, zmcmzyQD, perimeterQD, qtHeightQD, arcRQD, arydblDataInfoQD, InWindowAreaQD, InWindowAreaTimesQD, qtInWindowDoorQD, qtCircleAreaTimesQD, qtInWindowDoorAreaTimesQD, qtTiaoFengAreaQD, qtInWindowDoorAreaQD, qtCircleWallAreaQD, qtBayBWAreaQD, qtZMCMZYEXQD, qtZMCMZYExBbQD, strCZMCMFormulaLBKQD, strCZMCMFormulaWindowQD, strCZMCMFormulaTiaoFengQD, strCZMCMFormulaLineQD, strCZMMFormulaTJQD, colZMCMQD, colZMCMExQD)
        End If

        ' ReDim without Preserve gives each variable a new zero-filled array of Count + 1 slots.
        ' Whatever GetZBWCParam left in qtZMCMZYEX is dropped. In the equal-precision branch,
        ' qtZMCMZYEX and qtZMCMZYEXQD also stop sharing one array at this point.
        ReDim qtZMCMZYEX(refWallList.Count)
        ReDim aryData(refWallList.Count)
        ReDim aryintData(refWallList.Count)
        ReDim arydblData(refWallList.Count)
        ReDim aryData1(refWallList.Count)
        ReDim arydblDataWin(refWallList.Count)
        ReDim aryDataTiaoCou(refWallList.Count)
        ReDim qtInWindowDoorList(refWallList.Count)
        ReDim qtInWindowDoorVolList(refWallList.Count)
        ReDim aryDataWall1(refWallList.Count)
        ReDim aryDataWall2(refWallList.Count)
        ReDim aryDataWallTiaoCou(refWallList.Count)
        ReDim bEDZY(refWallList.Count)
        ' This is where ZmcmzyIndex first receives a size, one slot per related wall plus the zero
        ' slot.
        ReDim ZmcmzyIndex(refWallList.Count)

        ' The QD arrays are resized from the QD wall list, so their length follows that list
        ' rather than the DedMcmPRECISION one.
        ReDim qtZMCMZYEXQD(refWallListQD.Count)
        ReDim aryDataQD(refWallListQD.Count)
        ReDim aryintDataQD(refWallListQD.Count)
        ReDim arydblDataQD(refWallListQD.Count)
        ReDim aryDataQD1(refWallListQD.Count)
        ReDim arydblDataWinQD(refWallListQD.Count)
        ReDim aryDataTiaoCouQD(refWallListQD.Count)
        ReDim qtInWindowDoorListQD(refWallListQD.Count)
        ReDim qtInWindowDoorVolListQD(refWallListQD.Count)
        ReDim aryDataWallQD1(refWallListQD.Count)
        ReDim aryDataWallQD2(refWallListQD.Count)
        ReDim aryDataWallTiaoCouQD(refWallListQD.Count)
        ReDim bEDZYQD(refWallListQD.Count)
        ReDim ZmcmzyIndexQD(refWallListQD.Count)

        ' Each accumulated formula piece loses its last character and is wrapped in brackets with
        ' a unit, so "ABC" becomes "(AB)mm". An empty piece is left empty and adds nothing to the
        ' joined text.
        If strCZMCMFormulaLBK.Length > 0 Then
            strCZMCMFormulaLBK = "(" + strCZMCMFormulaLBK.Substring(0, strCZMCMFormulaLBK.Length - 1) + ")mm"
        End If
        If strCZMCMFormulaWindow.Length > 0 Then
            strCZMCMFormulaWindow = "(" + strCZMCMFormulaWindow.Substring(0, strCZMCMFormulaWindow.Length - 1) + ")mm"
        End If
        If strCZMCMFormulaTiaoFeng.Length > 0 Then
            strCZMCMFormulaTiaoFeng = "(" + strCZMCMFormulaTiaoFeng.Substring(0, strCZMCMFormulaTiaoFeng.Length - 1) + ")mm"
        End If
        ' The wrapped pieces are joined with no separator between them. strCZMCM is the text
        ' handed to the area and volume calculations on the DedMcmPRECISION side.
        strCZMCM = strCZMCMFormulaLBK + strCZMCMFormulaWindow + strCZMCMFormulaTiaoFeng

        ' The QD pieces are wrapped by the same rule. In the equal-precision branch they started
        ' from the same text, so the results match the ones above.
        If strCZMCMFormulaLBKQD.Length > 0 Then
            strCZMCMFormulaLBKQD = "(" + strCZMCMFormulaLBKQD.Substring(0, strCZMCMFormulaLBKQD.Length - 1) + ")mm"
        End If
        If strCZMCMFormulaWindowQD.Length > 0 Then
            strCZMCMFormulaWindowQD = "(" + strCZMCMFormulaWindowQD.Substring(0, strCZMCMFormulaWindowQD.Length - 1) + ")mm"
        End If
        If strCZMCMFormulaTiaoFengQD.Length > 0 Then
            strCZMCMFormulaTiaoFengQD = "(" + strCZMCMFormulaTiaoFengQD.Substring(0, strCZMCMFormulaTiaoFengQD.Length - 1) + ")mm"
        End If
        ' strCZMCMQD is the joined text passed to the QD-side calculations.
        strCZMCMQD = strCZMCMFormulaLBKQD + strCZMCMFormulaWindowQD + strCZMCMFormulaTiaoFengQD

        Dim Largth As Double '计算线中心长度
        ' Largth comes from the DedMcmPRECISION extension object and is passed to the QD
        ' calculations as well. On the QD object, CalcLen is called with its return value
        ' discarded.
        Largth = extendObj.CalcLen
        extendObjQD.CalcLen()
        ' The wall height is read once from curEle and shared by both sides of every calculation.
        Dim dblWallHeightinfo As Double = GetWallHeight(m_Doc, curEle)
        Dim sgAdherendSpan As Double = 0
        Dim sgAdherendSpan1 As Double = 0
        ' GetConditionValue receives the default text "3500" and fills one span per side. The pole
        ' cases share a single result only when these two spans are equal and the precisions are
        ' equal too.
        Dim strAdherendSpan As String = "3500" '缺失参数的默认高度，为了以后好修改。
        GetConditionValue(strAdherendSpan, sgAdherendSpan, sgAdherendSpan1)
        '得到外装饰墙的名称
        Dim colClassName As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        '获取所有的构件的序号

        Dim SuiZhiResultListDedMcmPRECISION = New Collection
        ' Each class code is added once to each list as its key, so a code repeated in
        ' colClassName would make Collection.Add throw. Entries are CalcResult objects, except in
        ' "-000105", which adds a Collection.
        Dim SuiZhiResultListDedMcmPRECISIONQD = New Collection

        Dim sCurComponetType As String = MemoryProperDataClass.CurType '项
        Dim Index As String = String.Empty
        ' Only class codes present in iCount are calculated. Any other code in colClassName is
        ' skipped and leaves no entry in either list.
        Dim iCount As Collection = GetAppliedCountItem() ' 初始化公用属性
        ' strCharacteristic gathers the element's features, the insulation-layer thickness and the
        ' annotation. It is copied into every result's characteristic.
        Dim strCharacteristic As String = ""
        '添加特征描述
        AddCharacteristic(curEle, strCharacteristic)
        '添加保温层厚度
        Dim strBWZHD = RevitDBOClass.GetPropertyValue(m_Doc.GetElement(curEle.GetTypeId()), "保温层厚度", m_Doc)
        AddCharacteristic("保温层厚度", strBWZHD, strCharacteristic)
        AddCharacteristic("保温层厚度", CTDbl(BaoWenPly), strCharacteristic)
        '添加注释
        AddAnnotation(curEle, strCharacteristic)
        ' Each class code is handled independently. Nothing computed for one code is carried to
        ' the next except the shared arrays, which no case here rewrites.
        For Each sClassName As String In colClassName '定额的循环
            If iCount.Contains(sClassName) Then

                ' Every class starts with two results, one per precision, with the same
                ' characteristic and remark. Whether both are computed or one is shared depends on
                ' the rule lookup inside each case.
                Dim newResult As New CalcResult
                newResult.characteristic = strCharacteristic
                newResult.remark = GetRemark(curEle, curValue.cptClass, sClassName)
                Dim newResultQD As New CalcResult
                newResultQD.characteristic = strCharacteristic
                newResultQD.remark = GetRemark(curEle, curValue.cptClass, sClassName)
                ' colCheckID is created fresh for each class, so check IDs never leak from one
                ' class code into the next.
                Dim colCheckID As New Collection
                ' Both results get a pfid from GetIntWallpfid, which is called once for each.
                newResult.pfid = GetIntWallpfid()
                newResultQD.pfid = GetIntWallpfid()
                ' A class code with no Case here can still pass the iCount test, but it adds
                ' nothing to either list.
                Select Case sClassName
                    ' This case computes area through CalcQWallBaoWenArea1, which takes the plain
                    ' per-wall opening area array qtInWindowDoorArea.
                    Case "-000100"
                        newResult.formula = ""
                        newResult.result = 0
                        ' The remark suffix depends on the kind of graphic. A PolyLineBlock gets
                        ' an opening area of "=0m2" and an ArcBlock ">=0.5m2"; any other kind gets
                        ' no suffix.
                        If TypeOf CurGraphy Is PolyLineBlock Then
                            newResult.remark += "(洞口面积:=0m2)"
                            newResultQD.remark += "(洞口面积:=0m2)"
                        ElseIf TypeOf CurGraphy Is ArcBlock Then
                            newResult.remark += "(洞口面积:>=0.5m2)"
                            newResultQD.remark += "(洞口面积:>=0.5m2)"
                        End If
                        Dim colformulaSurCond As ArrayList = Nothing
                        Dim colSuiZhiCondVal As ArrayList = Nothing
                        ' One calculation serves both modes only if GetUserDefineRule succeeds and
                        ' both precisions are equal, and then the same object goes into both
                        ' lists. Otherwise each side is computed from its own data, with
                        ' colformulaSurCond on the DedMcmPRECISION side and colSuiZhiCondVal on
                        ' the QD side.
                        If GetUserDefineRule(sCurComponetType, sClassName, colformulaSurCond, colSuiZhiCondVal) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                            CalcQWallBaoWenArea1(qiangSolid, sideFace, extendObj, refWallList, qtHeight, perimeter, PrimaryVal, Largth, dblWallHeightinfo, colZMCM, bRect, colformulaSurCond, qtInWindowDoorArea, qtCircleWallArea, qtCircleAreaTimes, sglBayWindowLen, qtBayBWArea, strCZMCM, strBayWindowLen, zmcmzy, newResult, sClassName)
                            SuiZhiResultListDedMcmPRECISION.Add(newResult, sClassName, Nothing, Nothing)
                            SuiZhiResultListDedMcmPRECISIONQD.Add(newResult, sClassName, Nothing, Nothing)
                        Else
                            CalcQWallBaoWenArea1(qiangSolid, sideFace, extendObj, refWallList, qtHeight, perimeter, PrimaryVal, Largth, dblWallHeightinfo, colZMCM, bRect, colformulaSurCond, qtInWindowDoorArea, qtCircleWallArea, qtCircleAreaTimes, sglBayWindowLen, qtBayBWArea, strCZMCM, strBayWindowLen, zmcmzy, newResult, sClassName)
                            CalcQWallBaoWenArea1(qiangSolidQD, sideFaceQD, extendObjQD, refWallListQD, qtHeightQD, perimeterQD, PrimaryVal, Largth, dblWallHeightinfo, colZMCMQD, bRect, colSuiZhiCondVal, qtInWindowDoorAreaQD, qtCircleWallAreaQD, qtCircleAreaTimesQD, sglBayWindowLen, qtBayBWAreaQD, strCZMCMQD, strBayWindowLen, zmcmzyQD, newResultQD, sClassName)
                            SuiZhiResultListDedMcmPRECISION.Add(newResult, sClassName, Nothing, Nothing)
                            SuiZhiResultListDedMcmPRECISIONQD.Add(newResultQD, sClassName, Nothing, Nothing)
                        End If
                    ' Opening quantities are rebuilt here from qtInWindowDoor and arydblDataInfo
                    ' of the DedMcmPRECISION side only. The single newResult is added to both
                    ' lists.
                    Case "-000101"
                        newResult.formula = ""
                        newResult.result = 0
                        Dim inwindoorarea As Double = 0
                        Dim colInWinDoor1 As Collection = Nothing
                        Dim colInWinDoor2 As Collection = Nothing
                        newResult.formula = ""
                        newResult.result = 0
                        colInWinDoor1 = New Collection
                        colInWinDoor2 = New Collection
                        ' qtInWindowDoor is read in groups of four, so its count must be a
                        ' multiple of four or qtInWindowDoor(i + 2) runs past the end. Each group
                        ' is copied as its first three values plus half the difference of the
                        ' first and third. For example, 1500, 2100 and 1000 give 250.
                        If qtInWindowDoor IsNot Nothing AndAlso qtInWindowDoor.Count > 0 Then
                            For i As Integer = 1 To qtInWindowDoor.Count Step 4
                                inwindoorarea = (qtInWindowDoor(i) - qtInWindowDoor(i + 2)) / 2
                                colInWinDoor1.Add(qtInWindowDoor(i))
                                colInWinDoor1.Add(qtInWindowDoor(i + 1))
                                colInWinDoor1.Add(qtInWindowDoor(i + 2))
                                colInWinDoor1.Add(inwindoorarea)
                            Next
                        End If

                        ' arydblDataInfo is read in groups of five. The first four values are
                        ' copied with the half-difference inserted in fourth place, and the fifth
                        ' is skipped. The loop reads only up to i + 3.
                        If arydblDataInfo IsNot Nothing AndAlso arydblDataInfo.Count > 0 Then
                            For i As Integer = 1 To arydblDataInfo.Count Step 5
                                inwindoorarea = (arydblDataInfo(i) - arydblDataInfo(i + 2)) / 2
                                colInWinDoor2.Add(arydblDataInfo(i))
                                colInWinDoor2.Add(arydblDataInfo(i + 1))
                                colInWinDoor2.Add(arydblDataInfo(i + 2))
                                colInWinDoor2.Add(inwindoorarea)
                                colInWinDoor2.Add(arydblDataInfo(i + 3))
                            Next
                        End If
                        ' The formula texts are built from the rebuilt collections. Their last
                        ' character is dropped below before they are wrapped.
                        Dim strInWinDoor As String = ReturnDoorFormula(colInWinDoor1)
                        Dim strInWinWindow As String = ReturnWindowFormula(colInWinDoor2)
                        ' Without IsUserDefineRule the formula stays empty and the result stays
                        ' zero. The check IDs are still collected and the result is still added to
                        ' both lists.
                        If IsUserDefineRule Then
                            If colInWinDoor1 IsNot Nothing Then
                                For i As Integer = 1 To colInWinDoor1.Count Step 4
                                    ' Each door group adds the half-difference times the second
                                    ' value, both divided by 1000. For example, 250 and 2100 give
                                    ' 0.25 * 2.1 = 0.525. CInt rounds before the division, so a
                                    ' half-difference of 250.5 counts as 250.
                                    newResult.result += CInt(colInWinDoor1(i + 3)) / 1000 * CInt(colInWinDoor1(i + 1)) / 1000
                                Next
                                If strInWinDoor.Length > 0 Then
                                    ' Text longer than 15 characters is closed as "(...)m2".
                                    ' Shorter text opens with "(1" and ends with a comma, and that
                                    ' comma is trimmed further down when no window text follows
                                    ' it.
                                    If strInWinDoor.Length > 15 Then
                                        newResult.formula += "(" + strInWinDoor.Substring(0, strInWinDoor.Length - 1) + ")m2"
                                    Else
                                        newResult.formula += "(1" + strInWinDoor.Substring(0, strInWinDoor.Length - 1) + ","
                                    End If
                                End If

                            End If

                            If colInWinDoor2 IsNot Nothing Then
                                For i As Integer = 1 To colInWinDoor2.Count Step 5
                                    ' Each window group adds the half-difference times the second
                                    ' value minus the fifth, all in thousandths. The fifth value
                                    ' is the fourth of the source group. For example, 1800, 1500,
                                    ' 1200 and 900 give 300, so 0.3 * (1.5 - 0.9) = 0.18.
                                    newResult.result += CInt(colInWinDoor2(i + 3)) / 1000 * (CInt(colInWinDoor2(i + 1)) / 1000 - CInt(colInWinDoor2(i + 4)) / 1000)
                                Next
                                If strInWinWindow.Length > 0 Then
                                    ' Long window text is closed with ")mm". Short window text is
                                    ' appended after an opening bracket and is not closed.
                                    If strInWinWindow.Length > 15 Then
                                        newResult.formula += "(" + strInWinWindow.Substring(0, strInWinWindow.Length - 1) + ")mm"
                                    Else
                                        newResult.formula += "(" + strInWinWindow.Substring(0, strInWinWindow.Length - 1)
                                    End If
                                End If
                            End If
                            ' This removes a trailing comma left by a short door text that has no
                            ' window text after it.
                            If newResult.formula IsNot Nothing AndAlso newResult.formula.Length > 0 AndAlso newResult.formula.Substring(newResult.formula.Length - 1, 1) = "," Then
                                newResult.formula = newResult.formula.Substring(0, newResult.formula.Length - 1)
                            End If
                            ' A non-rectangular wall reports zero for this class, which discards
                            ' the figures computed above.
                            If bRect = False Then
                                newResult.formula = ""
                                newResult.result = 0
                            End If
                        End If
                        ' colMCD IDs are added keyed by their string form. The Contains test skips
                        ' IDs that are already present, so a repeated ID appears only once.
                        For Each iResultClassID As Integer In zmcmzy.colMCD
                            If Not colCheckID.Contains(iResultClassID) Then
                                colCheckID.Add(iResultClassID, iResultClassID.ToString)
                            End If
                        Next
                        ' Deduction check content is attached to newResult, and that same object
                        ' is what both lists receive.
                        GetDedectionsCheckContent(curEle, colCheckID, MemoryProperDataClass.CurType, sClassName, newResult)
                        SuiZhiResultListDedMcmPRECISION.Add(newResult, sClassName, Nothing, Nothing)
                        SuiZhiResultListDedMcmPRECISIONQD.Add(newResult, sClassName, Nothing, Nothing)
                    ' This case computes girder area through CalcQWallGirderBaoWenArea, which
                    ' reads the per-wall arcR arrays rather than the opening arrays.
                    Case "-000102"
                        newResult.formula = ""
                        newResult.result = 0
                        newResultQD.formula = ""
                        newResultQD.result = 0

                        If TypeOf CurGraphy Is PolyLineBlock Then
                            newResult.remark += "(洞口面积:=0m2)"
                            newResultQD.remark += "(洞口面积:=0m2)"
                        ElseIf TypeOf CurGraphy Is ArcBlock Then
                            newResult.remark += "(洞口面积:>=0.5m2)"
                            newResultQD.remark += "(洞口面积:>=0.5m2)"
                        End If

                        Dim colformulaSurCondZMCM As ArrayList = Nothing
                        Dim colSuiZhiCondValZMCM As ArrayList = Nothing
                        ' This uses the same sharing rule as the plain area case. The QD side
                        ' receives arcRQD and colSuiZhiCondValZMCM when the two sides are computed
                        ' separately.
                        If GetUserDefineRule(sCurComponetType, sClassName, colformulaSurCondZMCM, colSuiZhiCondValZMCM) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                            CalcQWallGirderBaoWenArea(refWallList, colZMCM, bRect, colformulaSurCondZMCM, arcR, zmcmzy, newResult, sClassName)
                            SuiZhiResultListDedMcmPRECISION.Add(newResult, sClassName, Nothing, Nothing)
                            SuiZhiResultListDedMcmPRECISIONQD.Add(newResult, sClassName, Nothing, Nothing)
                        Else
                            CalcQWallGirderBaoWenArea(refWallList, colZMCM, bRect, colformulaSurCondZMCM, arcR, zmcmzy, newResult, sClassName)
                            CalcQWallGirderBaoWenArea(refWallListQD, colZMCMQD, bRect, colSuiZhiCondValZMCM, arcRQD, zmcmzyQD, newResultQD, sClassName)
                            SuiZhiResultListDedMcmPRECISION.Add(newResult, sClassName, Nothing, Nothing)
                            SuiZhiResultListDedMcmPRECISIONQD.Add(newResultQD, sClassName, Nothing, Nothing)
                        End If
                    ' This case computes pole area through CalcQWallPoleBaoWenArea. Each side
                    ' passes its own span and precision into the routine.
                    Case "-000103"
                        newResult.formula = ""
                        newResult.result = 0
                        If TypeOf CurGraphy Is PolyLineBlock Then
                            newResult.remark += "(洞口面积:=0m2)"
                            newResultQD.remark += "(洞口面积:=0m2)"
                        ElseIf TypeOf CurGraphy Is ArcBlock Then
                            newResult.remark += "(洞口面积:>=0.5m2)"
                            newResultQD.remark += "(洞口面积:>=0.5m2)"
                        End If
                        Dim colFormulaSurCondPole As ArrayList = Nothing
                        Dim colSuiZhiCondValPole As ArrayList = Nothing
                        ' Because each side passes its own span, sharing also requires
                        ' sgAdherendSpan to equal sgAdherendSpan1, not just equal precisions.
                        If GetUserDefineRule(sCurComponetType, sClassName, colFormulaSurCondPole, colSuiZhiCondValPole) AndAlso sgAdherendSpan = sgAdherendSpan1 AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                            CalcQWallPoleBaoWenArea(extendObj, refWallList, colZMCM, bRect, colFormulaSurCondPole, qtInWindowDoorArea, zmcmzy, sgAdherendSpan, DedMcmPRECISION, newResult, sClassName)
                            SuiZhiResultListDedMcmPRECISION.Add(newResult, sClassName, Nothing, Nothing)
                            SuiZhiResultListDedMcmPRECISIONQD.Add(newResult, sClassName, Nothing, Nothing)
                        Else
                            CalcQWallPoleBaoWenArea(extendObj, refWallList, colZMCM, bRect, colFormulaSurCondPole, qtInWindowDoorArea, zmcmzy, sgAdherendSpan, DedMcmPRECISION, newResult, sClassName)
                            CalcQWallPoleBaoWenArea(extendObjQD, refWallListQD, colZMCMQD, bRect, colSuiZhiCondValPole, qtInWindowDoorAreaQD, zmcmzyQD, sgAdherendSpan1, DedMcmPRECISIONQD, newResultQD, sClassName)
                            SuiZhiResultListDedMcmPRECISION.Add(newResult, sClassName, Nothing, Nothing)
                            SuiZhiResultListDedMcmPRECISIONQD.Add(newResultQD, sClassName, Nothing, Nothing)
                        End If

                    ' CalcQWallBaoWenArea2 takes qtZMCMZYExBb, the raw opening groups and
                    ' colZMCMEx instead of the plain opening area array used by the Area1 variant.
                    Case "-000104"
                        newResult.formula = ""
                        newResult.result = 0
                        If TypeOf CurGraphy Is PolyLineBlock Then
                            newResult.remark += "(洞口面积:=0m2)"
                            newResultQD.remark += "(洞口面积:=0m2)"
                        ElseIf TypeOf CurGraphy Is ArcBlock Then
                            newResult.remark += "(洞口面积:>=0.5m2)"
                            newResultQD.remark += "(洞口面积:>=0.5m2)"
                        End If

                        Dim colformulaSurCond As ArrayList = Nothing
                        Dim colSuiZhiCondVal As ArrayList = Nothing
                        ' The rule and precision test matches the other area cases. On the shared
                        ' path a single object enters both lists.
                        If GetUserDefineRule(sCurComponetType, sClassName, colformulaSurCond, colSuiZhiCondVal) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                            CalcQWallBaoWenArea2(qiangSolid, sideFace, extendObj, refWallList, qtHeight, perimeter, PrimaryVal, Largth, dblWallHeightinfo, colZMCM, bRect, colformulaSurCond, qtZMCMZYExBb, qtCircleWallArea, qtCircleAreaTimes, sglBayWindowLen, qtBayBWArea, qtInWindowDoor, arydblDataInfo, colZMCMEx, strCZMCM, strBayWindowLen, zmcmzy, DedMcmPRECISION, newResult, sClassName)
                            SuiZhiResultListDedMcmPRECISION.Add(newResult, sClassName, Nothing, Nothing)
                            SuiZhiResultListDedMcmPRECISIONQD.Add(newResult, sClassName, Nothing, Nothing)
                        Else
                            CalcQWallBaoWenArea2(qiangSolid, sideFace, extendObj, refWallList, qtHeight, perimeter, PrimaryVal, Largth, dblWallHeightinfo, colZMCM, bRect, colformulaSurCond, qtZMCMZYExBb, qtCircleWallArea, qtCircleAreaTimes, sglBayWindowLen, qtBayBWArea, qtInWindowDoor, arydblDataInfo, colZMCMEx, strCZMCM, strBayWindowLen, zmcmzy, DedMcmPRECISION, newResult, sClassName)

                            CalcQWallBaoWenArea2(qiangSolidQD, sideFaceQD, extendObjQD, refWallListQD, qtHeightQD, perimeterQD, PrimaryVal, Largth, dblWallHeightinfo, colZMCMQD, bRect, colSuiZhiCondVal, qtZMCMZYExBbQD, qtCircleWallAreaQD, qtCircleAreaTimesQD, sglBayWindowLen, qtBayBWAreaQD, qtInWindowDoorQD, arydblDataInfoQD, colZMCMExQD, strCZMCMQD, strBayWindowLen, zmcmzyQD, DedMcmPRECISIONQD, newResultQD, sClassName)
                            SuiZhiResultListDedMcmPRECISION.Add(newResult, sClassName, Nothing, Nothing)
                            SuiZhiResultListDedMcmPRECISIONQD.Add(newResultQD, sClassName, Nothing, Nothing)
                        End If
                    ' This is computed like "-000104", but both results then pass through
                    ' GetXsPly. The collections filled there, not the CalcResult objects, are what
                    ' enter the two lists.
                    Case "-000105"
                        newResult.formula = ""
                        newResult.result = 0
                        Dim colFormulaSurCond1 As ArrayList = Nothing
                        Dim colSuiZhiCondVal1 As ArrayList = Nothing
                        Dim colformulaXSPly As New Collection
                        Dim colformulaXSPlyQD As New Collection
                        If GetUserDefineRule(sCurComponetType, sClassName, colFormulaSurCond1, colSuiZhiCondVal1) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                            CalcQWallBaoWenArea2(qiangSolid, sideFace, extendObj, refWallList, qtHeight, perimeter, PrimaryVal, Largth, dblWallHeightinfo, colZMCM, bRect, colFormulaSurCond1, qtZMCMZYExBb, qtCircleWallArea, qtCircleAreaTimes, sglBayWindowLen, qtBayBWArea, qtInWindowDoor, arydblDataInfo, colZMCMEx, strCZMCM, strBayWindowLen, zmcmzy, DedMcmPRECISION, newResult, sClassName)
                            ' Copy gives the QD side its own object with the same values, so
                            ' GetXsPly receives two distinct results even on the shared path.
                            newResultQD = newResult.Copy
                        Else

                            CalcQWallBaoWenArea2(qiangSolid, sideFace, extendObj, refWallList, qtHeight, perimeter, PrimaryVal, Largth, dblWallHeightinfo, colZMCM, bRect, colFormulaSurCond1, qtZMCMZYExBb, qtCircleWallArea, qtCircleAreaTimes, sglBayWindowLen, qtBayBWArea, qtInWindowDoor, arydblDataInfo, colZMCMEx, strCZMCM, strBayWindowLen, zmcmzy, DedMcmPRECISION, newResult, sClassName)

                            CalcQWallBaoWenArea2(qiangSolidQD, sideFaceQD, extendObjQD, refWallListQD, qtHeightQD, perimeterQD, PrimaryVal, Largth, dblWallHeightinfo, colZMCMQD, bRect, colSuiZhiCondVal1, qtZMCMZYExBbQD, qtCircleWallAreaQD, qtCircleAreaTimesQD, sglBayWindowLen, qtBayBWAreaQD, qtInWindowDoorQD, arydblDataInfoQD, colZMCMExQD, strCZMCMQD, strBayWindowLen, zmcmzyQD, DedMcmPRECISIONQD, newResultQD, sClassName)

                        End If
                        ' GetXsPly receives both results, both collections and the characteristic
                        ' text. What it puts into the collections decides what each list holds for
                        ' this class.
                        GetXsPly(sClassName, newResult, newResultQD, colformulaXSPly, colformulaXSPlyQD, strCharacteristic)
                        SuiZhiResultListDedMcmPRECISION.Add(colformulaXSPlyQD, sClassName, Nothing, Nothing)
                        SuiZhiResultListDedMcmPRECISIONQD.Add(colformulaXSPly, sClassName, Nothing, Nothing)

                    ' This case is the volume counterpart of "-000104", computed by
                    ' CalcQWallBaoWenVol2, which also takes BaoWenPly.
                    Case "-000106"
                        newResult.formula = ""
                        newResult.result = 0
                        Dim colInwin1 As New Collection, colInwin2 As New Collection
                        '**************给复制粘贴系列三个方法加上计算墙上的洞口装饰   begin
                        Dim colInWinDoor1 As Collection = Nothing
                        Dim colInWinDoor2 As Collection = Nothing
                        ' GetItemAddValue fills colInWinDoor1 and colInWinDoor2 for item "+000002"
                        ' of this class and the current type.
                        GetItemAddValue(MemoryProperDataClass.CurType, sClassName, "+000002", colInWinDoor1, colInWinDoor2)
                        '**************给复制粘贴系列三个方法加上计算墙上的洞口装饰   end
                        Dim colformulaSurInBWC As ArrayList = Nothing
                        Dim colSuiZhiValInBWC As ArrayList = Nothing
                        If GetUserDefineRule(sCurComponetType, sClassName, colformulaSurInBWC, colSuiZhiValInBWC) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                            CalcQWallBaoWenVol2(qiangSolid, sideFace, extendObj, refWallList, qtHeight, perimeter, BaoWenPly, PrimaryVal, Largth, dblWallHeightinfo, colZMCM, bRect, colformulaSurInBWC, qtZMCMZYExBb, qtCircleWallArea, qtCircleAreaTimes, sglBayWindowLen, qtBayBWArea, qtInWindowDoor, arydblDataInfo, colZMCMEx, strCZMCM, strBayWindowLen, zmcmzy, DedMcmPRECISION, newResult, sClassName)

                            SuiZhiResultListDedMcmPRECISION.Add(newResult, sClassName, Nothing, Nothing)
                            SuiZhiResultListDedMcmPRECISIONQD.Add(newResult, sClassName, Nothing, Nothing)
                        Else
                            ' On the split path, the DedMcmPRECISION calculation writes into
                            ' newResultQD and the QD calculation into newResult. The adds below
                            ' follow the same swap, so each list still receives the result
                            ' computed from its own side.
                            CalcQWallBaoWenVol2(qiangSolid, sideFace, extendObj, refWallList, qtHeight, perimeter, BaoWenPly, PrimaryVal, Largth, dblWallHeightinfo, colZMCM, bRect, colformulaSurInBWC, qtZMCMZYExBb, qtCircleWallArea, qtCircleAreaTimes, sglBayWindowLen, qtBayBWArea, qtInWindowDoor, arydblDataInfo, colZMCMEx, strCZMCM, strBayWindowLen, zmcmzy, DedMcmPRECISION, newResultQD, sClassName)
                            CalcQWallBaoWenVol2(qiangSolidQD, sideFaceQD, extendObjQD, refWallListQD, qtHeightQD, perimeterQD, BaoWenPly, PrimaryVal, Largth, dblWallHeightinfo, colZMCMQD, bRect, colSuiZhiValInBWC, qtZMCMZYExBbQD, qtCircleWallAreaQD, qtCircleAreaTimesQD, sglBayWindowLen, qtBayBWAreaQD, qtInWindowDoorQD, arydblDataInfoQD, colZMCMExQD, strCZMCMQD, strBayWindowLen, zmcmzyQD, DedMcmPRECISIONQD, newResult, sClassName)
                            SuiZhiResultListDedMcmPRECISION.Add(newResultQD, sClassName, Nothing, Nothing)
                            SuiZhiResultListDedMcmPRECISIONQD.Add(newResult, sClassName, Nothing, Nothing)
                        End If
                    ' This case computes pole volume through CalcQWallPoleBaoWenVol. As in the
                    ' pole area case, sharing also needs the two spans to be equal.
                    Case "-000107"
                        newResult.formula = ""
                        newResult.result = 0
                        Dim colInwin1 As New Collection, colInwin2 As New Collection
                        '**************给复制粘贴系列三个方法加上计算墙上的洞口装饰   begin
                        Dim colInWinDoor1 As Collection = Nothing
                        Dim colInWinDoor2 As Collection = Nothing
                        GetItemAddValue(MemoryProperDataClass.CurType, sClassName, "+000002", colInWinDoor1, colInWinDoor2)
                        '**************给复制粘贴系列三个方法加上计算墙上的洞口装饰   end
                        Dim colformulaSurPole As ArrayList = Nothing
                        Dim colSuiZhiValPole As ArrayList = Nothing
                        If GetUserDefineRule(sCurComponetType, sClassName, colformulaSurPole, colSuiZhiValPole) AndAlso sgAdherendSpan = sgAdherendSpan1 AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then

                            CalcQWallPoleBaoWenVol(extendObj, refWallList, colZMCM, bRect, BaoWenPly, colformulaSurPole, qtInWindowDoorArea, zmcmzy, sgAdherendSpan, DedMcmPRECISION, newResult, sClassName)
                            SuiZhiResultListDedMcmPRECISION.Add(newResult, sClassName, Nothing, Nothing)
                            SuiZhiResultListDedMcmPRECISIONQD.Add(newResult, sClassName, Nothing, Nothing)
                        Else
                            ' Here newResult holds the DedMcmPRECISION result and newResultQD the
                            ' QD one, without the swap used by the neighbouring volume cases.
                            CalcQWallPoleBaoWenVol(extendObj, refWallList, colZMCM, bRect, BaoWenPly, colformulaSurPole, qtInWindowDoorArea, zmcmzy, sgAdherendSpan, DedMcmPRECISION, newResult, sClassName)
                            CalcQWallPoleBaoWenVol(extendObjQD, refWallListQD, colZMCMQD, bRect, BaoWenPly, colSuiZhiValPole, qtInWindowDoorAreaQD, zmcmzyQD, sgAdherendSpan1, DedMcmPRECISIONQD, newResultQD, sClassName)
                            SuiZhiResultListDedMcmPRECISION.Add(newResult, sClassName, Nothing, Nothing)
                            SuiZhiResultListDedMcmPRECISIONQD.Add(newResultQD, sClassName, Nothing, Nothing)
                        End If
                    ' This case computes girder volume through CalcQWallGirderBaoWenVol, with the
                    ' thickness passed in.
                    Case "-000108"
                        newResult.formula = ""
                        newResult.result = 0
                        Dim colInwin1 As New Collection, colInwin2 As New Collection
                        '**************给复制粘贴系列三个方法加上计算墙上的洞口装饰   begin
                        Dim colInWinDoor1 As Collection = Nothing
                        Dim colInWinDoor2 As Collection = Nothing
                        GetItemAddValue(MemoryProperDataClass.CurType, sClassName, "+000002", colInWinDoor1, colInWinDoor2)
                        '**************给复制粘贴系列三个方法加上计算墙上的洞口装饰   end
                        Dim colFormulaSurCondZMCM As ArrayList = Nothing
                        Dim colSuiZhiCondValZMCM As ArrayList = Nothing
                        If GetUserDefineRule(sCurComponetType, sClassName, colFormulaSurCondZMCM, colSuiZhiCondValZMCM) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then

                            CalcQWallGirderBaoWenVol(refWallList, colZMCM, bRect, BaoWenPly, colFormulaSurCondZMCM, arcR, zmcmzy, newResult, sClassName)
                            SuiZhiResultListDedMcmPRECISION.Add(newResult, sClassName, Nothing, Nothing)
                            SuiZhiResultListDedMcmPRECISIONQD.Add(newResult, sClassName, Nothing, Nothing)
                        Else
                            ' This follows the same swapped-object pattern as "-000106". The
                            ' DedMcmPRECISION figures land in newResultQD, which then goes to the
                            ' DedMcmPRECISION list.
                            CalcQWallGirderBaoWenVol(refWallList, colZMCM, bRect, BaoWenPly, colFormulaSurCondZMCM, arcR, zmcmzy, newResultQD, sClassName)
                            CalcQWallGirderBaoWenVol(refWallListQD, colZMCMQD, bRect, BaoWenPly, colSuiZhiCondValZMCM, arcRQD, zmcmzyQD, newResult, sClassName)
                            SuiZhiResultListDedMcmPRECISION.Add(newResultQD, sClassName, Nothing, Nothing)
                            SuiZhiResultListDedMcmPRECISIONQD.Add(newResult, sClassName, Nothing, Nothing)
                        End If
                    ' This case is the volume counterpart of "-000100", computed by
                    ' CalcQWallBaoWenVol1 with the plain opening area array and BaoWenPly.
                    Case "-000109"
                        newResult.formula = ""
                        newResult.result = 0
                        Dim colInwin1 As New Collection, colInwin2 As New Collection
                        '**************给复制粘贴系列三个方法加上计算墙上的洞口装饰   begin
                        Dim colInWinDoor1 As Collection = Nothing
                        Dim colInWinDoor2 As Collection = Nothing
                        GetItemAddValue(MemoryProperDataClass.CurType, sClassName, "+000002", colInWinDoor1, colInWinDoor2)
                        '**************给复制粘贴系列三个方法加上计算墙上的洞口装饰   end
                        Dim colformulaSurfixture As ArrayList = Nothing
                        Dim colSuiZhifixture As ArrayList = Nothing
                        If GetUserDefineRule(sCurComponetType, sClassName, colformulaSurfixture, colSuiZhifixture) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                            CalcQWallBaoWenVol1(qiangSolid, sideFace, extendObj, refWallList, qtHeight, perimeter, BaoWenPly, PrimaryVal, Largth, dblWallHeightinfo, colZMCM, bRect, colformulaSurfixture, qtInWindowDoorArea, qtCircleWallArea, qtCircleAreaTimes, sglBayWindowLen, qtBayBWArea, strCZMCM, strBayWindowLen, zmcmzy, newResult, sClassName)
                            SuiZhiResultListDedMcmPRECISION.Add(newResult, sClassName, Nothing, Nothing)
                            SuiZhiResultListDedMcmPRECISIONQD.Add(newResult, sClassName, Nothing, Nothing)
                        Else
                            ' This is the same swap again. The object added to each list was
                            ' filled from that list's own wall data and precision.
                            CalcQWallBaoWenVol1(qiangSolid, sideFace, extendObj, refWallList, qtHeight, perimeter, BaoWenPly, PrimaryVal, Largth, dblWallHeightinfo, colZMCM, bRect, colformulaSurfixture, qtInWindowDoorArea, qtCircleWallArea, qtCircleAreaTimes, sglBayWindowLen, qtBayBWArea, strCZMCM, strBayWindowLen, zmcmzy, newResultQD, sClassName)
                            CalcQWallBaoWenVol1(qiangSolidQD, sideFaceQD, extendObjQD, refWallListQD, qtHeightQD, perimeterQD, BaoWenPly, PrimaryVal, Largth, dblWallHeightinfo, colZMCMQD, bRect, colSuiZhifixture, qtInWindowDoorAreaQD, qtCircleWallAreaQD, qtCircleAreaTimesQD, sglBayWindowLen, qtBayBWAreaQD, strCZMCMQD, strBayWindowLen, zmcmzyQD, newResult, sClassName)
                            SuiZhiResultListDedMcmPRECISION.Add(newResultQD, sClassName, Nothing, Nothing)
                            SuiZhiResultListDedMcmPRECISIONQD.Add(newResult, sClassName, Nothing, Nothing)
                        End If

                    ' This case computes opening-side volume: the door and window areas built as
                    ' in "-000101", multiplied by BaoWenPly / 1000. It is computed twice from the
                    ' same DedMcmPRECISION-side data, once into newResult and once into
                    ' newResultQD.
                    Case "+000083"
                        newResult.formula = ""
                        newResult.result = 0
                        Dim colDoorArea As New Collection, colWinArea As New Collection
                        Dim outArea As Double = 0
                        Dim outArea1 As Double = 0
                        Dim colInWinDoor1 As Collection = Nothing
                        Dim colInWinDoor2 As Collection = Nothing
                        ' The check IDs are collected once, before either pass. The same
                        ' colCheckID is given to both GetDedectionsCheckContent calls further
                        ' down.
                        For Each iResultClassID As Integer In zmcmzy.colMCD
                            If Not colCheckID.Contains(iResultClassID) Then
                                colCheckID.Add(iResultClassID, iResultClassID.ToString)
                            End If
                        Next
                        colInWinDoor1 = New Collection
                        colInWinDoor2 = New Collection
                        '*************************基本门窗
                        If qtInWindowDoor IsNot Nothing AndAlso qtInWindowDoor.Count > 0 Then
                            For i As Integer = 1 To qtInWindowDoor.Count Step 4
                                outArea = (qtInWindowDoor(i) - qtInWindowDoor(i + 2)) / 2
                                colInWinDoor1.Add(qtInWindowDoor(i))
                                colInWinDoor1.Add(qtInWindowDoor(i + 1))
                                colInWinDoor1.Add(qtInWindowDoor(i + 2))
                                colInWinDoor1.Add(outArea)
                            Next
                        End If
                        If arydblDataInfo IsNot Nothing AndAlso arydblDataInfo.Count > 0 Then
                            For i As Integer = 1 To arydblDataInfo.Count Step 5
                                outArea = (arydblDataInfo(i) - arydblDataInfo(i + 2)) / 2
                                colInWinDoor2.Add(arydblDataInfo(i))
                                colInWinDoor2.Add(arydblDataInfo(i + 1))
                                colInWinDoor2.Add(arydblDataInfo(i + 2))
                                colInWinDoor2.Add(outArea)
                                colInWinDoor2.Add(arydblDataInfo(i + 3))
                            Next
                        End If
                        '*************************
                        Dim strresult As String = ReturnDoorFormula(colInWinDoor1)
                        Dim strresult1 As String = ReturnWindowFormula(colInWinDoor2)
                        ' Without IsUserDefineRule both results keep an empty formula and a zero
                        ' result, but both still receive check content and are added.
                        If IsUserDefineRule Then
                            If colInWinDoor1 IsNot Nothing Then
                                For i As Integer = 1 To colInWinDoor1.Count Step 4
                                    newResult.result += CInt(colInWinDoor1(i + 3)) / 1000 * CInt(colInWinDoor1(i + 1)) / 1000
                                Next
                                If strresult.Length > 0 Then
                                    If strresult.Length > 15 Then
                                        newResult.formula += "(" + strresult.Substring(0, strresult.Length - 1) + ")m2"
                                    Else
                                        newResult.formula += "(1" + strresult.Substring(0, strresult.Length - 1) + ","
                                    End If
                                End If
                            End If
                            If colInWinDoor2 IsNot Nothing Then
                                For i As Integer = 1 To colInWinDoor2.Count Step 5
                                    newResult.result += CInt(colInWinDoor2(i + 3)) / 1000 * (CInt(colInWinDoor2(i + 1)) / 1000 - CInt(colInWinDoor2(i + 4)) / 1000)
                                Next
                                If strresult1.Length > 0 Then
                                    If strresult1.Length > 15 Then
                                        newResult.formula += "(" + strresult1.Substring(0, strresult1.Length - 1) + ")mm"
                                    Else
                                        newResult.formula += "(" + strresult1.Substring(0, strresult1.Length - 1)
                                    End If
                                End If
                            End If
                            ' The formula was reset to an empty string at the top of this case, so
                            ' it is never Nothing at this point.
                            If newResult.formula.Length > 0 AndAlso newResult.formula.Substring(newResult.formula.Length - 1, 1) = "," Then
                                newResult.formula = newResult.formula.Substring(0, newResult.formula.Length - 1)
                            End If
                            ' A non-empty formula is wrapped and followed by "=" and the thickness
                            ' in thousandths, which turns the area into a volume. For example, an
                            ' area of 0.525 with BaoWenPly 80 gives 0.042.
                            If newResult.formula IsNot Nothing AndAlso newResult.formula.Length > 0 Then
                                newResult.formula = "(" + newResult.formula + ")=" + CTDbl(BaoWenPly / 1000)
                                newResult.result = newResult.result * BaoWenPly / 1000
                            End If
                            ' A non-rectangular wall replaces both formula and result with
                            ' PrimaryVal times the thickness. For example, PrimaryVal 2.4 and
                            ' BaoWenPly 50 give 0.12. The text states that the effective unfolded
                            ' length is the larger of the computable window width and the wall
                            ' thickness, followed by the insulation thickness.
                            If bRect = False Then
                                newResult.formula = "实际有效展开长度为=" + CTDbl(PrimaryVal) + "取可计算的窗宽和墙厚度中的最大值,保温层厚度" + CTDbl(BaoWenPly / 1000)
                                newResult.result = PrimaryVal * BaoWenPly / 1000
                            End If
                        End If

                        GetDedectionsCheckContent(curEle, colCheckID, MemoryProperDataClass.CurType, sClassName, newResult)

                        ' The second pass repeats the same steps on the same qtInWindowDoor and
                        ' arydblDataInfo and writes into newResultQD. The QD-side opening data is
                        ' not read in this case.
                        Dim colInwin As Collection = Nothing, colInwin1 As Collection = Nothing
                        newResultQD.formula = ""
                        newResultQD.result = 0
                        colInwin = New Collection
                        colInwin1 = New Collection
                        If qtInWindowDoor IsNot Nothing AndAlso qtInWindowDoor.Count > 0 Then
                            For i As Integer = 1 To qtInWindowDoor.Count Step 4
                                outArea1 = (qtInWindowDoor(i) - qtInWindowDoor(i + 2)) / 2
                                colInwin.Add(qtInWindowDoor(i))
                                colInwin.Add(qtInWindowDoor(i + 1))
                                colInwin.Add(qtInWindowDoor(i + 2))
                                colInwin.Add(outArea1)
                            Next
                        End If
                        If arydblDataInfo IsNot Nothing AndAlso arydblDataInfo.Count > 0 Then
                            For i As Integer = 1 To arydblDataInfo.Count Step 5
                                outArea1 = (arydblDataInfo(i) - arydblDataInfo(i + 2)) / 2
                                colInwin1.Add(arydblDataInfo(i))
                                colInwin1.Add(arydblDataInfo(i + 1))
                                colInwin1.Add(arydblDataInfo(i + 2))
                                colInwin1.Add(outArea1)
                                colInwin1.Add(arydblDataInfo(i + 3))
                            Next
                        End If
                        Dim strInWinDoor As String = ReturnDoorFormula(colInwin)
                        Dim strInWinWindow As String = ReturnWindowFormula(colInwin1)
                        If IsUserDefineRule Then
                            If colInwin IsNot Nothing Then
                                For i As Integer = 1 To colInwin.Count Step 4
                                    newResultQD.result += CInt(colInwin(i + 3)) / 1000 * CInt(colInwin(i + 1)) / 1000
                                Next
                                If strInWinDoor.Length > 0 Then
                                    ' Here any non-empty text takes the closed "(...)m2" or
                                    ' "(...)mm" form, unlike the 15-character threshold of the
                                    ' first pass. The two results can therefore differ in formula
                                    ' text while their numbers match.
                                    If strInWinDoor.Length > 0 Then
                                        newResultQD.formula += "(" + strInWinDoor.Substring(0, strInWinDoor.Length - 1) + ")m2"
                                    Else
                                        newResultQD.formula += "(1" + strInWinDoor.Substring(0, strInWinDoor.Length - 1) + ","
                                    End If
                                End If
                            End If

                            If colInwin1 IsNot Nothing Then
                                For i As Integer = 1 To colInwin1.Count Step 5
                                    newResultQD.result += CInt(colInwin1(i + 3)) / 1000 * (CInt(colInwin1(i + 1)) / 1000 - CInt(colInwin1(i + 4)) / 1000)
                                Next
                                If strInWinWindow.Length > 0 Then
                                    If strInWinWindow.Length > 0 Then
                                        newResultQD.formula += "(" + strInWinWindow.Substring(0, strInWinWindow.Length - 1) + ")mm"
                                    Else
                                        newResultQD.formula += "(" + strInWinWindow.Substring(0, strInWinWindow.Length - 1)
                                    End If
                                End If
                            End If

                            If newResultQD.formula.Length > 0 AndAlso newResultQD.formula.Substring(newResultQD.formula.Length - 1, 1) = "," Then
                                newResultQD.formula = newResultQD.formula.Substring(0, newResultQD.formula.Length - 1)
                            End If
                            If newResultQD.formula IsNot Nothing AndAlso newResultQD.formula.Length > 0 Then
                                ' The same thickness factor applies. An area of 0.525 with
                                ' BaoWenPly 80 again gives 0.042, matching the first pass.
                                newResultQD.formula = "(" + newResultQD.formula + ")=" + CTDbl(BaoWenPly / 1000)
                                newResultQD.result = newResultQD.result * BaoWenPly / 1000
                            End If
                            If bRect = False Then
                                newResultQD.formula = "实际有效展开长度为=" + CTDbl(PrimaryVal) + "取可计算的窗宽和墙厚度中的最大值,保温层厚度" + CTDbl(BaoWenPly / 1000)
                                newResultQD.result = PrimaryVal * BaoWenPly / 1000
                            End If
                        End If

                        ' Both passes reuse colCheckID, so the two results carry the same check
                        ' IDs.
                        GetDedectionsCheckContent(curEle, colCheckID, MemoryProperDataClass.CurType, sClassName, newResultQD)

                        ' newResultQD goes to the DedMcmPRECISION list and newResult to the QD
                        ' list. Both were computed from the same data, so only their formula text
                        ' can differ.
                        SuiZhiResultListDedMcmPRECISION.Add(newResultQD, sClassName, Nothing, Nothing)
                        SuiZhiResultListDedMcmPRECISIONQD.Add(newResult, sClassName, Nothing, Nothing)
                End Select
            End If
        Next
        ' Each list is processed for its own mode: ZDYDE for the DedMcmPRECISION list and ZDYQD
        ' for the other. Both must finish before the combined step that follows.
        GetItemResult(SuiZhiResultListDedMcmPRECISION, BaseGraphy.Mode.ZDYDE)
        GetItemResult(SuiZhiResultListDedMcmPRECISIONQD, BaseGraphy.Mode.ZDYQD)
        '求墙和权的和
        GetQDResult(SuiZhiResultListDedMcmPRECISION, SuiZhiResultListDedMcmPRECISIONQD)
        '求企业指引
        GetEnterpriseResult(SuiZhiResultListDedMcmPRECISIONQD)
    End Sub
#End Region
End Class
