' Merges quantity records (CountRecClass) that describe the same item on one floor, rewrites the
' kept record's formula text and result, and swaps the merged list into the shared result
' collection. UnionSameCpt and UnionSameFormula first load the database handle and the result
' collections into fields, so every Calc*Same method must run after one of them. Each Calc*Same
' method asks GetUnionPapam for the floor's records grouped by pid. It then subgroups them by a
' key built from record fields, or from numbers that the Resolve* parsers read out of the formula
' text, collapses each subgroup through AppendRow, and replaces the floor entry. The Get*DecoItem
' queries choose which parsing branch a decoration group takes.
Imports CptLib.CountRecClass
Imports Func.AxisClass
Imports CadLib
Imports CptLib
Imports CptLib.BaseGraphy
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.PubModule
Imports Func
Imports SqlDbOperating

''' <summary>
''' Per-call state lives in instance fields, so one instance serves one merge at a time. A Calc*Same
''' method called on a fresh instance, before UnionSameCpt or UnionSameFormula has run, finds
''' calcResult still Nothing.
''' </summary>
Public Class CalcCptSameClass
	Public Shared UnionArry As New ArrayList

	''' <summary>
	''' calcResult maps a component class name to a Collection keyed by the start floor number as
	''' text, whose items are CountRecClass records; every merge method reads and rewrites that
	''' structure. The caller's Collection object is stored by reference, so each floor replacement
	''' made here is seen by the caller.
	''' </summary>
	Private calcResult, calcZDYResult, calcZDYQDResult, calcEnterpriseResult, calcSourceResult As Collection
	Public IsCaptionCalc As Boolean = False

	''' <summary>
	''' 相同工程量项合并（各表项）
	''' </summary>
	''' <param name="thecad">CadCore</param>
	''' <param name="thedb">DbClass</param>
	''' <param name="strfloor">需要合并的楼层信息</param>
	''' <param name="resultCol">需要合并的计算结果</param>
	Public Sub UnionSameCpt(ByVal thecad As CadCore, ByVal thedb As SqlDB.DbClass, ByVal strfloor As String, ByVal resultCol As Collection, ByVal ZDYResultCol As Collection, ByVal ZDYQDResultCol As Collection, ByVal EnterpriseResultCol As Collection,
	  classNames As List(Of String), Optional ByVal individualName As String = "")
		' The Get*DecoItem lookups read g_db instead of taking a parameter, so it has to be set
		' before any merge method below runs.
		g_db = thedb
		calcResult = resultCol
		calcZDYResult = ZDYResultCol
		calcZDYQDResult = ZDYQDResultCol
		calcEnterpriseResult = EnterpriseResultCol

		' The merge methods use only startlayer as the floor key; endlayer only bounds the
		' zero-clearing passes.
		Dim startlayer As Integer = PaperClass.Getlayerfrom(strfloor)
		Dim endlayer As Integer = PaperClass.Getlayerto(strfloor)

		'将计算结果中工程量数值为零或负数项清除
		Dim clearClass As New ClearZeroClass
		' Each of the four result sets gets its own clearing variant, limited to classNames and,
		' when given, to individualName. Clearing comes first so that records with zero or
		' negative quantities do not join the groups whose size becomes the multiplier in
		' CalcWinSame and CalcPoleSame.
		clearClass.ClearZeroByFloorNaviswork(startlayer, endlayer, calcResult, classNames, individualName)
		clearClass.ClearZeroByFloorZDY(startlayer, endlayer, calcZDYResult, classNames, individualName)
		clearClass.ClearZeroByFloorZDYQD(startlayer, endlayer, calcZDYQDResult, classNames, individualName)
		clearClass.ClearZeroByFloor(startlayer, endlayer, calcEnterpriseResult, classNames, individualName)

		' The shared CalcComponent.s_selectedClassNames decides which classes are merged, not the
		' classNames argument; UnionSameFormula uses its argument instead. The three window-like
		' classes share the count-multiplying merge in CalcWinSame.
		If CalcComponent.s_selectedClassNames.Contains(ClassDic.JIAOJIZHUANG_WINDOW) Then
			CalcWinSame(ClassDic.JIAOJIZHUANG_WINDOW, strfloor)
		End If
		If CalcComponent.s_selectedClassNames.Contains(ClassDic.QT_JIANZHUFUJIAN) Then
			CalcWinSame(ClassDic.QT_JIANZHUFUJIAN, strfloor)
		End If
		If CalcComponent.s_selectedClassNames.Contains(ClassDic.ZAO_QIJIAOQIZHUANG_WINDOW) Then
			CalcWinSame(ClassDic.ZAO_QIJIAOQIZHUANG_WINDOW, strfloor)
		End If

		' Pole classes go through CalcPoleSame. Its key adds TQD and gives every record whose prop
		' is 柱 its own running number, so those records are never collapsed together.
		If CalcComponent.s_selectedClassNames.Contains(ClassDic.ZHUTIZHU_POLE) Then
			CalcPoleSame(ClassDic.ZHUTIZHU_POLE, strfloor) '将相同的构件名称合并
		End If
		If CalcComponent.s_selectedClassNames.Contains(ClassDic.ZHUANG_POLE) Then
			CalcPoleSame(ClassDic.ZHUANG_POLE, strfloor)
		End If
		If CalcComponent.s_selectedClassNames.Contains(ClassDic.HUNNINTU_ZHU) Then
			CalcPoleSame(ClassDic.HUNNINTU_ZHU, strfloor) '将相同的构件名称合并
		End If

		' A second clearing pass runs on calcResult alone, after the merges have replaced floor
		' entries. This pass uses the generic variant and no individualName filter.
		clearClass.ClearZeroByFloor(startlayer, endlayer, calcResult, classNames)

		' The log text collected in BaseGraphy.LogRecond is written once, at the end of the whole
		' merge.
		CalcLogClass.WriteLog(BaseGraphy.LogRecond)
	End Sub

	''' <summary>获取指定项的合并参数以及合并结果集</summary>
	Private Sub GetUnionPapam(ByVal cptName As String, ByVal floors As String, ByRef param As Collection)
		' Builds param as a Collection keyed by CStr(pid), each value a Collection of that pid's
		' records in their original order, and reads only the floor named by the start of floors.
		' If the class or the floor is absent, param is left untouched; every caller here passes
		' Nothing, so callers test for Nothing. Example: records with pid 5, 7, 5 give two groups,
		' "5" with the first and third record and "7" with the second.
		Dim startlayer As Integer = PaperClass.Getlayerfrom(floors)

		'如果此工程量项存在
		If calcResult.Contains(cptName) Then
			Dim cptColl As Collection = calcResult(cptName)

			'如果在此项中包含此层的计算结果
			If cptColl.Contains(CStr(startlayer)) Then
				param = New Collection
				'遍历此层中的计算结果
				Dim rec As CptLib.CountRecClass
				' The floor entry must hold CountRecClass items; any other item fails the
				' assignment to the typed loop variable.
				For Each rec In CType(cptColl(CStr(startlayer)), Collection)
					'若还未加入到此工程量项的合并结果中，则加入
					If param.Contains(CStr(rec.pid)) = False Then
						param.Add(New Collection, CStr(rec.pid))
					End If

					'将工程量项反映信息加入到合并参数中
					CType(param(CStr(rec.pid)), Collection).Add(rec)
				Next
			End If
		End If
	End Sub

	''' <summary>相同窗（相同编号窗做完合并后，对其他相同窗做合并）</summary>
	Public Sub CalcWinSame(ByVal CptName As String, ByVal strFloor As String)
		' Within each pid group, records that share formula, remark and Caption collapse into one
		' record whose quantity is multiplied by how many there were. Example: three records with
		' formula 1.5×2.1, result 3.15 and equal remark and Caption become one record with formula
		' (1.5×2.1)*3 and result 9.45.
		Dim startlayer As Integer = PaperClass.Getlayerfrom(strFloor)
		Dim param As Collection = Nothing
		GetUnionPapam(CptName, strFloor, param)

		' With nothing to merge, the floor entry stays exactly as it was.
		If param Is Nothing OrElse param.Count = 0 Then Exit Sub

		'遍历编号分组
		Dim cptgroup As Collection
		' unioncol gathers the kept records of every pid group and then replaces the whole floor
		' entry, so any record not appended here is gone from the result.
		Dim unioncol As New Collection
		For i = 1 To param.Count
			cptgroup = param.Item(i)
			If cptgroup Is Nothing Then Continue For

			Dim thcol As New Collection
			Dim caption As String = ""
			'遍历名称分组	
			For j = 1 To cptgroup.Count
				caption = CType(cptgroup(j), CountRecClass).formula
				Dim remark As String = CType(cptgroup(j), CountRecClass).remark
				Dim capt As String = CType(cptgroup(j), CountRecClass).Caption
				' The key joins the three fields with seperate_char, so records that differ in any
				' one of them stay in separate subgroups.
				Dim keyvalue As String = caption & seperate_char & remark & seperate_char & capt '竖向连接符号作为分隔符
				If thcol.Contains(keyvalue) = False Then
					thcol.Add(New Collection, keyvalue)
				End If
				CType(thcol(keyvalue), Collection).Add(CType(cptgroup(j), CountRecClass))
			Next

			For k = 1 To thcol.Count
				cptgroup = thcol.Item(k)
				'套内名称分组
				Dim countrecord As CptLib.CountRecClass = cptgroup(1)
				' A formula that already contains 合 keeps its text and result; only its position
				' is set.
				If (Not countrecord.formula.Contains("合")) Then
					countrecord.formula = "(" & countrecord.formula & ")" & "*" & cptgroup.Count
					countrecord.result = countrecord.result * cptgroup.Count
					countrecord.position = countrecord.name
				End If
				countrecord.position = countrecord.name
				AppendRow(countrecord, unioncol)
			Next
		Next

		' Collection items cannot be replaced by key, so the floor entry is removed and added
		' again under the same key. This also moves it to the end of the class's floor order.
		CType(calcResult(CptName), Collection).Remove(CStr(startlayer))
		CType(calcResult(CptName), Collection).Add(unioncol, CStr(startlayer))
	End Sub


	''' <summary>相同柱
	''' 将相同的构件名称的工程量项合并,工程量项的计算结果汇总起来，工程量项名称不变。
	''' </summary>
	Public Sub CalcPoleSame(ByVal CptName As String, ByVal strFloor As String)
		' Works like CalcWinSame, but the subgroup key also carries TQD and, for records whose
		' prop is 柱, a running number that counts across the whole floor.
		Dim startlayer As Integer = PaperClass.Getlayerfrom(strFloor)
		Dim collParam As Collection = Nothing
		'如果不存在相同柱,则退出
		GetUnionPapam(CptName, strFloor, collParam)

		' Only Nothing is tested. An existing but empty floor list yields no groups, and the floor
		' is then replaced by a new, equally empty collection.
		If collParam Is Nothing Then Exit Sub
		'如果存在相同柱，则进行合并
		Dim subItem As Collection = Nothing

		'遍历编号分组
		Dim collUnion As New Collection
		' poleNo counts across all pid groups, so every 柱 record gets a distinct key. Example: two
		' identical 柱 records get numbers 1 and 2, stay apart, and each becomes (formula)*1 with
		' its result unchanged.
		Dim poleNo As Integer = 0
		For i = 1 To collParam.Count
			subItem = collParam.Item(i)
			If subItem Is Nothing Then Continue For

			Dim collSub As New Collection
			Dim strCaption As String = ""
			'遍历名称分组	
			For j = 1 To subItem.Count
				strCaption = CType(subItem.Item(j), CountRecClass).formula
				Dim tqd As String = CType(subItem.Item(j), CountRecClass).TQD
				Dim remark As String = CType(subItem.Item(j), CountRecClass).remark
				Dim Caption As String = CType(subItem.Item(j), CountRecClass).Caption
				Dim prop As String = CType(subItem.Item(j), CountRecClass).prop
				Dim new_remark As String = "" '对标注重新进行编号

				If prop IsNot Nothing AndAlso prop = "柱" Then
					poleNo += 1
					new_remark = strCaption & seperate_char & tqd & seperate_char & remark & seperate_char & poleNo.ToString & seperate_char & Caption
				Else
					new_remark = strCaption & seperate_char & tqd & seperate_char & remark & seperate_char & Caption
				End If
				If collSub.Contains(new_remark) = False Then
					collSub.Add(New Collection, new_remark)
				End If
				CType(collSub.Item(new_remark), Collection).Add(CType(subItem.Item(j), CountRecClass))
			Next

			For k = 1 To collSub.Count
				subItem = collSub.Item(k)
				'套内名称分组
				Dim oExp As CptLib.CountRecClass = subItem(1)
				' Records of any other prop that share a key are collapsed. Two equal ones give
				' (formula)*2 and double the first record's result.
				If oExp.formula.Contains("合") = False Then
					oExp.formula = "(" & oExp.formula & ")" & "*" & subItem.Count
					oExp.result = oExp.result * subItem.Count
				End If
				oExp.position = oExp.name
				AppendRow(oExp, collUnion)

			Next
		Next

		CType(calcResult(CptName), Collection).Remove(CStr(startlayer))
		CType(calcResult(CptName), Collection).Add(collUnion, CStr(startlayer))

	End Sub



	Public Sub CalcOutWallDecoSame(ByVal CptName As String, ByVal strFloor As String)
		' Merges finish records per pid group. Within a group, records whose parsed height value
		' is equal are combined by adding their parsed lengths, extra lengths and deductions, and
		' the formula is rebuilt from those sums. The parser and the rebuilt layout depend on the
		' type GetOutWallDecoItem returns for the group's pid.
		Dim startlayer As Integer = PaperClass.Getlayerfrom(strFloor)
		Dim param As Collection = Nothing
		GetUnionPapam(CptName, strFloor, param)

		' Only Nothing ends the method early; an empty floor list is replaced by an empty
		' collection.
		If param Is Nothing Then Exit Sub ' 不存在相同构件，退出

		' These totals are shared by every group and key. Each merge reloads them by parsing the
		' stored record's formula, so the formula text is what carries the accumulated values from
		' one merge to the next.
		Dim totalArea = 0.0
		Dim totalhigh = 0.0
		Dim newArea = 0.0
		Dim copyArea = 0.0

		Dim unionCol As New Collection

		Dim subItem As Collection = Nothing
		For i = 1 To param.Count
			subItem = param.Item(i)
			If subItem Is Nothing OrElse subItem.Count = 0 Then Continue For

			Dim tempColl As New Collection
			Dim Exp As CptLib.CountRecClass = Nothing
			Dim formuleSred = ""

			' The first record's pid sets the type for the whole group; all records in it share
			' that pid because GetUnionPapam grouped them by it.
			Dim TQDID As Integer = CType(subItem(1), CountRecClass).pid
			' GetOutWallDecoItem returns 1 for one structure value, 2 for any other, and 0 when no
			' row is found. A 0 also takes the Else branch below.
			Dim kind As Integer = GetOutWallDecoItem(TQDID) '墙面装饰类型（1 - 墙面 2 - 墙裙抹灰）
			If kind = 1 Then '做墙面的大分类的算法
				For j = 1 To subItem.Count
					Exp = subItem(j)
					formuleSred = Exp.formula

					Dim width As Double = 0.0
					Dim wallLen As Double = 0.0
					Dim polez As Double = 0.0
					Dim DecoArea As Double = 0.0

					' The parser's Height output lands in width, so the number after × is the
					' grouping key for this branch.
					ResolveOutWallDeco(formuleSred, width, wallLen, polez, DecoArea)
					'提取同宽度数据

					If tempColl.Contains(CStr(width)) = False Then
						' The first record of a key is stored as it is; merging starts only with
						' the second record of that key.
						tempColl.Add(Exp, CStr(width))
					Else
						formuleSred = CType(tempColl(CStr(width)), CountRecClass).formula
						' Example: the stored record parses to 3, 10, 2, 1.5 and the current one
						' to 3, 4, 0, 0.5. The totals become 14, 2 and 2, giving the formula
						' (14+2)*3-2 and the result 46.
						ResolveOutWallDeco(formuleSred, totalhigh, totalArea, copyArea, newArea)
						totalArea += wallLen
						copyArea += polez
						newArea += DecoArea
						formuleSred = "(" & CStr(totalArea) & "+" & CStr(copyArea) & ")" & "*" & CStr(width) & "-" & CStr(newArea)
						Exp.formula = formuleSred
						Exp.result = (totalArea + copyArea) * width - newArea
						' After the merge the current record, not the stored one, represents the
						' key. Remove and then Add are needed because Collection items cannot be
						' reassigned.
						tempColl.Remove(CStr(width))
						tempColl.Add(Exp, CStr(width))
					End If
				Next

				'合并
				For j = 1 To tempColl.Count
					Exp = tempColl(j)
					Call ResolveOutWallDeco(Exp.formula, totalhigh, totalArea, copyArea, newArea)
					' This pass rewrites only the formula text from the parsed values. The result
					' keeps whatever the merge step, or the original record, set.
					Exp.formula = "(" & CStr(totalArea) & "-" & CStr(copyArea) & ")" & "*" & CStr(totalhigh) & "-" & CStr(newArea)
					Call AppendRow(Exp, unionCol)
				Next
			Else '做墙裙抹灰的算法
				For j = 1 To subItem.Count
					Exp = subItem(j)
					formuleSred = Exp.formula

					Dim height As Double = 0.0
					Dim wallLen As Double = 0.0
					Dim polez As Double = 0.0
					Dim DecoArea As Double = 0.0

					' Here the grouping key is the height that ResolveQQDeco reads after ×. The
					' merged result is (length + extra length) × height minus the summed
					' deductions.
					ResolveQQDeco(formuleSred, height, wallLen, polez, DecoArea)
					'提取同高度数据

					If tempColl.Contains(CStr(height)) = False Then
						tempColl.Add(Exp, CStr(height))
					Else
						formuleSred = CType(tempColl(CStr(height)), CountRecClass).formula
						ResolveQQDeco(formuleSred, totalhigh, totalArea, copyArea, newArea)
						totalArea += wallLen
						copyArea += polez
						newArea += DecoArea
						formuleSred = "(" & CStr(totalArea) & "+" & CStr(copyArea) & ")" & "*" & CStr(height) & "-" & CStr(newArea)
						Exp.formula = formuleSred
						Exp.result = (totalArea + copyArea) * height - newArea
						tempColl.Remove(CStr(height))
						tempColl.Add(Exp, CStr(height))
					End If
				Next

				'合并
				For j = 1 To tempColl.Count
					Exp = tempColl(j)
					Call ResolveOutWallDeco(Exp.formula, totalhigh, totalArea, copyArea, newArea)
					Exp.formula = "(" & CStr(totalArea) & "-" & CStr(copyArea) & ")" & "*" & CStr(totalhigh) & "-" & CStr(newArea)
					Call AppendRow(Exp, unionCol)
				Next
			End If

		Next

		CType(calcResult(CptName), Collection).Remove(CStr(startlayer))
		CType(calcResult(CptName), Collection).Add(unionCol, CStr(startlayer))
	End Sub

	''' <summary>
	''' 柱面装饰  合并相同类型项  方法同柱面一致
	''' </summary>
	''' <param name="CptName"></param>
	''' <param name="strfloor"></param>
	''' <remarks></remarks>
	Public Sub CalcPoleaDecoSame(ByVal CptName As String, ByVal strfloor As String)
		' Collapses each pid group into one record per pfid. The method sums the records' results,
		' rebuilds the formula, and sets position from an axis label looked up for that pfid's
		' drawing object.
		Dim startlayer As Integer = PaperClass.Getlayerfrom(strfloor)
		Dim param As Collection = Nothing
		GetUnionPapam(CptName, strfloor, param)
		If param Is Nothing OrElse param.Count = 0 Then Exit Sub

		Dim unionCol As New Collection
		Dim subItem As Collection = Nothing
		For i = 1 To param.Count
			subItem = param.Item(i)
			If subItem Is Nothing Then Continue For
			Dim pidCol As New Collection
			' pidCol is keyed by CStr(pfid); each value holds every record of this pid that shares
			' a pfid.
			GetPfidSameCPT(subItem, pidCol)

			Dim TQDID = subItem(1).pid
			' GetPoleDecoItem returns 1 for one structure value and 0 otherwise, including when no
			' row exists; 0 takes the Else branch.
			Dim kind = GetPoleDecoItem(TQDID)

			If kind = 1 Then '做柱面的大分类的算法
				Dim oAxis As New Func.AxisClass
				' The floor comes from the first record of the first pfid group and is used for
				' every pfid in this pid group.
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(1, pidCol(1)(1).floorfrom)  '具体层

				' oAxis is initialised against PubModule.m_doc before any axis lookup in this
				' branch.
				oAxis.Init(PubModule.m_doc)
				For j = 1 To pidCol.Count
					subItem = pidCol(j)
					Dim Exp As CptLib.CountRecClass = Nothing
					Dim PoleH As Double = 0.0
					Dim PoleLen As Double = 0.0
					Dim str As String = CStr("0")
					Dim str1 As String = ""
					Dim newstr As String = ""
					Dim nums As Double = 0.0
					For k = 1 To subItem.Count
						Exp = subItem(k)
						Dim len1 As Double = 0.0
						Dim height As Double = 0.0
						Dim lbArea As String = CStr("0")
						Call ResolvePoleDeco(Exp.formula, len1, height, str1, lbArea)
						' The running values are read back from newstr, which is empty on the
						' first pass. ResolvePoleDeco then returns before assigning anything, so
						' PoleH and PoleLen start at 0. Whenever newstr has no ×, the same early
						' return leaves them unchanged.
						Call ResolvePoleDeco(newstr, PoleH, PoleLen, str1, str)
						newstr = "(" & CTDbl(PoleH + len1) & "+" & CTDbl(PoleLen + height) & ")" & "*" & str1 & "*" & str & "+" & lbArea
						' nums adds up each record's own result, so the merged result does not
						' depend on the rebuilt formula text. Example: results 2.5 and 3.5 give 6.
						nums = nums + Exp.result
					Next
					' When the loop ends, Exp is the last record of the pfid group; that object is
					' the one kept and appended.
					Exp.formula = newstr
					Exp.result = nums '合并相同柱
					' position comes from oAxis.GetPoleAxesNum. It is given the value CadObj
					' returns for this pfid on the floor number derived above, and the record's
					' OrderId.
					Exp.position = oAxis.GetPoleAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, PoleClass.MFno), Exp.pfid), Exp.OrderId)
					Call AppendRow(Exp, unionCol)
				Next
			Else '做柱裙抹灰的算法
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(1, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				For j = 1 To pidCol.Count
					subItem = pidCol(j)
					Dim Exp As CptLib.CountRecClass = Nothing
					Dim PoleH As Double = 0.0
					Dim PoleLen As Double = 0.0
					Dim str As String = ""
					Dim newstr As String = ""
					Dim nums As Double = 0.0
					For k = 1 To subItem.Count
						Exp = subItem(k)
						Dim len1 As Double = 0.0
						Dim height As Double = 0.0
						' The four-argument overload returns the whole text after × instead of
						' splitting off an added area, so this branch's formula has no trailing
						' area term.
						Call ResolvePoleDeco(Exp.formula, len1, height, str)
						Call ResolvePoleDeco(newstr, PoleH, PoleLen, str)
						newstr = "(" & CTDbl(PoleH + len1) & "+" & CTDbl(PoleLen + height) & ")" & "*" & str
						nums = nums + Exp.result
					Next
					Exp.formula = newstr
					Exp.result = nums
					Exp.position = oAxis.GetPoleAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, PoleClass.MFno), Exp.pfid), Exp.OrderId)
					Call AppendRow(Exp, unionCol)
				Next
			End If


		Next

		calcResult(CptName).Remove(CStr(startlayer))
		calcResult(CptName).Add(unionCol, CStr(startlayer))

	End Sub

	''' <summary>内墙面装饰  合并相同类型项  方法同柱面一致</summary>
	Public Sub CalcInWallDecoSame(ByVal CptName As String, ByVal strFloor As String)
		' Merges finish records per pid group. Each group is split by pfid, and records under the
		' key 其他 pass through untouched. The remaining pfid groups are merged by the type
		' GetIntWallDecoItem returns (1 to 8), each type with its own parser, grouping key and
		' formula layout. Records of a type outside 1 to 8, including 0 when no row matches, are
		' not appended, so they are absent once the floor is replaced.
		Dim startlayer As Integer = PaperClass.Getlayerfrom(strFloor)
		Dim param As Collection = Nothing
		GetUnionPapam(CptName, strFloor, param)

		If param Is Nothing OrElse param.Count = 0 Then Exit Sub

		' These running values are shared by every type branch and are reloaded by parsing before
		' each use. Their names do not match what they hold: totalArea carries wall length and
		' newHeight the extra length.
		Dim formuleSred As String = ""
		Dim exp As CptLib.CountRecClass = Nothing
		Dim totalArea As Double = 0.0
		Dim totalHeight As Double = 0.0
		Dim newHeight As Double = 0.0
		Dim newArea As Double = 0.0
		Dim newPoleZ As Double = 0.0
		Dim wallskirt As Double = 0.0
		Dim copyArea As Double = 0.0
		Dim kind As Integer = 0
		Dim totalItem As Collection = Nothing
		Dim subItem As Collection = Nothing
		Dim sumItem As Collection = Nothing
		Dim keyvalue As String = ""
		Dim unionCol As New Collection

		For i = 1 To param.Count
			subItem = param.Item(i)
			If subItem Is Nothing OrElse subItem.Count = 0 Then Continue For
			Dim pidCol As New Collection
			GetPfidSameCPT(subItem, pidCol)

			' pidCol starts as a new Collection, and GetPfidSameCPT only ever replaces it with
			' another, so it is not Nothing at this point.
			If (pidCol IsNot Nothing) And pidCol.Contains("其他") Then
				Dim coll As Collection = pidCol("其他")
				If coll IsNot Nothing Then
					For j = 1 To coll.Count
						AppendRow(coll(j), unionCol)
					Next
				End If
				' Removing the key afterwards keeps these records out of the type handling below,
				' which would otherwise append them a second time.
				pidCol.Remove("其他")
			End If

			' A pid group made only of 其他 records has nothing left to merge.
			If pidCol.Count = 0 Then
				Continue For
			End If

			' pid is read from the first record; every record in subItem shares it.
			Dim id = subItem(1).pid
			kind = GetIntWallDecoItem(id) '内墙装饰类型（1－内墙面，2－墙裙抹灰，3-内墙裙，4-复合木地板， 5-乳胶漆，6-壁纸
			If kind = 1 Then
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				For j = 1 To pidCol.Count
					subItem = pidCol(j)
					' totalItem is reset for each pfid group, so only records that share pfid,
					' height and board thickness are combined.
					totalItem = New Collection
					For k = 1 To subItem.Count
						exp = subItem(k)
						formuleSred = exp.formula
						Dim height As Double = 0
						Dim wallLen As Double = 0
						Dim poleZ As Double = 0
						Dim boardPly As Double = 0
						Dim winArea As Double = 0
						Dim wallSki As Double = 0
						Dim CParam As Collection = Nothing
						ResolveIntWallDeco1(formuleSred, height, wallLen, poleZ, boardPly, winArea, wallSki, CParam)
						' Key example: height 3 and board 0.1 give "3", seperate_char, "0.1".
						' Records with a different board thickness stay separate even at the same
						' height.
						keyvalue = CStr(height) & seperate_char & CStr(boardPly)
						If totalItem.Contains(keyvalue) = False Then
							totalItem.Add(exp, keyvalue)
						Else
							formuleSred = CType(totalItem(keyvalue), CptLib.CountRecClass).formula
							Dim tmp As Double = 0     '临时存放板厚
							' ResolveIntWallDeco1 resets its DoorCParam output to Nothing. sumItem
							' therefore restarts from the stored record's door pairs before the
							' current record's pairs are appended.
							Call ResolveIntWallDeco1(formuleSred, totalHeight, totalArea, newHeight, tmp, newArea, newPoleZ, sumItem)

							totalArea += wallLen
							newHeight += poleZ
							newArea += winArea
							newPoleZ += wallSki
							If CParam IsNot Nothing Then
								For n = 1 To CParam.Count
									If sumItem Is Nothing Then sumItem = New Collection
									sumItem.Add(CTDbl(CParam(n)))
								Next
							End If
							' Example: the stored record has length 10, extra length 1, height 3,
							' board 0.1, deductions 2 and 0.5. The current one adds length 5,
							' deduction 1 and the pair 0.9, 0.2. The text becomes
							' (15+1)×(3-0.1)-3-0.5+0.9×0.2 and the result is 46.4-3-0.5+0.18 =
							' 43.08.
							formuleSred = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" & "×(" & CTDbl(height) & "-" & CTDbl(boardPly) & ")" & "-" & CTDbl(newArea) & "-" & CTDbl(newPoleZ)
							Dim TempResult As Double = 0 '辅助变量，记录梁头面积
							If sumItem IsNot Nothing Then
								' sumItem holds flat pairs, since the parsers add values two at a
								' time. Each step of 2 adds a term a×b to the text and its product
								' to the result.
								For n = 1 To sumItem.Count Step 2
									formuleSred += "+" & sumItem(n) & "×" & sumItem(n + 1)
									TempResult += CTDbl(sumItem(n)) * CTDbl(sumItem(n + 1))
								Next
							End If

							exp.formula = formuleSred
							exp.result = (totalArea + newHeight) * (height - boardPly) - newArea - newPoleZ + TempResult
							' Merged records get a floor-range position. The later pass replaces
							' it with an axis label when pfid is not 0.
							exp.position = exp.floorfrom & "―" & exp.floorto
							totalItem.Remove(keyvalue)
							totalItem.Add(exp, keyvalue)
						End If
					Next

					For k = 1 To totalItem.Count
						exp = totalItem(k)

						'内墙面装修--内墙面/计算式（单-合高×（墙长+柱周长）-框与外墙内边线围闭的空洞框扣除面积-垛扣除面积-门洞-大小梁碰小梁-板与内墙碰高/m2）
						ResolveIntWallDeco1(exp.formula, totalHeight, totalArea, newHeight, 0, newArea, newPoleZ, sumItem)
						' The literal 0 passed to the ByRef board parameter goes through a
						' temporary, so the parsed board thickness is discarded. This pass only
						' rewrites the formula text; result stays as the merge step left it.
						exp.formula = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" & "×" &
						  CTDbl(totalHeight) & "-" & CTDbl(newArea) & "-" & CTDbl(newPoleZ)
						If sumItem IsNot Nothing Then
							For n = 1 To sumItem.Count Step 2
								exp.formula = exp.formula & "+" & sumItem(n) & "×" & sumItem(n + 1)
							Next
						End If
						' With pfid 0 no axis lookup is made and the position set earlier stays.
						If exp.pfid <> 0 Then
							exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
						End If
						Call AppendRow(exp, unionCol)
					Next
				Next
			ElseIf kind = 2 Then
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				For j = 1 To pidCol.Count
					subItem = pidCol(j)
					Dim collResult As Collection = New Collection
					For k = 1 To subItem.Count
						exp = subItem(k)
						formuleSred = exp.formula
						Dim height As Double = 0
						Dim wallLen As Double = 0
						Dim poleZ As Double = 0
						Dim winArea As Double = 0
						Dim wallSki As Double = 0
						Dim CParam As Collection = Nothing
						' Type 2 groups by height only. Its parser sums every '-' term but the
						' last into winArea, puts the last into wallSki, and collects door pairs
						' after a '+'.
						ResolveIntWallDeco2(formuleSred, height, wallLen, poleZ, winArea, wallSki, CParam)
						keyvalue = CStr(height) '用高度分组
						If collResult.Contains(keyvalue) = False Then
							collResult.Add(exp, keyvalue)
						Else
							formuleSred = CType(collResult(keyvalue), CptLib.CountRecClass).formula
							Call ResolveIntWallDeco2(formuleSred, totalHeight, totalArea, newHeight, newArea, newPoleZ, sumItem)
							totalArea += wallLen
							newHeight += poleZ
							newArea += winArea
							newPoleZ += wallSki
							Dim LiangTouArea As Double
							If CParam IsNot Nothing Then
								For n = 1 To CParam.Count
									If sumItem Is Nothing Then sumItem = New Collection
									sumItem.Add(CTDbl(CParam.Item(n)))
								Next
							End If
							' The merged text uses * between length and height but × in the door
							' terms, and the result adds the door products. Example: totals 12 and
							' 0.5, height 2.7, deductions 2 and 0.3 and one pair 0.9, 0.2 give
							' 12.5×2.7-2-0.3+0.18 = 31.63.
							formuleSred = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" &
							  "*" & CTDbl(height) &
							  "-" & CTDbl(newArea) & "-" & CTDbl(newPoleZ)
							LiangTouArea = 0
							If sumItem IsNot Nothing Then
								For n = 1 To sumItem.Count Step 2
									formuleSred += "+" & CStr(sumItem(n)) & "×" & CStr(sumItem(n + 1))
									LiangTouArea += CTDbl(sumItem(n)) * CTDbl(sumItem(n + 1))
								Next
							End If
							exp.formula = formuleSred
							exp.result = (totalArea + newHeight) * height - newArea - newPoleZ + LiangTouArea
							exp.position = exp.floorfrom & "―" & exp.floorto
							collResult.Remove(keyvalue)
							collResult.Add(exp, keyvalue)
						End If
					Next

					For k = 1 To collResult.Count
						exp = collResult(k)
						Call ResolveIntWallDeco2(exp.formula, totalHeight, totalArea, newHeight, newArea, newPoleZ, sumItem)
						exp.formula = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" & "×" &
							CTDbl(totalHeight) & "-" & CTDbl(newArea) & "-" & CTDbl(newPoleZ)
						If sumItem IsNot Nothing Then
							For n = 1 To sumItem.Count Step 2
								exp.formula = exp.formula & "+" & CStr(sumItem(n)) & "×" & CStr(sumItem(n + 1))
							Next
						End If
						If exp.pfid <> 0 Then
							exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
						End If
						Call AppendRow(exp, unionCol)
					Next
				Next
			ElseIf kind = 3 Then
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				For j = 1 To pidCol.Count
					subItem = pidCol(j)
					Dim collResult As Collection = New Collection
					For k = 1 To subItem.Count
						exp = subItem(k)
						formuleSred = exp.formula
						Dim height As Double = 0
						Dim wallLen As Double = 0
						Dim wallThickness As Double = 0
						Dim howHigh As Double = 0
						' Type 3 uses ResolveQQDeco. Despite their names, wallThickness receives
						' the extra length after '+' and howHigh the summed deduction area;
						' grouping is by height.
						ResolveQQDeco(formuleSred, height, wallLen, wallThickness, howHigh)
						keyvalue = CStr(height)
						If collResult.Contains(keyvalue) = False Then
							collResult.Add(exp, keyvalue)
						Else
							formuleSred = CType(collResult(keyvalue), CptLib.CountRecClass).formula
							Call ResolveQQDeco(formuleSred, totalHeight, totalArea, newHeight, newArea)
							totalArea += wallLen
							newHeight += wallThickness
							newArea += howHigh
							' Example: merged totals 15 and 1, height 1.2 and deduction 0.9 give
							' (15+1)×1.2-0.9 and the result 18.3.
							formuleSred = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" & "×" & CTDbl(height) & "-" & CTDbl(newArea)
							exp.formula = formuleSred
							exp.result = (totalArea + newHeight) * height - newArea
							exp.position = exp.floorfrom & "―" & exp.floorto
							collResult.Remove(keyvalue)
							collResult.Add(exp, keyvalue)
						End If
					Next

					For k = 1 To collResult.Count
						exp = collResult(k)
						Call ResolveQQDeco(exp.formula, totalHeight, totalArea, newHeight, newArea)
						exp.formula = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" & "×" &
							CTDbl(totalHeight) & "-" & CTDbl(newArea)

						If exp.pfid <> 0 Then
							exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
						End If

						Call AppendRow(exp, unionCol)
					Next
				Next
			ElseIf kind = 4 Then
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				For j = 1 To pidCol.Count
					' Type 4 resets its sums for each pfid group and uses no key, so every record
					' of the pfid is added together into one.
					newHeight = 0
					totalHeight = 0
					newArea = 0
					subItem = pidCol(j)
					Dim collResult As Collection = New Collection
					For k = 1 To subItem.Count
						exp = subItem(k)
						formuleSred = exp.formula
						Dim Len As Double = 0
						Dim wd As Double = 0
						Dim jxHeight As Double = 0
						ResolveIntWallDeco4(formuleSred, Len, wd, jxHeight)
						newHeight = newHeight + Len
						totalHeight = totalHeight + wd
						newArea = newArea + jxHeight
					Next
					' Example: 3+0.5-0.9 and 2+-0.4-0 sum to 5+0.1-0.9, with result 4.2. The last
					' record of the group is the object kept.
					exp.formula = CTDbl(newHeight) & "+" & CTDbl(totalHeight) & "-" & CTDbl(newArea)
					exp.result = newHeight + totalHeight - newArea
					If exp.pfid <> 0 Then
						exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
					End If
					Call AppendRow(exp, unionCol)
				Next
			ElseIf kind = 5 Then
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				For j = 1 To pidCol.Count
					subItem = pidCol(j)
					Dim collResult As Collection = New Collection
					For k = 1 To subItem.Count
						exp = subItem(k)
						formuleSred = exp.formula
						Dim high As Double = 0
						Dim wd As Double = 0
						Dim jxHeight As Double = 0
						Dim ply As Double = 0                             '板厚
						' ResolveIntWallDeco5 fills, in order, the first term, the second term,
						' the subtracted term inside the brackets and the multiplier after ×.
						' Grouping is by that multiplier, wd.
						ResolveIntWallDeco5(formuleSred, high, jxHeight, ply, wd)
						keyvalue = CStr(wd)
						If collResult.Contains(keyvalue) = False Then
							collResult.Add(exp, keyvalue)
						Else
							formuleSred = CType(collResult(keyvalue), CptLib.CountRecClass).formula
							'1.8算法改进，添加板厚
							ResolveIntWallDeco5(formuleSred, newHeight, totalHeight, newPoleZ, totalArea)   '板厚
							' The stored record's values are reloaded into newHeight, totalHeight
							' and newPoleZ, and the current record's three bracket terms are added
							' to them; totalArea takes the stored multiplier, equal to wd by key.
							newHeight = newHeight + high
							totalHeight = totalHeight + jxHeight
							newPoleZ = newPoleZ + ply
							' Example: (2.8+0.3-0.1)×4 merged with (1.0+0.2-0.05)×4 gives
							' (3.8+0.5-0.15)×4 and the result 16.6.
							formuleSred = "(" & newHeight & "+" & totalHeight & "-" & newPoleZ & ")" & "×" & wd
							exp.formula = formuleSred

							exp.result = (newHeight + totalHeight - newPoleZ) * wd

							exp.position = exp.floorfrom & "―" & exp.floorto
							collResult.Remove(keyvalue)
							collResult.Add(exp, keyvalue)
						End If
					Next
					For k = 1 To collResult.Count
						exp = collResult(k)
						'1.8算法与先前不同，添加了板厚变量
						ResolveIntWallDeco5(exp.formula, newHeight, totalHeight, newPoleZ, totalArea)   '板厚
						' The rewrite uses the parsed multiplier in totalArea; result is left from
						' the merge step.
						exp.formula = "(" & CTDbl(newHeight) & "+" & CTDbl(totalHeight) & "-" & CTDbl(newPoleZ) & ")" & "×" & CTDbl(totalArea)
						If exp.pfid <> 0 Then
							exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
						End If
						Call AppendRow(exp, unionCol)
					Next
				Next
			ElseIf kind = 6 Then
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				For j = 1 To pidCol.Count
					subItem = pidCol(j)
					Dim collResult As Collection = New Collection
					For k = 1 To subItem.Count
						exp = subItem(k)
						formuleSred = exp.formula
						Dim height As Double = 0
						Dim wallLen As Double = 0
						Dim wallThickness As Double = 0
						Dim wallSki As Double = 0

						Dim diamter As Double = 0
						Dim winwidth As Double = 0

						' Type 6 parses (L+P)×(H-B)-W-S and groups by height and B. Its local
						' names differ from the parser's: wallThickness receives P, diamter B and
						' winwidth W.
						ResolveIntWallDeco6(formuleSred, height, wallLen, wallThickness, diamter, winwidth, wallSki)
						keyvalue = CStr(height) & seperate_char & CStr(diamter)
						If collResult.Contains(keyvalue) = False Then
							collResult.Add(exp, keyvalue)
						Else
							formuleSred = CType(collResult(keyvalue), CptLib.CountRecClass).formula
							Dim win1 As Double = 0
							' The stored record's B goes into win1 and is dropped; the current
							' record's diamter is used instead, which is equal by key.
							ResolveIntWallDeco6(formuleSred, totalHeight, totalArea, newHeight, win1, newArea, wallskirt)
							totalArea += wallLen
							newHeight += wallThickness
							newArea += winwidth
							wallskirt += wallSki
							formuleSred = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" &
							  "×(" & CTDbl(height) & "-" & CTDbl(diamter) & ")" & "-" & CTDbl(newArea) & "-" & CTDbl(wallskirt)
							exp.formula = formuleSred
							' Example: totals 15 and 1, height 3, B 0.1 and deductions 3 and 0.5
							' give 16×2.9-3.5 = 42.9.
							exp.result = (totalArea + newHeight) * (height - diamter) - newArea - wallskirt
							exp.position = exp.floorfrom & "―" & exp.floorto
							collResult.Remove(keyvalue)
							collResult.Add(exp, keyvalue)
						End If
					Next

					For k = 1 To collResult.Count
						exp = collResult(k)
						Call ResolveIntWallDeco6(exp.formula, totalHeight, totalArea, newHeight, copyArea, newArea, newPoleZ)
						exp.formula = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" &
							"×(" & CTDbl(totalHeight) & "-" & CTDbl(copyArea) & ")" &
							 "-" & CTDbl(newArea) & "-" & CTDbl(newPoleZ)
						If exp.pfid <> 0 Then
							exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
						End If
						Call AppendRow(exp, unionCol)
					Next
				Next
			ElseIf kind = 7 Then
				'踢脚线
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				' Type 7 records are not merged. Each keeps its formula and result and only gets
				' an axis position when pfid is not 0.
				For j = 1 To pidCol.Count
					subItem = pidCol(j)
					For k = 1 To subItem.Count
						exp = subItem(k)
						If exp.pfid <> 0 Then
							exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
						End If
						AppendRow(exp, unionCol)
					Next
				Next
			ElseIf kind = 8 Then
				'门窗套
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				For j = 1 To pidCol.Count
					subItem = pidCol(j)
					Dim collResult As Collection = New Collection
					For k = 1 To subItem.Count
						exp = subItem(k)
						formuleSred = exp.formula
						Dim height As Double = 0
						Dim wallLen As Double = 0
						Dim PoleZ As Double = 0
						Dim BoardPly As Double = 0
						Dim WinArea As Double = 0
						Dim wallSki As Double = 0
						Dim girderArea As Double = 0
						Dim CParam As Collection = Nothing
						' Type 8 has the type 1 layout plus a girderArea term that is added, not
						' subtracted, and groups by height and board thickness.
						ResolveIntWallDeco8(formuleSred, height, wallLen, PoleZ, BoardPly, WinArea, wallSki, girderArea, CParam)
						keyvalue = CStr(height) & seperate_char & CStr(BoardPly)
						If collResult.Contains(keyvalue) = False Then
							collResult.Add(exp, keyvalue)
						Else
							formuleSred = CType(collResult(keyvalue), CptLib.CountRecClass).formula
							Dim tmp As Double = 0
							' The stored record's girder area lands in newPoleZ, and its door
							' pairs restart sumItem, before the current record's values are added.
							Call ResolveIntWallDeco8(formuleSred, totalHeight, totalArea, newHeight, tmp, newArea, wallskirt, newPoleZ, sumItem)
							totalArea += wallLen
							newHeight += PoleZ
							newArea += WinArea
							wallskirt += wallSki
							newPoleZ += girderArea
							Dim LiangTouArea As Double
							If Not CParam Is Nothing Then
								For n = 1 To CParam.Count
									If sumItem Is Nothing Then sumItem = New Collection
									sumItem.Add(CTDbl(CParam.Item(n)))
								Next
							End If
							formuleSred = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" &
							  "×(" & CTDbl(height) & "-" & CTDbl(BoardPly) & ")" &
							  "-" & CTDbl(newArea) & "-" & CTDbl(wallskirt) & "+" & CTDbl(newPoleZ)
							LiangTouArea = 0
							If Not sumItem Is Nothing Then
								For n = 1 To sumItem.Count Step 2
									formuleSred += "+" & CStr(sumItem(n)) & "×" & CStr(sumItem(n + 1))
									LiangTouArea += CTDbl(sumItem(n)) * CTDbl(sumItem(n + 1))
								Next
							End If

							exp.formula = formuleSred
							' Example: (15+1)×(3-0.1)-3-0.5+0.6+0.9×0.2 gives 46.4-3.5+0.6+0.18 =
							' 43.68.
							exp.result = (totalArea + newHeight) * (height - BoardPly) - newArea - wallskirt + newPoleZ + LiangTouArea
							exp.position = exp.floorfrom & "―" & exp.floorto
							collResult.Remove(keyvalue)
							collResult.Add(exp, keyvalue)
						End If
					Next

					For k = 1 To collResult.Count
						exp = collResult(k)
						ResolveIntWallDeco8(exp.formula, totalHeight, totalArea, newHeight, copyArea, newArea, wallskirt, newPoleZ, sumItem)
						exp.formula = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" &
						  "×(" & CTDbl(totalHeight) & "-" & CTDbl(copyArea) & ")" &
						  "-" & CTDbl(newArea) & "-" & CTDbl(wallskirt) & "+" & CTDbl(newPoleZ)
						If Not sumItem Is Nothing Then
							For n = 1 To sumItem.Count Step 2
								exp.formula += "+" & CStr(sumItem(n)) & "×" & CStr(sumItem(n + 1))
							Next
						End If
						If exp.pfid <> 0 Then
							exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
						End If
						Call AppendRow(exp, unionCol)
					Next
				Next
			End If
		Next

		' Every kept record of every pid group is now in unionCol, which replaces the floor entry
		' under the same key.
		calcResult(CptName).Remove(CStr(startlayer))
		calcResult(CptName).Add(unionCol, CStr(startlayer))
	End Sub
	''' <summary>
	''' 内墙面装饰-内墙面，计算量变更为面层计算
	''' </summary>
	Public Sub CalcInWallDecoSame1(ByVal CptName As String, ByVal strFloor As String)
		' Runs the same type-by-type merge as CalcInWallDecoSame. The difference is that every
		' kept record of types 1 to 8 gets its position from the axis lookup without the pfid
		' check, so records with pfid 0 are looked up too.
		Dim startlayer As Integer = PaperClass.Getlayerfrom(strFloor)
		Dim param As Collection = Nothing
		GetUnionPapam(CptName, strFloor, param)
		If param Is Nothing OrElse param.Count = 0 Then Exit Sub
		'内墙面装饰工程量项（当前楼层）
		Dim collIntWallDeco As Collection = CType(calcResult(CptName), Collection)(CStr(startlayer))
		'对内墙面装饰按交接单元进行分组
		Dim collFloor As Collection = New Collection
		' The whole floor list is grouped by pfid before any merging, and an empty grouping ends
		' the method with the floor untouched.
		GetPfidSameCPT(collIntWallDeco, collFloor)
		' Or evaluates both sides, which works here because collFloor starts as a new Collection
		' and is never Nothing.
		If collFloor Is Nothing Or collFloor.Count = 0 Then Exit Sub
		'处理每个交接单元
		Dim collJiaojieOfRec As Collection
		For Each collJiaojieOfRec In collFloor
			If collJiaojieOfRec Is Nothing Or collJiaojieOfRec.Count = 0 Then Continue For
			'交接单元坐标处理
			Dim oAxis As New Func.AxisClass
			Dim floorid = PaperClass.GetPaperId(0, collJiaojieOfRec(1).floorfrom)  '楼层id
			Dim floor As Integer = PaperClass.GetPaperId(3, collJiaojieOfRec(1).floorfrom)  '具体层
			oAxis.Init(PubModule.m_doc)

			Dim pid As Integer = CType(collFloor.Item(1), Collection).Item(1).pid   '获取名称
		Next
		'处理内墙装饰
		Dim formuleSred As String = ""
		Dim exp As CptLib.CountRecClass = Nothing
		Dim totalArea As Double = 0    '和：内墙面长度
		Dim totalHeight As Double = 0  '和：内墙面高度
		Dim newHeight As Double = 0   '和：墙裙及内墙裙高度
		Dim newArea As Double = 0
		Dim newPoleZ As Double = 0
		Dim wallskirt As Double = 0
		Dim copyArea As Double = 0
		Dim kind As Integer = 0      '内墙装饰类型（1－内墙面，2－墙裙抹灰，3-内墙裙，4-复合木地板， 5-乳胶漆）
		Dim totalItem As Collection = Nothing '记录根据参数分组后的(工程量累加结果项)
		Dim subItem As Collection = Nothing   '记录根据参数分组前的(工程量结果项)
		Dim sumItem As Collection = Nothing
		Dim keyvalue As String = ""
		Dim unionCol As New Collection '临时结果存放集合
		' The loop from here on matches the first variant: 其他 records pass through, and the rest
		' are merged per pfid by type.
		For i = 1 To param.Count
			subItem = param.Item(i)
			If subItem Is Nothing OrElse subItem.Count = 0 Then Continue For
			'对subItem按照墙面构件进行分组
			Dim pidCol As New Collection
			GetPfidSameCPT(subItem, pidCol)
			If (pidCol IsNot Nothing) And pidCol.Contains("其他") Then
				Dim coll As Collection = pidCol("其他")
				If coll IsNot Nothing Then
					For j = 1 To coll.Count
						AppendRow(coll(j), unionCol)
					Next
				End If
				pidCol.Remove("其他")
			End If

			If pidCol.Count = 0 Then
				Continue For
			End If
			Dim id As Integer = subItem(1).pid
			kind = GetIntWallDecoItem(id)   '查询该装饰属于什么类型
			' Type 1 groups by height and board thickness, sums lengths, extra lengths and
			' deductions, carries door pairs in sumItem, and rebuilds (L+P)×(H-B)-W-S plus a×b
			' terms.
			If kind = 1 Then
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				'处理每个交接单元，相同类型内墙面
				For j = 1 To pidCol.Count
					subItem = pidCol(j)
					totalItem = New Collection
					For k = 1 To subItem.Count
						exp = subItem(k)
						formuleSred = exp.formula  '拿到工程量计算公式字符串
						Dim height As Double = 0
						Dim wallLen As Double = 0
						Dim poleZ As Double = 0
						Dim boardPly As Double = 0
						Dim winArea As Double = 0
						Dim wallSki As Double = 0
						Dim CParam As Collection = Nothing
						ResolveIntWallDeco1(formuleSred, height, wallLen, poleZ, boardPly, winArea, wallSki, CParam)
						keyvalue = CStr(height) & seperate_char & CStr(boardPly)
						If totalItem.Contains(keyvalue) = False Then
							totalItem.Add(exp, keyvalue)
						Else
							formuleSred = CType(totalItem(keyvalue), CountRecClass).formula
							Dim tmp As Double = 0     '临时存放板厚
							Call ResolveIntWallDeco1(formuleSred, totalHeight, totalArea, newHeight, tmp, newArea, newPoleZ, sumItem)
							totalArea += wallLen
							newHeight += poleZ

							newArea += winArea '涉及门扣除
							newPoleZ += wallSki
							' Door pairs are added only when the parsed list exists and is not
							' empty, keeping sumItem Nothing when neither record has pairs.
							If Not CParam Is Nothing AndAlso CParam.Count <> 0 Then
								For n = 1 To CParam.Count
									If sumItem Is Nothing Then sumItem = New Collection
									sumItem.Add(CTDbl(CParam(n)))
								Next
							End If
							formuleSred = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" & "×(" & CTDbl(height) & "-" & CTDbl(boardPly) & ")" & "-" & CTDbl(newArea) & "-" & CTDbl(newPoleZ)
							Dim TempResult As Double = 0 '辅助变量，记录梁头面积
							If sumItem IsNot Nothing Then
								For n = 1 To sumItem.Count Step 2
									formuleSred += "+" & sumItem(n) & "×" & sumItem(n + 1)
									TempResult += CTDbl(sumItem(n)) * CTDbl(sumItem(n + 1))
								Next
							End If

							exp.formula = formuleSred
							exp.result = (totalArea + newHeight) * (height - boardPly) - newArea - newPoleZ + TempResult
							exp.position = exp.floorfrom & "―" & exp.floorto
							totalItem.Remove(keyvalue)
							totalItem.Add(exp, keyvalue)
						End If
					Next
					'重新组织公式,计算工程量
					For k = 1 To totalItem.Count
						exp = totalItem.Item(k)

						'内墙面装修--内墙面/计算式（单-合高×（墙长+柱周长）-框与外墙内边线围闭的空洞框扣除面积-垛扣除面积-门洞-大小梁碰小梁-板与内墙碰高/m2）
						ResolveIntWallDeco1(exp.formula, totalHeight, totalArea, newHeight, 0, newArea, newPoleZ, sumItem)
						' As in the first variant, the board thickness parsed here is discarded
						' and the text is rewritten with the height alone; result is not
						' recomputed.
						exp.formula = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" & "×" & CTDbl(totalHeight) & "-" & CTDbl(newArea) & "-" & CTDbl(newPoleZ)
						If Not sumItem Is Nothing Then
							For n = 1 To sumItem.Count Step 2
								exp.formula = exp.formula & "+" & sumItem(n) & "×" & sumItem(n + 1)
							Next
						End If
						' Position is looked up for every record, including pfid 0.
						exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
						Call AppendRow(exp, unionCol)
					Next
				Next
			ElseIf kind = 2 Then
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				'处理每个交接单元，相同类型内墙上墙裙抹灰

				For j = 1 To pidCol.Count
					subItem = pidCol(j)
					Dim collResult As Collection = New Collection
					For k = 1 To subItem.Count
						exp = subItem(k)
						formuleSred = exp.formula  '拿到工程量计算公式字符串
						Dim height As Double = 0
						Dim wallLen As Double = 0
						Dim poleZ As Double = 0
						Dim winArea As Double = 0
						Dim wallSki As Double = 0
						Dim CParam As Collection = Nothing
						ResolveIntWallDeco2(formuleSred, height, wallLen, poleZ, winArea, wallSki, CParam)
						keyvalue = CStr(height)
						If collResult.Contains(keyvalue) = False Then
							collResult.Add(exp, keyvalue)
						Else
							formuleSred = CType(collResult(keyvalue), CptLib.CountRecClass).formula
							Call ResolveIntWallDeco2(formuleSred, totalHeight, totalArea, newHeight, newArea, newPoleZ, sumItem)
							totalArea += wallLen
							newHeight += poleZ
							newArea += winArea
							newPoleZ += wallSki
							Dim LiangTouArea As Double
							If Not CParam Is Nothing Then
								For n = 1 To CParam.Count
									If sumItem Is Nothing Then sumItem = New Collection
									sumItem.Add(CTDbl(CParam.Item(n)))
								Next
							End If
							formuleSred = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" &
							  "*" & CTDbl(height) &
							  "-" & CTDbl(newArea) & "-" & CTDbl(newPoleZ)
							LiangTouArea = 0
							If Not sumItem Is Nothing Then
								For n = 1 To sumItem.Count Step 2
									formuleSred += "+" & CStr(sumItem(n)) & "×" & CStr(sumItem(n + 1))
									LiangTouArea += CTDbl(sumItem(n)) * CTDbl(sumItem(n + 1))
								Next
							End If
							exp.formula = formuleSred
							exp.result = (totalArea + newHeight) * height - newArea - newPoleZ + LiangTouArea
							exp.position = exp.floorfrom & "―" & exp.floorto
							collResult.Remove(keyvalue)
							collResult.Add(exp, keyvalue)
						End If
					Next

					For k = 1 To collResult.Count
						exp = collResult(k)
						ResolveIntWallDeco2(exp.formula, totalHeight, totalArea, newHeight, newArea, newPoleZ, sumItem)
						exp.formula = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" &
							"×" & CTDbl(totalHeight) &
							"-" & CTDbl(newArea) & "-" & CTDbl(newPoleZ)
						If Not sumItem Is Nothing Then
							For n = 1 To sumItem.Count Step 2
								exp.formula = exp.formula & "+" & CStr(sumItem(n)) & "×" & CStr(sumItem(n + 1))
							Next
						End If
						' Type 2 in this variant also looks up the axis position without testing
						' pfid.
						exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
						Call AppendRow(exp, unionCol)
					Next
				Next
			ElseIf kind = 3 Then
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				For j = 1 To pidCol.Count
					subItem = pidCol(j)
					Dim collResult As Collection = New Collection
					For k = 1 To subItem.Count
						exp = subItem(k)
						formuleSred = exp.formula  '拿到工程量计算公式字符串

						Dim height As Double = 0
						Dim wallLen As Double = 0
						Dim wallThickness As Double = 0
						Dim howHigh As Double = 0
						ResolveQQDeco(formuleSred, height, wallLen, wallThickness, howHigh)
						keyvalue = CStr(height)
						If collResult.Contains(keyvalue) = False Then
							collResult.Add(exp, keyvalue)
						Else
							formuleSred = CType(collResult(keyvalue), CptLib.CountRecClass).formula
							Call ResolveQQDeco(formuleSred, totalHeight, totalArea, newHeight, newArea)
							totalArea += wallLen
							newHeight += wallThickness
							newArea += howHigh
							formuleSred = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" & "×" & CTDbl(height) & "-" & CTDbl(newArea)
							exp.formula = formuleSred
							exp.result = (totalArea + newHeight) * height - newArea
							exp.position = exp.floorfrom & "―" & exp.floorto
							collResult.Remove(keyvalue)
							collResult.Add(exp, keyvalue)
						End If
					Next

					For k = 1 To collResult.Count
						exp = collResult(k)
						Call ResolveQQDeco(exp.formula, totalHeight, totalArea, newHeight, newArea)
						exp.formula = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" & "×" &
							CTDbl(totalHeight) & "-" & CTDbl(newArea)
						' Type 3 positions are likewise always looked up.
						exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
						Call AppendRow(exp, unionCol)
					Next
				Next
			ElseIf kind = 4 Then
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				For j = 1 To pidCol.Count
					newHeight = 0
					totalHeight = 0
					newArea = 0
					subItem = pidCol(j)
					Dim collResult As Collection = New Collection
					For k = 1 To subItem.Count
						exp = subItem(k)
						formuleSred = exp.formula  '拿到工程量计算公式字符串
						Dim Len As Double = 0
						Dim wd As Double = 0
						Dim jxHeight As Double = 0
						ResolveIntWallDeco4(formuleSred, Len, wd, jxHeight)
						newHeight = newHeight + Len
						totalHeight = totalHeight + wd
						newArea = newArea + jxHeight
					Next
					exp.formula = CTDbl(newHeight) & "+" & CTDbl(totalHeight) & "-" & CTDbl(newArea)
					exp.result = newHeight + totalHeight - newArea
					' Type 4 sums every record of the pfid group; the last record holds the sums
					' and gets the axis position.
					exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
					Call AppendRow(exp, unionCol)
				Next
			ElseIf kind = 5 Then
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				For j = 1 To pidCol.Count
					subItem = pidCol(j)
					Dim collResult As Collection = New Collection
					For k = 1 To subItem.Count
						exp = subItem(k)
						formuleSred = exp.formula  '拿到工程量计算公式字符串
						Dim high As Double = 0
						Dim wd As Double = 0
						Dim jxHeight As Double = 0
						Dim ply As Double = 0                             '板厚
						ResolveIntWallDeco5(formuleSred, high, jxHeight, ply, wd)
						keyvalue = CStr(wd)
						If collResult.Contains(keyvalue) = False Then
							collResult.Add(exp, keyvalue)
						Else
							formuleSred = CType(collResult(keyvalue), CptLib.CountRecClass).formula
							'1.8算法改进，添加板厚
							ResolveIntWallDeco5(formuleSred, newHeight, totalHeight, newPoleZ, totalArea)   '板厚
							newHeight = newHeight + high
							totalHeight = totalHeight + jxHeight
							newPoleZ = newPoleZ + ply
							formuleSred = "(" & newHeight & "+" & totalHeight & "-" & newPoleZ & ")" & "×" & wd
							exp.formula = formuleSred

							exp.result = (newHeight + totalHeight - newPoleZ) * wd

							exp.position = exp.floorfrom & "―" & exp.floorto
							collResult.Remove(keyvalue)
							collResult.Add(exp, keyvalue)
						End If
					Next

					For k = 1 To collResult.Count
						exp = collResult(k)
						'1.8算法与先前不同，添加了板厚变量
						ResolveIntWallDeco5(exp.formula, newHeight, totalHeight, newPoleZ, totalArea)   '板厚
						exp.formula = "(" & CTDbl(newHeight) & "+" & CTDbl(totalHeight) & "-" & CTDbl(newPoleZ) & ")" & "×" & CTDbl(totalArea)
						' Type 5 rewrites the text from the parsed multiplier and looks up the
						' position for every kept record.
						exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
						Call AppendRow(exp, unionCol)
					Next
				Next
			ElseIf kind = 6 Then
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				For j = 1 To pidCol.Count
					subItem = pidCol(j)
					Dim collResult As Collection = New Collection
					For k = 1 To subItem.Count
						exp = subItem(k)
						formuleSred = exp.formula  '拿到工程量计算公式字符串
						Dim height As Double = 0
						Dim wallLen As Double = 0
						Dim wallThickness As Double = 0
						Dim wallSki As Double = 0
						Dim diamter As Double = 0
						Dim winwidth As Double = 0

						ResolveIntWallDeco6(formuleSred, height, wallLen, wallThickness, diamter, winwidth, wallSki)
						keyvalue = CStr(height) & seperate_char & CStr(diamter)
						If collResult.Contains(keyvalue) = False Then
							collResult.Add(exp, keyvalue)
						Else
							formuleSred = CType(collResult(keyvalue), CptLib.CountRecClass).formula
							Dim win1 As Double = 0
							ResolveIntWallDeco6(formuleSred, totalHeight, totalArea, newHeight, win1, newArea, wallskirt)

							totalArea += wallLen

							newHeight += wallThickness

							newArea += winwidth

							wallskirt += wallSki
							formuleSred = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" &
							  "×(" & CTDbl(height) & "-" & CTDbl(diamter) & ")" &
							  "-" & CTDbl(newArea) & "-" & CTDbl(wallskirt)
							exp.formula = formuleSred
							exp.result = (totalArea + newHeight) * (height - diamter) - newArea - wallskirt
							exp.position = exp.floorfrom & "―" & exp.floorto
							collResult.Remove(keyvalue)
							collResult.Add(exp, keyvalue)
						End If
					Next

					For k = 1 To collResult.Count
						exp = collResult(k)
						Call ResolveIntWallDeco6(exp.formula, totalHeight, totalArea, newHeight, copyArea, newArea, newPoleZ)

						exp.formula = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" &
							"×(" & CTDbl(totalHeight) & "-" & CTDbl(copyArea) & ")" &
							 "-" & CTDbl(newArea) & "-" & CTDbl(newPoleZ)
						' Type 6 positions are always looked up.
						exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
						Call AppendRow(exp, unionCol)
					Next
				Next
			ElseIf kind = 7 Then
				'踢脚线
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				For j = 1 To pidCol.Count
					subItem = pidCol(j)
					For k = 1 To subItem.Count
						exp = subItem(k)
						' Type 7 records pass through unmerged, each with an axis position.
						exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
						Call AppendRow(exp, unionCol)
					Next
				Next
			ElseIf kind = 8 Then
				'门窗套
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				For j = 1 To pidCol.Count
					subItem = pidCol(j)
					Dim collResult As Collection = New Collection
					For k = 1 To subItem.Count
						exp = subItem(k)
						formuleSred = exp.formula  '拿到工程量计算公式字符串
						Dim height As Double = 0
						Dim wallLen As Double = 0
						Dim PoleZ As Double = 0
						Dim BoardPly As Double = 0
						Dim WinArea As Double = 0
						Dim wallSki As Double = 0
						Dim girderArea As Double = 0
						Dim CParam As Collection = Nothing
						ResolveIntWallDeco8(formuleSred, height, wallLen, PoleZ, BoardPly, WinArea, wallSki, girderArea, CParam)
						keyvalue = CStr(height) & seperate_char & CStr(BoardPly)
						If collResult.Contains(keyvalue) = False Then
							collResult.Add(exp, keyvalue)
						Else
							formuleSred = CType(collResult(keyvalue), CptLib.CountRecClass).formula
							Dim tmp As Double = 0
							Call ResolveIntWallDeco8(formuleSred, totalHeight, totalArea, newHeight, tmp, newArea, wallskirt, newPoleZ, sumItem)
							totalArea += wallLen
							newHeight += PoleZ
							newArea += WinArea
							wallskirt += wallSki
							newPoleZ += girderArea
							Dim LiangTouArea As Double
							If Not CParam Is Nothing Then
								For n = 1 To CParam.Count
									If sumItem Is Nothing Then sumItem = New Collection
									sumItem.Add(CTDbl(CParam.Item(n)))
								Next
							End If
							formuleSred = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" &
							  "×(" & CTDbl(height) & "-" & CTDbl(BoardPly) & ")" &
							  "-" & CTDbl(newArea) & "-" & CTDbl(wallskirt) & "+" & CTDbl(newPoleZ)
							LiangTouArea = 0
							If Not sumItem Is Nothing Then
								For n = 1 To sumItem.Count Step 2
									formuleSred += "+" & CStr(sumItem(n)) & "×" & CStr(sumItem(n + 1))
									LiangTouArea += CTDbl(sumItem(n)) * CTDbl(sumItem(n + 1))
								Next
							End If

							exp.formula = formuleSred
							exp.result = (totalArea + newHeight) * (height - BoardPly) - newArea - wallskirt + newPoleZ + LiangTouArea
							exp.position = exp.floorfrom & "―" & exp.floorto
							collResult.Remove(keyvalue)
							collResult.Add(exp, keyvalue)
						End If
					Next

					For k = 1 To collResult.Count
						exp = collResult(k)
						Call ResolveIntWallDeco8(exp.formula, totalHeight, totalArea, newHeight, copyArea, newArea, wallskirt, newPoleZ, sumItem)
						exp.formula = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" &
						  "×(" & CTDbl(totalHeight) & "-" & CTDbl(copyArea) & ")" &
						  "-" & CTDbl(newArea) & "-" & CTDbl(wallskirt) & "+" & CTDbl(newPoleZ)
						If Not sumItem Is Nothing Then
							For n = 1 To sumItem.Count Step 2
								exp.formula += "+" & CStr(sumItem(n)) & "×" & CStr(sumItem(n + 1))
							Next
						End If
						' Type 8 positions are always looked up.
						exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
						Call AppendRow(exp, unionCol)
					Next
				Next
			End If
		Next

		' unionCol replaces the floor entry, so records of types outside 1 to 8 are absent
		' afterwards, as in the first variant.
		calcResult(CptName).Remove(CStr(startlayer))
		calcResult(CptName).Add(unionCol, CStr(startlayer))
	End Sub

	''' <summary>
	''' 通孔 帮房双 管窗 线条特征相同的工程量项的计算结果合并
	''' </summary>
	''' <param name="CptName">通孔帮房双管窗</param>
	''' <param name="strFloor">需要合并的楼层信息</param>
	''' <remarks>
	''' 设计模式：按层合并工程量项。
	''' </remarks>
	Public Sub CalcTJXDecoSame(ByVal CptName As String, ByVal strFloor As String)
		' Only types 4 and 5 from GetIntWallDecoItem are rebuilt here. Records of any other type,
		' apart from 其他 records that pass through, are not appended and are absent from the floor
		' after the replacement. Type 4 sums a whole pfid group; type 5 groups by the height that
		' ResolveTJXDeco reads.
		Dim startlayer As Integer = PaperClass.Getlayerfrom(strFloor)
		Dim param As Collection = Nothing
		GetUnionPapam(CptName, strFloor, param)

		'不存在相同构件，退出
		If param Is Nothing OrElse param.Count = 0 Then Exit Sub


		Dim str As String = ""
		Dim exp As CptLib.CountRecClass = Nothing
		Dim totalArea As Double = 0    '和：内墙面长度
		Dim totalHeight As Double = 0  '和：内墙面高度
		Dim newHeight As Double = 0   '和：墙裙及内墙裙高度
		Dim newPoleZ As Double = 0
		Dim newArea As Double = 0
		Dim kind As Integer = 0      '内墙装饰类型（1－内墙面，2－墙裙抹灰，3-内墙裙，4-复合木地板， 5-乳胶漆）
		Dim subItem As Collection = Nothing   '记录根据参数分组前的(工程量结果项)


		Dim unionCol As New Collection
		For i = 1 To param.Count
			subItem = param.Item(i)
			If subItem Is Nothing OrElse subItem.Count = 0 Then Continue For

			Dim pidCol As New Collection
			GetPfidSameCPT(subItem, pidCol)

			If (pidCol IsNot Nothing) And pidCol.Contains("其他") Then
				Dim coll As Collection = pidCol("其他")
				If coll IsNot Nothing Then
					For j = 1 To coll.Count
						AppendRow(coll(j), unionCol)
					Next
				End If
				pidCol.Remove("其他")
			End If

			If pidCol.Count = 0 Then
				Continue For
			End If

			Dim id = subItem(1).pid
			kind = GetIntWallDecoItem(id) '内墙装饰类型（1－内墙面，2－墙裙抹灰，3-内墙裙，4-复合木地板， 5-乳胶漆，6-壁纸
			' Type 4 resets its three sums for each pfid group, then adds every record's three
			' parsed terms.
			If kind = 4 Then
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				For j = 1 To pidCol.Count
					newHeight = 0
					totalHeight = 0
					newArea = 0
					subItem = pidCol(j)
					Dim collResult As Collection = New Collection
					For k = 1 To subItem.Count
						exp = subItem(k)
						str = exp.formula
						Dim Len As Double = 0
						Dim wd As Double = 0
						Dim jxHeight As Double = 0
						ResolveIntWallDeco4(str, Len, wd, jxHeight)
						newHeight = newHeight + Len
						totalHeight = totalHeight + wd
						newArea = newArea + jxHeight
					Next

					exp.formula = CTDbl(newHeight) & "+" & CTDbl(totalHeight) & "-" & CTDbl(newArea)
					exp.result = newHeight + totalHeight - newArea
					exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
					Call AppendRow(exp, unionCol)
				Next
			ElseIf kind = 5 Then
				Dim oAxis As New Func.AxisClass
				Dim floorid = PaperClass.GetPaperId(0, pidCol(1)(1).floorfrom)  '楼层id
				Dim floor As Integer = PaperClass.GetPaperId(3, pidCol(1)(1).floorfrom)  '具体层
				oAxis.Init(PubModule.m_doc)
				For j = 1 To pidCol.Count
					subItem = pidCol(j)
					Dim collResult As Collection = New Collection
					For k = 1 To subItem.Count
						exp = subItem(k)
						str = exp.formula
						Dim hgtheight As Double = 0
						Dim wd As Double = 0
						Dim poleZ As Double = 0
						Dim jxHeight As Double = 0
						' ResolveTJXDeco fills height, length, extra length and the summed
						' deduction; records are grouped by that height.
						ResolveTJXDeco(str, hgtheight, wd, poleZ, jxHeight)
						If Not collResult.Contains(CStr(hgtheight)) Then
							collResult.Add(exp, CStr(hgtheight))
						Else
							str = CType(collResult(CStr(hgtheight)), CptLib.CountRecClass).formula
							Call ResolveTJXDeco(str, totalHeight, totalArea, newHeight, newPoleZ)
							totalArea = totalArea + wd
							newHeight = newHeight + poleZ
							newPoleZ = newPoleZ + jxHeight
							' Example: stored (8+0.4)×0.12-0.408 merged with a record of length 2
							' and deduction 0.1 gives (10+0.4)×0.12-0.508 and the result 0.74. The
							' text uses the stored height and the result uses the current one;
							' they are equal by key.
							str = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" & "×" & CTDbl(totalHeight) & "-" & CTDbl(newPoleZ)
							exp.result = (totalArea + newHeight) * hgtheight - newPoleZ
							exp.formula = str
							exp.position = exp.floorfrom & "―" & exp.floorto
							collResult.Remove(CStr(hgtheight))
							collResult.Add(exp, CStr(hgtheight))
						End If
					Next

					For k = 1 To collResult.Count
						exp = collResult(k)
						Call ResolveTJXDeco(exp.formula, totalHeight, totalArea, newHeight, newPoleZ)
						' The final text uses * where the merge step used ×, and result is not
						' recomputed here.
						str = "(" & CTDbl(totalArea) & "+" & CTDbl(newHeight) & ")" & "*" & CTDbl(totalHeight) & "-" & CTDbl(newPoleZ)
						exp.formula = str
						If exp.pfid <> 0 Then
							exp.position = oAxis.GetAxesNum(CadObj.GetObjValue(CadObj.GetRealFno(floor, DecorateClass.MFno), exp.pfid), exp.OrderId)
						End If
						Call AppendRow(exp, unionCol)
					Next
				Next
			End If
		Next

		' unionCol replaces the floor entry under the same key.
		calcResult(CptName).Remove(CStr(startlayer))
		calcResult(CptName).Add(unionCol, CStr(startlayer))

	End Sub

	''' <summary>
	''' Reads the Structure column of the QingDeProperty row whose id is qddeid, through a
	''' positional ? parameter. The parameter list is cleared first so that no value from an earlier
	''' query is bound.
	''' </summary>
	Private Function GetOutWallDecoItem(ByVal qddeid As Integer) As Integer
		Dim dset As DataSet = Nothing
		Dim str As String = "select Structure from QingDeProperty where id = ?"

		g_db.SqlParameters.Clear()
		g_db.SqlParameters.Add(qddeid)
		g_db.QueryInterfacePara(str, dset)
		' No row gives 0, which CalcOutWallDecoSame sends down its Else branch like 2. A NULL
		' Structure value makes CStr throw.
		If dset.Tables(0).Rows.Count = 0 Then Return 0
		If CStr(dset.Tables(0).Rows(0)(0)) = ClassDic.WAIQIANG_MIAN Then
			Return 1
		Else
			Return 2
		End If
	End Function
	''' <summary>
	''' 获取内墙装饰类型
	''' </summary>
	''' <param name="qddeid">清单做法id</param>
	''' <returns>内墙装饰类型（1－内墙面，2－墙裙抹灰，3-内墙裙，4-复合木地板， 5-乳胶漆，6-壁纸，7-踢脚线，8-门窗套）</returns>
	Private Function GetIntWallDecoItem(ByVal qddeid As Integer) As Integer
		' Compares Structure against eight ClassDic values in turn; the first match sets the type
		' from 1 to 8. Any other value, or no row, yields 0, which the merge methods do not
		' handle, so those records are not kept.
		Dim dset As DataSet = Nothing
		Dim str As String = "select Structure from QingDeProperty where id = ?"

		g_db.SqlParameters.Clear()
		g_db.SqlParameters.Add(qddeid)
		g_db.QueryInterfacePara(str, dset)
		If dset.Tables(0).Rows.Count = 0 Then
			Return 0
		End If

		If CStr(dset.Tables(0).Rows(0)(0)) = ClassDic.NEIQIANG_MIAN Then
			Return 1
		ElseIf CStr(dset.Tables(0).Rows(0)(0)) = ClassDic.QIANGQUN_MIANCI Then
			Return 2
		ElseIf CStr(dset.Tables(0).Rows(0)(0)) = ClassDic.NEIQIANGQUN Then
			Return 3
		ElseIf CStr(dset.Tables(0).Rows(0)(0)) = ClassDic.FUHEMUDIBAN Then
			Return 4
		ElseIf CStr(dset.Tables(0).Rows(0)(0)) = ClassDic.RUJIAOQI Then
			'乳胶漆
			Return 5
		ElseIf CStr(dset.Tables(0).Rows(0)(0)) = ClassDic.BIZHI Then
			'壁纸
			Return 6
		ElseIf CStr(dset.Tables(0).Rows(0)(0)) = ClassDic.TIJIAOXIAN Then
			'踢脚线
			Return 7
		ElseIf CStr(dset.Tables(0).Rows(0)(0)) = ClassDic.MENCHUANG_TAO Then
			'门窗套
			Return 8
		Else
			Return 0
		End If



	End Function

	''' <summary>
	''' Returns 1 only when Structure equals ClassDic.ZHUMIAN_Decorate and 0 otherwise, including
	''' when no row exists.
	''' </summary>
	Private Function GetPoleDecoItem(ByVal qddeid As Integer) As Integer
		Dim dset As DataSet = Nothing
		Dim str As String = "select Structure from QingDeProperty where id = ?"

		g_db.SqlParameters.Clear()
		g_db.SqlParameters.Add(qddeid)
		g_db.QueryInterfacePara(str, dset)
		If dset.Tables(0).Rows.Count = 0 Then
			Return 0
		End If

		If CStr(dset.Tables(0).Rows(0)(0)) = ClassDic.ZHUMIAN_Decorate Then
			Return 1
		Else
			Return 0
		End If
	End Function

	''' <summary>
	''' Splits a formula of the shape (a-b)×rest: PoleLen gets a, wallLen gets b and Heigh gets rest
	''' as text. Example: (1.6-0.2)×3.3 gives 1.6, 0.2 and "3.3". The formula arrives ByVal, so
	''' ClearKZH changes only this local copy and the record keeps its text.
	''' </summary>
	Private Function ResolvePoleDeco(ByVal formula As String, ByRef PoleLen As Double, ByRef wallLen As Double, ByRef Heigh As String) As Boolean
		If formula Is Nothing Or formula = "" Then Return False

		'对算式进行预处理，清除空字符
		Call ClearKZH(formula)

		'没有“×”则表示格式不正确，退出
		If formula.Contains("×") = False Then Return False

		' The bracket before × must contain a '-' and a ')'; without them IndexOf returns -1 and
		' Substring throws.
		Dim w As String = formula.Substring(0, formula.IndexOf("×"c))
		Heigh = formula.Substring(formula.IndexOf("×"c) + 1, formula.Length - 1 - formula.IndexOf("×"c))
		PoleLen = CDbl(w.Substring(1, w.IndexOf("-"c) - 1))
		wallLen = CDbl(w.Substring(w.IndexOf("-"c) + 1, w.IndexOf(")"c) - w.IndexOf("-"c) - 1))
	End Function
	''' <summary>
	''' 处理算式
	''' </summary>
	''' <param name="formula">工程量计算式</param>
	''' <param name="PoleLen">柱子周长</param>
	''' <param name="wallLen">柱子所在墙的厚度</param>
	''' <param name="Heigh">柱子所在楼层高度</param>
	''' <param name="lbArea">零星项目面积</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function ResolvePoleDeco(ByVal formula As String, ByRef PoleLen As Double, ByRef wallLen As Double, ByRef Heigh As String, ByRef lbArea As String) As Boolean
		' Works like the four-argument overload, but splits the text after × at its first ')'.
		' Heigh keeps everything up to that ')', brackets included, and lbArea takes what follows
		' after skipping one more character. Example: (1.6-0.2)×(3.3)+0.5 gives 1.6, 0.2, "(3.3)"
		' and "0.5".
		If formula Is Nothing Or formula = "" Then Return False

		'对算式进行预处理，清除空字符
		Call ClearKZH(formula)

		'没有“×”则表示格式不正确，退出
		If formula.Contains("×") = False Then Return False

		Dim w As String = formula.Substring(0, formula.IndexOf("×"c))
		Dim lbTemp As String = formula.Substring(formula.IndexOf("×"c) + 1, formula.Length - 1 - formula.IndexOf("×"c))
		Heigh = lbTemp.Substring(0, lbTemp.IndexOf(")"c) + 1)
		' The +2 skips the ')' and the operator right after it.
		lbArea = lbTemp.Substring(lbTemp.IndexOf(")"c) + 2, lbTemp.Length - 1 - lbTemp.IndexOf(")"c) - 1)
		PoleLen = CDbl(w.Substring(1, w.IndexOf("-"c) - 1))
		wallLen = CDbl(w.Substring(w.IndexOf("-"c) + 1, w.IndexOf(")"c) - w.IndexOf("-"c) - 1))
	End Function


	''' <summary>
	''' Parses length×height formulas: the part before × gives walllen and PoleZ, and the part after
	''' it gives Height and WinArea. Example: (12.5+1.2)×3.0-4.5 gives walllen 12.5, PoleZ 1.2,
	''' Height 3.0 and WinArea 4.5. An empty or ×-less formula returns before any output is
	''' assigned.
	''' </summary>
	Private Function ResolveOutWallDeco(ByVal formula As String, ByRef Height As Double, ByRef walllen As Double, ByRef PoleZ As Double, ByRef WinArea As Double) As Boolean
		If formula Is Nothing Or formula = "" Then Return False

		'对算式进行预处理，清除空字符
		Call ClearKZH(formula)

		'没有“×”则表示格式不正确，退出
		If formula.Contains("×") = False Then Return False

		Dim w As String = formula.Substring(0, formula.IndexOf("×"c))
		Dim h As String = formula.Substring(formula.IndexOf("×"c) + 1, formula.Length - formula.IndexOf("×"c) - 1)

		' Three layouts of the length part are accepted: (L+P), (L) and a bare L. In the last two
		' PoleZ is 0.
		If w.Substring(0, 1) = "(" Then
			If w.Contains("+") Then
				' The ClassDic.ZHUO text is removed from the extra term before conversion, so a
				' term that carries it still parses as a number.
				walllen = CDbl(w.Substring(1, w.IndexOf("+"c) - 1))
				'绕柱
				PoleZ = CDbl(w.Substring(w.IndexOf("+"c) + 1, w.Length - w.IndexOf("+"c) - 2).Replace(ClassDic.ZHUO, ""))
			Else
				walllen = CDbl(w.Substring(1, w.Length - 2))
				PoleZ = 0
			End If
		Else
			walllen = CDbl(w)
			PoleZ = 0
		End If

		' A bracketed height (a+b) is added up, a height followed by -x yields the deduction x,
		' and a bare number has no deduction. Example: (2.8+0.6) gives Height 3.4 and WinArea 0.
		If h.Contains("(") Then
			'带窗井出
			Height = CDbl(h.Substring(1, h.IndexOf("+"c) - 1)) + CDbl(h.Substring(h.IndexOf("+"c) + 1, h.Length - h.IndexOf("+"c) - 2))
			WinArea = 0
		ElseIf h.Contains("-") Then
			Height = CDbl(h.Substring(0, h.IndexOf("-"c)))
			WinArea = CDbl(h.Substring(h.IndexOf("-"c) + 1, h.Length - h.IndexOf("-"c) - 1))
		Else
			Height = CDbl(h)
			WinArea = 0
		End If
	End Function

	'柱裙抹灰处理
	Private Function ResolveQQDeco(ByVal formula As String, ByRef Height As Double, ByRef walllen As Double, ByRef PoleZ As Double, ByRef WinArea As Double) As Boolean
		' Parses (L+P)×H followed by '-' terms. Example: (10+0.8)×1.2-(1.0-0.2)×0.9-(0.5-0.1)×2
		' gives walllen 10, PoleZ 0.8, Height 1.2 and WinArea 0.72+0.8 = 1.52. The formula must
		' contain a '-' after its first ')', or the function returns before assigning anything.
		If formula Is Nothing Or formula = "" Then Return False

		'对算式进行预处理，清除空字符
		Call ClearKZH(formula)

		'没有减号，则表示格式不正确，退出
		If formula.Substring(formula.IndexOf(")"c)).Contains("-") = False Then Return False

		' w runs up to the first '-' after the first ')'. Replace removes every copy of w from the
		' formula, and then the leading '-' is dropped from what remains.
		Dim w As String = formula.Substring(0, formula.IndexOf("-"c, formula.IndexOf(")"c)))
		Dim f As String = formula.Replace(w, "")
		f = f.Substring(1, f.Length - 1)

		' When w has no '+', Height, walllen and PoleZ keep whatever values the caller passed in.
		If w.Contains("+") Then
			walllen = CDbl(w.Substring(1, w.IndexOf("+"c) - 1))

			'绕柱
			PoleZ = CDbl(w.Substring(w.IndexOf("+"c) + 1, w.IndexOf(")"c) - w.IndexOf("+"c) - 1).Replace(ClassDic.ZHUO, ""))

			'抹灰高度
			Height = CDbl(w.Substring(w.IndexOf("×"c) + 1, w.Length - w.IndexOf("×"c) - 1))
		End If

		'抹灰面积
		WinArea = 0

		' Each pass takes one term off the front of f until f is empty. Example: with f = 0.3 the
		' single term adds 0.3 to WinArea.
		Do While f.Length > 0
			Dim s As String

			' Fewer than two ')' left means this is the last term, so it is taken whole. Otherwise
			' the term ends at the first '-' after the character following its first ')'.
			If f.Split(")"c).Length < 3 Then '最后一项单独出来直接+
				s = f
				f = f.Replace(s, "")
			Else
				s = f.Substring(0, f.IndexOf("-"c, f.IndexOf(")"c) + 1))
				f = f.Substring(s.Length + 1)
			End If

			' A term without '-' is a plain area. A term with '-' has the shape (a-b)×c and adds
			' (a-b)*c.
			If s.Contains("-") = False Then
				WinArea = WinArea + CDbl(s)
			Else
				Dim temp1 As Double = CDbl(s.Substring(1, s.IndexOf("-"c) - 1))
				Dim temp2 As Double = CDbl(s.Substring(s.IndexOf("-"c) + 1, s.IndexOf(")"c) - s.IndexOf("-"c) - 1))
				Dim temp3 As Double = CDbl(s.Substring(s.IndexOf("×"c) + 1, s.Length - s.IndexOf("×"c) - 1))
				WinArea = WinArea + (temp1 - temp2) * temp3
			End If
		Loop
	End Function

	''' <summary>
	''' Unlike the other parsers, this one zeroes all four outputs first, so callers never see
	''' leftover values from an earlier call. Example: (8+0.4)×0.12-0.9×0.12-0.3 gives walllen 8,
	''' PoleZ 0.4, Height 0.12 and WinArea 0.108+0.3 = 0.408.
	''' </summary>
	Private Function ResolveTJXDeco(ByVal formula As String, ByRef Height As Double, ByRef walllen As Double, ByRef PoleZ As Double, ByRef WinArea As Double) As Boolean
		If formula Is Nothing Or formula = "" Then Return False

		WinArea = 0
		PoleZ = 0
		Height = 0
		walllen = 0
		'对算式进行预处理，清除空字符
		Call ClearKZH(formula)

		Dim temp As String = formula.Substring(formula.IndexOf(")"c))
		Dim w As String = ""

		' With no '-' after the first ')', the formula is just (L+P)×H and parsing stops there
		' with no deductions.
		If temp.Contains("-") = False Then
			w = formula
			walllen = CDbl(w.Substring(1, w.IndexOf("+"c) - 1))
			PoleZ = CDbl(w.Substring(w.IndexOf("+"c) + 1, w.IndexOf(")"c) - w.IndexOf("+"c) - 1).Replace(ClassDic.ZHUO, ""))
			Height = CDbl(w.Substring(w.IndexOf("×"c) + 1, w.Length - w.IndexOf("×"c) - 1))
			Return True
		End If

		w = formula.Substring(0, formula.IndexOf("-"c, formula.IndexOf(")"c)))
		Dim f As String = formula.Replace(w, "")
		f = f.Substring(1, f.Length - 1)

		'内墙裙
		If w.Contains("+") Then
			walllen = CDbl(w.Substring(1, w.IndexOf("+"c) - 1))
			PoleZ = CDbl(w.Substring(w.IndexOf("+"c) + 1, w.IndexOf(")"c) - w.IndexOf("+"c) - 1).Replace(ClassDic.ZHUO, ""))
			Height = CDbl(w.Substring(w.IndexOf("×"c) + 1, w.Length - w.IndexOf("×"c) - 1))
		End If

		'抹灰面积
		Do While f.Length > 0
			Dim s As String

			' Each term ends at the next '-'. A term a×b adds its product and a bare number adds
			' itself; anything else fails IsNumeric and is skipped.
			If f.Contains("-") Then
				s = f.Substring(0, f.IndexOf("-"c))
				f = f.Substring(s.Length + 1)
			Else '最后一项单独出来直接+
				s = f
				f = f.Replace(s, "")
			End If

			If s.Contains("×") Then
				Dim temp1 As Double = CDbl(s.Substring(0, s.IndexOf("×"c)))
				Dim temp2 As Double = CDbl(s.Substring(s.IndexOf("×"c) + 1, s.Length - s.IndexOf("×"c) - 1))
				WinArea = WinArea + temp1 * temp2
			ElseIf IsNumeric(s) Then
				WinArea = WinArea + CDbl(s)
			End If
		Loop
	End Function


	''' <summary>
	''' 内墙面长度-天正翻样方式
	''' </summary>
	''' <param name="formula">拟处理的工程量计算字符串</param>
	''' <param name="Height">高度</param>
	''' <param name="walllen">长度</param>
	''' <param name="PoleZ">绕柱</param>
	''' <param name="BoardPly">板厚（包含内墙装饰中板厚）</param>
	''' <param name="WinArea">门窗扣除</param>
	''' <param name="WallSki">门上墙裙</param>
	''' <param name="DoorCParam">门框工程量参数</param>
	''' <returns></returns>
	Private Function ResolveIntWallDeco1(ByVal formula As String, ByRef Height As Double, ByRef walllen As Double, _
	  ByRef PoleZ As Double, ByRef BoardPly As Double, ByRef WinArea As Double, ByRef WallSki As Double, _
	  ByRef DoorCParam As Collection) As Boolean
		' Resetting DoorCParam first means the caller's collection is replaced, never appended to,
		' and stays Nothing when the formula has no door pairs.
		DoorCParam = Nothing

		If formula Is Nothing Or formula = "" Then Return False

		'对算式进行预处理，清除空字符
		Call ClearKZH(formula)

		'没有“×”则表示格式不正确，退出
		If formula.Contains("×") = False Then Return False

		' The formula is split into s1, up to the first '+' after ×, and s2, the door pairs that
		' follow. Example: (10+1)×(3-0.1)-2-0.5+0.9×0.2 gives walllen 10, PoleZ 1, Height 3,
		' BoardPly 0.1, WinArea 2, WallSki 0.5 and DoorCParam 0.9, 0.2.
		Dim s1 As String = ""

		If formula.IndexOf("+"c, formula.IndexOf("×"c)) = -1 Then
			s1 = formula
		Else
			s1 = formula.Substring(0, formula.IndexOf("+"c, formula.IndexOf("×"c)))
		End If

		Dim s2 As String = formula.Replace(s1, "")
		If s2.Contains("+") Then
			s2 = s2.Substring(1, s2.Length - 1)
		End If

		Dim s21 As String = s1.Substring(0, s1.IndexOf("×"c))
		Dim s22 As String = s1.Substring(s1.IndexOf("×"c) + 1, s1.Length - s1.IndexOf("×"c) - 1)

		'处理内墙装饰“内墙面长度”
		If s21.Substring(0, 1) = "(" Then
			If s21.Contains("+") Then
				walllen = CDbl(s21.Substring(1, s21.IndexOf("+"c) - 1))
				PoleZ = CDbl(s21.Substring(s21.IndexOf("+"c) + 1, s21.Length - s21.IndexOf("+"c) - 2).Replace(ClassDic.ZHUO, ""))
			Else
				walllen = CDbl(s21.Substring(1, s21.Length - 2))
				PoleZ = 0
			End If
		Else
			walllen = CDbl(s21)
			PoleZ = 0
		End If

		'处理内墙装饰“内墙面高度”
		Dim s221 As String = s22.Substring(0, s22.IndexOf(")"c) + 1)

		' s221 is the height part up to its first ')'. With brackets it has the form (H-B), and
		' BoardPly takes B with the closing bracket cut off.
		If s221.Contains("(") Then
			Height = CDbl(s221.Substring(1, s221.IndexOf("-"c) - 1))
			BoardPly = CDbl(s221.Substring(s221.IndexOf("-"c) + 1, s221.Length - s221.IndexOf("-"c) - 2))
		ElseIf s22.Contains("-") Then
			Height = CDbl(s22.Substring(0, s22.IndexOf("-"c)))
			WinArea = CDbl(s22.Substring(s22.IndexOf("-"c) + 1, s22.Length - s22.IndexOf("-"c) - 1))
		Else
			Height = CDbl(s22)
			WinArea = 0
		End If

		' After the height part, the remaining text must hold two '-'-separated numbers. WinArea
		' and WallSki are always taken from them, whatever the branch above assigned.
		Dim temp As String = s22.Replace(s221, "")
		If temp.Substring(0, 1) = "-" Then
			temp = temp.Substring(1, temp.Length - 1)
		End If

		WinArea = CDbl(temp.Substring(0, temp.IndexOf("-"c)))
		WallSki = CDbl(temp.Substring(temp.IndexOf("-"c) + 1, temp.Length - temp.IndexOf("-"c) - 1))

		If s2 = "" Then
			Return True
		Else
			' Every '+'-separated piece must be a×b; each one adds two numbers, keeping DoorCParam
			' in flat pairs.
			Dim d As String() = s2.Split("+"c)
			If d Is Nothing Then Return True

			For i As Integer = 0 To d.Length - 1
				Dim str As String = d(i)
				Dim str1 As String = str.Substring(0, str.IndexOf("×"c))
				Dim str2 As String = str.Substring(str.IndexOf("×"c) + 1, str.Length - str.IndexOf("×"c) - 1)
				If DoorCParam Is Nothing Then DoorCParam = New Collection
				DoorCParam.Add(CDbl(str1))
				DoorCParam.Add(CDbl(str2))
			Next
		End If
	End Function

	''' <summary>
	''' 内墙面长度-天正翻样方式
	''' </summary>
	''' <returns></returns>
	Private Function ResolveIntWallDeco2(ByVal formula As String, ByRef Height As Double, ByRef walllen As Double, _
	  ByRef PoleZ As Double, ByRef WinArea As Double, ByRef WallSki As Double, ByRef DoorCParam As Collection) As Boolean

		'内墙装饰——墙面/计算式=内墙面净（（单-长-水平垂直中长+△长+ghi扣除窗井墙长）×库高-扣除窗井墙面积（已扣窗上墙面）
		'-2.4×1.65-3.18-0.56×1.35-0.192×0.485-0.1576-0.9×1.67-0.87×1.2-0.87×1.05-2.1×1.03/m2）
		DoorCParam = Nothing

		' Parses (L+P)×H-d1-…-dn-S with optional +a×b door pairs after the first '+' past ')'.
		' Every '-' term except the last is summed into WinArea, and the last term becomes
		' WallSki. An empty formula returns False with DoorCParam already reset.
		If formula Is Nothing Or formula = "" Then Return False

		'对算式进行预处理，清除空字符
		Call ClearKZH(formula)

		'没有（-）则表示格式不正确，退出
		If formula.Contains("-") = False Then Return False

		Dim s1 As String = ""
		Dim s3 As String = ""

		If formula.Substring(formula.IndexOf(")"c)).Contains("+") Then
			s1 = formula.Substring(0, formula.IndexOf("+"c, formula.IndexOf(")"c)))
			s3 = formula.Replace(s1, "")
			s3 = s3.Substring(1, s3.Length - 1)
		Else
			s1 = formula
			s3 = ""
		End If

		' The split point is the first '-' after the literal text (0.48 in s1. A formula without
		' that text makes IndexOf return -1, and the following search throws.
		Dim s21 As String = s1.Substring(0, s1.IndexOf("-"c, s1.IndexOf("(0.48")))
		Dim s22 As String = s1.Substring(s1.IndexOf("-"c, s1.IndexOf("(0.48")) + 1, s1.Length - s1.IndexOf("-"c, s1.IndexOf("(0.48")) - 1)

		'内墙面长度
		walllen = CDbl(s21.Substring(1, s21.IndexOf("+"c) - 1))
		PoleZ = CDbl(s21.Substring(s21.IndexOf("+"c) + 1, s21.IndexOf(")"c) - s21.IndexOf("+"c) - 1).Replace(ClassDic.ZHUO, ""))

		'内墙面高度
		Height = CDbl(s21.Substring(s21.IndexOf("×"c) + 1, s21.Length - s21.IndexOf("×"c) - 1))

		'内墙挖除窗井 
		Dim o As String() = s22.Split("-"c)

		' One term after the split becomes WallSki with no deduction. Example: 1.2-0.3-0.5 gives
		' WinArea 1.5 and WallSki 0.5.
		If o Is Nothing Then Return False
		If o.Length = 1 Then
			WinArea = 0
			WallSki = CDbl(o(0))
		Else
			WinArea = 0
			For i As Integer = 0 To o.Length - 2
				' Pieces that are not plain numbers, such as products written with ×, are left out
				' of WinArea.
				If IsNumeric(o(i)) Then
					WinArea = WinArea + CDbl(o(i))
				End If
			Next
			WallSki = CDbl(o(o.Length - 1))
		End If

		'处理门框工程量参数
		If s3 Is Nothing Or s3 = "" Then
			Return True
		Else
			Dim d As String() = s3.Split("+"c)
			If d Is Nothing Then Return True

			For i As Integer = 0 To d.Length - 1
				Dim str As String = d(i)
				Dim str1 As String = str.Substring(0, str.IndexOf("×"c))
				Dim str2 As String = str.Substring(str.IndexOf("×"c) + 1, str.Length - str.IndexOf("×"c) - 1)
				If DoorCParam Is Nothing Then DoorCParam = New Collection
				DoorCParam.Add(CDbl(str1))
				DoorCParam.Add(CDbl(str2))
			Next
		End If
	End Function
	''' <summary>
	''' 内墙面裙长度
	''' </summary>
	''' <param name="formula"></param>
	''' <param name="len">构件长度</param>
	''' <param name="PoleZ">绕柱周长</param>
	''' <param name="WinWidth">窗口宽</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function ResolveIntWallDeco4(ByVal formula As String, ByRef len As Double, ByRef PoleZ As Double, ByRef WinWidth As Double) As Boolean
		' Parses L+P-W, where a second term written with a leading minus, as in 2+-0.4-0, comes
		' back as a negative PoleZ. Example: 3+0.5-0.9 gives len 3, PoleZ 0.5 and WinWidth 0.9.
		If formula Is Nothing Or formula = "" Then Return False
		'对算式进行预处理，清除空字符
		Call ClearKZH(formula)
		' Splitting at the first '+' means L itself cannot contain '+', and the rest must contain
		' a '-'.
		Dim s1 As String = formula.Substring(0, formula.IndexOf("+"c))
		Dim s2 As String = formula.Substring(formula.IndexOf("+"c) + 1, formula.Length - formula.IndexOf("+"c) - 1)
		len = CDbl(s1)
		If s2.Substring(0, 1) = "-" Then
			s2 = s2.Substring(1, s2.Length - 1)
			PoleZ = CDbl(s2.Substring(0, s2.IndexOf("-"c)))
			PoleZ = PoleZ * (-1)
			WinWidth = CDbl(s2.Substring(s2.IndexOf("-"c) + 1, s2.Length - s2.IndexOf("-"c) - 1))
		Else
			PoleZ = CDbl(s2.Substring(0, s2.IndexOf("-"c)))
			WinWidth = CDbl(s2.Substring(s2.IndexOf("-"c) + 1, s2.Length - s2.IndexOf("-"c) - 1))
		End If
	End Function
	''' <summary>
	''' 内墙面裙长度
	''' </summary>
	''' <param name="formula"></param>
	''' <param name="len">构件长度</param>
	''' <param name="PoleZ">绕柱周长</param>
	''' <param name="WinWidth">窗口宽</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function ResolveIntWallDeco5(ByVal formula As String, ByRef len As Double, ByRef PoleZ As Double, ByRef WinWidth As Double, ByRef jxHeight As Double) As Boolean
		' Parses (a+b-c)×d into len a, PoleZ b, WinWidth c and jxHeight d, with b negative for
		' (a+-b-c)×d. Example: (2.8+0.3-0.1)×4 gives 2.8, 0.3, 0.1 and 4.
		If formula Is Nothing Or formula = "" Then Return False
		'对算式进行预处理，清除空字符
		Call ClearKZH(formula)
		Dim str As String = formula.Substring(0, formula.IndexOf("×"c))
		Dim s1 As String = formula.Substring(formula.IndexOf("×"c) + 1, formula.Length - formula.IndexOf("×"c) - 1)
		jxHeight = CDbl(s1)
		len = CDbl(str.Substring(1, str.IndexOf("+"c) - 1))
		s1 = str.Substring(str.IndexOf("+"c) + 1, str.IndexOf(")"c) - 1 - str.IndexOf("+"c))

		If s1.Substring(0, 1) = "-" Then
			s1 = s1.Substring(1, s1.Length - 1)
			PoleZ = CDbl(s1.Substring(0, s1.IndexOf("-"c)))
			PoleZ = PoleZ * (-1)
			WinWidth = CDbl(s1.Substring(s1.IndexOf("-"c) + 1, s1.Length - s1.IndexOf("-"c) - 1))
		Else
			PoleZ = CDbl(s1.Substring(0, s1.IndexOf("-"c)))
			WinWidth = CDbl(s1.Substring(s1.IndexOf("-"c) + 1, s1.Length - s1.IndexOf("-"c) - 1))
		End If
	End Function


	''' <summary>
	''' 内墙面长度（墙裙抹灰）
	''' </summary>
	''' <param name="formula"></param>
	''' <param name="Height">构件高度</param>
	''' <param name="walllen">构件长度</param>
	''' <param name="PoleZ">绕柱周长</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function ResolveIntWallDeco6(ByVal formula As String, ByRef Height As Double, ByRef walllen As Double, ByRef PoleZ As Double, ByRef BoardPly As Double, ByRef WinArea As Double, ByRef WallSki As Double) As Boolean
		' Uses the same layout as the main part of ResolveIntWallDeco1, (L+P)×(H-B)-W-S, but
		' without door pairs; BoardPly receives B. Example: (15+1)×(3-0.1)-3-0.5 gives 15, 1, 3,
		' 0.1, 3 and 0.5.
		If formula Is Nothing Or formula = "" Then Return False
		'对算式进行预处理，清除空字符
		Call ClearKZH(formula)
		'没有“×”则表示格式不正确，退出
		If formula.Contains("×") = False Then Return False
		Dim s1 As String = formula.Substring(0, formula.IndexOf("×"c))
		Dim s21 As String = formula.Substring(formula.IndexOf("×"c) + 1, formula.Length - formula.IndexOf("×"c) - 1)
		If s1.Substring(0, 1) = "(" Then
			If s1.Contains("+") Then
				walllen = CDbl(s1.Substring(1, s1.IndexOf("+"c) - 1))
				PoleZ = CDbl(s1.Substring(s1.IndexOf("+"c) + 1, s1.Length - s1.IndexOf("+"c) - 2).Replace(ClassDic.ZHUO, ""))
			Else
				walllen = CDbl(s1.Substring(1, s1.Length - 2))
				PoleZ = 0
			End If
		Else
			walllen = CDbl(s1)
			PoleZ = 0
		End If
		' The height part runs up to the first ')' after ×. The two numbers after it must be
		' separated by '-', and they always overwrite WinArea and WallSki.
		Dim s22 As String = s21.Substring(0, s21.IndexOf(")"c) + 1)  '内墙高度
		If s22.Contains("(") Then
			Height = CDbl(s22.Substring(1, s22.IndexOf("-"c) - 1))
			BoardPly = CDbl(s22.Substring(s22.IndexOf("-"c) + 1, s22.Length - s22.IndexOf("-"c) - 2))
		ElseIf s21.Contains("-") Then
			Height = CDbl(s21.Substring(0, s21.IndexOf("-"c)))
			WinArea = CDbl(s21.Substring(s21.IndexOf("-"c) + 1, s21.Length - s21.IndexOf("-"c) - 1))
		Else
			Height = CDbl(s21)
			WinArea = 0
		End If
		Dim temp As String = s21.Replace(s22, "")
		If temp.Substring(0, 1) = "-" Then
			temp = temp.Substring(1, temp.Length - 1)
		End If
		WinArea = CDbl(temp.Substring(0, temp.IndexOf("-"c)))
		WallSki = CDbl(temp.Substring(temp.IndexOf("-"c) + 1, temp.Length - temp.IndexOf("-"c) - 1))
	End Function
	''' <summary>
	''' 内墙面长度-天正翻样方式
	''' </summary>
	''' <param name="formula"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function ResolveIntWallDeco7(ByVal formula As String, ByRef DoorCParam As Collection) As Boolean
		' Splits a '+'-joined list of a×b terms into flat number pairs, appending them to
		' DoorCParam as passed in rather than replacing it. A formula with no '+' returns False
		' and adds nothing, even when it is a single a×b term.
		If formula Is Nothing Or formula = "" Then Return False
		'对算式进行预处理，清除空字符
		Call ClearKZH(formula)
		If formula.Contains("+") = False Then Return False
		Dim d As String() = formula.Split("+"c)
		If d Is Nothing Then Return True
		For i As Integer = 0 To d.Length - 1
			Dim str As String = d(i)
			Dim str1 As String = str.Substring(0, str.IndexOf("×"c))
			Dim str2 As String = str.Substring(str.IndexOf("×"c) + 1, str.Length - str.IndexOf("×"c) - 1)
			If DoorCParam Is Nothing Then DoorCParam = New Collection
			DoorCParam.Add(CDbl(str1))
			DoorCParam.Add(CDbl(str2))
		Next
	End Function

	''' <summary>
	''' 内墙面长度分析
	''' </summary>
	''' <param name="formula">拟处理的工程量计算公式</param>
	''' <param name="Height">构件高度</param>
	''' <param name="walllen">构件长度</param>
	''' <param name="PoleZ">构件绕柱</param>
	''' <param name="BoardPly">板厚</param>
	''' <param name="WinArea">门口宽度</param>
	''' <param name="WallSki">门上墙裙</param>
	''' <param name="girderArea">梁头面积</param>
	''' <param name="DoorCParam">门框工程量参数</param>
	''' <returns></returns>
	''' <remarks>
	''' 1.修改方式：修改《内墙面长度-贺》处理方式，选择面层在内墙面装饰中专业一致，则选择计算
	'''											否则，两者之间做难点，以难点较高处为处理界限；若限定高度，则处理以下工程量部分：
	'''												上墙裙：门、离柜均做处理
	'''												窗上墙面：壁橱不作处理（既然是装饰工程量项，则以装饰特征为主）
	''' 2.将原来的长度-贺与长度-天正翻样合并为一个方法
	''' </remarks>
	Private Function ResolveIntWallDeco8(ByVal formula As String, ByRef Height As Double, ByRef walllen As Double, _
	ByRef PoleZ As Double, ByRef BoardPly As Double, ByRef WinArea As Double, ByRef WallSki As Double, ByRef girderArea As Double, ByRef DoorCParam As Collection) As Boolean
		' Uses the same layout as ResolveIntWallDeco1, except that the first '+' term after the
		' wall part is a plain girderArea and only the terms after it are door pairs. Example:
		' (10+1)×(3-0.1)-2-0.5+0.6+0.9×0.2 gives girderArea 0.6 and DoorCParam 0.9, 0.2.
		DoorCParam = Nothing

		If formula Is Nothing Or formula = "" Then Return False

		'对算式进行预处理，清除空字符
		Call ClearKZH(formula)

		'没有“×”则表示格式不正确，退出
		If formula.Contains("×") = False Then Return False

		Dim s1 As String = ""
		If formula.IndexOf("+"c, formula.IndexOf("×"c)) = -1 Then
			s1 = formula
		Else
			s1 = formula.Substring(0, formula.IndexOf("+"c, formula.IndexOf("×"c)))
		End If

		Dim s2 As String = formula.Replace(s1, "")
		If s2.Contains("+") Then
			s2 = s2.Substring(1, s2.Length - 1)
		End If

		Dim s21 As String = s1.Substring(0, s1.IndexOf("×"c))
		Dim s22 As String = s1.Substring(s1.IndexOf("×"c) + 1, s1.Length - s1.IndexOf("×"c) - 1)

		'处理内墙装饰"内墙面长度"
		If s21.Substring(0, 1) = "(" Then
			If s21.Contains("+") Then
				walllen = CDbl(s21.Substring(1, s21.IndexOf("+"c) - 1))
				PoleZ = CDbl(s21.Substring(s21.IndexOf("+"c) + 1, s21.Length - s21.IndexOf("+"c) - 2).Replace(ClassDic.ZHUO, ""))
			Else
				walllen = CDbl(s21.Substring(1, s21.Length - 2))
				PoleZ = 0
			End If
		Else
			walllen = CDbl(s21)
			PoleZ = 0
		End If

		'处理内墙装饰"内墙面高度"
		Dim s221 As String = s22.Substring(0, s22.IndexOf(")"c) + 1)

		If s221.Contains("(") Then
			Height = CDbl(s221.Substring(1, s221.IndexOf("-"c) - 1))
			BoardPly = CDbl(s221.Substring(s221.IndexOf("-"c) + 1, s221.Length - s221.IndexOf("-"c) - 2))
		ElseIf s22.Contains("-") Then
			Height = CDbl(s22.Substring(0, s22.IndexOf("-"c)))
			WinArea = CDbl(s22.Substring(s22.IndexOf("-"c) + 1, s22.Length - s22.IndexOf("-"c) - 1))
		Else
			Height = CDbl(s22)
			WinArea = 0
		End If

		Dim temp As String = s22.Replace(s221, "")
		If temp.Substring(0, 1) = "-" Then
			temp = temp.Substring(1, temp.Length - 1)
		End If

		WinArea = CDbl(temp.Substring(0, temp.IndexOf("-"c)))
		WallSki = CDbl(temp.Substring(temp.IndexOf("-"c) + 1, temp.Length - temp.IndexOf("-"c) - 1))

		If s2 = "" Then
			Return True
		Else
			' girderArea is assigned only when s2 is not empty; without a '+' term it keeps the
			' caller's value. A single '+' term ends the parse with no pairs.
			If s2.Contains("+") Then
				girderArea = CDbl(s2.Substring(0, s2.IndexOf("+"c)))
				s2 = s2.Substring(s2.IndexOf("+"c) + 1)
			Else
				girderArea = CDbl(s2)
				Return True
			End If

			Dim d As String() = s2.Split("+"c)
			If d Is Nothing Then Return True

			For i As Integer = 0 To d.Length - 1
				Dim str As String = d(i)
				Dim str1 As String = str.Substring(0, str.IndexOf("×"c))
				Dim str2 As String = str.Substring(str.IndexOf("×"c) + 1, str.Length - str.IndexOf("×"c) - 1)
				If DoorCParam Is Nothing Then DoorCParam = New Collection
				DoorCParam.Add(CDbl(str1))
				DoorCParam.Add(CDbl(str2))
			Next
		End If
	End Function

	''' <summary>
	''' 清除空字符（横向连接符  已启用，竖向连接符不包含，用于生成LIstView分隔符，用于记录分隔处的构件ID）
	''' </summary>
	''' <param name="str"></param>
	Private Sub ClearKZH(ByRef str As String)
		' Rebuilds str without any character equal to Chr(39390). str is ByRef, so the caller's
		' variable, in every call here a parser's own ByVal copy, receives the result. Empty input
		' is returned unchanged.
		If str = "" Then Exit Sub
		Dim temp As String = ""
		Dim temp2 As String = ""
		For i As Integer = 0 To str.Length - 1
			temp2 = str.Substring(i, 1)
			If temp2 <> Chr(39390) Then
				temp = temp & temp2
			End If
		Next
		str = temp
	End Sub
	''' <summary>将subitem中的工程量项按照索引pfid分组</summary> 
	Private Sub GetPfidSameCPT(ByVal coll As Collection, ByRef recoll As Collection)
		' Groups by CStr(pfid) into a new recoll. An empty coll exits before recoll is touched, so
		' the caller's collection, a fresh empty one in every caller here, is kept. Example: pfid
		' 3, 3, 8 gives "3" with two records and "8" with one.
		If coll.Count = 0 Then Exit Sub

		recoll = New Collection
		Dim rec As CptLib.CountRecClass = Nothing
		For i = 1 To coll.Count
			rec = coll(i)
			If recoll.Contains(CStr(rec.pfid)) = False Then
				recoll.Add(New Collection, CStr(rec.pfid))
			End If
			CType(recoll.Item(CStr(rec.pfid)), Collection).Add(rec)
		Next
	End Sub

	Private Sub AppendRow(ByVal item As CountRecClass, ByRef UnionResult As Collection)
		' Creates the target when it is Nothing and, being ByRef, hands the new collection back;
		' every caller here passes one that already exists.
		If UnionResult Is Nothing Then UnionResult = New Collection
		UnionResult.Add(item)
	End Sub

	Private Sub DeleteIns_compute_result(ByVal cptclass As String, ByVal floorfrom As Integer, ByVal floorto As Integer)
		' Deletes the ins_compute_result rows for one class and one exact floor range, binding the
		' three ? placeholders in the order cpt_class, floorfrom, floorto.
		Dim str As String = "DELETE from ins_compute_result WHERE cpt_class = ? and floorfrom = ? and floorto = ?"

		g_db.SqlParameters.Clear()
		g_db.SqlParameters.Add(cptclass)
		g_db.SqlParameters.Add(floorfrom)
		g_db.SqlParameters.Add(floorto)
		g_db.ExecSQLPara(str, True)
	End Sub

	''' <summary>相同计算式合并（窗与柱）</summary>
	Public Sub UnionSameFormula(ByVal thecad As CadCore, ByVal thedb As SqlDB.DbClass, ByVal strfloor As String, ByVal resultCol As Collection, ByVal ZDYResultCol As Collection, ByVal ZDYQDResultCol As Collection, ByVal classNames As ArrayList)
		' Sets up the fields like UnionSameCpt, but runs no zero clearing and writes no log.
		' calcEnterpriseResult is not assigned here and keeps whatever an earlier call stored.
		g_db = thedb
		calcResult = resultCol
		calcZDYResult = ZDYResultCol
		calcZDYQDResult = ZDYQDResultCol

		Dim startlayer As Integer = PaperClass.Getlayerfrom(strfloor)
		Dim endlayer As Integer = PaperClass.Getlayerto(strfloor)

		' The classNames list alone picks the window and pole merges; with Nothing or an empty
		' list only the fields are set.
		If classNames IsNot Nothing AndAlso classNames.Count > 0 Then
			If classNames.Contains(ClassDic.JIAOJIZHUANG_WINDOW) Then
				CalcWinSame(ClassDic.JIAOJIZHUANG_WINDOW, strfloor)
			End If
			If classNames.Contains(ClassDic.QT_JIANZHUFUJIAN) Then
				CalcWinSame(ClassDic.QT_JIANZHUFUJIAN, strfloor)
			End If
			If classNames.Contains(ClassDic.ZAO_QIJIAOQIZHUANG_WINDOW) Then
				CalcWinSame(ClassDic.ZAO_QIJIAOQIZHUANG_WINDOW, strfloor)
			End If
			If classNames.Contains(ClassDic.ZHUTIZHU_POLE) Then
				CalcPoleSame(ClassDic.ZHUTIZHU_POLE, strfloor)
			End If
			If classNames.Contains(ClassDic.ZHUANG_POLE) Then
				CalcPoleSame(ClassDic.ZHUANG_POLE, strfloor)
			End If
			If classNames.Contains(ClassDic.HUNNINTU_ZHU) Then
				CalcPoleSame(ClassDic.HUNNINTU_ZHU, strfloor)
			End If
		End If
	End Sub

End Class
