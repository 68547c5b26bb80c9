' Orders the pieces of a beam's graphics into one chain, and turns a chain of girder records into
' a calculation beam. OrderGrapy picks as its start the piece whose left point has the smallest X
' (then the smallest Y), links each piece end to the nearest end of another piece, and walks those
' links both ways through GetNextPt; AllPsIndexOf merges coincident points, and IsFX decides
' whether to flip the result. CreateCalBeam builds frame models and ordered spans from a 1-based
' collection, and trims each span's girder paragraphs at its supports through GetXJParam and
' GetXJSoild. It then calls SetPJGirderValue, which writes the linked girder ids to the model in
' its own transaction.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib.CadOper
Imports DataStructureLib
Imports DataStructureLib.Basic
Imports DataStructureLib.CalculationBasic
Imports DataStructureLib.ModifyGraphy
Imports Func.CommFunc
Imports Func.OutCadFunc
Imports GraphicsMathLib
Imports RebarEngine.Calculate
Imports RebarFunc.DB
Imports RevitGeometryLib.BasicGeometry
Imports RevitLib.RevitDB
Imports RevitTranCxSolid
Imports CXSolidClass
Imports RevitLib
Imports RebarEngine
Imports CadLib
Imports CxGeometryLib.BasicPoint
Imports CxGeometryLib.CxVector

Partial Public Class RebarGriderClass


#Region "排序梁上新分配的钢筋"

    '设置Objs的默认顺序，从左向右
    '返回的Objs
    '返回类型中的索引值
    Public Shared Sub OrderGrapy(
                         ByVal objs() As GraphicsBlock,
                         ByVal types() As Integer,
                         ByRef reobjs() As GraphicsBlock,
                         ByRef retypes() As Integer)
        ' objs and types are parallel arrays. Results are appended to reobjs and retypes, so
        ' anything already in them stays in front. Example: with A (0,0)-(10,0), B (10,0)-(20,0),
        ' C (20,0)-(30,0) and A as the start, A's right end links to B's left end and B's right
        ' end to C's left end. The forward walk yields B then C, the backward walk yields nothing,
        ' and the result is A, B, C.
        Dim AddPs As New ArrayList '所有的点
        ' LinkPs is keyed by the string of a point's index in AddPs, and each value is a
        ' Collection of the GraphyPoints (piece ends) lying at that point.
        Dim LinkPs As New Collection '所有点组成
        Dim minX As Double = Double.MaxValue
        Dim minY As Double = Double.MaxValue
        Dim startMinXIndex As Integer = 0

        ' Picks the start piece. objs must hold at least one item, because objs(startMinXIndex) is
        ' read later with startMinXIndex starting at 0.
        For i As Integer = 0 To objs.Length - 1

            'obj在左右支座的xy；；；坐标
            Dim leftPt As PointDouble = Nothing
            Dim rightPt As PointDouble = Nothing
            objs(i).GetBegEndPoint(leftPt, rightPt)
            Dim leftLeftPt As PointDouble = Nothing
            Dim leftRightPt As PointDouble = Nothing
            RebarGeometry.GetLocationLeftAndRight(leftPt, rightPt, leftLeftPt, leftRightPt)

            ' Rounding to 3 decimals makes X values that round alike a tie, and a tie is decided
            ' by the smaller Y.
            If Math.Round(leftLeftPt.X, 3) < Math.Round(minX, 3) Then
                minX = leftLeftPt.X
                minY = leftLeftPt.Y
                startMinXIndex = i
            ElseIf Math.Round(leftLeftPt.X, 3) = Math.Round(minX, 3) Then
                If Math.Round(leftLeftPt.Y, 3) < Math.Round(minY, 3) Then
                    minX = leftLeftPt.X
                    minY = leftLeftPt.Y
                    startMinXIndex = i
                End If
            End If

            If leftLeftPt.X = minX Then
                If leftLeftPt.Y < minY Then
                    startMinXIndex = i
                End If
            End If
        Next

        ' For each end of piece i, finds the nearest end of any other piece. The result is stored
        ' as minPt and minIndex, which GetNextPt follows.
        For i As Integer = 0 To objs.Length - 1
            Dim leftPt As PointDouble = Nothing
            Dim rightPt As PointDouble = Nothing
            objs(i).GetBegEndPoint(leftPt, rightPt)



            Dim leftMin As Double = Double.MaxValue
            Dim rightMin As Double = Double.MaxValue
            Dim leftNewPt As PointDouble = Nothing
            Dim rightNewPt As PointDouble = Nothing
            Dim leftIndex As Integer = -1
            Dim rightIndex As Integer = -1

            Dim leftNewPt2 As PointDouble = Nothing '左边另外一个点的点
            Dim rightNewP2 As PointDouble = Nothing '右边另外一个点的点
            Dim leftIndex2 As Integer = -1
            Dim rightIndex2 As Integer = -1

            For j As Integer = 0 To objs.Length - 1
                If i = j Then Continue For

                Dim newLeftPt As PointDouble = Nothing
                Dim newRightPt As PointDouble = Nothing
                objs(j).GetBegEndPoint(newLeftPt, newRightPt)


                Dim leftToNewLeftDis = ComponentMath.CalcDistance(leftPt, newLeftPt)
                Dim leftToNewRightDis = ComponentMath.CalcDistance(leftPt, newRightPt)
                ' These are reset for each j, so they hold only this j's nearer-end distances; the
                ' running best for piece i is kept in leftMin and rightMin.
                Dim leftToNewMin As Double = Double.MaxValue
                Dim rightToNewMin As Double = Double.MaxValue

                If leftToNewLeftDis < leftToNewRightDis Then
                    If leftToNewMin > leftToNewLeftDis Then
                        leftToNewMin = leftToNewLeftDis
                        leftNewPt2 = newLeftPt
                        leftIndex2 = j
                    End If
                Else
                    If leftToNewMin > leftToNewRightDis Then
                        leftToNewMin = leftToNewRightDis
                        leftNewPt2 = newRightPt
                        leftIndex2 = j
                    End If
                End If

                Dim rightToNewLeftDis = ComponentMath.CalcDistance(rightPt, newLeftPt)
                Dim rightToNewRightDis = ComponentMath.CalcDistance(rightPt, newRightPt)
                If rightToNewLeftDis < rightToNewRightDis Then
                    If rightToNewMin > rightToNewLeftDis Then
                        rightToNewMin = rightToNewLeftDis
                        rightNewP2 = newLeftPt
                        rightIndex2 = j
                    End If
                Else
                    If rightToNewMin > rightToNewRightDis Then
                        rightToNewMin = rightToNewRightDis
                        rightNewP2 = newRightPt
                        rightIndex2 = j
                    End If
                End If

                ' Both branches act alike. Piece j is given to whichever end of i it is nearer to,
                ' with equal distances going to the right end, and it replaces that end's
                ' neighbour only if it is closer.
                If ComponentMath.IsSamePoint(leftNewPt2, rightNewP2) Then
                    If leftToNewMin < rightToNewMin AndAlso leftMin > leftToNewMin Then
                        leftMin = leftToNewMin
                        leftNewPt = leftNewPt2
                        leftIndex = leftIndex2
                    ElseIf rightMin > rightToNewMin Then
                        rightMin = rightToNewMin
                        rightNewPt = rightNewP2
                        rightIndex = rightIndex2
                    End If
                Else
                    If leftToNewMin < rightToNewMin AndAlso leftMin > leftToNewMin Then
                        leftMin = leftToNewMin
                        leftNewPt = leftNewPt2
                        leftIndex = leftIndex2
                    ElseIf rightMin > rightToNewMin Then
                        rightMin = rightToNewMin
                        rightNewPt = rightNewP2
                        rightIndex = rightIndex2
                    End If
                End If
            Next

            ' If no piece was given to an end, the end takes the candidate of the last j compared,
            ' because leftNewPt2 and rightNewP2 keep only the last iteration's values. In the
            ' example, A's left end gets C's point (20,0). With a single piece, both stay Nothing
            ' and the indices stay -1.
            If ComponentMath.IsPtDblNothing(leftNewPt) Then
                leftNewPt = leftNewPt2
                leftIndex = leftIndex2
            End If
            If ComponentMath.IsPtDblNothing(rightNewPt) Then
                rightNewPt = rightNewP2
                rightIndex = rightIndex2
            End If

            ' A GraphyPoint ties a piece index and one of its ends to that end's nearest
            ' neighbour; IsUser marks an end already used by a walk.
            Dim lGP As New GraphyPoint
            lGP.curindex = i
            lGP.curpt = leftPt
            lGP.IsUser = False
            Dim rGP As New GraphyPoint
            rGP.curindex = i
            rGP.curpt = rightPt
            rGP.IsUser = False

            lGP.minIndex = leftIndex
            lGP.minPt = leftNewPt
            rGP.minIndex = rightIndex
            rGP.minPt = rightNewPt

            ' Coincident points share one AddPs slot, so ends of different pieces that meet land
            ' in the same LinkPs group; ArrayList.Add returns the new slot's index.
            Dim lPsInde As Integer = AllPsIndexOf(AddPs, leftPt)
            Dim rPsIndex As Integer = AllPsIndexOf(AddPs, rightPt)

            If lPsInde = -1 Then    '添加进AllPs
                lPsInde = AddPs.Add(leftPt)
            End If
            If rPsIndex = -1 Then
                rPsIndex = AddPs.Add(rightPt)
            End If


            'leftPt对应的索引
            If True Then
                Dim lPCol As Collection = Nothing
                If LinkPs.Contains(lPsInde.ToString) Then
                    lPCol = LinkPs(lPsInde.ToString)
                Else
                    lPCol = New Collection
                    LinkPs.Add(lPCol, lPsInde.ToString)
                End If
                lPCol.Add(lGP)
            End If

            If True Then
                Dim rPCol As Collection = Nothing
                If LinkPs.Contains(rPsIndex.ToString) Then
                    rPCol = LinkPs(rPsIndex.ToString)
                Else
                    rPCol = New Collection
                    LinkPs.Add(rPCol, rPsIndex.ToString)
                End If
                rPCol.Add(rGP)
            End If
        Next

        Dim preObjs As New Collection
        Dim behiObjs As New Collection
        ' OrderLineArc puts the start piece's ends in low-to-high order, which decides which end
        ' each of the two walks leaves from.
        Dim preObj As GraphicsBlock = objs(startMinXIndex)

        Dim preLPt As PointDouble = Nothing
        Dim preRPt As PointDouble = Nothing
        preObj.GetBegEndPoint(preLPt, preRPt)

        Dim ptArr(1) As PointDouble
        ptArr(0) = preLPt
        ptArr(1) = preRPt
        ComponentMath.OrderLineArc(ptArr, preObj)

        preLPt = ptArr(0)
        preRPt = ptArr(1)

        'preLPt 存放线上的最小点 preRPt 线上的最大点
        'preRPt 不在allPs中

        '第一步：从preRPt开始找。点preRpt，在LinkPs中查找，查找到linkps中的一个集合col。
        Dim rPIndex As Integer = AllPsIndexOf(AddPs, preRPt)
        Dim fGP As GraphyPoint = Nothing
        ' Finds the start piece's own GraphyPoint at its high end and marks it used, so the
        ' forward walk cannot come back into the start piece through that end.
        Dim col As Collection = LinkPs(rPIndex.ToString)          '点对应的所有起点是该索引的graphypoint
        For i As Integer = 1 To col.Count
            If CType(col(i), GraphyPoint).curindex = startMinXIndex Then
                fGP = col(i)
                fGP.IsUser = True
                Exit For
            End If
        Next

        ' Each step adds the next piece index. The loop ends when GetNextPt finds no unused mutual
        ' neighbour.
        Do
            Dim fgp2 As GraphyPoint = Nothing
            If GetNextPt(AddPs, LinkPs, objs, fGP, fgp2) = False Then
                Exit Do
            End If
            fGP = fgp2

            behiObjs.Add(fgp2.curindex)
        Loop

        '第二步将左边不连续的准备好
        rPIndex = AllPsIndexOf(AddPs, preLPt)
        ' The backward walk starts from the low end of the start piece; this starting GraphyPoint
        ' is not marked IsUser.
        col = LinkPs(rPIndex.ToString)          '点对应的所有起点是该索引的graphypoint
        For i As Integer = 1 To col.Count
            If CType(col(i), GraphyPoint).curindex = startMinXIndex Then
                fGP = col(i)

                Exit For
            End If
        Next

        Do
            Dim fgp2 As GraphyPoint = Nothing
            If GetNextPt(AddPs, LinkPs, objs, fGP, fgp2) = False Then
                Exit Do
            End If
            fGP = fgp2

            preObjs.Add(fgp2.curindex)
        Loop


        ' preObjs is read in reverse, so pieces found while walking backward come first. The start
        ' piece follows, then behiObjs in walk order.
        If preObjs.Count > 0 Then
            For i As Integer = preObjs.Count To 1 Step -1
                Dim index As Integer = preObjs(i)
                If reobjs Is Nothing Then
                    ReDim reobjs(0)
                    ReDim retypes(0)
                Else
                    ' A ReDim Preserve to upper bound Length grows the array by exactly one slot;
                    ' the types array is grown alongside so indices stay paired.
                    ReDim Preserve reobjs(reobjs.Length + 1 - 1)
                    ReDim Preserve retypes(retypes.Length + 1 - 1)
                End If
                reobjs(reobjs.Length - 1) = objs(index)
                retypes(retypes.Length - 1) = types(index)
            Next
        End If

        If reobjs Is Nothing Then
            ReDim reobjs(0)
            ReDim retypes(0)
        Else
            ReDim Preserve reobjs(reobjs.Length + 1 - 1)
            ReDim Preserve retypes(retypes.Length + 1 - 1)
        End If
        reobjs(reobjs.Length - 1) = objs(startMinXIndex)
        retypes(retypes.Length - 1) = types(startMinXIndex)

        If behiObjs.Count > 0 Then
            For i As Integer = 1 To behiObjs.Count
                Dim index As Integer = behiObjs(i)
                If reobjs Is Nothing Then
                    ReDim reobjs(0)
                    ReDim retypes(0)
                Else
                    ReDim Preserve reobjs(reobjs.Length + 1 - 1)
                    ReDim Preserve retypes(retypes.Length + 1 - 1)
                End If
                reobjs(reobjs.Length - 1) = objs(index)
                retypes(retypes.Length - 1) = types(index)
            Next
        End If

        ' The flip is only tested when there are at least two pieces. Both arrays are reversed
        ' together, so each type still matches its piece.
        If reobjs.Length > 1 Then
            If IsFX(reobjs(0), reobjs(1)) Then
                Dim reobjs2(reobjs.Length - 1) As GraphicsBlock
                Dim retypes2(reobjs.Length - 1) As Integer

                For j As Integer = reobjs.Length - 1 To 0 Step -1
                    reobjs2(reobjs.Length - 1 - j) = reobjs(j)
                    retypes2(reobjs.Length - 1 - j) = retypes(j)
                Next
                reobjs = reobjs2
                retypes = retypes2
            End If
        End If

    End Sub

    '从AllPs中找到点，在LinPs中找到走完最长距离的点，将curgp点的IsUser设置为True.将nextGp返回。利用递归法将所有的分配钢筋排序。
    Private Shared Function GetNextPt(ByVal AllPs As ArrayList, ByVal linkPsCol As Collection, ByVal Objs() As GraphicsBlock,
        ByVal curGPt As GraphyPoint, ByRef nextGpt As GraphyPoint) As Boolean
        ' Follows one link. From the current end's nearest point, it looks for another piece with
        ' an end there whose own nearest point is the current end, a mutual-nearest pair, and
        ' continues from that piece's other end. It returns False if minPt is not a stored point,
        ' if no mutual pair exists, or if the far end is already used. The callers repeat it in a
        ' loop.
        Dim curMinPt As PointDouble = curGPt.minPt
        Dim index As Integer = AllPsIndexOf(AllPs, curMinPt)
        If index = -1 Then
            Return False
        End If

        Dim agpCol As Collection = linkPsCol(index.ToString)

        ' Only the first piece that passes is taken; any others at the same point are ignored.
        For i As Integer = 1 To agpCol.Count
            Dim agp As GraphyPoint = agpCol(i)
            If agp.curindex = curGPt.curindex Then Continue For

            '根据具体的情况来判断各种情况
            If ComponentMath.IsSamePoint(curGPt.curpt, agp.minPt) Then
                'A:当前点与near点重合
                Dim pPt As PointDouble = Nothing
                Dim pPt1 As PointDouble = Nothing
                Dim pPt2 As PointDouble = Nothing
                ' The far end is whichever endpoint does not coincide with the point just reached.
                ' For B (10,0)-(20,0) reached at (10,0), it is (20,0).
                Objs(agp.curindex).GetBegEndPoint(pPt1, pPt2)
                If ComponentMath.IsSamePoint(pPt1, curGPt.minPt) Then
                    pPt = pPt2
                Else
                    pPt = pPt1
                End If

                index = AllPsIndexOf(AllPs, pPt)
                Dim col As Collection = linkPsCol(index.ToString)
                ' Locates that same piece's GraphyPoint at its far end, which becomes the end the
                ' next step starts from.
                For j As Integer = 1 To col.Count
                    Dim gp1 As GraphyPoint = col(j)
                    If gp1.curindex = agp.curindex Then
                        ' A far end already marked IsUser stops the walk. Both ends of a segment
                        ' taken are marked, so neither walk takes a segment of a closed loop twice.
                        If gp1.IsUser Then
                            Return False
                        Else
                            gp1.IsUser = True
                            agp.IsUser = True
                            nextGpt = gp1
                            Return True
                        End If
                    End If
                Next
            End If

        Next
        Return False
    End Function

    ''' <summary>
    ''' Linear search using IsSamePoint, so points within its tolerance count as one and the first
    ''' match wins. It returns -1 for an empty list or no match.
    ''' </summary>
    Private Shared Function AllPsIndexOf(ByVal AddPs As ArrayList, ByVal pt As PointDouble) As Integer
        If AddPs.Count = 0 Then Return -1
        For i As Integer = 0 To AddPs.Count - 1
            Dim pPt As PointDouble = AddPs(i)
            If ComponentMath.IsSamePoint(pPt, pt) Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Orders each piece's ends with OrderLineArc, passing a new PolyLineBlock rather than the
    ''' piece itself, and compares the two low ends. It returns True when the first piece does not
    ''' lie before the second. Example: low ends at X=100 and X=50 give True, and OrderGrapy
    ''' reverses the chain.
    ''' </summary>
    Private Shared Function IsFX(ByVal preObj As GraphicsBlock, ByVal behidObj As GraphicsBlock) As Boolean
        Dim newArr(1) As PointDouble
        preObj.GetBegEndPoint(newArr(0), newArr(1))

        'preobj的左右顺序
        ComponentMath.OrderLineArc(newArr, New PolyLineBlock)

        Dim newArr2(1) As PointDouble
        behidObj.GetBegEndPoint(newArr2(0), newArr2(1))

        'behidObj的左右顺序
        ComponentMath.OrderLineArc(newArr2, New PolyLineBlock)


        Dim crossPt As PointDouble = Nothing
        ' The X tolerance is an absolute 1 unit, unlike the 3-decimal rounding in OrderGrapy.
        ' Within it, equal Y values also return True.
        If Math.Abs(newArr(0).X - newArr2(0).X) < 1 Then
            If newArr(0).Y < newArr2(0).Y Then
                Return False
            Else
                Return True
            End If
        Else
            If newArr(0).X < newArr2(0).X Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

#End Region

    '梁设置PJ的值
    Private Shared Sub SetPJGirderValue(ByVal pBeam As CalBeam)
        ' Skips an empty beam and keeps any non-blank value already on the beam's element.
        ' Otherwise it joins the linked girder ids with ";", for example 101 and 205 give
        ' "101;205", and writes that same string to every linked element. An empty id list yields
        ' "" and commits a transaction that changes nothing.
        If pBeam.Count = 0 Then Return
        'Step1:获取Beam原本的PJ值，若有且不等于“”，则跳过。
        Dim oldBeam As Element = m_doc.GetElement(New ElementId(pBeam.Id))
        Dim oldPJ As String = RevitDBOClass.GetPropertyValue(oldBeam, KSGriderData.m_SaveConnPosParam, m_doc)
        If String.IsNullOrWhiteSpace(oldPJ) Then
        Else
            Return
        End If

        'Step2:获取所有的钢筋号的值。钢筋间连接组数组中的钢筋号索引的值的时候pJNum += 1，,钢筋数组中的钢筋号赋予我们的钢筋计算
        Dim Jgs As List(Of Integer) = pBeam.GetLinkGirderId
        Dim newPJValue As String = ""
        For Each jg As Integer In Jgs
            If newPJValue = "" Then
                ' The first id is turned into a string by implicit conversion; later ids use
                ' ToString.
                newPJValue = jg
            Else
                newPJValue += ";" + jg.ToString
            End If
        Next

        'Step3:将钢筋号的值赋予我们的钢筋。
        Dim trans As Transaction
        ' A single transaction means every linked element is updated, or none are.
        trans = New Transaction(m_doc, "庞录专用")
        Try
            trans.Start()
            For Each jgId As Integer In Jgs
                Dim elm As Element = m_doc.GetElement(New ElementId(jgId))
                RevitDBOClass.SetPropertyValue(elm, KSGriderData.m_SaveConnPosParam, newPJValue, m_doc)
            Next
            trans.Commit()
        Catch ex As Exception
            ' Any failure rolls back every element set so far and is passed on to the caller.
            If trans.GetStatus() = TransactionStatus.Started Then
                trans.RollBack()
            End If
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' reObj is a 1-based Collection of NewGriderInfo. The method returns Nothing for an empty
    ''' collection or when no calculation base can be made for the first element. CType throws if
    ''' that base is not a CalGrider.
    ''' </summary>
    Public Shared Function CreateCalBeam(ByVal reObj As Collection) As CalBeam
        If reObj.Count = 0 Then Return Nothing
        Dim pEle As Element = CType(reObj(1), NewGriderInfo).Obj.element
        Dim pCalElm As CalBase = RebarEngine.PubModule.CalDoc.CreateCalBase(pEle.Id.IntegerValue)
        If IsNothing(pCalElm) Then
            Return Nothing
        End If
        Dim pGp As CalGrider = CType(pCalElm, CalGrider)
        Dim CalBeam As New CalBeam(pGp)
        Dim ids As New List(Of ElementId)

        '在梁上布置好框架梁后，用户没有直接调整侧面钢筋的空间位置，在此设置为：起始支座上侧面钢筋自动摆布到上排，终止支座的下侧面钢筋自动摆布至下排
        'Step1:查找到侧面钢筋的工程量属性（DB_TH_形状）=SM_YASH（支座），并读取个格式 更改基准点标记格式沿图面逆时针排序 的值
        'Step2:若Step1 的值=“”，则正常的创建框架梁。若Step1的值不为空，则执行Step3
        'Step3:将reObj集合逆序排列，并将所有的框架梁对象的左右支座、左右支座相对于，起终点的属性进行更换。
        'Step4:在框架梁创建出来后，将两个属性的值设置到框架梁上
        '为了方便实现，将梁的所有属性均按照左侧为大端的方式编辑，最后颠倒排序。相当于反着排，正着拼的方式。
        Dim ischange As Boolean = RevitDBOClass.GetPropertyValue(CType(reObj(1), NewGriderInfo).Obj.element, KSGriderData.m_LaSBUpDownBar, Func.PubModule.doc) = KSGriderData.m_LaSBIsChangeUpDownBar
        ' Reverses the order and swaps each item's left and right supports, so the usual build
        ' below runs on the flipped chain. For example, a, b, c becomes c, b, a.
        If ischange Then
            Dim newColl As New Collection
            For i As Integer = 1 To reObj.Count
                Dim newObj As NewGriderInfo = CType(reObj(reObj.Count - i + 1), NewGriderInfo)
                Dim leftObj As KSGriderData = newObj.leftObj
                Dim rightObj As KSGriderData = newObj.rightObj
                CType(newObj, NewGriderInfo).leftObjSet(rightObj)
                CType(newObj, NewGriderInfo).rightObjSet(leftObj)
                newColl.Add(newObj)
            Next
            reObj = newColl
        End If

        '文字标记为
        GetObjEleList(reObj, ids)

        '创建有结构意义的element,创建梁
        Dim models As ArrayList = GetGirderFKModels(reObj, ids, IIf(pGp.IsJMBJ, 1, 0))

        'Step3:通过segfkmodel找到对应的框架梁。
        '生成FK
        Dim cins As CInstance = DB.CElementCreate.CreateCInstance(Func.PubModule.doc, pEle, Nothing)


        Dim clds As New List(Of NewPFBGCalss)
        Dim index = 0
        '生成跨图元的图元(连接Element)
        For i As Integer = 0 To models.Count - 1

            Dim cldObj As NewGriderInfo = CType(reObj(i + 1), NewGriderInfo)
            Dim pfClass As New NewPFBGCalss(cins, models(i), cldObj, i, cldObj.Obj.element, index)
            clds.Add(pfClass)
        Next

        Dim ListGrider As New List(Of CalGrider)

        '将框架梁按照不同的支座生成新的多个框架梁
        Dim OrderList As List(Of OrderSpan) = GetSorderOrderSpans(reObj, ListGrider)

        CalBeam.ListGrider = ListGrider

        ' Each OrderSpan is paired with clds(i) by position, so clds needs at least as many
        ' entries as OrderList.
        For i As Integer = 0 To OrderList.Count - 1

            Dim os As OrderSpan = OrderList(i)
            Dim tcpFk As NewPFBGCalss = clds(i)
            '生成fkmodel
            Dim fk As GirderFKModel = tcpFk.GetFk

            Dim sDm As GriderSpanDim = GriderSpanDim.Create(pGp, fk)

            Dim sp As GriderSpan = GriderSpan.Create(sDm, os.LeftSupport, os.RightSupport)

            '梁段落的修剪
            For Each pCalGp As CalGrider In os.ListSp

                Dim sParam As Double = 0
                Dim eParam As Double = 1
                Dim pCurve As CxCurve = pCalGp.Paragraph.GetupCurve
                GetXJParam(os, pCalGp, sParam, eParam)

                ' A kept parameter range under 0.001 means the supports cover the paragraph, so it
                ' is skipped.
                If Math.Abs(eParam - sParam) < 0.001 Then
                    Continue For
                Else
                    ' The piece is cut by parameter, and its ends are projected onto the upper
                    ' curve and rebuilt by point so they lie on it. The faces found at those
                    ' points close off the new paragraph.
                    Dim pCrvByParam As CxCurve = CxSolidMath.GetCurveByTwoParam(pCurve, sParam, eParam)
                    Dim startPt As CxXYZ = pCurve.GetProjectPt(pCrvByParam.Starxyz)
                    Dim endPt As CxXYZ = pCurve.GetProjectPt(pCrvByParam.Endxyz)

                    Dim pCrvByPoint = CxSolidMath.GetCurveByTwoPoint(pCrvByParam, startPt, endPt)

                    Dim startFace As CxPlanarFace = pCalGp.Paragraph.GetFaceByPoint(startPt)
                    Dim endFace As CxPlanarFace = pCalGp.Paragraph.GetFaceByPoint(endPt)

                    Dim gpa As New GriderParagraph(pCrvByPoint, startFace, endFace)
                    TrimExtendGriderParagraph(sp, gpa)
                    sp.Add(gpa)

                End If

            Next

            ' Spans that got no length from their paragraphs are dropped.
            If sp.Distance > 0 Then
                CalBeam.Add(sp)
            End If

        Next

        ' Runs after the beam is fully built and opens its own transaction.
        SetPJGirderValue(CalBeam)
        Return CalBeam

    End Function

    '获取相交的修剪参数
    Private Shared Sub GetXJParam(
                          ByVal pGriderSpan As OrderSpan,
                          ByVal pGp As CalGrider,
                          ByRef sParam As Double,
                          ByRef eParam As Double)
        ' Each side is set on its own: a side with no support keeps 0 or 1, matching the defaults
        ' CreateCalBeam starts from.
        sParam = 0
        eParam = 1

        Dim sPt As CxXYZ = Nothing
        Dim ePt As CxXYZ = Nothing
        Dim tSPt As CxXYZ = Nothing
        Dim tEPt As CxXYZ = Nothing
        Dim pCurve As CxCurve = pGp.Paragraph.GetupCurve
        Dim pCenCurve As CxCurve = pGp.Paragraph.GetCenterCurve
        Dim pDownCurve As CxCurve = pGp.Paragraph.GetDownCurve

        If IsNothing(pGriderSpan.LeftSupport) = False Then
            ' The girder solid is intersected with the support solid. The face-based point is used
            ' only when the result has a solid and both an up face and a down face; otherwise
            ' GetXJCurve finds the point from the curves.
            Dim pXjSolid As New CalSolid(pGp.CalSolid.Solid.Intersect(pGriderSpan.LeftSupport.CalElm.CalSolid.Solid))
            Dim isStart As Boolean = True        '是否是起始点
            If Not IsNothing(pXjSolid.Solid) AndAlso Not IsNothing(pXjSolid.UpFace) AndAlso Not IsNothing(pXjSolid.DownFace) Then
                GetXJSoild(sPt, isStart, pGriderSpan.LeftSupport, pXjSolid, pCenCurve, pCurve, pDownCurve)
            Else
                GetXJCurve(sPt, isStart, pGriderSpan.LeftSupport, pGp, pCenCurve, pCurve, pDownCurve)
            End If
            ' The point is projected onto the upper curve before taking its parameter, because
            ' CreateCalBeam cuts that same curve.
            tSPt = pCurve.GetProjectPt(sPt)
            sParam = pCurve.GetParameter(tSPt)
        End If

        If IsNothing(pGriderSpan.RightSupport) = False Then
            Dim pXjSolid As New CalSolid(pGp.CalSolid.Solid.Intersect(pGriderSpan.RightSupport.CalElm.CalSolid.Solid))
            Dim isStart As Boolean = False       '是否是起始点
            If Not IsNothing(pXjSolid.Solid) AndAlso Not IsNothing(pXjSolid.UpFace) AndAlso Not IsNothing(pXjSolid.DownFace) Then
                GetXJSoild(ePt, isStart, pGriderSpan.RightSupport, pXjSolid, pCenCurve, pCurve, pDownCurve)
            Else
                GetXJCurve(ePt, isStart, pGriderSpan.RightSupport, pGp, pCenCurve, pCurve, pDownCurve)
            End If
            tEPt = pCurve.GetProjectPt(ePt)
            eParam = pCurve.GetParameter(tEPt)
        End If

    End Sub

    Private Shared Sub GetXJSoild(
                          ByRef Pt As CxXYZ,
                          ByVal IsStart As Boolean,
                          ByVal sup As Support,
                          ByVal XJSoild As CalSolid,
                          ByVal CenterCurve As CxCurve,
                          ByVal upCurve As CxCurve,
                          ByVal DownCurve As CxCurve)

        ' Finds the trim point of one girder end inside a support from the girder-support
        ' intersection solid. It uses the intersection's down face when that end is the higher end
        ' of the centre line, and its up face otherwise.
        Dim tCurve As CxCurve = Nothing    '相对于中心线偏差很小的曲线
        Dim centerUpCurve As CxCurve = Nothing  '相对于中心线向上的曲线
        Dim upPts As New List(Of CxXYZ)
        Dim orderUpPts As New List(Of CxXYZ)
        Dim Index As Integer = 0
        '必须与面VTFace相交才有效，否则无效，
        GetXJCurve(centerUpCurve, sup, CenterCurve, upCurve, DownCurve)
        Dim lstXy As List(Of CxXYZ) = sup.CalElm.CalSolid.Solid.Intersect(centerUpCurve, False)
        Dim IsCenterStartPtUp As Boolean = Nothing

        ' For the start side, the flag is true when start Z is above end Z; for the end side, when
        ' end Z is above start Z. Example: a centre line from Z=3 to Z=2 on the start side gives
        ' True. Equal Z gives False, so the up face is used.
        If IsStart = True Then  '交点是梁的起始端
            IsCenterStartPtUp = CenterCurve.Starxyz.Z > CenterCurve.Endxyz.Z
        Else '交点是梁的终端
            IsCenterStartPtUp = CenterCurve.Starxyz.Z < CenterCurve.Endxyz.Z
        End If

        If IsCenterStartPtUp = True Then  '起点在上方(中心线)
            ' tBs needs exactly equal projected distances from both ends of centerUpCurve to the
            ' face. When it holds and the support solid meets the curve, the curve is moved onto
            ' the face and the support gives the crossing point.
            Dim tBs As Boolean = XJSoild.DownFace.GetProjectDistance(centerUpCurve.Starxyz) = XJSoild.DownFace.GetProjectDistance(centerUpCurve.Endxyz)
            If lstXy IsNot Nothing AndAlso lstXy.Count > 0 AndAlso tBs = True Then
                '计算相交点为依据，相交点在起点或者终点
                Dim pXmin As CxXYZ = XJSoild.DownFace.GetProjectPt(centerUpCurve.Starxyz)
                Dim startTolineXmin As CxCurve = centerUpCurve.Move(centerUpCurve.Starxyz, pXmin)
                tCurve = startTolineXmin
                Pt = sup.GetCrossInnerPt(tCurve, IsStart)
            Else
                ' Otherwise the face's vertices are projected onto DownCurve and sorted along it.
                ' The last one is taken for a start end, and the first for an end end.
                For Each p As CxXYZ In XJSoild.DownFace.Xyzs
                    upPts.Add(DownCurve.GetProjectPt(p))
                Next
                orderUpPts = SortClass.OrderXyzsByCurve(DownCurve, upPts)

                If IsStart = True Then  '交点是梁的起始端
                    Index = orderUpPts.Count - 1
                End If
                Pt = orderUpPts(Index)
            End If
        Else  '起点在下方(中心线)
            ' This mirrors the branch above, using the up face and upCurve.
            Dim tBs As Boolean = XJSoild.UpFace.GetProjectDistance(centerUpCurve.Starxyz) = XJSoild.UpFace.GetProjectDistance(centerUpCurve.Endxyz)
            If lstXy IsNot Nothing AndAlso lstXy.Count > 0 AndAlso tBs = True Then
                '计算相交点为依据，相交点在起点或者终点
                Dim pXmin As CxXYZ = XJSoild.UpFace.GetProjectPt(centerUpCurve.Starxyz)
                Dim startTolineXmin As CxCurve = centerUpCurve.Move(centerUpCurve.Starxyz, pXmin)
                tCurve = startTolineXmin
                Pt = sup.GetCrossInnerPt(tCurve, IsStart)
            Else
                For Each p As CxXYZ In XJSoild.UpFace.Xyzs
                    upPts.Add(upCurve.GetProjectPt(p))
                Next
                orderUpPts = SortClass.OrderXyzsByCurve(upCurve, upPts)

                If IsStart = True Then  '交点是梁的起始端
                    Index = orderUpPts.Count - 1
                End If
                Pt = orderUpPts(Index)
            End If
        End If

    End Sub

End Class
