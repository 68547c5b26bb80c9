' Turns a recognised door, window and opening table into Revit family types. ChangeToDataGridView
' groups the drawing cells into columns, turns the columns into rows and adds the named rows to
' the form's grid. SelectSaveInRevit then reads the chosen grid rows back as TJPro records. Inside
' one transaction it creates or reuses one FamilySymbol per record and sets its width, height and
' bottom height, converted from millimetres to Revit's internal feet. It relies on m_doc, form and
' mObjList held by the TJTableChange base, so InitUI must run before the grid or Revit steps.
Option Explicit On

Imports RebarChange.BaseTable
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik
Imports Autodesk.Revit.DB.Architecture
Imports System.Text
Imports System.Windows.Forms
Imports RebarChange
Imports BaseControlLib

Public Class TableMCDChangeClass
    Inherits TJTableChange

    ''' <summary>
    ''' Matches a whole size string of digits, one separator and digits, such as "900*2100".
    ''' </summary>
    Private sizeRegex As New Regex("^\d+(×|X|x|\*)\d+$") '判断是否是截面尺寸的正则表达式

    Public Sub New()

    End Sub
    Public Overrides Function InitUI(ByRef form As System.Windows.Forms.Form) As Boolean
        Me.form = CType(form, TableChangeForm)

    End Function

    Public Overrides Function ChangeToDataGridView(objDic As List(Of Cell)) As Integer
        mObjList = objDic

        ' GetOrderSign's dictionary is passed to GetColumnData, which uses it to sort cells into
        ' named columns.
        Dim lineDic As Dictionary(Of String, List(Of Cell)) = GetColumnData(GetOrderSign)

        Dim rows = ColumnsToRows(lineDic)

        ' When no rows can be built, the grid is left unchanged and 0 is returned.
        If rows Is Nothing Then

            Return 0
        End If

        AddDataGridViewRows(rows)
    End Function

    Public Overrides Function SelectSaveInRevit(Indexs As Integer()) As Boolean
        Progress.MarqueeProgress.Start()
        ' One transaction covers every record, and it is committed in Finally, so types created
        ' before an exception are kept.
        Dim tran As New Transaction(m_doc, "New Type")
        Dim length As Integer = 0
        Try
            Progress.MarqueeProgress.SetTipInfo("正在进行门窗洞转化")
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
        ' The count includes only records for which ChangePoleInRevit returned True; skipped or
        ' failed records are silently left out.
        TaskDialog.Show("提示", "成功识别" & length.ToString() & "个门窗洞类型")
    End Function

    Public Overrides Function SaveInRevit() As Boolean
        SelectSaveInRevit(Nothing)
    End Function


#Region "添加表格行"
    Private Sub AddDataGridViewRows(rows As List(Of Collection))
        Dim orderClass As New TableRowOrderClass
        ' Rows are ordered by TableRowOrderClass before they are added, so grid order follows that
        ' comparer, not drawing order.
        rows.Sort(orderClass)
        Dim OrderSignDic = GetOrderSign()
        For Each row As Collection In rows
            ' Rows without the name column are dropped; a missing "标高" or "尺寸" cell leaves that
            ' slot Nothing.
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

            ' A row reaches the grid only if IsName accepts its name against the dictionary; the
            ' order it returns fills the fourth column.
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
        Return OrderSignDic
    End Function


#End Region


    ''' <summary>
    ''' 门窗洞替换
    ''' </summary>
    Private Function ChangePoleInRevit(pro As TJPro) As Boolean

        Dim re As New Regex("[xX*×]")

        ' For example, "1000×2100" splits into {"1000","2100"}; a size with no separator gives one
        ' part and is rejected below.
        Dim strArr = re.Split(pro.Size)

        If strArr.Length = 1 Then
            Return False
        End If
        ' Only the first two parts are checked and used, so a third part after another separator
        ' is ignored.
        If Not IsNumeric(strArr(0)) OrElse Not IsNumeric(strArr(1)) Then
            Return False
        End If
        Dim typeName As String = pro.Name + "(" + pro.Size + ")"
        ' Sizes are in millimetres and Revit stores feet: 1000 / 304.8 ≈ 3.281 ft.
        Dim width As Double = CDbl(strArr(0)) / 304.8
        Dim height As Double = CDbl(strArr(1)) / 304.8
        Dim level As String = pro.buttom
        Dim level_Double As Double
        If Not String.IsNullOrEmpty(level) Then
            ' Every non-digit is stripped, so "900mm" becomes "900" and then 2.953 ft; if no digit
            ' remains, CDbl throws and the error reaches SelectSaveInRevit's Catch.
            Dim re_buttom = System.Text.RegularExpressions.Regex.Replace(level, "[^\d]*", "")
            level_Double = CDbl(re_buttom) / 304.8

        Else
            ' With no bottom elevation, the default is 800 mm, which is about 2.625 ft.
            level_Double = 800 / 304.8
        End If


        Dim curType As FamilySymbol = Nothing
        Try
            ' An ElemTypeId of 0 means no family was chosen, so the family is picked from
            ' pro.Type; a type not listed leaves curType Nothing and the record fails.
            If pro.ElemTypeId = 0 Then

                Select Case pro.Type
                    Case "门"
                        curType = TypeFactory.NewFamilySymbol(m_doc, "CX门", typeName, False)
                        RevitLibIxreVik.RevitDBOClass.AddProperty(curType, RevitDBOClass.GetEntity("门", m_doc, Nothing, ""))
                    Case "窗"
                        curType = TypeFactory.NewFamilySymbol(m_doc, "CX窗", typeName, False)
                        RevitLibIxreVik.RevitDBOClass.AddProperty(curType, RevitDBOClass.GetEntity("窗", m_doc, Nothing, ""))
                    Case "洞"
                        curType = TypeFactory.NewFamilySymbol(m_doc, "CX洞", typeName, False)
                        RevitLibIxreVik.RevitDBOClass.AddProperty(curType, RevitDBOClass.GetEntity("洞", m_doc, Nothing, ""))
                    Case "门连窗"
                        curType = TypeFactory.NewFamilySymbol(m_doc, "CX门连窗", typeName, False)
                        RevitLibIxreVik.RevitDBOClass.AddProperty(curType, RevitDBOClass.GetEntity("门连窗", m_doc, Nothing, ""))
                End Select
            Else
                ' Otherwise the id names a Family already in m_doc, and its type is found or
                ' duplicated by NewFamilySymbol.
                Dim fmy As Family = CType(m_doc.GetElement(New ElementId(pro.ElemTypeId)), Family)
                curType = NewFamilySymbol(m_doc, fmy, typeName, False)
                RevitLibIxreVik.RevitDBOClass.AddProperty(curType, RevitDBOClass.GetEntity(pro.Type, m_doc, Nothing, ""))
            End If

        Catch ex As Exception
            Return False
        End Try

        If curType Is Nothing Then
            Return False
        End If

        ' Both the door and window families are expected to have these two parameters; the result
        ' of GetElemParameter is used without a Nothing check.
        GetElemParameter(curType, "宽度").Set(width)
        GetElemParameter(curType, "高度").Set(height)
        ' Door and window families name the bottom height differently, so each name is set only
        ' when the type has that parameter.
        If GetElemParameter(curType, "默认底高度") IsNot Nothing Then
            GetElemParameter(curType, "默认底高度").Set(level_Double)
        End If
        If GetElemParameter(curType, "默认窗台高度") IsNot Nothing Then
            GetElemParameter(curType, "默认窗台高度").Set(level_Double)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the family's type named TypeName if it exists; otherwise it duplicates the family's
    ''' first type under that name, or under a name from ElementTypeDuplicate when bAddSuffix is
    ''' set.
    ''' </summary>
    Public Shared Function NewFamilySymbol(m_doc As Document, family As Family, TypeName As String, Optional bAddSuffix As Boolean = False) As FamilySymbol
        Dim fymTypeList = GetFamilySymbols(family)
        ' When a family has no type at all, its family document is opened, a type named TypeName
        ' is added and the family is loaded back before both documents are closed.
        If fymTypeList.Count = 0 Then
            Dim doc = m_doc.EditFamily(family)
            If doc IsNot Nothing Then
                Dim fm As FamilyManager = doc.FamilyManager
                Dim ft As FamilyType = fm.NewType(TypeName)
                family = doc.LoadFamily(m_doc)
            End If
            doc.Close(False)
            m_doc.Close(False)
        End If

        ' The Collection is keyed by type name, so a type found by name is returned as it is.
        Dim typeDic As New Collection
        For Each fmyType As FamilySymbol In fymTypeList
            typeDic.Add(fmyType, fmyType.Name, Nothing, Nothing)
        Next
        Dim curType As FamilySymbol = Nothing
        Dim newTypeName As String = TypeName
        If bAddSuffix Then
            ElementTypeDuplicate(typeDic, Nothing, curType, TypeName, 1, "")
        Else
            If typeDic.Contains(newTypeName) Then
                curType = CType(typeDic(newTypeName), FamilySymbol)
                Return curType
            End If
            ' Collection indices start at 1, so this is the family's first type, and it is used as
            ' the template.
            Dim typebase As FamilySymbol = CType(typeDic.Item(1), FamilySymbol)
            curType = CType(typebase.Duplicate(newTypeName), FamilySymbol)
        End If
        If curType Is Nothing Then
            Return Nothing
        End If
        ' Only new types reach this point; their stored property entity is cleared so the caller's
        ' AddProperty starts empty, while a type found at 207 keeps its entity.
        Dim propEntity As ExtensibleStorage.Entity = RevitDBOClass.GetPropertyEntity(curType)
        If propEntity IsNot Nothing Then
            RevitDBOClass.ClearProperty(CType(curType, Element))
        End If
        Return curType
    End Function

    ''' <summary>
    ''' Finds the first free suffix by recursion: if "A(1)" is taken it tries "A(2)", and so on,
    ''' returning the first name not in typeDic.
    ''' </summary>
    Private Function DuplicateType(typeName As String, num As Integer, typeDic As Dictionary(Of String, Element)) As String
        Dim newType As String = typeName
        newType = typeName & "(" & num & ")"
        If typeDic.ContainsKey(newType) Then
            num += 1
            newType = DuplicateType(typeName, num, typeDic)
        End If
        Return newType
    End Function

End Class
