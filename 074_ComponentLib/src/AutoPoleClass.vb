' Places columns automatically at the nodes of the walls that belong to the three wall classes
' queried in GetLay_cpt_item, and records each column in the component database. MainAutoPole
' gathers the wall fids. GetPoleData turns their vertices and arc ends into one POLEMSG per
' distinct node, and CreatPoleData derives an angle and a closed five-point outline for each node.
' InsertPoleDB then finds or creates a column type of that size before ApendPole receives the
' column. flagIts, the number of other walls at a node, is matched against the dialog's four check
' boxes for the values 0 to 3. Every GetRealCNO call reads the paper held in wPaperId, which
' GetIns_cpt_item reassigns.
#Region "引用"
Imports CadLib
Imports CADImport
Imports System.Drawing
Imports CPT3D
Imports SolvoTixLib
Imports SqlDB
Imports Func
#End Region

''' <summary>
''' Extends PoleClass with automatic layout, and its only state of its own is wPaperId. Each
''' database call clears g_db.SqlParameters and then adds values in the order of the "?" marks, so
''' the Add order must match the SQL text.
''' </summary>
Public Class AutoPoleClass
    Inherits ComponentLib.PoleClass
    ''' <summary>
    ''' Paper whose layers GetRealCNO resolves for wall graphics. It starts as the 建筑平面图 paper of
    ''' "1~1", and GetIns_cpt_item replaces it with the 建筑平面图 paper of the current paper's floor.
    ''' Geometry read before that call therefore comes from the starting paper.
    ''' </summary>
    Dim wPaperId As Integer
    Public Sub New()
        MyBase.New()
        wPaperId = Func.PaperClass.GetPaperId("建筑平面图", "1~1")
    End Sub
    ''' <summary>
    ''' Refuses to run and shows a message when IsCurRow reports no current row; otherwise it starts
    ''' the layout.
    ''' </summary>
    Public Overrides Sub Init()
        If IsCurRow() = False Then
            MsgBox("请先增构件")
            Exit Sub
        End If
        MainAutoPole()
    End Sub
    '自动布置柱的主程序
    Public Sub MainAutoPole()
        ' The Using block below disposes the dialog on every way out, including the Exit Sub
        ' statements inside the node loop.
        InitLayer("柱")
        Using wautoPole As New ComponentLib.AutoPole
        wautoPole.ShowDialog()
        If wautoPole.flag = False Then Exit Sub
        '（1）通过标志位wAutoPole.flag可知已点击确定按钮退出窗口
        '（2）得到选中的柱的公共实例ID
        Dim wCptItemFid() As Integer = Nothing
        ' The result holds wall graphic fids from the QFCNO layer whose record type matches an
        ' instance of the three wall classes. When none match it stays Nothing, GetPoleData and
        ' CreatPoleData then leave their outputs Nothing, and the run ends at the Nothing check on
        ' wPoleData.
        Call GetLay_cpt_item(wCptItemFid)
        '（3）得到柱的数据，不包括安装点
        Dim wPointDouble() As POLEMSG = Nothing
        ' wPointDouble and wPoleData share their index, because CreatPoleData sizes its output to
        ' the same length. wPointDouble(i) is therefore the node behind wPoleData(i) when
        ' InsertPoleDB needs its wall fids and flagIts.
        Call GetPoleData(wCptItemFid, wPointDouble)
        '（4) 得到信息后，创建柱数据
        Dim wPoleData() As POLECRET = Nothing
        Call CreatPoleData(wPointDouble, wPoleData)
        If wPoleData Is Nothing Then Exit Sub
        '如果是独立柱，并且在两条轴线的点上，并且显示独立柱，然后布置独立柱
        For i As Integer = 0 To wPoleData.Length - 1
            ' The bounding rectangle of the outline is computed, and graphics inside it on the
            ' RealZCNO layer are fetched. Any hit skips the node, so a point that already carries
            ' a drawn object there receives no new column.
            Dim wMbr As New CadLib.MBRVar '布置柱的MBR
            Dim wArr As CadLib.GraphicsBlock() = Nothing
            Call Func.LayerObjectClass.GetMbrValue(wPoleData(i).polePS, wMbr, False)
            Call Func.LayerObjectClass.GetGraphyByMBR(CadObj, wMbr, RealZCNO, wArr)
            If Not wArr Is Nothing Then Continue For
            ' The four blocks below differ only in the check box and the flagIts value they test
            ' (0, 1, 2, 3), so at most one runs per node. A node with four or more other walls
            ' meets none of them and gets no column.
            If wautoPole.CheckBoxPointType.Checked = True And wPoleData(i).poleIts = 0 Then

                '（8）将数据插入柱的数据库
                Call InsertPoleDB(wPoleData(i), wPointDouble(i))
                ' poleType is zero after InsertPoleDB when it returned before sizing, or when the
                ' value it assigned is zero. Exit Sub then ends the whole run: later nodes are not
                ' placed and the Repaint below is skipped, while columns already appended stay.
                If wPoleData(i).poleType = 0 Then Exit Sub '如果返回0，肯定不成功
                '将数据即：柱的数据保存到窗口表
                Call ApendPole(wPoleData(i).poleOre, wPoleData(i).poleAgl, wPoleData(i).polePS, wPoleData(i).poleType, -1)

            End If
            If wautoPole.CheckBoxLType.Checked = True And wPoleData(i).poleIts = 1 Then

                '（8）将数据插入柱的数据库
                Call InsertPoleDB(wPoleData(i), wPointDouble(i))
                If wPoleData(i).poleType = 0 Then Exit Sub '如果返回0，肯定不成功
                '将数据即：柱的数据保存到窗口表
                Call ApendPole(wPoleData(i).poleOre, wPoleData(i).poleAgl, wPoleData(i).polePS, wPoleData(i).poleType, -1)
            End If
            If wautoPole.CheckBoxTType.Checked = True And wPoleData(i).poleIts = 2 Then

                '（8）将数据插入柱的数据库
                Call InsertPoleDB(wPoleData(i), wPointDouble(i))
                If wPoleData(i).poleType = 0 Then Exit Sub '如果返回0，肯定不成功
                '将数据即：柱的数据保存到窗口表
                Call ApendPole(wPoleData(i).poleOre, wPoleData(i).poleAgl, wPoleData(i).polePS, wPoleData(i).poleType, -1)
            End If
            If wautoPole.CheckBoxTenType.Checked = True And wPoleData(i).poleIts = 3 Then

                '（8）将数据插入柱的数据库
                Call InsertPoleDB(wPoleData(i), wPointDouble(i))

                If wPoleData(i).poleType = 0 Then Exit Sub '如果返回0，肯定不成功
                '将数据即：柱的数据保存到窗口表
                Call ApendPole(wPoleData(i).poleOre, wPoleData(i).poleAgl, wPoleData(i).polePS, wPoleData(i).poleType, -1)
            End If
        Next
        ' The drawing is repainted once after the loop rather than once per column.
        CadObj.Repaint(1)
        End Using
    End Sub
    '1、//通过本楼层的墙的类型，得到本楼层布置的所有柱的公共实例ID
    ' 输入：无
    ' 输出: cptItemFid : 选中的柱的类型，例如构造柱、框架柱等ID序列，是公共实例得到的构件类型ID
    ' 调用函数：GetIns_cpt_item（2个）
    ' 被调用：主程序自动布置柱
    ' 最后修改：2012年4月22日
    Public Sub GetLay_cpt_item(ByRef cptItemFid() As Integer)
        ' The three GetIns_cpt_item calls append into the same wCptIns, so it ends up holding this
        ' floor's instance ids for all three wall classes. A call that finds class rows also
        ' reassigns wPaperId, which the QFCNO lookups below rely on.
        Dim wCptItem() As Integer '临时存储柱的ID
        '得到所有砌体墙及其类型
        Dim wCptIns() As Integer = Nothing

        '得出所有砌体外墙的实例的记录号
        Call GetIns_cpt_item("砌体外墙", wCptIns)
        '得出所有砌体内墙的实例的记录号
        Call GetIns_cpt_item("砌体内墙", wCptIns)
        '得出所有间壁墙的实例的记录号
        Call GetIns_cpt_item("间壁墙", wCptIns)
        ' With no instance of any of the three classes, the output array stays Nothing.
        If wCptIns Is Nothing Then Exit Sub
        Dim wWallFid() As Integer = Nothing
        ' Lists the wall record fids on the QFCNO layer of the paper. Each record's type holds the
        ' ins_cpt_item id of its wall, which is the value the matching below compares.
        Call CadObj.GetAllObjs(Me.GetRealCNO(wPaperId, WallClass.QFCNO), wWallFid) '取出所有墙的记录号
        If Not wWallFid Is Nothing Then
            If wWallFid.Length < 1 Then Exit Sub '如果墙的数量小于1
            Dim wSelCptItem() As Integer = Nothing

            Dim wRec As New GraphyRec
            ' Example: walls f1, f2 and f3 with record types 21, 99 and 22, matched against
            ' wCptIns {21, 22}, give {f1, f3}.
            For i As Integer = 0 To wWallFid.Length - 1
                Call CadObj.GetRecByfid(GetRealCNO(wPaperId, WallClass.QFCNO), wWallFid(i), wRec)
                For j As Integer = 0 To wCptIns.Length - 1
                    If wRec.type = wCptIns(j) Then
                        If wSelCptItem Is Nothing Then
                            ReDim wSelCptItem(0)
                        Else
                            ReDim Preserve wSelCptItem(wSelCptItem.Length)
                        End If
                        wSelCptItem(wSelCptItem.Length - 1) = wWallFid(i) '填加类型
                    End If
                Next
            Next
            '看是否有砌体墙构件，如果没有返回
            If wSelCptItem Is Nothing Then Exit Sub
            '得到柱公共实例ID放入cptItemFid数组
            ReDim cptItemFid(wSelCptItem.Length - 1)
            ' The collected array replaces the one sized just above, so cptItemFid ends with
            ' exactly the matched fids.
            cptItemFid = wSelCptItem

        End If
    End Sub
    '2、得到选中类型构件的数据，但柱基本数据，不含柱的类型
    ' 输入：
    '(1)wallFids选中类型构件的ID数组
    ' 输出：wallPs//选中类型构件的内所有节点的数据；
    ' 包括：离墙起点的值,
    ' 调用函数：
    ' (1)GetSamePoleData通过输入，内角数组，得到位于墙的3个建立柱的数据，存储到wallP的位置，判断这个位置没有柱
    ' 被调用：主程序自动布置柱
    ' 最后修改：2012年7月31日，编写通过输入内角，得到内角的值，存储到wallP的位置
    Public Sub GetPoleData(ByVal wallFids() As Integer, ByRef poleP() As POLEMSG)
        '1.通过CadObj得到类型柱的数据，保存在数组wallPs中
        If wallFids Is Nothing Then Exit Sub
        ' poleP accumulates across the walls and grows by one slot before each point is tested.
        ' The slot is then filled, or removed again when the point already has an entry, so a node
        ' shared by several walls appears once. Polyline walls contribute every vertex, and arc
        ' walls contribute only their begin and end points. The caller passes Nothing, and a
        ' Nothing wallFids leaves it Nothing.
        Dim wPoly As New PolyLineBlock
        Dim warcPoly As New ArcBlock
        '遍历选中的柱构件数组
        For i As Integer = 0 To wallFids.Length - 1
            ' Node points come from the wall's QCNO graphic, the same layer that GetSamePoleData
            ' and GetWallIts match against.
            Dim S As GraphicsBlock = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO), wallFids(i))

            If TypeOf S Is PolyLineBlock Then
                wPoly = CType(S, PolyLineBlock)
                For k As Integer = 0 To wPoly.ps.Length - 1
                    If poleP Is Nothing Then
                        ReDim poleP(0)
                    Else
                        ReDim Preserve poleP(poleP.Length)
                    End If

                    ' The first slot has nothing to compare against and is filled directly.
                    ' GetSamePoleData must run before GetWallIts, because GetWallIts reads the
                    ' wallFids and flagIts that it sets.
                    If poleP.Length <= 1 Then
                        Call GetSamePoleData(wallFids, wallFids(i), wPoly.ps(k), poleP(poleP.Length - 1))
                        Call GetWallIts(poleP(poleP.Length - 1))
                    Else '如果长度大于等于2
                        '判断是否有相同的点
                        Dim j As Integer = 0
                        ' The scan also covers the freshly added slot at the end. On a match,
                        ' ReDim Preserve to Length - 2 drops exactly that new slot: 4 entries
                        ' grown to 5 get upper bound 3 and return to 4. Without a match the loop
                        ' ends with j equal to Length, and the new slot is filled.
                        For j = 0 To poleP.Length - 1
                            If wPoly.ps(k).Equals(poleP(j).cenPointDouble) = True Then '如果有，这个坐标点不重复添加柱
                                ReDim Preserve poleP(poleP.Length - 2)
                                Exit For
                            End If
                        Next
                        '开始添加柱的点
                        If j = poleP.Length Then
                            Call GetSamePoleData(wallFids, wallFids(i), wPoly.ps(k), poleP(poleP.Length - 1))
                            Call GetWallIts(poleP(poleP.Length - 1))
                        End If
                    End If


                Next
            ElseIf TypeOf S Is ArcBlock Then
                ' An arc contributes its two end points, which are deduplicated the same way.
                ' Their entries get arcFlag True after GetWallIts, whatever GetSamePoleData set,
                ' so CreatPoleData routes them to the arc geometry.
                warcPoly = CType(S, ArcBlock)
                Dim wArcPoleP() As CadLib.PointDouble = Nothing
                ReDim wArcPoleP(1)
                warcPoly.GetBegEndPoint(wArcPoleP(0), wArcPoleP(1))
                For j As Integer = 0 To wArcPoleP.Length - 1
                    If poleP Is Nothing Then
                        ReDim poleP(0)
                    Else
                        ReDim Preserve poleP(poleP.Length)
                    End If

                    If poleP.Length <= 1 Then
                        Call GetSamePoleData(wallFids, wallFids(i), wArcPoleP(j), poleP(poleP.Length - 1))
                        Call GetWallIts(poleP(poleP.Length - 1))
                        poleP(poleP.Length - 1).arcFlag = True
                    Else '如果长度大于等于2
                        '判断是否有相同的点
                        Dim k As Integer = 0
                        For k = 0 To poleP.Length - 1
                            If wArcPoleP(j).Equals(poleP(k).cenPointDouble) = True Then '如果有，这个坐标点不重复添加柱
                                ReDim Preserve poleP(poleP.Length - 2)
                                Exit For
                            End If
                        Next
                        '开始添加柱的点
                        If k = poleP.Length Then
                            Call GetSamePoleData(wallFids, wallFids(i), wArcPoleP(j), poleP(poleP.Length - 1))
                            Call GetWallIts(poleP(poleP.Length - 1))
                            poleP(poleP.Length - 1).arcFlag = True
                        End If
                    End If

                Next
            End If
        Next

    End Sub
    '3、创建柱的数据
    '(1) 输入：PoleP每个柱的基本数据，包括
    ' 输出：poleData 
    ' 被调用：自动布置柱
    ' 最后修改：时间：2012年4月23日
    Public Sub CreatPoleData(ByVal poleP() As POLEMSG, ByRef poleData() As POLECRET)
        '1、循环PoleP
        If poleP Is Nothing Then Exit Sub
        ' poleData is sized to poleP, so the indices match. Arc nodes take their angle and outline
        ' from the arc helpers and keep the node as their origin. Other nodes pick a reference
        ' wall index wiflag and take the angle of that wall's first QCNO1 segment. Their outline
        ' is then built by GetCurPolePointDouble, using the thickness found in the loop below.
        Dim wwpolyS As New PolyLineBlock

        Dim wMinDist As Integer '最小的墙厚
        Dim wMaxDist As Integer '最大的墙厚
        ' Declared outside the node loop. GetWallValue leaves wDistR unchanged when it finds no
        ' value, so it then keeps the thickness read for the previous wall.
        Dim wDistR As Integer '墙厚
        Dim wiflag As Integer  '标志位置
        ReDim poleData(poleP.Length - 1)
        Dim wPolePs As New PolyLineBlock

        Dim wPolePe As New PolyLineBlock

        '循环得到每个柱的数据
        For i As Integer = 0 To poleP.Length - 1
            Dim wPoly As GraphicsBlock
            If poleP(i).arcFlag = True Then
                poleData(i).arcFlag = poleP(i).arcFlag
                ' The arc helpers read only wallFids(0), the wall whose point created this entry.
                poleData(i).poleAgl = GetArcPoleAgl(poleP(i).wallFids(0), poleP(i).cenPointDouble)
                poleData(i).poleIts = poleP(i).flagIts
                poleData(i).poleOre = poleP(i).cenPointDouble
                poleData(i).polePS = GetArcPolePointDouble(poleP(i).wallFids(0), poleP(i).cenPointDouble, poleP(i).flagIts, poleData(i).poleAgl)
            Else
                '2、循环选中的墙的fid
                For j As Integer = 0 To poleP(i).wallFids.Length - 1


                    '得到墙的厚度

                    Call GetWallValue(poleP(i).wallFids(j), wDistR)
                    '如果为j=0，则赋值都相同
                    If j = 0 Then
                        wMinDist = wDistR  '把第一个值先赋值给最小的值
                        wiflag = j '把标志设置为J
                    End If
                    ' Later walls replace the minimum only when they are strictly thinner, so ties
                    ' keep the earlier index. Example: thicknesses 240, 120, 120 give wMinDist 120
                    ' and wiflag 1.
                    If wDistR < wMinDist Then '如果小于已赋值给最小的值
                        wMinDist = wDistR '最小的值变为小的那个
                        wiflag = j '标志设置到最小的位置
                    End If

                    ' For flagIts 2 the index is chosen by parallelism instead. Wall 0 is tested
                    ' against wall 1, then against wall 2, then wall 1 against wall 2, and the
                    ' first parallel pair sets wiflag to 0, 0 or 1. Both branches leave the loop
                    ' on its first pass, so wMinDist is wall 0's thickness alone, and wiflag stays
                    ' 0 when no pair is parallel. Three fids exist here, because GetSamePoleData
                    ' adds one fid per counted match on top of the current wall.
                    If poleP(i).flagIts = 2 Then
                        wPoly = Nothing
                        wPoly = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), poleP(i).wallFids(0))
                        wPolePs = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), poleP(i).wallFids(0))
                        wPoly = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), poleP(i).wallFids(1))
                        wPolePe = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), poleP(i).wallFids(1))
                        If Func.ComponentMath.IsParallel(wPolePs.ps(0), wPolePs.ps(1), wPolePe.ps(0), wPolePe.ps(1)) = True Then
                            wiflag = 0
                            Exit For
                        Else
                            wPoly = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), poleP(i).wallFids(2))
                            wPolePe = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), poleP(i).wallFids(2))
                            If Func.ComponentMath.IsParallel(wPolePs.ps(0), wPolePs.ps(1), wPolePe.ps(0), wPolePe.ps(1)) = True Then
                                wiflag = 0
                            Else
                                wPolePs = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), poleP(i).wallFids(1))
                                If Func.ComponentMath.IsParallel(wPolePs.ps(0), wPolePs.ps(1), wPolePe.ps(0), wPolePe.ps(1)) = True Then
                                    wiflag = 1
                                End If
                            End If
                            Exit For
                        End If
                    End If

                Next
                wPoly = Nothing
                ' wiflag indexes into wallFids, so the reference wall is the thinnest one, or for
                ' flagIts 2 the one found parallel.
                wPoly = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), poleP(i).wallFids(wiflag))
                wwpolyS = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), poleP(i).wallFids(wiflag))
                poleData(i).poleAgl = Func.ComponentMath.GetLineAngle(wwpolyS.ps(0), wwpolyS.ps(1))

                ' wMinDist sizes only free-end outlines (flagIts 0); for flagIts 1 and above, the
                ' outline comes from face and corner points.
                Call GetCurPolePointDouble(poleP(i), poleP(i).wallFids(wiflag), wMinDist, poleData(i).poleAgl, poleData(i).polePS)
                poleData(i).poleIts = poleP(i).flagIts
                ' For flagIts 1 the origin is the crossing of the outline's diagonals, points 0-2
                ' and 1-3; for the other kinds the node itself is the origin.
                If poleP(i).flagIts = 1 Then
                    poleData(i).poleOre = Func.ComponentMath.GetTowLineIntersecPt(poleData(i).polePS(0), poleData(i).polePS(2), poleData(i).polePS(1), poleData(i).polePS(3))
                Else
                    poleData(i).poleOre = poleP(i).cenPointDouble
                End If

            End If

        Next
    End Sub
    '插入柱的数据库
    Public Sub InsertPoleDB(ByRef poleData As POLECRET, ByVal curPoleP As POLEMSG)
        ' Sizes the column and resolves its type. A free-end node (flagIts 0) gets a square as
        ' wide as its first wall's thickness. Other kinds measure the outline: length runs from
        ' point 0 to point 3, and width from point 0 to point 1. A zero length or width returns
        ' without writing poleType, which CreatPoleData never sets.
        Dim wType, wID As Integer
        Dim len, hight As Integer
        If curPoleP.flagIts = 0 Then
            ' wType holds a thickness here, not a type. It stays 0 when GetWallValue finds no
            ' value, which gives a 0 by 0 column.
            Call GetWallValue(curPoleP.wallFids(0), wType)
            len = wType
            hight = wType
        Else
            ' len and hight are Integer, so the measured distances are held as whole numbers.
            len = Func.ComponentMath.CalcDistance(poleData.polePS(0), poleData.polePS(3))
            hight = Func.ComponentMath.CalcDistance(poleData.polePS(0), poleData.polePS(1))
            If len = 0 Or hight = 0 Then Exit Sub
        End If
        ' ComPolePalm writes into poleType the pub_cpt_item id of a column type with exactly this
        ' length and width, creating that type when none matches.
        ComPolePalm(len, hight, poleData.poleType)
        ' The drawn column's type is the entry of that item on this paper, as every tool records it.
        poleData.poleType = GetTypeBypubid(poleData.poleType)
    End Sub
    '得到弧线上柱的角度
    ' 输入：wallfids墙的fid，curPoleP，当前选中的柱点击坐标
    ' 输出：弧线上柱的角度
    ' 被调用：CreatePoleData（1个）
    ' 最后修改：2012年3月31日，编写完成
    Private Function GetArcPoleAgl(ByVal wfid As Integer, ByVal curPoleP As CadLib.PointDouble) As Double
        ' Returns the column angle at an arc-wall node. If the QCNO graphic is a polyline, the
        ' angle of its first segment is returned. For an arc, the end (begin 0 or end 1) equal to
        ' the node is found, defaulting to the begin when neither matches. The same end is taken
        ' from the QCNO1 and QCNO2 arcs, and 90 is added to the angle of the line joining those
        ' two face ends.
        GetArcPoleAgl = 0
        Dim wGraph As CadLib.GraphicsBlock
        Dim warcPoly As CadLib.ArcBlock
        Dim wPoly As New CadLib.PolyLineBlock
        warcPoly = New CadLib.ArcBlock
        wGraph = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO), wfid)
        If TypeOf wGraph Is CadLib.PolyLineBlock Then
            wPoly = CType(wGraph, CadLib.PolyLineBlock)
            ' Return Nothing from a Double function yields 0.
            If wPoly Is Nothing Then Return Nothing
            GetArcPoleAgl = Func.ComponentMath.GetLineAngle(wPoly.ps(0), wPoly.ps(1))
            Return GetArcPoleAgl
        End If
        Dim wArcPs() As CadLib.PointDouble = Nothing

        '存储圆弧上的第一个点和结束点的值
        Dim wArcPe() As CadLib.PointDouble = Nothing

        ReDim wArcPs(1)
        ReDim wArcPe(1)
        warcPoly = wGraph
        warcPoly.GetBegEndPoint(wArcPs(0), wArcPs(1))
        If wArcPs Is Nothing Then Return Nothing
        Dim iflag As Integer
        For i As Integer = 0 To wArcPs.Length - 1
            If curPoleP.Equals(wArcPs(i)) = True Then
                iflag = i '如果点相等，则得到相同的标志
                Exit For
            End If
        Next
        warcPoly = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), wfid)
        warcPoly.GetBegEndPoint(wArcPs(0), wArcPs(1)) '圆弧的起止点
        wArcPe(0) = wArcPs(iflag) '同方向的点的坐标
        warcPoly = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO2), wfid)
        warcPoly.GetBegEndPoint(wArcPs(0), wArcPs(1)) '圆弧2的起止点
        wArcPe(1) = wArcPs(iflag) '同方向的点的坐标

        GetArcPoleAgl = Func.ComponentMath.GetLineAngle(wArcPe(0), wArcPe(1))
        GetArcPoleAgl += 90
        Return GetArcPoleAgl
    End Function
    '弧形墙的柱的固定点
    ' 输入：wfid弧墙，CenterPt中心点，typeFlage类型，
    ' 输出: wPoint
    ' 被调用：CreatePoleData（1个）
    ' 最后修改：2012
    Private Function GetArcPolePointDouble(ByVal wfid As Integer, ByVal CenterPt As CadLib.PointDouble, ByVal typeFlage As Integer, ByVal agl As Single) As CadLib.PointDouble()
        ' Builds the closed outline of a column at an arc-wall node: five points, the last
        ' repeating the first. Kind 0 offsets the node's end on each face by half the thickness
        ' both ways along agl. The order is face 1 along agl, face 1 against it, face 2 against
        ' it, face 2 along it. Any other kind gets an axis-aligned square centred on the node with
        ' half-side CInt(thickness / 2), ignoring agl.
        Dim wPoint() As CadLib.PointDouble = Nothing
        Dim wWallValue As Integer
        Call GetWallValue(wfid, wWallValue)
        ReDim wPoint(4)
        If typeFlage = 0 Then
            Dim warcPoly As New CadLib.ArcBlock
            Dim wGraph As CadLib.GraphicsBlock
            wGraph = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO), wfid) '得到弧墙
            Dim wWallP() As CadLib.PointDouble = Nothing

            '存储圆弧上的第一个点和结束点的值
            ReDim wWallP(1)
            warcPoly = wGraph
            ' iflag stays 0 when the node matches neither end, and the begin ends of the faces are
            ' then used.
            Dim iflag As Integer
            warcPoly.GetBegEndPoint(wWallP(0), wWallP(1))
            For i As Integer = 0 To wWallP.Length - 1
                If CenterPt.Equals(wWallP(i)) = True Then
                    iflag = i '如果点相等，则得到相同的标志
                    Exit For
                End If
            Next
            warcPoly = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), wfid) '得到弧墙
            warcPoly.GetBegEndPoint(wWallP(0), wWallP(1)) '圆弧的起止点
            wPoint(0) = Func.ComponentMath.GetExtendPt(wWallP(iflag), agl, wWallValue / 2)
            wPoint(1) = Func.ComponentMath.GetExtendPt(wWallP(iflag), agl + 180, wWallValue / 2)
            warcPoly = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO2), wfid) '得到弧墙
            warcPoly.GetBegEndPoint(wWallP(0), wWallP(1)) '圆弧2的起止点
            wPoint(2) = Func.ComponentMath.GetExtendPt(wWallP(iflag), agl + 180, wWallValue / 2)
            wPoint(3) = Func.ComponentMath.GetExtendPt(wWallP(iflag), agl, wWallValue / 2)
            wPoint(4) = wPoint(0)


        Else

            ' Example: thickness 240 and centre (1000, 2000) give corners (880,1880), (1120,1880),
            ' (1120,2120) and (880,2120). CInt rounds half to even, so a thickness of 245 gives a
            ' half-side of 122.
            wPoint(0).X = CenterPt.X - CInt(wWallValue / 2)
            wPoint(0).Y = CenterPt.Y - CInt(wWallValue / 2)

            wPoint(1).X = CenterPt.X + CInt(wWallValue / 2)
            wPoint(1).Y = CenterPt.Y - CInt(wWallValue / 2)

            wPoint(2).X = CenterPt.X + CInt(wWallValue / 2)
            wPoint(2).Y = CenterPt.Y + CInt(wWallValue / 2)

            wPoint(3).X = CenterPt.X - CInt(wWallValue / 2)
            wPoint(3).Y = CenterPt.Y + CInt(wWallValue / 2)
            wPoint(4) = wPoint(0)
        End If
        Return wPoint
    End Function
    '根据类型名称得到公共实例的
    ' 输入 ：类型名称
    ' 输出：公共实例ID
    ' 被调用：有
    ' 最后修改：2011年9月22日
    Private Sub GetIns_cpt_item(ByVal typename As String, ByRef cptType() As Integer)

        ' Appends to cptType the ins_cpt_item ids, on the floor's plan paper, of the pub_cpt_item
        ' rows under wall class typename that have an instance there, taking the first instance
        ' row of each. Nothing is added when CurPaper is not above 0, when the class query fails
        ' or when the class has no pub items. Those early exits also skip the wPaperId update
        ' below.
        If CadObj.CurPaper <= 0 Then Exit Sub
        Dim clsID, wCptLen As Integer
        Dim wSelCptItem As DataSet = Nothing
        '查询选中构件的公共实例的ID
        Dim wSQL As String = Nothing

        wSelCptItem = Nothing
        '查询构件的类型ID
        clsID = Func.DBOperationClass.GetCptClassID("墙,栏板(杆)", typename)
        wSQL = "select id from pub_cpt_item where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(clsID, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(wSQL, wSelCptItem, "查询公共构件实例出错！") = False Then Exit Sub
        If wSelCptItem.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim wTmp As Integer = wSelCptItem.Tables(0).Rows.Count
        ' Existing entries are kept and new ones go after them. Example: cptType {11, 12} with
        ' instances 21 and 22 found gives {11, 12, 21, 22}. Starting from Nothing, the array gets
        ' a placeholder slot 0 that the first hit overwrites; if no hit follows, cptType is left
        ' as a single 0.
        If cptType Is Nothing Then
            wCptLen = 0
            ReDim Preserve cptType(0)
        Else
            wCptLen = cptType.Length
            ReDim Preserve cptType(wCptLen - 1)
        End If
        Dim iflag As Integer = 0
        ' This refreshes the member paper id, which every later GetRealCNO call in this class
        ' uses: the 建筑平面图 of the current paper's floor.
        wPaperId = Func.PaperClass.GetPaperId("建筑平面图", Func.PaperClass.Getlayerfrom(CadObj.CurPaper))
        For i As Integer = 0 To wSelCptItem.Tables(0).Rows.Count - 1
            '得到实例选中的ID
            Dim wInsCptItem As DataSet = Nothing
            ' A failed or empty instance query skips that pub item and leaves iflag unchanged.
            wSQL = "select id from ins_cpt_item where pub_id=? and pid=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CInt(wSelCptItem.Tables(0).Rows(i).Item("id")), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(wPaperId, Nothing, Nothing, Nothing)
            If g_db.QueryInterfacePara(wSQL, wInsCptItem, "查询构件实例不成功！") = False Then Continue For
            If wInsCptItem.Tables(0).Rows.Count = 0 Then Continue For
            ReDim Preserve cptType(wCptLen + iflag)
            cptType(wCptLen + iflag) = wInsCptItem.Tables(0).Rows(0).Item("id")
            iflag = iflag + 1
        Next
    End Sub
    '如果有相同的PoleP，那么合并相同k的两个墙ID数组为一个墙ID数组，不生成新的数据
    ' 输入：wallfids墙的fid序列，curPoleP当前的点击点坐标
    ' 输出 : PoleP.wallFids:柱所在线上的fid序列，包括当前fid，如果有重复则合并，否则只有一个fid
    ' PoleP.cenPointDouble,
    ' 调用函数：
    ' (1)通过墙的fid，curPoleP得到curPoleP四个坐标
    ' 最后修改：2011年3月22日，添加圆弧部分
    Private Sub GetSamePoleData(ByVal wallfids() As Integer, ByVal curfid As Integer, ByVal curPt As CadLib.PointDouble, ByRef poleP As POLEMSG)
        ' Builds the POLEMSG for node curPt on wall curfid. wallFids starts with curfid, and each
        ' vertex (polyline) or end point (arc) of another wall that equals curPt appends that
        ' wall's fid. flagIts counts those additions, so wallFids.Length is flagIts + 1. arcFlag
        ' becomes True when an added wall is an arc, and itsPS stays Nothing until GetWallIts
        ' fills it. Example: walls {A, B, C}, curfid A, and curPt shared by A and C only give {A,
        ' C} and flagIts 1.
        If wallfids Is Nothing Then Exit Sub
        Dim iflagIts As Boolean '对应的起点数量的
        Dim wTmpFids() As Integer = Nothing
        Dim iflag As Integer

        Dim wTmpPS() As CadLib.PointDouble = Nothing  '临时的坐标点
        '将传入的curfid作为已选择的墙
        Dim wpoly As New CadLib.PolyLineBlock
        Dim warcPoly As New CadLib.ArcBlock
        ReDim wTmpFids(0)
        wTmpFids(0) = curfid
        iflag = 0
        iflagIts = False
        For i As Integer = 0 To wallfids.Length - 1
            Dim s As CadLib.GraphicsBlock = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO), wallfids(i))
            If TypeOf s Is CadLib.PolyLineBlock Then
                wpoly = CType(s, PolyLineBlock)
                If curfid <> wallfids(i) Then

                    For j As Integer = 0 To wpoly.ps.Length - 1
                        If curPt.Equals(wpoly.ps(j)) = True Then
                            iflag = iflag + 1
                            ' Each matching vertex appends the fid, so a wall touching curPt at
                            ' two of its vertices is listed and counted twice.
                            ReDim Preserve wTmpFids(wTmpFids.Length)
                            wTmpFids(wTmpFids.Length - 1) = wallfids(i)
                        End If
                    Next
                End If
            ElseIf TypeOf s Is CadLib.ArcBlock Then
                warcPoly = CType(s, ArcBlock)
                Dim wPolyP() As CadLib.PointDouble = Nothing
                ReDim wPolyP(1)
                warcPoly.GetBegEndPoint(wPolyP(0), wPolyP(1))
                If curfid <> wallfids(i) Then

                    For j As Integer = 0 To wPolyP.Length - 1
                        If curPt.Equals(wPolyP(j)) = True Then
                            iflag = iflag + 1
                            ReDim Preserve wTmpFids(wTmpFids.Length)
                            wTmpFids(wTmpFids.Length - 1) = wallfids(i)
                            iflagIts = True
                        End If
                    Next
                End If
            End If

        Next
        '将柱的信息保存到数组poleP
        poleP.flagIts = iflag '保存交点
        poleP.cenPointDouble = curPt '保存节点的坐标 
        poleP.wallFids = wTmpFids '保存相连墙的fid
        poleP.itsPS = wTmpPS   '得到顶点的坐标
        poleP.arcFlag = iflagIts
    End Sub
    '得到点pole节点的所有节点的坐标
    '   InterSectPolyP相交的所有点的坐标数组
    ' 被调用：GetPoleData
    ' 最后修改：2011年4月10日，添加得到相差节点的3到4个的坐标点
    Private Sub GetWallIts(ByRef poleP As POLEMSG)

        '判断是否有相同的点
        If poleP.flagIts = 0 Then Exit Sub
        ' Collects the face corners around the node into itsPS. For each wall at the node, the
        ' points at the node's end index on the QCNO1 and QCNO2 faces are added unless they are
        ' already listed. A free end (flagIts 0) or a Nothing wallFids leaves itsPS as
        ' GetSamePoleData set it.
        If poleP.wallFids Is Nothing Then Exit Sub
        Dim wallPs() As CadLib.PointDouble = Nothing
        ' This single default slot is not kept: the first wall resizes the array to two entries
        ' and overwrites both.
        ReDim wallPs(0)
        For i As Integer = 0 To poleP.wallFids.Length - 1
            Dim s As CadLib.GraphicsBlock = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO), poleP.wallFids(i))
            Dim wSrcP, wLine1P, wline2P As New PolyLineBlock
            Dim warcPoly As New CadLib.ArcBlock
            Dim wArcLine1P, warcline2P As New CadLib.ArcBlock
            Dim iFlag As Integer
            If TypeOf s Is CadLib.PolyLineBlock Then
                wSrcP = CType(s, CadLib.PolyLineBlock)
                ' Only the first point is tested, so a node at any later point of the wall uses
                ' index 1.
                If poleP.cenPointDouble.Equals(wSrcP.ps(0)) = True Then
                    iFlag = 0
                Else
                    iFlag = 1
                End If
                wLine1P = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), poleP.wallFids(i))
                wline2P = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO2), poleP.wallFids(i))
                If wallPs.Length <= 1 Then
                    ReDim Preserve wallPs(1)
                    wallPs(0) = wLine1P.ps(iFlag)
                    wallPs(1) = wline2P.ps(iFlag)
                Else
                    Dim j As Integer = 0
                    For j = 0 To wallPs.Length - 1
                        If wLine1P.ps(iFlag).Equals(wallPs(j)) = True Then
                            Exit For
                        End If
                    Next
                    ' Example: at a corner of walls A and B, A adds its two face ends, and B adds
                    ' only those of its face ends not already present. The result has two to four
                    ' points, depending on how many face ends coincide.
                    If j = wallPs.Length Then
                        ReDim Preserve wallPs(wallPs.Length)
                        wallPs(wallPs.Length - 1) = wLine1P.ps(iFlag)
                    End If

                    For j = 0 To wallPs.Length - 1
                        If wline2P.ps(iFlag).Equals(wallPs(j)) = True Then
                            Exit For
                        End If
                    Next
                    If j = wallPs.Length Then
                        ReDim Preserve wallPs(wallPs.Length)
                        wallPs(wallPs.Length - 1) = wline2P.ps(iFlag)
                    End If
                End If

            ElseIf TypeOf s Is CadLib.ArcBlock Then
                Dim wPolyan() As CadLib.PointDouble = Nothing
                ReDim wPolyan(1)
                Dim wPoly1an() As CadLib.PointDouble = Nothing
                ReDim wPoly1an(1)
                Dim wPoly2an() As CadLib.PointDouble = Nothing
                ReDim wPoly2an(1)
                warcPoly = CType(s, CadLib.ArcBlock)
                warcPoly.GetBegEndPoint(wPolyan(0), wPolyan(1))
                If poleP.cenPointDouble.Equals(wPolyan(0)) = True Then
                    iFlag = 0
                Else
                    iFlag = 1
                End If
                wArcLine1P = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), poleP.wallFids(i))
                warcline2P = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO2), poleP.wallFids(i))
                wArcLine1P.GetBegEndPoint(wPoly1an(0), wPoly1an(1))
                warcline2P.GetBegEndPoint(wPoly2an(0), wPoly2an(1))

                If wallPs.Length <= 1 Then
                    ReDim Preserve wallPs(1)
                    wallPs(0) = wPoly1an(iFlag)
                    wallPs(1) = wPoly2an(iFlag)
                Else
                    Dim j As Integer = 0
                    For j = 0 To wallPs.Length - 1
                        If wPoly1an(iFlag).Equals(wallPs(j)) = True Then
                            Exit For
                        End If
                    Next
                    If j = wallPs.Length Then
                        ReDim Preserve wallPs(wallPs.Length)
                        wallPs(wallPs.Length - 1) = wPoly1an(iFlag)
                    End If

                    For j = 0 To wallPs.Length - 1
                        If wPoly2an(iFlag).Equals(wallPs(j)) = True Then
                            Exit For
                        End If
                    Next
                    If j = wallPs.Length Then
                        ReDim Preserve wallPs(wallPs.Length)
                        wallPs(wallPs.Length - 1) = wPoly2an(iFlag)
                    End If
                End If

            End If

        Next

        poleP.itsPS = wallPs

    End Sub
    '（5）输入当前的柱各个数据结构，包括类型和线型
    ' 输出当前的图形数据结构
    ' 被调用：CreatPoleData
    ' 最后修改：2011年12月15日：
    Private Sub GetCurPolePointDouble(ByVal curpoleP As POLEMSG, ByVal wcurfid As Integer, ByVal wvalue As Integer, ByVal agl As Single, ByRef polePs() As CadLib.PointDouble)
        '如果是圆弧的话，就退出
        If curpoleP.arcFlag = True Then Exit Sub
        ' Builds the five-point closed outline for a straight-wall node, using wcurfid as the
        ' reference wall, wvalue as the thickness and agl as the direction. Arc nodes return with
        ' polePs untouched. An arc graphic on wcurfid returns after polePs was resized, leaving
        ' five default points. iflag is the node's position among the reference wall's QCNO points
        ' (0 when none matches) and selects the matching point on each face.
        Dim s As CadLib.GraphicsBlock
        '声明当前的点
        Dim curP As CadLib.PointDouble
        Dim wPoly As CadLib.PolyLineBlock
        Dim iflag As Integer = 0
        curP = Nothing
        ReDim polePs(4)
        wPoly = New PolyLineBlock
        s = Nothing
        s = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO), wcurfid) '得到墙结构
        '如果是圆弧的话，就退出
        If TypeOf s Is CadLib.ArcBlock Then
            Exit Sub
        End If
        wPoly = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO), wcurfid) '得到墙结构
        '得到同数组的索引
        For k As Integer = 0 To wPoly.ps.Length - 1
            If curpoleP.cenPointDouble.Equals(wPoly.ps(k)) = True Then
                iflag = k
                Exit For
            End If
        Next
        ' Same layout as the arc free end: each face's end point is pushed half the thickness both
        ' ways along agl.
        If curpoleP.flagIts = 0 Then '如果只有1个交点，布置 基本的矩形
            wPoly = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), wcurfid) '得到墙结构
            polePs(0) = Func.ComponentMath.GetExtendPt(wPoly.ps(iflag), agl, wvalue / 2)
            polePs(1) = Func.ComponentMath.GetExtendPt(wPoly.ps(iflag), agl + 180, wvalue / 2)
            wPoly = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO2), wcurfid) '得到墙结构
            polePs(2) = Func.ComponentMath.GetExtendPt(wPoly.ps(iflag), agl + 180, wvalue / 2)
            polePs(3) = Func.ComponentMath.GetExtendPt(wPoly.ps(iflag), agl, wvalue / 2)
            polePs(4) = polePs(0)

        ElseIf curpoleP.flagIts = 1 Then
            Dim wPolyP As New CadLib.PolyLineBlock
            Dim wPolyPSame As New CadLib.PolyLineBlock
            Dim wPolyPSide As New CadLib.PolyLineBlock
            Dim wPolyPs As New CadLib.PolyLineBlock
            ' The reference wall's shorter face, compared on their first segments, becomes the
            ' same-side face, and its end is point 0. Point 3 comes from NormalLineInterSect of
            ' that end against the reference wall's other face.
            wPoly = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), wcurfid) '得到墙结构
            wPolyP = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO2), wcurfid) '得到墙结构
            If Func.ComponentMath.CalcDistance(wPoly.ps(0), wPoly.ps(1)) <= Func.ComponentMath.CalcDistance(wPolyP.ps(0), wPolyP.ps(1)) Then
                curP = wPoly.ps(iflag)
                wPolyPSame = wPoly
                wPolyPSide = wPolyP
            Else
                curP = wPolyP.ps(iflag)
                wPolyPSame = wPolyP
                wPolyPSide = wPoly
            End If
            polePs(0) = curP
            polePs(3) = Func.ComponentMath.NormalLineInterSect(curP, wPolyPSide.ps(0), wPolyPSide.ps(1))
            polePs(4) = polePs(0)
            ' The other wall is whichever of wallFids 0 and 1 is not the reference. Its longer
            ' face is intersected with the same-side face to give point 1, and point 2 is
            ' NormalLineInterSect of point 1 against the reference wall's other face.
            If wcurfid = curpoleP.wallFids(0) Then
                wPoly = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), curpoleP.wallFids(1)) '得到墙结构

                wPolyP = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO2), curpoleP.wallFids(1)) '得到墙结构
                If Func.ComponentMath.CalcDistance(wPoly.ps(0), wPoly.ps(1)) <= Func.ComponentMath.CalcDistance(wPolyP.ps(0), wPolyP.ps(1)) Then
                    wPolyPs = wPolyP
                Else
                    wPolyPs = wPoly
                End If
                polePs(1) = Func.ComponentMath.GetTowLineIntersecPt(wPolyPs.ps(0), wPolyPs.ps(1), wPolyPSame.ps(0), wPolyPSame.ps(1))
            Else
                wPoly = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), curpoleP.wallFids(0)) '得到墙结构
                wPolyP = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO2), curpoleP.wallFids(0)) '得到墙结构
                If Func.ComponentMath.CalcDistance(wPoly.ps(0), wPoly.ps(1)) <= Func.ComponentMath.CalcDistance(wPolyP.ps(0), wPolyP.ps(1)) Then
                    wPolyPs = wPolyP
                Else
                    wPolyPs = wPoly
                End If
                polePs(1) = Func.ComponentMath.GetTowLineIntersecPt(wPolyPs.ps(0), wPolyPs.ps(1), wPolyPSame.ps(0), wPolyPSame.ps(1))
            End If
            polePs(2) = Func.ComponentMath.NormalLineInterSect(polePs(1), wPolyPSide.ps(0), wPolyPSide.ps(1))

        ElseIf curpoleP.flagIts = 2 Then
            '1、得到3个相交点中数据最中间的相交点作为第一个点
            Dim ward1, ward As Integer
            ward1 = 0
            ward = 0
            Dim wPolyP1 As New PolyLineBlock
            Dim wPolyP2 As New PolyLineBlock
            Dim ward2, ward21 As Integer
            ward2 = 0
            Dim wPolySide As New PolyLineBlock
            ' The nested loops pick the itsPS point farthest from the node, comparing distances
            ' after CInt and keeping the first on a tie. That point becomes corner 0, and the
            ' reference-wall face it lies on decides which face corner 1 is projected onto.
            For i As Integer = 0 To curpoleP.itsPS.Length - 1
                If i = 0 Then
                    ward1 = Func.ComponentMath.CalcDistance(curpoleP.cenPointDouble, curpoleP.itsPS(0))
                    ward = 0
                End If
                For j As Integer = i + 1 To curpoleP.itsPS.Length - 1
                    If ward1 < CInt(Func.ComponentMath.CalcDistance(curpoleP.cenPointDouble, curpoleP.itsPS(j))) Then
                        ward1 = Func.ComponentMath.CalcDistance(curpoleP.cenPointDouble, curpoleP.itsPS(j))
                        ward = j
                    End If
                Next
            Next

            polePs(0) = curpoleP.itsPS(ward)
            polePs(4) = polePs(0)
            wPoly = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), wcurfid) '得到墙结构
            wPolySide = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO2), wcurfid) '得到墙结构
            If polePs(0).Equals(wPoly.ps(iflag)) = True Then
                wPolyP1 = wPoly
                wPolyP2 = wPolySide
            Else
                wPolyP1 = wPolySide
                wPolyP2 = wPoly
            End If
            polePs(1) = Func.ComponentMath.NormalLineInterSect(polePs(0), wPolyP2.ps(0), wPolyP2.ps(1))
            ' ward21 is the node's distance to edge 0-1. Corners 3 and 2 are corners 0 and 1
            ' extended by -2 × ward21 along agl. When the node is then not equally far from
            ' corners 0 and 3, +2 × ward21 is used instead, so the node ends up midway. Example: a
            ' node 120 from edge 0-1 gives a far edge 240 away.
            ward21 = Func.ComponentMath.GetPtToLine(polePs(0), polePs(1), curpoleP.cenPointDouble)
            polePs(3) = Func.ComponentMath.GetExtendPt(polePs(0), agl, -2 * ward21)
            polePs(2) = Func.ComponentMath.GetExtendPt(polePs(1), agl, -2 * ward21)
            ward1 = Func.ComponentMath.CalcDistance(curpoleP.cenPointDouble, polePs(0))
            ward = Func.ComponentMath.CalcDistance(curpoleP.cenPointDouble, polePs(3))
            If ward1 = ward Then
            Else
                polePs(3) = Func.ComponentMath.GetExtendPt(polePs(0), agl, 2 * ward21)
                polePs(2) = Func.ComponentMath.GetExtendPt(polePs(1), agl, 2 * ward21)
            End If
        Else
            ' flagIts 3 and above build the same corners as flagIts 2, but keep the -2 × ward21
            ' placement without the distance check.
            Dim ward1, ward As Integer
            ward1 = 0
            ward = 0
            Dim wPolyP1 As New PolyLineBlock
            Dim wPolyP2 As New PolyLineBlock
            Dim ward2, ward21 As Integer
            ward2 = 0
            Dim wPolySide As New PolyLineBlock
            For i As Integer = 0 To curpoleP.itsPS.Length - 1
                If i = 0 Then
                    ward1 = Func.ComponentMath.CalcDistance(curpoleP.cenPointDouble, curpoleP.itsPS(0))
                    ward = 0
                End If
                For j As Integer = i + 1 To curpoleP.itsPS.Length - 1
                    If ward1 < CInt(Func.ComponentMath.CalcDistance(curpoleP.cenPointDouble, curpoleP.itsPS(j))) Then
                        ward1 = Func.ComponentMath.CalcDistance(curpoleP.cenPointDouble, curpoleP.itsPS(j))
                        ward = j
                    End If
                Next
            Next

            polePs(0) = curpoleP.itsPS(ward)
            polePs(4) = polePs(0)
            wPoly = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO1), wcurfid) '得到墙结构
            wPolySide = CadObj.GetObjValue(GetRealCNO(wPaperId, WallClass.QCNO2), wcurfid) '得到墙结构
            If polePs(0).Equals(wPoly.ps(iflag)) = True Then
                wPolyP1 = wPoly
                wPolyP2 = wPolySide
            Else
                wPolyP1 = wPolySide
                wPolyP2 = wPoly
            End If
            polePs(1) = Func.ComponentMath.NormalLineInterSect(polePs(0), wPolyP2.ps(0), wPolyP2.ps(1))

            ward21 = Func.ComponentMath.GetPtToLine(polePs(0), polePs(1), curpoleP.cenPointDouble)
            polePs(3) = Func.ComponentMath.GetExtendPt(polePs(0), agl, -2 * ward21)
            polePs(2) = Func.ComponentMath.GetExtendPt(polePs(1), agl, -2 * ward21)
        End If
    End Sub
    '通过柱的长和宽得到相应的柱的类型
    ' 输入：柱的长和宽
    ' 输出：柱的类型
    Private Sub ComPolePalm(ByVal len As Integer, ByVal hight As Integer, ByRef curCptId As Integer)
        ' Finds the column type for a size. GetPolePalm lists the lengths and widths of existing
        ' 构造柱 pub items in row order. A match at position ii maps to a pub id through
        ' GetCurPoleId, and that type gets an instance on the current paper unless it already has
        ' one. Without a match the next pub id goes into curCptId, and the pub row with its size
        ' params is inserted, followed by an instance with its properties.
        Dim ii As Integer
        Dim wLenPS(), wHeightPS() As Integer
        wLenPS = Nothing
        wHeightPS = Nothing
        '通过柱长度和宽度判断，如果全部相等，则确定目前布置的柱的类型是已有布置的柱的类型
        Call GetPolePalm(wLenPS, wHeightPS)
        ' ReDim to -1 gives an empty array, so ii stays 0, equals the length, and the size is
        ' treated as new.
        If wLenPS Is Nothing Then ReDim wLenPS(-1)
        For ii = 0 To wLenPS.Length - 1 '得到相同的值
            ' Example: existing sizes (240,240) and (240,370) with len 240 and hight 370 stop at
            ' ii 1, and row 1 of the type query supplies the id.
            If len = wLenPS(ii) And hight = wHeightPS(ii) Then
                Exit For
            End If
        Next
        If ii = wLenPS.Length Then '如果不同，则表明该柱是新的柱，插入公共实例
            curCptId = GetNextPub_cpt_itemId()
            '插入公共实例数据
            Call InsertPubItem(len, hight)
            Call InsertInsItem()
        Else '如果有相同的,不插入任何数据
            '判断是否已经插入过的
            Call GetCurPoleId(ii, curCptId)
            If IsRepeatIns_cpt_item(curCptId) = False Then InsertInsCpt_item(curCptId)
        End If
    End Sub
    '根据cot，得到cot事先插入的构件类型的主键ID
    ' 输入：cot:构件类型在pub_cpt_item的序号，＝对应pub_cpt_item表的主键id+1
    ' 输出： curid：主键ID
    ' 被调用：ComPolePalm
    ' 最后修改：2012年4月23日
    Private Sub GetCurPoleId(ByVal cot As Integer, ByRef curId As Integer)
        '得到柱的ID
        Dim wcptClassId As Integer = Func.DBOperationClass.GetCptClassID("柱", "构造柱")
        ' Returns the id at row cot of the 构造柱 pub_cpt_item rows, the same query GetPolePalm
        ' reads, so cot is a row position there. curId is left unchanged when the query fails,
        ' returns no rows, or cot is past the last row.
        Dim wRec As New DataSet
        Dim wSQL As String = "select * from pub_cpt_item where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(wcptClassId, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(wSQL, wRec, "查询构件类型表不成功！") = False Then Exit Sub
        If wRec.Tables(0).Rows.Count = 0 Then Exit Sub
        If cot > wRec.Tables(0).Rows.Count - 1 Then Exit Sub
        curId = wRec.Tables(0).Rows(cot).Item("id")

    End Sub
    '得到构造柱的公共实例长度和宽度
    ' 输入：无
    ' 输出：长度，宽度
    ' 被调用：ComPolePalm
    ' 最后修改：2011年12月14日
    Private Sub GetPolePalm(ByRef poleLen() As Integer, ByRef poleHight() As Integer)

        '得到柱的ID
        Dim clsid As Integer = Func.DBOperationClass.GetCptClassID("柱", "构造柱")
        '得到图形的数据
        Dim wRec As New DataSet
        ' Appends one length and one width per 構造柱 pub item, keeping positions aligned with
        ' GetCurPoleId's rows. Length is the first param row and width the second, matching the
        ' param numbers 1 and 2 written by InsertPub_cpt_item_param. An item without params gets
        ' Integer.MinValue for both, which holds its position and matches no positive size. A
        ' failed param query skips the item without a placeholder.
        Dim cid As Integer
        Dim wSQL As String = "select * from pub_cpt_item where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(clsid, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(wSQL, wRec, "查询构件类型表不成功！") = False Then Exit Sub
        If wRec.Tables(0).Rows.Count = 0 Then Exit Sub
        wSQL = "select * from pub_cpt_item_param where pid=?"
        Dim wRec1 As New DataSet

        For i As Integer = 0 To wRec.Tables(0).Rows.Count - 1
            cid = wRec.Tables(0).Rows(i).Item("id")
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(cid, Nothing, Nothing, Nothing)
            If g_db.QueryInterfacePara(wSQL, wRec1, "查询构件类型表不成功！") = False Then Continue For
            If wRec1.Tables(0).Rows.Count = 0 Then
                ReDim Preserve poleLen(If(poleLen Is Nothing, 0, poleLen.Length))
                ReDim Preserve poleHight(If(poleHight Is Nothing, 0, poleHight.Length))
                poleLen(poleLen.Length - 1) = Integer.MinValue
                poleHight(poleHight.Length - 1) = Integer.MinValue
                Continue For
            End If
            If poleLen Is Nothing Then
                ReDim Preserve poleLen(0)
            Else
                ReDim Preserve poleLen(poleLen.Length)
            End If
            poleLen(poleLen.Length - 1) = wRec1.Tables(0).Rows(0).Item("value")
            If poleHight Is Nothing Then
                ReDim Preserve poleHight(0)
            Else

                ReDim Preserve poleHight(poleHight.Length)
            End If
            poleHight(poleHight.Length - 1) = wRec1.Tables(0).Rows(1).Item("value")
        Next


    End Sub
    '1、插入公共实例，包括公共实例数据库，实例数据库，属性表
    ' 输入：len,hight(公共实例的长宽，如果是圆形立柱，则相等)
    ' 输出: 无
    ' 调用函数：InsertPub_cpt_item,InsertPub_cpt_item_param
    ' (1)InsertPub_cpt_item插入公共实例
    ' (2)InsertPub_cpt_item_param插入公共实例参数
    ' 被调用：主程序自动布置柱
    ' 最后修改：2012年4月23日
    Private Sub InsertPubItem(ByVal len As Integer, ByVal hight As Integer)
        ' The pub row goes in first, because InsertPub_cpt_item_param attaches its rows to the
        ' largest pub_cpt_item id, which must be the row just inserted.
        Call InsertPub_cpt_item()
        Call InsertPub_cpt_item_param(len, hight)
    End Sub
    '插入构件实例
    ' 输出：无
    ' 调用函数：
    ' (1)InsertIns_cpt_item
    ' (2)InsertIns_cpt_item_property
    ' 被调用函数：主程序自动布置柱
    ' 最后修改：2012年4月23日
    Private Sub InsertInsItem()
        '插入实例数据表
        Call InsertIns_cpt_item()
        '插入实例属性 
        Call InsertIns_cpt_item_property()

    End Sub
    '插入实例构件表（ins_cpt_item表）
    ' 输入：无
    ' 输出：无
    ' 调用函数：GetNextIns_cpt_itemOrderid
    ' 被调用：InsertInsItem
    ' 最后修改：2012年4月23日
    Private Sub InsertIns_cpt_item()
        ' Adds an instance of the newest pub item (the largest id) on the current paper. Values go
        ' in as id, paper, pub_id and orderid, and the order number is the next one for that paper
        ' and pub id, so it is 1 for a type just created.
        Dim wPaper, wInsID, wOrder, wPubID As Integer
        '插入实例数据表
        Dim wSQL As String = "insert into ins_cpt_item values(?,?,?,?)"
        g_db.SqlParameters.Clear()
        wPubID = GetPubCptMaxId() '最后一列数据的ID
        wInsID = Func.DBOperationClass.GetNextins_cpt_item()
        wOrder = GetNextins_cpt_itemOrderid(CadObj.CurPaper, GetPubCptMaxId())
        g_db.SqlParameters.Add(wInsID, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(CadObj.CurPaper, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(wPubID, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(wOrder, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(wSQL, True, "插入构件实例失败！", CommandType.Text)
    End Sub
    '插入实例构件表（ins_cpt_item表）
    ' 输入：curPoleId重复的PID
    ' 输出：无
    ' 调用函数：GetNextIns_cpt_itemOrderid
    ' 被调用：自动布置柱
    ' 最后修改：2012年4月23日
    Private Sub InsertInsCpt_item(ByVal curPoleId As Integer)
        ' Same insert for the existing type curPoleId, giving it an instance on the current paper.
        Dim wPaper, wInsID, wOrder, wPubID As Integer
        '插入实例数据表
        Dim wSQL As String = "insert into ins_cpt_item values(?,?,?,?)"
        g_db.SqlParameters.Clear()
        wPubID = curPoleId
        wPaper = CadObj.CurPaper
        wInsID = Func.DBOperationClass.GetNextins_cpt_item()
        wOrder = GetNextins_cpt_itemOrderid(CadObj.CurPaper, wPubID)
        g_db.SqlParameters.Add(wInsID, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(wPaper, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(wPubID, Nothing, Nothing, Nothing) '填入构件类型
        g_db.SqlParameters.Add(wOrder, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(wSQL, True, "插入构件实例失败！", CommandType.Text)
    End Sub
    '得到最后一列的ID
    ' 输入：
    ' 输出AUT_ID最后一列的ID
    ' 调用函数：无
    ' 被调用：主程序自动布置柱
    ' 最后修改：2012年4月21日
    Private Function GetPubCptMaxId() As Integer
        ' Largest pub_cpt_item id, or 0 when the query fails; the inserts use it to find the row
        ' just added.
        GetPubCptMaxId = 0
        '得到最后插入的pub_cpt_item表的ID
        Dim wds As DataSet = Nothing
        Dim wsql As String = "select max(id)  from pub_cpt_item"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(wsql, wds, "查询构件实例公共数据表不成功！") = False Then Return 0
        GetPubCptMaxId = wds.Tables(0).Rows(0).Item(0)
    End Function
    '2、插入实例属性，包括实例数据库属性(ins_cpt_item_property)
    ' 输入：无
    ' 输出：无
    ' 调用函数：
    ' 1、Getpub_cpt_propertyReCord公共实例构件属性记录
    ' 被调用：InsertInsItem
    ' 最后修改：2011-10-13:
    Private Sub InsertIns_cpt_item_property()
        ' Copies the 构造柱 property rows marked ispublic 0 onto the newest ins_cpt_item row (the
        ' largest id), each with a fresh property id. Values go in as instance id, property id,
        ' name and value.
        Dim wPubID As Integer
        wPubID = 0

        '得到最后插入的ins_cpt_item表的ID
        Dim wPubID1 As Integer '属性ID
        Dim wds As DataSet = Nothing
        Dim wsql As String = "select max(id)  from ins_cpt_item"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(wsql, wds, "查询构件实例公共数据表不成功！") = False Then Exit Sub
        wPubID = wds.Tables(0).Rows(0).Item(0)
        wds = Nothing
        Call Getpub_cpt_propertyReCord("柱", "构造柱", wds, 0) '得到公共构件属性
        If wds Is Nothing Then Exit Sub
        wsql = "insert into ins_cpt_item_property values(?,?,?,?)"

        For j As Integer = 0 To wds.Tables(0).Rows.Count - 1
            wPubID1 = Func.DBOperationClass.GetNextIns_cpt_item_propertyid()
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(wPubID, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(wPubID1, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(wds.Tables(0).Rows(j).Item("name"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(wds.Tables(0).Rows(j).Item("value"), Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(wsql, True, "错误", 1)
        Next
    End Sub
    ' 判断是否重复的物理构件,如果重复多于1个构件属性记录，提示错误，返回真
    ' 输入：id：公共实例的ID
    ' 输出：True/False
    ' 调用函数：无
    ' 被调用：ComPolePalm
    ' 最后修改：2012年4月23日
    Private Function IsRepeatIns_cpt_item(ByVal id As Integer) As Boolean
        '判断是否已经插入过的
        Dim wds As DataSet = Nothing

        ' True when the current paper already holds an instance of pub item id. A failed query
        ' also returns True, so ComPolePalm then adds no instance.
        Dim wsql As String = "select  pub_id from ins_cpt_item where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CadObj.CurPaper, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(wsql, wds, "查询构件实例表出错！") = False Then Return True
        If wds.Tables(0).Rows.Count = 0 Then Return False
        For i As Integer = 0 To wds.Tables(0).Rows.Count - 1
            ' Every instance on the paper is compared, whatever its class.
            If id = wds.Tables(0).Rows(i).Item("pub_id") Then
                Return True
            End If
        Next
        Return False

    End Function
    '3、插入公共实例(pub_cpt_item)
    ' 输入：无
    ' 输出：无
    ' 调用函数：
    '(1)GetClassPre得到物理构件最大的名称前缀
    '(2)GetNextPub_cpt_itemStuf公共实例表的后缀,1,2,3,4,...
    '(3)GetNextPub_cpt_itemId公共实例表的新的ID
    '(4)GetNextPub_cpt_itemOrderid公共实例表的新的排序号
    ' 被调用：调用函数：自动布置柱
    ' 最后修改：2011-10-12
    Private Sub InsertPub_cpt_item()
        ' Creates a 构造柱 pub_cpt_item named with the class prefix plus the next numeric suffix.
        ' descript comes from pub_cpt_class, the graphic id is the class's first pub_cpt_graphy
        ' row, and orderid continues the class's numbering. Values go in as class id, id, name,
        ' descript, graphic and orderid. A missing graphic or class row returns with nothing
        ' inserted.
        Dim wClsPre As String = GetClassPre(Func.DBOperationClass.GetCptClassID("柱", "构造柱"))
        Dim wStuf As Integer = GetNextPub_cpt_itemStuf(wClsPre)
        Dim wID As Integer = GetNextPub_cpt_itemId()
        Dim clsID As Integer = Func.DBOperationClass.GetCptClassID("柱", "构造柱")
        Dim w_db As DataSet = Nothing
        Dim wSQL As String = ""
        Dim graphType As Integer
        '获取图形的类型
        wSQL = "select id from pub_cpt_graphy where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(clsID, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(wSQL, w_db, "查询构件类型表不成功！") = False Then Exit Sub
        If w_db.Tables(0).Rows.Count = 0 Then Exit Sub
        graphType = w_db.Tables(0).Rows(0).Item(0)
        Dim wOrder As Integer = GetNextPub_cpt_itemOrderid(clsID)
        wSQL = "select * from pub_cpt_class where id=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(clsID, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(wSQL, w_db, "查询构件类型表不成功！") = False Then Exit Sub
        If w_db.Tables(0).Rows.Count = 0 Then Exit Sub
        wSQL = "insert into pub_cpt_item values(?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(clsID, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(wID, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(CStr(w_db.Tables(0).Rows(0).Item("prename")) & CStr(wStuf), Nothing, Nothing, Nothing) 'name与1~1对应
        g_db.SqlParameters.Add(CStr(w_db.Tables(0).Rows(0).Item("descript")), Nothing, Nothing, Nothing) 'Descript
        g_db.SqlParameters.Add(graphType, Nothing, Nothing, Nothing) '图形ID
        g_db.SqlParameters.Add(wOrder, Nothing, Nothing, Nothing) 'Orderid
        g_db.ExecSQLPara(wSQL, True, "新增出错", CommandType.Text)

    End Sub
    '4、插入公共实例属性 ，包括公共实例数据库属性(pub_cpt_item_property)
    ' 输入：无
    ' 输出：无
    ' 调用函数：
    ' 1、Getpub_cpt_propertyReCord公共实例构件属性记录pub_cpt_item_property
    ' 2、GetNextpub_cpt_item_propertyid，获取下一个pub_cpt_item_property表的ID
    ' 最后修改：2011-10-13:
    Private Sub InsertPub_cpt_item_property()
        '得到最后插入的pub_cpt_item表的ID
        Dim wPubID As Integer
        ' Copies the 构造柱 property rows marked ispublic 1 onto the newest pub_cpt_item row, in the
        ' order pub id, property id, name, value.
        Dim wds As DataSet = Nothing
        wPubID = 0

        Dim wPubID1 As Integer '属性ID
        Dim wsql As String = "select max(id)  from pub_cpt_item"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(wsql, wds, "查询构件实例公共数据表不成功！") = False Then Exit Sub
        wPubID = wds.Tables(0).Rows(0).Item(0)
        wds = Nothing
        Call Getpub_cpt_propertyReCord("柱", "构造柱", wds, 1)
        If wds Is Nothing Then Exit Sub
        wsql = "insert into pub_cpt_item_property values(?,?,?,?)"

        For j As Integer = 0 To wds.Tables(0).Rows.Count - 1
            wPubID1 = GetNextpub_cpt_item_propertyid()
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(wPubID, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(wPubID1, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(wds.Tables(0).Rows(j).Item("name"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(wds.Tables(0).Rows(j).Item("value"), Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(wsql, True, "错误", 1)
        Next
    End Sub
    '6、插入公共实例属性 ，包括公共实例数据库属性，pub_cpt_item_param(len, hight) As Integer
    ' 输入：无
    ' 输出：无
    ' 调用函数：
    ' 被调用：自动布置柱
    ' 最后修改：2012年4月23日:
    Private Sub InsertPub_cpt_item_param(ByVal len As Integer, ByVal hight As Integer)
        '循环插入具体属性
        Dim wPubID1, wPubID As Integer
        ' Writes the size as two param rows on the newest pub item: (id, 1, len) and (id, 2,
        ' hight). GetPolePalm reads them back as the first and second rows, and GetWallValue
        ' likewise takes a wall's first param value as its thickness.
        Dim wds As DataSet = Nothing
        '得到最后插入的pub_cpt_item表的ID
        wPubID = 0
        Dim wsql As String = "select max(id)  from pub_cpt_item"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(wsql, wds, "查询构件实例公共数据表不成功！") = False Then Exit Sub
        wPubID = wds.Tables(0).Rows(0).Item(0)
        Dim wValue(1) As Integer
        wValue(0) = len
        wValue(1) = hight
        For i As Integer = 0 To 1
            wsql = "insert into pub_cpt_item_param values(?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(wPubID, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(i + 1, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(wValue(i), Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(wsql, True, "插入公共实例图形属性失败！", 1)
        Next
    End Sub
    '根据物理构件的类型名称得到构件公共实例的图形类型
    ' 输入：cpttype，typename类型图形大类和图形小类
    ' 输出：构件公共实例的图形类型
    Private Function GetGraphy_Type(ByVal cpttype As String, ByVal typename As String) As Integer
        ' Gets the class id from the two names, then returns its first pub_cpt_graphy id. It
        ' returns 0 when the class id is 0, the query fails, or no row exists.
        Dim wClassID As Integer = Func.DBOperationClass.GetCptClassID(cpttype, typename)
        '如果ID=0，则没有类型发生
        If wClassID = 0 Then Return 0
        Dim w_db As DataSet = Nothing

        Dim wSQL As String = Nothing

        '获取图形的类型
        wSQL = "select id from pub_cpt_graphy where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(wClassID, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(wSQL, w_db, "查询构件类型表不成功！") = False Then Return 0
        If w_db.Tables(0).Rows.Count = 0 Then Return 0
        Return w_db.Tables(0).Rows(0).Item(0)

    End Function
    'Getpub_cpt_propertyReCord,得到公共构件的属性记录(pub_cpt_property)
    ' 输入：cpttype物理构件的类别，typename：类型名，Ispublic：是否为公共实例
    ' 输出：Ds：属性数据表
    ' 调用函数：无
    ' 被调用：InsertPub_cpt_item_property
    ' 数据库操作：读取（pub_cpt_property）
    ' 最后修改：2011-10-2-13:
    Private Sub Getpub_cpt_propertyReCord(ByVal cpttype As String, ByVal typename As String, ByRef ds As DataSet, ByVal ispublic As Integer)

        ' ispublic selects the property set: 1 for pub items, 0 for instances. ds receives
        ' whatever the query returns, and the callers test it for Nothing.
        Dim clsID As Integer = Func.DBOperationClass.GetCptClassID(cpttype, typename)
        Dim wSQL As String = "select * from pub_cpt_property where pid=? and ispublic=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(clsID, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ispublic, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(wSQL, ds, "得公共构件属性记录不成功！")
    End Sub
    'GetNextpub_cpt_item_propertyid(),得到下一个pub_cpt_item_property的ID(主键）
    ' 输入：无
    ' 输出：新的ID
    ' 调用函数：无
    ' 被调用：InsertPub_cpt_item_property
    ' 最后修改：2011-10-2-13:
    Private Function GetNextpub_cpt_item_propertyid() As Integer
        ' Next free id as max + 1. It returns 1 when the query returns nothing or the table is
        ' empty, since max is then DBNull.
        Dim wds As DataSet = Nothing
        Dim wsql As String = "select max(id) from pub_cpt_item_property"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(wsql, wds, "查询公共构件属性失败！")
        If wds Is Nothing Then Return 1
        If wds.Tables Is Nothing Then Return 1
        If wds.Tables(0).Rows.Count = 0 Then Return 1
        If Convert.IsDBNull(wds.Tables(0).Rows(0).Item(0)) = True Then Return 1
        Return wds.Tables(0).Rows(0).Item(0) + 1
    End Function
    '根据物理构件ID（Pid）的前缀,例如构造窗的前缀为"GZC"
    ' 输入：物理构件ID
    ' 输出：前缀
    ' 被调用：自动布置柱
    ' 最后修改：2012年4月23日
    Private Function GetClassPre(ByVal id As Integer) As String
        ' Name prefix of a component class, or "" when the query fails.
        Dim wds As DataSet = Nothing
        Dim wsql As String = "select  prename from pub_cpt_class where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(wsql, wds, "查询构件类型表不成功！") = False Then Return ""
        Return wds.Tables(0).Rows(0).Item("prename")
    End Function
    '根据公共实例名称得到公共实例的后缀名，如果例如类型为“GZC”，则，获取最大的后缀值+1
    ' 输入：前缀
    ' 输出：后缀
    ' 调用函数：无
    ' 被调用：自动布置柱
    ' 最后修改：2012年4月23日
    Private Function GetNextPub_cpt_itemStuf(ByVal pre As String) As Integer

        '查询数据中的名称最大值
        Dim wClassDS As DataSet = Nothing
        ' Next numeric suffix for prefix pre. Names from the whole table are scanned, pre is
        ' removed wherever it occurs, and a remainder that does not convert to Integer is skipped
        ' by the Catch. Example: pre "AB" with names AB1, AB7 and CD2 gives 1 and 7, skips CD2,
        ' and returns 8. If no name converts, the result is 1.
        Dim wSQL As String = "select name from pub_cpt_item"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(wSQL, wClassDS, "查询公共构件出错")
        '将所有名称中的前缀都删掉
        Dim wname As DataRow
        Dim st As Integer = 0
        For Each wname In wClassDS.Tables(0).Rows
            Dim wst As Integer = 0
            Try
                wst = CStr(wname.Item("name")).Replace(pre, "")
            Catch
                Continue For
            End Try
            st = Math.Max(st, wst)
        Next
        st = st + 1
        Return st
    End Function
    '得到pub_cpt_item表的下一个ID
    ' 输入：无
    ' 输出：公共实例的新的ID，wID
    ' 调用函数：无
    ' 被调用：自动布置柱insertpub_cpt_item
    ' 最后修改：2012年4月23日
    Private Function GetNextPub_cpt_itemId() As Integer
        ' Next pub_cpt_item id as max + 1: 1 on an empty table, and 0 when the query fails.
        Dim wds As DataSet = Nothing
        Dim wsql As String = ""
        wsql = "select max(id)  from pub_cpt_item"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(wsql, wds, "查询构件实例公共数据表不成功！") = False Then Return 0
        If Convert.IsDBNull(wds.Tables(0).Rows(0).Item(0)) = True Then Return 1
        Return wds.Tables(0).Rows(0).Item(0) + 1

    End Function
    '根据物理构件ID（Pid）获得公共实例最新的排序号（Orderid）
    ' 输入：pid物理构件ID
    ' 输出：最大的排序ID+1
    ' 调用函数：无
    ' 被调用：InsertPub_cpt_item函数
    ' 最后修改：2011年9月21日，删除不同构件的oder的差异
    Private Function GetNextPub_cpt_itemOrderid(ByVal pid As Integer) As Integer
        ' Next orderid within one class, 1 for its first item.
        Dim wds As DataSet = Nothing
        Dim wsql As String = "select max(orderid) from pub_cpt_item  where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add((pid), Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(wsql, wds, "查询公共构件表出错!")
        If Convert.IsDBNull(wds.Tables(0).Rows(0).Item(0)) = True Then Return 1
        Return wds.Tables(0).Rows(0).Item(0) + 1
    End Function
    '根据楼层ID和公共实例ID获得构件实例最新的排序号（Orderid）
    ' 输入：pid楼层，pubid公共实例ID
    ' 输出：最大的排序ID+1
    ' 调用函数：无
    ' 被调用：InsertIns_cpt_item，InsertInsCpt_item
    ' 最后修改：2011年9月21日，删除不同构件的oder的差异
    Private Function GetNextins_cpt_itemOrderid(ByVal pid As Integer, ByVal pubid As Integer) As Integer
        ' Next orderid within one paper and pub item, 1 for its first instance.
        Dim wds As DataSet = Nothing
        Dim wsql As String = "select max(orderid) from ins_cpt_item  where pid=? and pub_id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add((pid), Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add((pubid), Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(wsql, wds, "查询实例构件表出错!")
        If Convert.IsDBNull(wds.Tables(0).Rows(0).Item(0)) = True Then Return 1
        Return wds.Tables(0).Rows(0).Item(0) + 1
    End Function
    '一、获得墙的厚度
    ' 输入：图形的内码fid
    ' 输出：墙的厚度
    ' 被调用：自动布置柱(GetWallValue)
    ' 最后修改：2012年4月27日：
    Private Sub GetWallValue(ByVal fid As Integer, ByRef value As Integer)
        ' Thickness of a wall. The type of its QCNO record is an ins_cpt_item id, which is joined
        ' to the params of that instance's pub item, and the first value by param id is taken.
        ' value is left as passed in when the query fails or finds nothing.
        Dim recs As DataSet
        Dim wcpr As GraphyRec
        wcpr = New GraphyRec
        CadObj.GetRecByfid(GetRealCNO(wPaperId, WallClass.QCNO), fid, wcpr)
        recs = Nothing
        Dim str As String = "Select a.value from pub_cpt_item_param a, ins_cpt_item b where b.id=? and b.pub_id=a.pid order by a.id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(wcpr.type, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(str, recs, "构件公共实例图形参数不成功！") = False Then Exit Sub
        If recs.Tables(0).Rows.Count = 0 Then Exit Sub
        value = recs.Tables(0).Rows(0).Item("value")

    End Sub

End Class
