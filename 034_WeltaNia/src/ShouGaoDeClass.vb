' Turns sorted quantity records into an XML calculation sheet. AddNodes orders and regroups the
' records into one flat list. It then walks that list with a current/next pair. Each fb_name gets
' its own "file"/CALCJSX element. Each qd_no/remark/value combination gets an ITEM. Each run of
' records on the same starting floor gets a KITEM inside that ITEM's KONG. AddLayerData writes the
' per-component detail under a run. ChuLiStr and AddTextKH normalise each formula so that text
' terms sit in square brackets, and GetTwoLenString pads formula and position strings to equal
' display width.
Imports DevExpress.XtraEditors
Imports ReportCommonLib
Imports RevitLib
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml
Partial Public Class ShouGaoDeClass
	Inherits XmlOutBaseClass
	''' <summary>
	''' Suffix that AddLayerData appends after a floor multiplier, as in "×4[层]".
	''' </summary>
	Private ceng As String = "[层]"
	''' <summary>
	''' Returns the next group starting at sIndex and advances sIndex past it, so repeated calls
	''' walk the whole list. For "定额" or "措施" records the group is the consecutive run sharing qd_no
	''' and TQD, and sIndex stops on the first record that differs. Any other pro takes every
	''' remaining record, and sIndex ends at list.Count. Returns False once sIndex is past the last
	''' index, which ends the caller's loop.
	''' </summary>
	Private Function GetFZ(ByVal list As ArrayList, ByRef sIndex As Integer, ByRef relist As ArrayList) As Boolean
		relist = Nothing
		If (list Is Nothing) Then
			Return False
		End If
		If list.Count - 1 < sIndex Then Return False

		Dim dr As DataResluts = CType(list(sIndex), DataResluts)
		relist = New ArrayList
		If dr.pro = "定额" OrElse dr.pro = "措施" Then
			For sIndex = sIndex To list.Count - 1
				Dim sintr As DataResluts = CType(list(sIndex), DataResluts)
				If sintr.qd_no = dr.qd_no AndAlso sintr.TQD = dr.TQD Then '类型一样 工程量不一样 不同清单 勾选
					relist.Add(list(sIndex))
				Else
					Exit For
				End If
			Next
		Else
			For sIndex = sIndex To list.Count - 1
				Dim sintr As DataResluts = CType(list(sIndex), DataResluts)
				relist.Add(list(sIndex))
			Next
		End If
		Return True
	End Function
	''' <summary>
	''' Re-sorts a group with LocalCompareDe only when its first record's countitem contains "体积".
	''' Other groups keep the order they had after the outer sort.
	''' </summary>
	Private Sub OrderArraylist(ByRef list As ArrayList)
		If list.Count = 0 Then Return
		Dim dr As DataResluts = CType(list(0), DataResluts)
		If dr.countitem.Contains("体积") Then
			list.Sort(New LocalCompareDe())
		End If

	End Sub

	''' <summary>
	''' 这个方法主要是将计算式中的层转为数字层 第一个不加层
	''' </summary>
	Public Overrides Sub AddNodes(ByVal grouplist As ArrayList, ByVal classtype As String, ByRef xmlelem As System.Xml.XmlElement, ByVal isbmcp As Boolean, ByVal isdwhs As Boolean)
		'根据构件求工程量不相同,但是计算式子相同时,将其计算式子合成一行入账
		Dim xmldocument As System.Xml.XmlDocument = xmlelem.OwnerDocument
		If grouplist Is Nothing Then Return
		If grouplist.Count = 0 Then Return
		'对分组重新排序结果优先级 按照 qdno,fb_name,floorfrom,floorto,fb_name from,fb_name to
		Dim cls As New XmlCsJJReverserClass
		grouplist.Sort(cls)
		' Rebuilds the list group by group so that volume groups can take their own ordering while
		' group boundaries stay in place. The result, totList, is what the rest of the method
		' indexes.
		Dim sIndex As Integer = 0
		Dim totList As New ArrayList
		Dim retlist As ArrayList = Nothing
		While GetFZ(grouplist, sIndex, retlist)
			If retlist Is Nothing OrElse retlist.Count = 0 Then Continue While
			OrderArraylist(retlist)
			For i As Integer = 0 To retlist.Count - 1
				totList.Add(retlist(i))
			Next
		End While
		Dim fxele As XmlElement = xmldocument.CreateElement("", "ITEM", "")
		Dim kong As XmlElement = xmldocument.CreateElement("", "KONG", "")
		Dim Kitem As XmlElement = xmldocument.CreateElement("", "KITEM", "")


		Dim cur As DataResluts = CType(totList(0), DataResluts)
		Dim CalcJsXEle As XmlElement = xmldocument.CreateElement("", "file", "")
		CalcJsXEle.SetAttribute("name", "", classtype)
		xmlelem.AppendChild(CalcJsXEle)
		Dim duijirele As XmlElement = xmldocument.CreateElement("", "CALCJSX", "")
		CalcJsXEle.AppendChild(duijirele)

		' totcount is the running quantity of the open ITEM. JsxCount is the sum of the open floor
		' run, counted once per floor until the run is closed.
		Dim totcount As Double = cur.result, JsxCount As Double = cur.result
		Dim totgcl As String = ""
		Dim gclgs As String = ""
		Dim floornamestr As String
		' currgaoc holds the per-floor sum of the previous run in this ITEM. It starts at -1 so
		' that the first run compares against a sentinel.
		Dim currgaoc As Double = -1
		Dim qdvalue As Double = -1
		fxele = xmldocument.CreateElement("", "ITEM", "")
		Dim qdname As String = cur.qd_na
		PubJssClass.GetDeNameDemode(qdname, cur)
		' Add_xmlemel creates the dorletor attribute. The later Attributes("dorletor").InnerXml writes
		' depend on it existing.
		Add_xmlemel(fxele, cur.qd_no, qdname, cur.dw, 0, "", "")
		duijirele.AppendChild(fxele)
		kong = xmldocument.CreateElement("", "KONG", "")
		fxele.AppendChild(kong)
		' With a single record the loop below never runs, so the only run is closed here. The
		' ITEM's dorletor gets the floor-multiplied JsxCount.
		If totList.Count = 1 Then
			If cur.floorfrom <> cur.floorto Then
				Dim floorsum As Integer
				' A floor of -100 at either end measures the span from the model's lowest level,
				' plus one. Example: floorto 3 and GetMinLay -1 give |3-(-1)|+1 = 5, so the value
				' is later counted 6 times.
				If cur.floorfrom = -100 Or cur.floorto = -100 Then
					floorsum = Math.Abs(cur.floorto - RevitFloorClass.GetMinLay(PubModule.m_doc)) + 1
				Else
					floorsum = Math.Abs(cur.floorto - cur.floorfrom)
				End If

				' Example: result 10 with floors 2 to 5 gives floorsum 3, totcount 10+30 = 40 and
				' JsxCount 10×4 = 40.
				totcount = totcount + JsxCount * floorsum
				gclgs = ""
				JsxCount = JsxCount * (floorsum + 1)
				floornamestr = GetFloorStr(cur.floorfrom) & "-" & GetFloorStr(cur.floorto) & "层"
			Else
				If cur.floorfrom = PubJssClass.SgFloornum Then
					floornamestr = PubJssClass.ShouG
				Else
					floornamestr = GetFloorStr(cur.floorfrom) & "层"
				End If
				gclgs = RoundClass.CTDbl(JsxCount)
			End If
			If totgcl = "" Then
				totgcl = RoundClass.CTDbl(JsxCount)
			Else
				totgcl = totgcl & "+" & RoundClass.CTDbl(JsxCount)
			End If
			fxele.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(JsxCount)
			Kitem = xmldocument.CreateElement("", "KITEM", "")
			Kitem.SetAttribute("bm", "", floornamestr)
			Kitem.SetAttribute("dorletor", "", "")
			Kitem.SetAttribute("jss", "", "")
			kong.AppendChild(Kitem)
			AddLayerData(0, 0, kong)
		End If
		Dim lastI As Integer = 0
		' Each step compares cur with nxt at three levels. A new fb_name opens a new file element.
		' A new qd_no/remark or a different value opens a new ITEM. A new floorfrom closes the
		' current floor run. Otherwise nxt is added to the open run.
		For i As Integer = 1 To totList.Count - 1
			Dim nxt As DataResluts = CType(totList(i), DataResluts)
			' Close the open run for cur, then start a new file/CALCJSX/ITEM for nxt.
			If Not (cur.fb_name = nxt.fb_name) Then '如果分部取的名称不一样了
				If cur.floorfrom <> cur.floorto Then
					Dim floorsum As Integer
					If cur.floorfrom = -100 Or cur.floorto = -100 Then
						floorsum = Math.Abs(cur.floorto - RevitFloorClass.GetMinLay(PubModule.m_doc)) + 1
					Else
						floorsum = Math.Abs(cur.floorto - cur.floorfrom)
					End If
					' JsxCount is already in totcount once, so adding it floorsum more times
					' counts the run floorsum+1 times. Example: run sum 10 over floors 2 to 5 adds
					' 30, for a total of 40.
					totcount = totcount + JsxCount * floorsum
					floornamestr = GetFloorStr(cur.floorfrom) & "-" & GetFloorStr(cur.floorto) & "层"
					gclgs = RoundClass.CTDbl(JsxCount) & "×" & floorsum + 1 & "层"
					' A run whose per-floor sum matches the previous run within 0.001 gets only a
					' "(同上楼层计算式子)" label, meaning same as the floor above, and no component
					' detail. Otherwise its records lastI to i-1 are written out through
					' AddLayerData.
					If Math.Abs(JsxCount - currgaoc) > 0.001 Then
						currgaoc = JsxCount
						JsxCount = JsxCount * (floorsum + 1)
						If totgcl = "" Then
							totgcl = RoundClass.CTDbl(JsxCount)
						Else
							totgcl = totgcl & "+" & RoundClass.CTDbl(JsxCount)
						End If
						Kitem = xmldocument.CreateElement("", "KITEM", "")
						Kitem.SetAttribute("bm", "", floornamestr)
						Kitem.SetAttribute("dorletor", "", "")
						Kitem.SetAttribute("jss", "", "")
						kong.AppendChild(Kitem)
						AddLayerData(lastI, i - 1, kong)
					Else
						JsxCount *= floorsum + 1
						If totgcl = "" Then
							totgcl = RoundClass.CTDbl(JsxCount)
						Else
							totgcl = totgcl & "+" & RoundClass.CTDbl(JsxCount)
						End If
						Kitem = xmldocument.CreateElement("", "KITEM", "")
						Kitem.SetAttribute("bm", "", floornamestr & "(同上楼层计算式子)")
						Kitem.SetAttribute("dorletor", "", "")
						Kitem.SetAttribute("jss", "", "")
						kong.AppendChild(Kitem)
					End If
				Else
					'拿计算式子 下标和 中间的分部数据更新
					If totgcl = "" Then
						totgcl = RoundClass.CTDbl(JsxCount)
					Else
						totgcl = totgcl & "+" & RoundClass.CTDbl(JsxCount)
					End If
					gclgs = RoundClass.CTDbl(JsxCount)
					' Runs on the floor equal to PubJssClass.SgFloornum are labelled
					' PubJssClass.ShouG. They are written in full without the repeat check, and
					' currgaoc is left unchanged.
					If cur.floorfrom = PubJssClass.SgFloornum Then
						floornamestr = PubJssClass.ShouG
						Kitem = xmldocument.CreateElement("", "KITEM", "")
						Kitem.SetAttribute("bm", "", floornamestr)
						Kitem.SetAttribute("dorletor", "", "")
						Kitem.SetAttribute("jss", "", "")
						kong.AppendChild(Kitem)
						AddLayerData(lastI, i - 1, kong)
					Else
						floornamestr = GetFloorStr(cur.floorfrom) & "层"
						If Math.Abs(JsxCount - currgaoc) > 0.001 Then
							currgaoc = JsxCount
							Kitem = xmldocument.CreateElement("", "KITEM", "")
							Kitem.SetAttribute("bm", "", floornamestr)
							Kitem.SetAttribute("dorletor", "", "")
							Kitem.SetAttribute("jss", "", "")
							kong.AppendChild(Kitem)
							AddLayerData(lastI, i - 1, kong)
						Else
							Kitem = xmldocument.CreateElement("", "KITEM", "")
							Kitem.SetAttribute("bm", "", floornamestr & "(同上楼层计算式子)")
							Kitem.SetAttribute("dorletor", "", "")
							Kitem.SetAttribute("jss", "", "")
							kong.AppendChild(Kitem)
						End If
					End If
				End If
				' Finalises the ITEM being closed before cur moves on. The records of the new
				' fb_name start at index i.
				fxele.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(totcount)
				lastI = i
				cur = nxt
				' Each fb_name gets a separate file element and CALCJSX container, all appended to
				' xmlelem under the same classtype name.
				CalcJsXEle = xmldocument.CreateElement("", "file", "")
				CalcJsXEle.SetAttribute("name", "", classtype)
				xmlelem.AppendChild(CalcJsXEle)
				duijirele = xmldocument.CreateElement("", "CALCJSX", "")
				CalcJsXEle.AppendChild(duijirele)
				fxele = xmldocument.CreateElement("", "ITEM", "")
				qdname = cur.qd_na
				PubJssClass.GetDeNameDemode(qdname, cur)
				Add_xmlemel(fxele, cur.qd_no, qdname, cur.dw, 0, "", "")
				duijirele.AppendChild(fxele)
				kong = xmldocument.CreateElement("", "KONG", "")
				fxele.AppendChild(kong)

				' Accumulators restart from nxt alone. currgaoc is reset so that the first run of
				' the new ITEM is not compared with the previous ITEM's runs.
				totcount = cur.result
				JsxCount = cur.result
				qdvalue = -1
				currgaoc = -1
				totgcl = ""
				gclgs = ""
			Else
				' Same fb_name, but the bill item differs (qd_no or remark) or the value differs.
				' The open run is closed and a new ITEM is added under the same CALCJSX.
				If Not (cur.qd_no = nxt.qd_no AndAlso cur.remark = nxt.remark) OrElse Not (cur.value = nxt.value) Then
					If cur.floorfrom <> cur.floorto Then

						Dim floorsum As Integer
						If cur.floorfrom = -100 Or cur.floorto = -100 Then
							floorsum = Math.Abs(cur.floorto - RevitFloorClass.GetMinLay(PubModule.m_doc)) + 1
						Else
							floorsum = Math.Abs(cur.floorto - cur.floorfrom)
						End If
						totcount = totcount + JsxCount * floorsum
						floornamestr = GetFloorStr(cur.floorfrom) & "-" & GetFloorStr(cur.floorto) & "层"
						gclgs = RoundClass.CTDbl(JsxCount) & "×" & floorsum + 1 & "层"
						If Math.Abs(JsxCount - currgaoc) > 0.001 Then
							currgaoc = JsxCount
							JsxCount = JsxCount * (floorsum + 1)
							If totgcl = "" Then
								totgcl = RoundClass.CTDbl(JsxCount)
							Else
								totgcl = totgcl & "+" & RoundClass.CTDbl(JsxCount)
							End If
							Kitem = xmldocument.CreateElement("", "KITEM", "")
							Kitem.SetAttribute("bm", "", floornamestr)
							Kitem.SetAttribute("dorletor", "", "")
							Kitem.SetAttribute("jss", "", "")
							kong.AppendChild(Kitem)
							AddLayerData(lastI, i - 1, kong)
						Else
							JsxCount *= floorsum + 1
							If totgcl = "" Then
								totgcl = RoundClass.CTDbl(JsxCount)
							Else
								totgcl = totgcl & "+" & RoundClass.CTDbl(JsxCount)
							End If
							Kitem = xmldocument.CreateElement("", "KITEM", "")
							Kitem.SetAttribute("bm", "", floornamestr & "(同上楼层计算式子)")
							Kitem.SetAttribute("dorletor", "", "")
							Kitem.SetAttribute("jss", "", "")
							kong.AppendChild(Kitem)
						End If
					Else
						'拿计算式子 下标和 中间的分部数据更新
						If totgcl = "" Then
							totgcl = RoundClass.CTDbl(JsxCount)
						Else
							totgcl = totgcl & "+" & RoundClass.CTDbl(JsxCount)
						End If
						gclgs = RoundClass.CTDbl(JsxCount)
						If cur.floorfrom = PubJssClass.SgFloornum Then
							floornamestr = PubJssClass.ShouG
							Kitem = xmldocument.CreateElement("", "KITEM", "")
							Kitem.SetAttribute("bm", "", floornamestr)
							Kitem.SetAttribute("dorletor", "", "")
							Kitem.SetAttribute("jss", "", "")
							kong.AppendChild(Kitem)
							AddLayerData(lastI, i - 1, kong)
						Else
							floornamestr = GetFloorStr(cur.floorfrom) & "层"
							If Math.Abs(JsxCount - currgaoc) > 0.001 Then
								currgaoc = JsxCount
								Kitem = xmldocument.CreateElement("", "KITEM", "")
								Kitem.SetAttribute("bm", "", floornamestr)
								Kitem.SetAttribute("dorletor", "", "")
								Kitem.SetAttribute("jss", "", "")
								kong.AppendChild(Kitem)
								AddLayerData(lastI, i - 1, kong)
							Else
								Kitem = xmldocument.CreateElement("", "KITEM", "")
								Kitem.SetAttribute("bm", "", floornamestr & "(同上楼层计算式子)")
								Kitem.SetAttribute("dorletor", "", "")
								Kitem.SetAttribute("jss", "", "")
								kong.AppendChild(Kitem)
							End If
						End If
					End If
					' The closed ITEM keeps its total. The new ITEM is appended to the existing
					' duijirele rather than to a new file element.
					fxele.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(totcount)
					lastI = i
					cur = nxt
					fxele = xmldocument.CreateElement("", "ITEM", "")
					qdname = cur.qd_na
					PubJssClass.GetDeNameDemode(qdname, cur)
					Add_xmlemel(fxele, cur.qd_no, qdname, cur.dw, 0, "", "")
					duijirele.AppendChild(fxele)
					kong = xmldocument.CreateElement("", "KONG", "")
					fxele.AppendChild(kong)
					totcount = cur.result
					JsxCount = cur.result
					currgaoc = -1
					totgcl = ""
					gclgs = ""
				Else
					' Same ITEM but a different start floor, so only the floor run is closed. The
					' ITEM stays open and keeps accumulating totcount.
					If cur.floorfrom <> nxt.floorfrom Then

						If cur.floorfrom <> cur.floorto Then
							Dim floorsum As Integer
							If cur.floorfrom = -100 Or cur.floorto = -100 Then
								floorsum = Math.Abs(cur.floorto - RevitFloorClass.GetMinLay(PubModule.m_doc)) + 1
							Else
								floorsum = Math.Abs(cur.floorto - cur.floorfrom)
							End If
							totcount = totcount + JsxCount * floorsum
							gclgs = RoundClass.CTDbl(JsxCount) & "×" & floorsum + 1 & "层"
							floornamestr = GetFloorStr(cur.floorfrom) & "-" & GetFloorStr(cur.floorto) & "层"
							If Math.Abs(JsxCount - currgaoc) > 0.001 Then
								currgaoc = JsxCount
								JsxCount = JsxCount * (floorsum + 1)
								If totgcl = "" Then
									totgcl = RoundClass.CTDbl(JsxCount)
								Else
									totgcl = totgcl & "+" & RoundClass.CTDbl(JsxCount)
								End If
								Kitem = xmldocument.CreateElement("", "KITEM", "")
								Kitem.SetAttribute("bm", "", floornamestr)
								Kitem.SetAttribute("dorletor", "", "")
								Kitem.SetAttribute("jss", "", "")
								kong.AppendChild(Kitem)
								AddLayerData(lastI, i - 1, kong)
							Else
								JsxCount *= floorsum + 1
								If totgcl = "" Then
									totgcl = RoundClass.CTDbl(JsxCount)
								Else
									totgcl = totgcl & "+" & RoundClass.CTDbl(JsxCount)
								End If
								Kitem = xmldocument.CreateElement("", "KITEM", "")
								Kitem.SetAttribute("bm", "", floornamestr & "(同上楼层计算式子)")
								Kitem.SetAttribute("dorletor", "", "")
								Kitem.SetAttribute("jss", "", "")
								kong.AppendChild(Kitem)
							End If
						Else
							'拿计算式子 下标和 中间的分部数据更新
							If totgcl = "" Then
								totgcl = RoundClass.CTDbl(JsxCount)
							Else
								totgcl = totgcl & "+" & RoundClass.CTDbl(JsxCount)
							End If
							gclgs = RoundClass.CTDbl(JsxCount)
							If cur.floorfrom = PubJssClass.SgFloornum Then
								floornamestr = PubJssClass.ShouG
								Kitem = xmldocument.CreateElement("", "KITEM", "")
								Kitem.SetAttribute("bm", "", floornamestr)
								Kitem.SetAttribute("dorletor", "", "")
								Kitem.SetAttribute("jss", "", "")
								kong.AppendChild(Kitem)
								AddLayerData(lastI, i - 1, kong)
							Else
								floornamestr = GetFloorStr(cur.floorfrom) & "层"
								If Math.Abs(JsxCount - currgaoc) > 0.001 Then
									currgaoc = JsxCount
									Kitem = xmldocument.CreateElement("", "KITEM", "")
									Kitem.SetAttribute("bm", "", floornamestr)
									Kitem.SetAttribute("dorletor", "", "")
									Kitem.SetAttribute("jss", "", "")
									kong.AppendChild(Kitem)
									AddLayerData(lastI, i - 1, kong)
								Else
									Kitem = xmldocument.CreateElement("", "KITEM", "")
									Kitem.SetAttribute("bm", "", floornamestr & "(同上楼层计算式子)")
									Kitem.SetAttribute("dorletor", "", "")
									Kitem.SetAttribute("jss", "", "")
									kong.AppendChild(Kitem)
								End If
							End If
						End If
						' The new run starts at i with nxt's result as its sum. totcount carries
						' on, and nxt's result is added to it once.
						cur = nxt
						lastI = i
						JsxCount = cur.result
						totcount += cur.result
					Else
						' Same ITEM and same start floor: nxt joins the open run. Both the run sum
						' and the ITEM total grow by its result.
						cur = nxt
						totcount += cur.result
						JsxCount += cur.result
					End If
				End If
			End If
			' On the last record the run now held in cur must also be closed. Its range ends at i
			' inclusive, unlike the i-1 used when a following record triggers the close.
			If i = totList.Count - 1 Then

				'拿计算式子 下标和 中间的分部数据更新
				If cur.floorfrom <> cur.floorto Then
					Dim floorsum As Integer
					If cur.floorfrom = -100 Or cur.floorto = -100 Then
						floorsum = Math.Abs(cur.floorto - RevitFloorClass.GetMinLay(PubModule.m_doc)) + 1
					Else
						floorsum = Math.Abs(cur.floorto - cur.floorfrom)
					End If
					totcount = totcount + JsxCount * floorsum
					floornamestr = GetFloorStr(cur.floorfrom) & "-" & GetFloorStr(cur.floorto) & "层"
					gclgs = RoundClass.CTDbl(JsxCount) & "×" & floorsum + 1 & "层"
					If Math.Abs(JsxCount - currgaoc) > 0.001 Then
						currgaoc = JsxCount
						JsxCount = JsxCount * (floorsum + 1)
						If totgcl = "" Then
							totgcl = RoundClass.CTDbl(JsxCount)
						Else
							totgcl = totgcl & "+" & RoundClass.CTDbl(JsxCount)
						End If
						Kitem = xmldocument.CreateElement("", "KITEM", "")
						Kitem.SetAttribute("bm", "", floornamestr)
						Kitem.SetAttribute("dorletor", "", "")
						Kitem.SetAttribute("jss", "", "")
						kong.AppendChild(Kitem)
						AddLayerData(lastI, i, kong)
					Else
						JsxCount *= floorsum + 1
						If totgcl = "" Then
							totgcl = RoundClass.CTDbl(JsxCount)
						Else
							totgcl = totgcl & "+" & RoundClass.CTDbl(JsxCount)
						End If
						Kitem = xmldocument.CreateElement("", "KITEM", "")
						Kitem.SetAttribute("bm", "", floornamestr & "(同上楼层计算式子)")
						Kitem.SetAttribute("dorletor", "", "")
						Kitem.SetAttribute("jss", "", "")
						kong.AppendChild(Kitem)
					End If
				Else
					'拿计算式子 下标和 中间的分部数据更新
					If totgcl = "" Then
						totgcl = RoundClass.CTDbl(JsxCount)
					Else
						totgcl = totgcl & "+" & RoundClass.CTDbl(JsxCount)
					End If
					gclgs = RoundClass.CTDbl(JsxCount)
					If cur.floorfrom = PubJssClass.SgFloornum Then
						floornamestr = PubJssClass.ShouG
						Kitem = xmldocument.CreateElement("", "KITEM", "")
						Kitem.SetAttribute("bm", "", floornamestr)
						' Only this path puts the run's quantity into the KITEM's own dorletor.
						' Every other floor KITEM leaves it empty.
						Kitem.SetAttribute("dorletor", "", RoundClass.CTDbl(JsxCount))
						Kitem.SetAttribute("jss", "", "")
						kong.AppendChild(Kitem)
						AddLayerData(lastI, i, kong)
					Else
						floornamestr = GetFloorStr(cur.floorfrom) & "层"
						If Math.Abs(JsxCount - currgaoc) > 0.001 Then
							currgaoc = JsxCount
							Kitem = xmldocument.CreateElement("", "KITEM", "")
							Kitem.SetAttribute("bm", "", floornamestr)
							Kitem.SetAttribute("dorletor", "", "")
							Kitem.SetAttribute("jss", "", "")
							kong.AppendChild(Kitem)
							AddLayerData(lastI, i, kong)
						Else
							Kitem = xmldocument.CreateElement("", "KITEM", "")
							Kitem.SetAttribute("bm", "", floornamestr & "(同上楼层计算式子)")
							Kitem.SetAttribute("dorletor", "", "")
							Kitem.SetAttribute("jss", "", "")
							kong.AppendChild(Kitem)
						End If
					End If
				End If
			End If
			' Rewritten on every step so that the last ITEM ends with its final total without a
			' separate close step.
			fxele.Attributes("dorletor").InnerXml = PubJssClass.CTDbl(totcount)
		Next
	End Sub

	''' <summary>
	''' Writes records begIdx to endIdx as flat siblings under xmlelem. A header KITEM per Gj_name
	''' carries the group sum in dorletor, and each record gets its own KITEM with position, dw,
	''' formula and result.
	''' </summary>
	Private Sub AddLayerData1(ByVal begIdx As Integer, ByVal endIdx As Integer, ByRef xmlelem As System.Xml.XmlElement)
		Dim xmldocument As System.Xml.XmlDocument = xmlelem.OwnerDocument
		Dim totjss As Double = 0
		Dim dr1 As DataResluts = CType(list(begIdx), DataResluts)
		Dim fxele As XmlElement = xmldocument.CreateElement("", "KITEM", "")
		fxele.SetAttribute("bm", "", dr1.Gj_name)
		xmlelem.AppendChild(fxele)

		Dim kitem As XmlElement = xmldocument.CreateElement("", "KITEM", "")
		kitem.SetAttribute("bm", "", dr1.position)
		kitem.SetAttribute("dw", "", dr1.dw)
		kitem.SetAttribute("jss", "", dr1.formula)
		kitem.SetAttribute("dorletor", "", RoundClass.CTDbl(dr1.result))
		xmlelem.AppendChild(kitem)
		totjss += dr1.result
		' When the Gj_name changes, the previous header gets its sum and a new header starts. The
		' record KITEM is written either way.
		For i As Integer = begIdx + 1 To endIdx
			Dim dr2 As DataResluts = CType(list(i), DataResluts)
			If Not (dr1.Gj_name = dr2.Gj_name) Then
				fxele.SetAttribute("dorletor", "", PubJssClass.CTDbl(totjss))
				fxele = xmldocument.CreateElement("", "KITEM", "")
				fxele.SetAttribute("bm", "", dr2.Gj_name)
				xmlelem.AppendChild(fxele)
				totjss = 0
			End If
			dr1 = dr2
			kitem = xmldocument.CreateElement("", "KITEM", "")
			kitem.SetAttribute("bm", "", dr1.position)
			kitem.SetAttribute("dw", "", dr1.dw)
			kitem.SetAttribute("jss", "", dr1.formula)
			kitem.SetAttribute("dorletor", "", RoundClass.CTDbl(dr1.result))
			xmlelem.AppendChild(kitem)
			totjss += dr1.result
		Next
		fxele.SetAttribute("dorletor", "", PubJssClass.CTDbl(totjss))
	End Sub

	''' <summary>
	''' Writes one KITEM per run of equal Gj_name among records begIdx to endIdx of list, both
	''' inclusive. Formulas are joined with "+" into jss, positions with spaces into sm, and results
	''' are summed into dorletor.
	''' </summary>
	Private Sub AddLayerData(ByVal begIdx As Integer, ByVal endIdx As Integer, ByRef xmlelem As System.Xml.XmlElement)
		Dim xmldocument As System.Xml.XmlDocument = xmlelem.OwnerDocument
		Dim totjss As Double = 0
		Dim dr1 As DataResluts = CType(list(begIdx), DataResluts)
		' isjia is the floor multiplier from GetFloors for the record's span. A value of 1 means
		' no wrapping.
		Dim isjia As Integer = GetFloors(dr1.floorfrom, dr1.floorto)
		Dim fxele As XmlElement = xmldocument.CreateElement("", "KITEM", "")
		fxele.SetAttribute("mc", "", dr1.Gj_name)
		xmlelem.AppendChild(fxele)
		totjss = PubJssClass.CTDbl(dr1.result)

		' The formula is normalised through the ByRef call before it is read into str.
		ChuLiStr(dr1.formula)
		Dim str As String = dr1.formula
		Dim ms As String = dr1.position
		If ms Is Nothing Then ms = ""

		For i As Integer = begIdx + 1 To endIdx
			Dim dr2 As DataResluts = CType(list(i), DataResluts)
			' A new component name closes the previous KITEM with its multiplied total, formula
			' and position text, then opens one for dr2.
			If Not (dr1.Gj_name = dr2.Gj_name) Then
				' A multiplier other than 1 wraps the formula. Example: "0.5×[梁长]+1" over 4 floors
				' becomes "(0.5×[梁长]+1)×4[层]", and dorletor is multiplied by 4.
				If Not (isjia = 1) Then
					totjss = isjia * totjss
					str = "(" + str + ")×" + CType(isjia, String) + ceng
				End If
				fxele.SetAttribute("dorletor", "", PubJssClass.CTDbl(totjss))
				fxele.SetAttribute("jss", "", str)
				fxele.SetAttribute("sm", "", ms)

				dr1 = dr2
				If Not (dr1.floorfrom = dr1.floorto) Then
					If dr1.floorfrom = -100 Or dr1.floorto = -100 Then
						isjia = Math.Abs(dr1.floorto - RevitFloorClass.GetMinLay(PubModule.m_doc)) + 1
					Else
						isjia = Math.Abs(dr1.floorto - dr1.floorfrom)
					End If
				Else
					isjia = 1
				End If
				isjia = GetFloors(dr1.floorfrom, dr1.floorto)
				fxele = xmldocument.CreateElement("", "KITEM", "")
				fxele.SetAttribute("mc", "", dr1.Gj_name)
				xmlelem.AppendChild(fxele)
				totjss = PubJssClass.CTDbl(dr1.result)
				ChuLiStr(dr1.formula)
				str = dr1.formula
				ms = dr1.position
				If ms Is Nothing Then ms = ""
			Else
				dr1 = dr2
				' Within one component the multiplier is taken from the latest record, so the last
				' record of the run decides the wrapping at close.
				isjia = GetFloors(dr1.floorfrom, dr1.floorto)
				ChuLiStr(dr1.formula)
				' Pads the accumulated formula and position to the same display width before
				' appending, so the two attributes line up term by term.
				GetTwoLenString(str, ms)
				str = str & "+" & dr1.formula
				ms = ms & " " & dr1.position
				totjss += PubJssClass.CTDbl(dr1.result)
			End If
		Next
		' Closes the last component, since the loop only closes a component when the name changes.
		If Not (isjia = 1) Then
			totjss = isjia * totjss
			str = "(" + str + ")×" + CType(isjia, String) + ceng
		End If
		fxele.SetAttribute("dorletor", "", PubJssClass.CTDbl(totjss))
		fxele.SetAttribute("jss", "", str)
		fxele.SetAttribute("sm", "", ms)

	End Sub

	''' <summary>
	''' Nothing or one-character input is returned unchanged. Everything else is rewritten and then
	''' passed through AddTextKH.
	''' </summary>
	Private Sub ChuLiStr(ByRef str As String)
		'这个函数mm 要处理的函数
		If str Is Nothing OrElse Not (str.Length > 1) Then Return
		' A trailing "根" marks every "根" with full-width brackets. They survive the next step and
		' become "[根]". Example: "3根" becomes "3【根】", then "3[根]".
		If str.Substring(str.Length - 1, 1) = "根" Then
			str = str.Replace("根", "【根】")
		End If
		' Order matters here. Existing square brackets turn into parentheses first, and only then
		' do full-width brackets become square ones. This leaves square brackets only around
		' marked terms.
		str = str.Replace("[", "(")
		str = str.Replace("]", ")")
		str = str.Replace("】", "]")
		str = str.Replace("【", "[")
		str = str.Replace("÷", "/")
		AddTextKH(str)

	End Sub
	''' <summary>
	''' Rebuilds str so that each run of text characters is enclosed in square brackets. Example:
	''' "0.5×(梁长)" becomes "0.5×([梁长])". Digits and the operators . ( ) + - × / are copied as they
	''' are.
	''' </summary>
	Private Sub AddTextKH(ByRef str As String)
		Dim duigouxx As String = ""
		Dim tims As String = ""
		For i As Integer = 0 To str.Length - 1
			tims = str.Substring(i, 1)
			If (tims = "." Or tims = "(" Or tims = ")" Or tims = "+" Or tims = "-" Or tims = "×" Or tims = "/") Then
				duigouxx += tims
			Else
				If IsNumeric(tims) = False Then
					' An existing bracketed term is copied through its closing "]", and i jumps to
					' that position.
					If tims = "[" Then
						Dim tempstr As String = tims
						For j As Integer = i + 1 To str.Length - 1
							If str.Substring(j, 1) = "]" Then
								tempstr += str.Substring(j, 1)
								i = j
								duigouxx += tempstr
								Exit For
							End If
							tempstr += str.Substring(j, 1)
						Next

					Else
						' A text run starts. Characters are collected until a separator or digit.
						' That terminating character is appended after "]" and consumed along with
						' the run.
						Dim tempstr As String = "[" + tims
						Dim startI As Integer = i
						For j As Integer = i + 1 To str.Length - 1
							Dim str2 As String = str.Substring(j, 1)
							If (str2 = "." Or str2 = "(" Or str2 = ")" Or str2 = "[" Or str2 = "]" Or str2 = "+" Or str2 = "-" Or str2 = "×" Or str2 = "/") Then
								tempstr += "]" + str2
								i = j
								duigouxx += tempstr
								Exit For
							Else
								If IsNumeric(str2) Then
									tempstr += "]" + str2
									i = j
									duigouxx += tempstr
									Exit For
								Else
									tempstr += str2
								End If
							End If
						Next
						' i still equal to startI means no terminator was found, so the run
						' reaches the end of the string. It is closed with "]" and the outer loop
						' ends.
						If i = startI Then
							duigouxx += tempstr + "]"
							i = str.Length - 1
						End If
					End If
				Else
					duigouxx += tims
				End If
			End If
		Next
		str = duigouxx
	End Sub
	''' <summary>
	''' Display width counts each non-ASCII character twice. The shorter string gets |cha|
	''' spaces. Example: "1.2+3" (5) against "柱A" (2 + 1 = 3) gives cha = 2, so 2 spaces are added
	''' to msStr.
	''' </summary>
	Private Sub GetTwoLenString(ByRef formulaStr As String, ByRef msStr As String)
		Dim len1 As Integer = StrLength(formulaStr)
		Dim len2 As Integer = StrLength(msStr)
		' Width is the character count plus one extra per non-ASCII character (StrLength).
		' Example: "1.2+3" is 5+0 and "柱A" is 2+1, so cha = 5-3 = 2.
		Dim cha As Integer = formulaStr.Length + len1 - (len2 + msStr.Length)
		If cha < 0 Then
			For i As Integer = 1 To Math.Abs(cha)
				formulaStr += " "
			Next
		ElseIf cha > 0 Then
			For i As Integer = 1 To cha
				msStr += " "
			Next
		End If
	End Sub
	''' <summary>
	''' ASCIIEncoding turns each character it cannot encode into byte 63 ("?"). Counting byte 63
	''' therefore gives the number of non-ASCII characters, plus any literal "?".
	''' </summary>
	Public Function StrLength(ByVal Str As String) As Integer
		If (Str Is Nothing) Then Return 0
		Dim encode As New ASCIIEncoding()
		Dim bytes As Byte() = encode.GetBytes(Str)
		Dim num0 As Integer = 0, num63 As Integer = 0
		For num0 = 0 To bytes.Length - 1
			If bytes(num0) = 63 Then
				num63 += 1
			End If
		Next
		Return num63
	End Function
	''' <summary>
	''' Counts two for each character whose code is above 256 and one for all others. Example: "柱A"
	''' gives 3.
	''' </summary>
	Private Function LenC(ByVal str As String) As Integer
		Dim count As Integer = 0
		Dim i As Integer = 0
		For i = 0 To str.Length - 1
			If (AscW(str.Substring(i, 1))) > 256 Then
				count += 2
			Else
				count += 1
			End If
		Next
		Return count

	End Function
	''' <summary>
	''' Always sets all six attributes, even when empty. Code that reads Attributes("dorletor") relies on
	''' this.
	''' </summary>
	Private Sub Add_xmlemel(ByRef xmlemel As XmlElement, ByVal qdno As String, ByVal qdname As String, ByVal dw As String, ByVal dorletor As Double, ByVal jss As String, ByVal tz As String)
		' The tz argument is stored under the attribute name "tzf".
		xmlemel.SetAttribute("bm", "", qdno)
		xmlemel.SetAttribute("mc", "", qdname)
		xmlemel.SetAttribute("dw", "", dw)
		xmlemel.SetAttribute("tzf", "", tz)
		xmlemel.SetAttribute("jss", "", jss)
		xmlemel.SetAttribute("dorletor", "", dorletor)

	End Sub

End Class
