' Gives new type names to groups of elements listed in a grid, and retypes each group inside one
' Revit transaction. init must run first. It fills one grid row per list entry in the same order,
' so row i and m_AllElems(i) describe the same type. Button1_Click reads the typed names and uses
' ElementTypeDuplicate to get the target type.
Imports System.Windows.Forms.DataGridViewColumn
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Public Class ChangeElemsNameFrm
    Private m_Handler As ChangeElemsnameEventHandler
    Private m_ExEvent As ExternalEvent
    Private doc As Document
    Public m_AllElems As New List(Of ChangeElemsName.TypeAndElems)
    ''' <summary>
    ''' Columns 0 to 2 show the category, the family and the current type name. Column 3 starts as
    ''' an empty string, so the click handler has a value to read.
    ''' </summary>
    Public Sub init(ByVal lists As List(Of ChangeElemsName.TypeAndElems), ByVal doc As Document)
        Me.doc = doc
        m_AllElems = lists
        For i As Integer = 0 To m_AllElems.Count - 1
            i = DgvTypes.Rows.Add
            DgvTypes.Rows(i).Cells(0).Value = lists(i).TypeName.Category.Name
            DgvTypes.Rows(i).Cells(1).Value = lists(i).TypeName.FamilyName
            DgvTypes.Rows(i).Cells(2).Value = lists(i).TypeName.Name
            DgvTypes.Rows(i).Cells(3).Value = ""
        Next
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim t As New Transaction(doc, "changeName")
        t.Start()
        Try
        For i = 0 To DgvTypes.RowCount - 1
            Dim newName As String = DgvTypes.Rows(i).Cells(3).Value.ToString()
            ' Rows left blank, or given their current name, are skipped, so no type is duplicated
            ' for them.
            If newName <> "" AndAlso newName <> DgvTypes.Rows(i).Cells(2).Value.ToString() Then
                Dim rev_char() As String = {"\", ":", "{", "}", "[", "]", "|", ";", "<", ">", "?", "`", "~"}
                Dim y As Integer = 0
                For Each s As String In rev_char
                    If newName.Contains(s) Then
                        ' One message appears for each forbidden character found, and the nonzero
                        ' y then skips the row.
                        MsgBox("名称不能包含下列任一字符： \ : { } [ ] | ; < > ? ` ~ ", , "提示")
                        y += 1
                    End If
                Next
                If y >= 1 Then
                    Continue For
                End If
                ' All elements gathered for this row move to the reused or new type in one call.
                Dim type As ElementType = ElementTypeDuplicate(doc, m_AllElems(i).TypeName, newName)
                Autodesk.Revit.DB.Element.ChangeTypeId(doc, m_AllElems(i).Elems, type.Id)
            End If
        Next
        t.Commit()
        Catch ex As Exception
            ' On failure, every row already retyped is undone, and Return keeps the form open.
            If t.GetStatus() = TransactionStatus.Started Then
                t.RollBack()
            End If
            MsgBox(ex.Message, , "提示")
            Return
        Finally
            t.Dispose()
        End Try
        Me.Close()
    End Sub
    ''' <summary>
    ''' Reuses a type of the same class, category and family that already has newName. A name that
    ''' matches only in another family leads to Duplicate.
    ''' </summary>
    Private Function ElementTypeDuplicate(ByVal doc As Document, ByVal type As ElementType, ByVal newName As String) As ElementType
        Dim types As IList(Of Element) = New FilteredElementCollector(doc) _
            .OfClass(type.GetType).OfCategoryId(type.Category.Id).ToElements
        For Each e As Element In types
            If newName = e.Name Then
                Dim et As ElementType = e
                If type.FamilyName = et.FamilyName Then
                    Return e
                End If
            End If
        Next
        Dim newType As ElementType = type.Duplicate(newName)
        Return newType
    End Function
End Class
