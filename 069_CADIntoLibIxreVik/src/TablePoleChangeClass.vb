' Turns a recognised column table into rectangular column types in Revit. Cells go through
' GetColumnData and ColumnsToRows into grid rows, and SelectSaveInRevit reads the chosen rows back
' as TJPro records. Inside one transaction it builds one type per record from the "CX矩形柱" family,
' with width and height in feet, and then tags it with its component class.
Option Explicit On
Option Strict On

Imports RebarChange.BaseTable
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik
Imports Autodesk.Revit.DB.Architecture
Imports System.Windows.Forms
Imports RebarChange
Imports BaseControlLib

Public Class TablePoleChangeClass
	Inherits TJTableChange

	''' <summary>
	''' Matches a whole size string of digits, one separator and digits, such as "600x600".
	''' </summary>
	Private sizeRegex As New Regex("^\d+(×|X|x|\*)\d+$") '判断是否是截面尺寸的正则表达式
	Private mSortInfo As Dictionary(Of String, String())

	Public Sub New()

	End Sub
	Public Overrides Function InitUI(ByRef form As System.Windows.Forms.Form) As Boolean
		Me.form = CType(form, TableChangeForm)

	End Function
	''' <summary>
	''' 柱表识别
	''' </summary>
	Public Overrides Function ChangeToDataGridView(objDic As List(Of Cell)) As Integer
		mObjList = objDic

		' GetOrderSign reads form.ComboBoxLX, so InitUI must have set form before this call.
		Dim lineDic As Dictionary(Of String, List(Of Cell)) = GetColumnData(GetOrderSign)

		Dim rows = ColumnsToRows(lineDic)

		If rows Is Nothing Then

			Return 0
		End If

		AddDataGridViewRows(rows)
	End Function

	Public Overrides Function SelectSaveInRevit(Indexs As Integer()) As Boolean
		Progress.MarqueeProgress.Start()
		' All records share one transaction, which is committed in Finally even after an
		' exception, so types created up to that point are kept.
		Dim tran As New Transaction(m_doc, "New Type")
		Dim length As Integer = 0
		Try
			Progress.MarqueeProgress.SetTipInfo("正在进行柱转化")
			tran.Start()
			Dim TJList As Collection = GetTJColByDataGridView(Indexs)

			For Each pro As TJPro In TJList

				If ChangePoleInRevit(pro) Then
					length += 1
				End If

			Next

		Catch ex As Exception
			form.Focus()
			TaskDialog.Show("提示", ex.Message.ToString + ex.StackTrace)
		Finally
			tran.Commit()
			Progress.MarqueeProgress.close()
		End Try

		' Counts only the records for which ChangePoleInRevit returned True.
		TaskDialog.Show("提示", "成功识别" & length.ToString() & "个柱类型")
	End Function

	Public Overrides Function SaveInRevit() As Boolean
		SelectSaveInRevit(Nothing)
	End Function


#Region "添加表格行"
	Private Sub AddDataGridViewRows(rows As List(Of Collection))
		Dim orderClass As New TableRowOrderClass
		' Rows are sorted by TableRowOrderClass first, so grid order follows that comparer.
		rows.Sort(orderClass)
		Dim OrderSignDic = GetOrderSign()
		For Each row As Collection In rows
			If Not row.Contains(ColumnName) Then
				Continue For
			End If
			Dim item(3) As String
			item(0) = CType(row.Item(ColumnName), Cell).Text
			If row.Contains("标高") Then
				item(1) = CType(row.Item("标高"), Cell).Text
			End If
			If row.Contains("尺寸") Then
				item(2) = CType(row.Item("尺寸"), Cell).Text
			End If
			Dim order As String = Nothing

			' Only names that IsName accepts are added, with the returned order in the fourth
			' column.
			If IsName(item(0), OrderSignDic, order) Then

				item(3) = order
				AddDataGridViewRow(item)
			End If
		Next
	End Sub

#End Region

#Region "#获取柱及柱所含有的字段的权重及序号"
	Private Function GetOrderSign() As Dictionary(Of String, String())
		Dim OrderSignDic As New Dictionary(Of String, String())
		Dim nameList As New List(Of String)
		If form.ComboBoxLX.SelectedIndex = 0 Then
			'构件标识，顶标高，尺寸
			'KZ?,?.???,???*
		ElseIf form.ComboBoxLX.SelectedIndex = 1 Then
			'构件标识，底标高，顶标高，尺寸
			'KZ?，?.???,?.???，??*??
		ElseIf form.ComboBoxLX.SelectedIndex = 2 Then
			'构件标识，截面宽x高，根数，箍筋
			'KZ1,900*900，，1（5*4）
		End If


		Return OrderSignDic
	End Function

	''' <summary>
	''' Splits a sign list on commas after turning full-width "，" into ",", so "KZ1，900*900" gives
	''' {"KZ1","900*900"}; a null or blank input gives Nothing.
	''' </summary>
	Private Function GetSignF(str As String) As String()
		Dim signList = New List(Of String)
		If str Is Nothing OrElse str.Trim() = "" Then
			Return Nothing
		End If
		Dim str2 = str.Replace("，", ",")
		Dim arrSign = str2.Split(","c)

		Return arrSign
	End Function
#End Region

	Private Function ChangePoleInRevit(pro As TJPro) As Boolean

		Dim re As New Regex("[xX*×]")

		' A size such as "600x500" splits into {"600","500"}; a size with no separator is
		' rejected.
		Dim strArr = re.Split(pro.Size)

		If strArr.Length = 1 Then
			Return False
		End If
		If Not IsNumeric(strArr(0)) OrElse Not IsNumeric(strArr(1)) Then
			Return False
		End If
		Dim typeName As String = pro.Name + "(" + pro.Size + ")"
		' The size is converted from millimetres to feet: 600 / 304.8 ≈ 1.969.
		Dim width As Double = CDbl(strArr(0)) / 304.8
		Dim height As Double = CDbl(strArr(1)) / 304.8
		' If NewColumnType_JX returns Nothing, the record is not counted.
		Dim curType As FamilySymbol = ComponentFunctionLib.GeometryClass.NewColumnType_JX(m_doc, "CX矩形柱", typeName, width, height, False)
		If curType Is Nothing Then
			Return False
		End If
		AddProperty(curType, pro.Type)
		Return True
	End Function

	''' <summary>
	''' Only "框架柱", "墙柱" and "构造柱" are tagged; any other class leaves the type untagged, but the
	''' record still counts as converted.
	''' </summary>
	Private Sub AddProperty(symbol As FamilySymbol, cptclass As String)
		If cptclass = "框架柱" Then
			RevitCPUClass.SetCptTypeProperty(symbol, "框架柱")
		ElseIf cptclass = "墙柱" Then
			RevitCPUClass.SetCptTypeProperty(symbol, "墙柱")
		ElseIf cptclass = "构造柱" Then
			RevitCPUClass.SetCptTypeProperty(symbol, "构造柱")
		Else
		End If
	End Sub

End Class
