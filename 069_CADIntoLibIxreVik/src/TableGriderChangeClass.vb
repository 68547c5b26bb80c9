' Reads beam labels from drawing text cells into a grid, then creates rectangular beam types in
' Revit from the selected grid rows. ChangeToDataGridView groups the stored cells into rows, sorts
' them, and adds a grid row for each recognised label. SelectSaveInRevit turns each selected row's
' size into a beam type inside one transaction and tags it with its component class.
Imports RebarChange
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik
Imports System.Text.RegularExpressions
Imports BaseControlLib

Public Class TableGriderChangeClass
	Inherits TJTableChange

	Private sizeRegex As New Regex("^\d+(×|X|x|\*)\d+$")
	Private mSortInfo As Dictionary(Of String, String())

	Public Overrides Function InitUI(ByRef form As System.Windows.Forms.Form) As Boolean
		Me.form = form


	End Function

#Region "aa"
	''' <summary>
	''' The cells are stored in mObjList before grouping; when ColumnsToRows gives Nothing, no rows
	''' are added.
	''' </summary>
	Public Overrides Function ChangeToDataGridView(ByVal objDic As List(Of Cell)) As Integer
		mObjList = objDic

		Dim dic As Dictionary(Of String, List(Of Cell)) = GetColumnData(GetOrderSign())
		Dim rows As List(Of Collection) = ColumnsToRows(dic)

		If rows Is Nothing Then
			Return 0
		End If
		AddDataGridViewRows(rows)


	End Function

	Public Overrides Function SelectSaveInRevit(ByVal Indexs As Integer()) As Boolean

		Progress.MarqueeProgress.Start()


		' One transaction wraps all types, and Finally commits it whether or not an exception
		' occurred, so types made before a failure are kept; the count shown afterwards covers
		' only successes.
		Dim trans As New Transaction(m_doc, "New Type")
		Dim num As Integer = 0

		Try
			Progress.MarqueeProgress.SetTipInfo("正在进行梁转化")
			trans.Start()
			Dim Cols As Collection = GetTJColByDataGridView(Indexs)
			For Each pro As TJPro In Cols
				If ChangePoleInRevit(pro) Then
					num += 1
				End If
			Next
		Catch ex As Exception
			form.Focus()
			TaskDialog.Show("提示", ex.Message.ToString + ex.StackTrace)
		Finally
			trans.Commit()
			Progress.MarqueeProgress.close()
		End Try
		TaskDialog.Show("提示", "成功识别" + num.ToString() + "个梁类型")

	End Function

	Public Overrides Function SaveInRevit() As Boolean
		SelectSaveInRevit(Nothing)
	End Function

	''' <summary>
	''' Each grid row gets four strings: the label, the elevation and size text where present, and
	''' the name from IsName. Rows without the label column, or whose label IsName rejects, are
	''' dropped.
	''' </summary>
	Private Sub AddDataGridViewRows(ByVal rows As List(Of Collection))
		Dim mOrder As New BaseTable.TableRowOrderClass
		rows.Sort(mOrder)

		Dim mSignInfo As Dictionary(Of String, String()) = GetOrderSign()

		For Each row As Collection In rows
			If Not row.Contains(ColumnName) Then
				Continue For
			End If
			Dim str(3) As String
			str(0) = CType(row(ColumnName), Cell).Text
			If row.Contains("标高") Then
				str(1) = CType(row("标高"), Cell).Text
			End If
			If row.Contains("尺寸") Then
				str(2) = CType(row("尺寸"), Cell).Text
			End If
			Dim objName As String = Nothing
			If IsName(str(0), mSignInfo, objName) Then
				str(3) = objName
				AddDataGridViewRow(str)
			End If
		Next
	End Sub

	Private Function GetOrderSign() As Dictionary(Of String, String())
		Dim mSign As New Dictionary(Of String, String())


		Return mSign
	End Function

	Private Function GetSignF(ByVal str As String) As String()
		Dim tLst As New List(Of String)
		If str Is Nothing OrElse str.Trim = "" Then
			Return Nothing
		End If
		' Full-width commas are normalised, so "KL，LL" and "KL,LL" both give ["KL","LL"]; blank
		' input gives Nothing.
		Dim s As String = str.Replace("，", ",")
		Dim temType As String() = s.Split(",")
		Return temType
	End Function

	Private Function ChangePoleInRevit(ByVal pro As TJPro) As Boolean
		' Size text such as "300x600" splits into 300 and 600 mm, which are divided by 304.8 to
		' give about 0.984 and 1.969 feet. Text with no separator or a non-numeric part creates
		' nothing, and parts after the second are ignored.
		Dim reg As New Regex("[xX*×]")
		Dim stl As String() = reg.Split(pro.Size)
		If stl.Length = 1 Then
			Return False
		ElseIf Not IsNumeric(stl(0)) OrElse Not IsNumeric(stl(1)) Then
			Return False
		Else
			Dim name As String = pro.Name
			Dim widht As Double = CDbl(stl(0)) / 304.8
			Dim height As Double = CDbl(stl(1)) / 304.8
			Dim newType As FamilySymbol = ComponentFunctionLib.GeometryClass.NewBeamType(m_doc, "CX矩形梁", name, widht, height, False)
			If newType Is Nothing Then
				Return False
			End If
			AddProperty(newType, pro.Type)
			Return True
		End If
	End Function

	''' <summary>
	''' Only the four listed classes set the class property; any other class leaves the new type
	''' untagged.
	''' </summary>
	Private Sub AddProperty(ByVal type As FamilySymbol, ByVal cptclass As String)
		If cptclass = "框架梁" Then
			RevitCPUClass.SetCptTypeProperty(type, "框架梁")
		ElseIf cptclass = "连梁" Then
			RevitCPUClass.SetCptTypeProperty(type, "连梁")
		ElseIf cptclass = "次梁" Then
			RevitCPUClass.SetCptTypeProperty(type, "次梁")
		ElseIf cptclass = "基础梁" Then
			RevitCPUClass.SetCptTypeProperty(type, "基础梁")
		End If
	End Sub
#End Region

End Class
