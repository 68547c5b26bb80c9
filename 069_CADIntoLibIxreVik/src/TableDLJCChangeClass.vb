' Turns each row of a foundation-table grid into an isolated-foundation family type in the Revit
' document. SaveDataInrevit reads cells by column header into a TableTypeDataClass, picks the step
' form, and validates the row, painting rejected rows red and collecting accepted ones. It then
' gives numeric suffixes to rows that repeat the same name and first-step size. Finally it creates
' one family symbol per collected row through the ElementCreate helper for that form, and returns
' how many distinct symbols were obtained.
Imports Autodesk.Revit.DB
Imports CxFmRevitBase.ElementCreate

Public Class TableDLJCChangeClass

#Region "转化函数"
	''' <summary>
	''' Column 0 is never read and column 1 holds the step-form choice, so field parsing starts at
	''' column 2; cell colours on dev are changed as a side effect.
	''' </summary>
	Public Function SaveDataInrevit(ByRef dev As DataGridView) As Integer
		Dim typeList As New List(Of TableTypeDataClass)

		Dim sumCount As Integer = 0
		' Integer ids of symbols already counted, so a symbol returned for more than one row adds
		' to sumCount only once.
		Dim symbolIds As New List(Of Integer)

		For Each row As DataGridViewRow In dev.Rows
			Dim strKXs As Object = row.Cells(1).Value
			Dim typeDate As New TableTypeDataClass

			' Fields are matched by header text rather than position, and a "-无-" header means the
			' column is ignored; if a combined size column and a separate width or height column
			' both set a field, the column further right wins.
			For lie As Integer = 2 To row.Cells.Count - 1
				Dim obj As Object = row.Cells(lie).Value
				If obj Is Nothing OrElse dev.Columns(lie).HeaderText = "-无-" Then
					Continue For
				ElseIf dev.Columns(lie).HeaderText = "基础编号" Then
					typeDate.name = obj.ToString
				ElseIf dev.Columns(lie).HeaderText = "截面尺寸S1" Then
					' X, ×, * and x are all accepted as separators: "2000×1500" becomes
					' ["2000","1500"], giving width 2000 and height 1500, while a single part or a
					' non-numeric part leaves both fields at 0.
					Dim t = obj.ToString.Replace("X", "x").Replace("×", "x").Replace("*", "x").Split("x")
					If t.Length = 2 AndAlso IsNumeric(t(0)) AndAlso IsNumeric(t(1)) Then
						typeDate.width = t(0)
						typeDate.height = t(1)
					End If
				ElseIf dev.Columns(lie).HeaderText = "截面宽A1" Then
					If Not IsNumeric(obj) Then
						Continue For
					Else
						typeDate.width = CDbl(obj)
					End If
				ElseIf dev.Columns(lie).HeaderText = "截面高B1" Then
					If Not IsNumeric(obj) Then
						Continue For
					Else
						typeDate.height = CDbl(obj)
					End If
				ElseIf dev.Columns(lie).HeaderText = "截面厚H1" Then
					If Not IsNumeric(obj) Then
						Continue For
					Else
						typeDate.poly = CDbl(obj)
					End If
				ElseIf dev.Columns(lie).HeaderText = "截面尺寸S2" Then
					Dim t = obj.ToString.Replace("X", "x").Replace("×", "x").Replace("*", "x").Split("x")
					If t.Length = 2 AndAlso IsNumeric(t(0)) AndAlso IsNumeric(t(1)) Then
						typeDate.width2 = t(0)
						typeDate.height2 = t(1)
					End If
				ElseIf dev.Columns(lie).HeaderText = "截面宽A2" Then
					If Not IsNumeric(obj) Then
						Continue For
					Else
						typeDate.width2 = CDbl(obj)
					End If
				ElseIf dev.Columns(lie).HeaderText = "截面高B2" Then
					If Not IsNumeric(obj) Then
						Continue For
					Else
						typeDate.height2 = CDbl(obj)
					End If
				ElseIf dev.Columns(lie).HeaderText = "截面厚H2" Then
					If Not IsNumeric(obj) Then
						Continue For
					Else
						typeDate.poly2 = CDbl(obj)
					End If
				ElseIf dev.Columns(lie).HeaderText = "截面尺寸S3" Then
					Dim t = obj.ToString.Replace("X", "x").Replace("×", "x").Replace("*", "x").Split("x")
					If t.Length = 2 AndAlso IsNumeric(t(0)) AndAlso IsNumeric(t(1)) Then
						typeDate.width3 = t(0)
						typeDate.height3 = t(1)
					End If
				ElseIf dev.Columns(lie).HeaderText = "截面宽A3" Then
					If Not IsNumeric(obj) Then
						Continue For
					Else
						typeDate.width3 = CDbl(obj)
					End If
				ElseIf dev.Columns(lie).HeaderText = "截面高B3" Then
					If Not IsNumeric(obj) Then
						Continue For
					Else
						typeDate.height3 = CDbl(obj)
					End If
				ElseIf dev.Columns(lie).HeaderText = "截面厚H3" Then
					If Not IsNumeric(obj) Then
						Continue For
					Else
						typeDate.poly3 = CDbl(obj)
					End If
				End If


			Next

			' Unset fields stay 0, so zero means missing. In auto mode (empty choice or "自动判断阶形")
			' the form is the highest step whose three values are all nonzero; for example, if
			' step 1 and step 2 are complete but step 3 width is 0, the form is "二阶". If even step
			' 1 is incomplete, the default "三阶" remains and the row is rejected below.
			Dim strjcjx As String = "三阶"
			If strKXs Is Nothing OrElse strKXs.ToString = "自动判断阶形" Then
				If typeDate.width <> 0 AndAlso typeDate.height <> 0 AndAlso typeDate.poly <> 0 AndAlso typeDate.width2 <> 0 AndAlso typeDate.height2 <> 0 AndAlso typeDate.poly2 <> 0 AndAlso typeDate.width3 <> 0 AndAlso typeDate.height3 <> 0 AndAlso typeDate.poly3 <> 0 Then
					strjcjx = "三阶"
				ElseIf typeDate.width <> 0 AndAlso typeDate.height <> 0 AndAlso typeDate.poly <> 0 AndAlso typeDate.width2 <> 0 AndAlso typeDate.height2 <> 0 AndAlso typeDate.poly2 <> 0 Then
					strjcjx = "二阶"
				ElseIf typeDate.width <> 0 AndAlso typeDate.height <> 0 AndAlso typeDate.poly <> 0 Then
					strjcjx = "一阶"
				End If
			Else
				strjcjx = strKXs.ToString()
			End If

			' "三阶" needs all nine values and "一阶" the first three; every other form, including
			' "坡形", "倒棱台" and any other text in column 1, needs the first six.
			Dim blnc As Boolean = True
			If strjcjx = "三阶" Then
				If Not (typeDate.width <> 0 AndAlso typeDate.height <> 0 AndAlso typeDate.poly <> 0 AndAlso typeDate.width2 <> 0 AndAlso typeDate.height2 <> 0 AndAlso typeDate.poly2 <> 0 AndAlso typeDate.width3 <> 0 AndAlso typeDate.height3 <> 0 AndAlso typeDate.poly3 <> 0) Then
					blnc = False
				End If
			ElseIf strjcjx = "一阶" Then
				If Not (typeDate.width <> 0 AndAlso typeDate.height <> 0 AndAlso typeDate.poly <> 0) Then
					blnc = False
				End If
			Else
				If Not (typeDate.width <> 0 AndAlso typeDate.height <> 0 AndAlso typeDate.poly <> 0 AndAlso typeDate.width2 <> 0 AndAlso typeDate.height2 <> 0 AndAlso typeDate.poly2 <> 0) Then
					blnc = False
				End If
			End If


			' Flags cells whose own content is unusable and is not covered by another column: a
			' missing name, or an unparsable size while both sizes are still 0. Step-2 columns are
			' checked only for the two-step, three-step, slope and inverted-frustum forms, and
			' step-3 columns only for three-step.
			For lie As Integer = 2 To row.Cells.Count - 1
				Dim lname As String = dev.Columns(lie).HeaderText
				If lname = "-无-" Then
					Continue For
				End If
				Dim obj As Object = row.Cells(lie).Value
				Dim bl As Boolean = False
				If lname = "基础编号" Then
					If obj Is Nothing Then
						bl = True
					End If
				ElseIf lname = "截面尺寸S1" Then
					If typeDate.width = 0 AndAlso typeDate.height = 0 Then
						If obj IsNot Nothing Then
							Dim t = obj.ToString.Replace("X", "x").Replace("×", "x").Replace("*", "x").Split("x")
							If Not (t.Length = 2 AndAlso IsNumeric(t(0)) AndAlso IsNumeric(t(1))) Then
								bl = True
							End If
						Else
							bl = True
						End If
					End If
				ElseIf lname = "截面宽A1" Then
					If (obj Is Nothing OrElse Not IsNumeric(obj)) AndAlso typeDate.width = 0 Then
						bl = True
					End If
				ElseIf lname = "截面高B1" Then
					If (obj Is Nothing OrElse Not IsNumeric(obj)) AndAlso typeDate.height = 0 Then
						bl = True
					End If
				ElseIf lname = "截面厚H1" Then
					If obj Is Nothing OrElse Not IsNumeric(obj) Then
						bl = True
					End If
				ElseIf lname = "截面尺寸S2" Then
					If (strjcjx = "二阶" OrElse strjcjx = "三阶" OrElse strjcjx = "坡形" OrElse strjcjx = "倒棱台") AndAlso typeDate.width2 = 0 AndAlso typeDate.height2 = 0 Then
						If obj IsNot Nothing Then
							Dim t = obj.ToString.Replace("X", "x").Replace("×", "x").Replace("*", "x").Split("x")
							If Not (t.Length = 2 AndAlso IsNumeric(t(0)) AndAlso IsNumeric(t(1))) Then
								bl = True
							End If
						Else
							bl = True
						End If
					End If
				ElseIf lname = "截面宽A2" Then
					If (strjcjx = "二阶" OrElse strjcjx = "三阶" OrElse strjcjx = "坡形" OrElse strjcjx = "倒棱台") AndAlso (obj Is Nothing OrElse Not IsNumeric(obj)) AndAlso typeDate.width2 = 0 Then
						bl = True
					End If
				ElseIf lname = "截面高B2" Then
					If (strjcjx = "二阶" OrElse strjcjx = "三阶" OrElse strjcjx = "坡形" OrElse strjcjx = "倒棱台") AndAlso (obj Is Nothing OrElse Not IsNumeric(obj)) AndAlso typeDate.height2 = 0 Then
						bl = True
					End If
				ElseIf lname = "截面厚H2" Then
					If (strjcjx = "二阶" OrElse strjcjx = "三阶" OrElse strjcjx = "坡形" OrElse strjcjx = "倒棱台") AndAlso (obj Is Nothing OrElse Not IsNumeric(obj)) Then
						bl = True
					End If
				ElseIf lname = "截面尺寸S3" Then
					If strjcjx = "三阶" AndAlso typeDate.width3 = 0 AndAlso typeDate.height3 = 0 Then
						If obj IsNot Nothing Then
							Dim t = obj.ToString.Replace("X", "x").Replace("×", "x").Replace("*", "x").Split("x")
							If Not (t.Length = 2 AndAlso IsNumeric(t(0)) AndAlso IsNumeric(t(1))) Then
								bl = True
							End If
						Else
							bl = True
						End If
					End If
				ElseIf lname = "截面宽A3" Then
					If strjcjx = "三阶" AndAlso (obj Is Nothing OrElse Not IsNumeric(obj)) AndAlso typeDate.width3 = 0 Then
						bl = True
					End If
				ElseIf lname = "截面高B3" Then
					If strjcjx = "三阶" AndAlso (obj Is Nothing OrElse Not IsNumeric(obj)) AndAlso typeDate.height3 = 0 Then
						bl = True
					End If
				ElseIf lname = "截面厚H3" Then
					If strjcjx = "三阶" AndAlso (obj Is Nothing OrElse Not IsNumeric(obj)) Then
						bl = True
					End If
				End If

				If bl Then
					blnc = False
				End If

			Next

			' A rejected row is painted red in every cell and left out of typeList; an accepted
			' row is reset to the default colour, so marks from an earlier run clear once the row
			' is fixed.
			If blnc = False Then
				For lie As Integer = 0 To row.Cells.Count - 1
					row.Cells(lie).Style.BackColor = System.Drawing.Color.Red
				Next
			Else
				For lie As Integer = 0 To row.Cells.Count - 1
					row.Cells(lie).Style.BackColor = dev.RowsDefaultCellStyle.BackColor
				Next
				typeDate.type = strjcjx
				typeList.Add(typeDate)
			End If


		Next

		' Rows sharing name, width and height get suffixes so their types differ. For three "J1"
		' rows of 2000 by 2000, the first keeps Nothing, the second gets "1" and the third "2".
		' Rows that already have a suffix are skipped as group heads, and thickness and later
		' steps are not compared.
		For k As Integer = 0 To typeList.Count - 1
			Dim typeDate = typeList(k)
			If typeDate.bAddSuffix IsNot Nothing Then
				Continue For
			End If
			Dim n = 1
			For t As Integer = k + 1 To typeList.Count - 1
				Dim nowtype = typeList(t)
				If typeDate.name = nowtype.name AndAlso typeDate.width = nowtype.width AndAlso typeDate.height = nowtype.height Then
					nowtype.bAddSuffix = n.ToString
					n += 1
				End If
			Next

		Next

		' A type text other than the five names matches no Case, so newSymbol stays Nothing and
		' the row is neither created nor counted; sizes are passed exactly as read from the grid.
		For Each typeDate As TableTypeDataClass In typeList
			Dim newSymbol As FamilySymbol = Nothing
			Select Case typeDate.type
				Case "一阶"
					newSymbol = NewIFTypeFirst(m_doc, typeDate.name, typeDate.width, typeDate.height, typeDate.poly, typeDate.bAddSuffix)
				Case "二阶"
					newSymbol = NewIFTypeSecond(m_doc, typeDate.name, typeDate.width, typeDate.height, typeDate.poly, typeDate.width2, typeDate.height2, typeDate.poly2, typeDate.bAddSuffix)
				Case "三阶"
					newSymbol = NewIFTypeThired(m_doc, typeDate.name, typeDate.width, typeDate.height, typeDate.poly, typeDate.width2, typeDate.height2, typeDate.poly2, typeDate.width3, typeDate.height3, typeDate.poly3, typeDate.bAddSuffix)
				Case "坡形"
					newSymbol = NewIFTypeSlope(m_doc, typeDate.name, typeDate.width, typeDate.height, typeDate.poly, typeDate.width2, typeDate.height2, typeDate.poly2, typeDate.bAddSuffix)
				Case "倒棱台"
					newSymbol = NewIFTypeInvertedPrism(m_doc, typeDate.name, typeDate.width, typeDate.height, typeDate.poly, typeDate.width2, typeDate.height2, typeDate.poly2, typeDate.bAddSuffix)
			End Select
			If newSymbol IsNot Nothing AndAlso symbolIds.Contains(newSymbol.Id.IntegerValue) = False Then
				sumCount += 1
				symbolIds.Add(newSymbol.Id.IntegerValue)
			End If
		Next

		Return sumCount

	End Function

#End Region

End Class

''' <summary>
''' Per-row values filled by SaveDataInrevit: the numbered fields hold steps 2 and 3, poly holds
''' each step's thickness from the H columns, type holds the step-form text, and bAddSuffix holds
''' the duplicate suffix or Nothing.
''' </summary>
Public Class TableTypeDataClass
	Public type As String
	Public name As String
	Public bAddSuffix As String
	Public width As Double
	Public height As Double
	Public poly As Double
	Public width2 As Double
	Public height2 As Double
	Public poly2 As Double
	Public width3 As Double
	Public height3 As Double
	Public poly3 As Double
End Class
