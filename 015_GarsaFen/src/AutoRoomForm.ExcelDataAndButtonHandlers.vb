' Reads room finish data into ZSExcel records and routes the form's buttons to their actions.
' Records come from two sources: an Excel sheet whose columns are matched by header text, or a
' stored "房间设置" text note type whose properties hold semicolon-separated element id lists. Most
' buttons never touch the Revit document themselves. They store an operation name in
' m_Handler.funName, plus SelectRoomName when creating a room, and raise m_ExEvent so the handler
' runs it. Adding or copying a room type writes a numbered name into m_roomTypes and
' Decorate.m_roomDataCol, then re-applies the LevelComboBox selection.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports Autodesk.Revit
Imports Autodesk.Revit.UI.Selection
Imports System.Drawing
Imports NPOI.SS.UserModel
Imports RevitLibIxreVik
Imports ComponentFunctionLib
Imports System.Collections.ObjectModel
Partial Public Class AutoRoomForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' 从excel中获取装饰房间面层
    ''' </summary>
    ''' <remarks></remarks>
    Public Function getExcelData(sheet As NPOI.SS.UserModel.ISheet) As List(Of ZSExcel)
        ' Returned empty when the sheet has no header row, when the header row has no cells, or
        ' when there are no rows below the header.
        Dim zs As New List(Of ZSExcel)
#Region "检查数据"
        '检查数据
        Dim rowtmp As NPOI.SS.UserModel.IRow = sheet.GetRow(0)
        If IsNothing(rowtmp) Then
            Return zs
        End If
        ' NPOI's LastCellNum is one past the last cell index. A header spanning columns A to K
        ' gives 0 and 11, so the difference is 11. A row with no cells gives -1 and -1, so the
        ' difference is 0 and the sheet is rejected.
        Dim c As Integer = rowtmp.FirstCellNum
        Dim d As Integer = rowtmp.LastCellNum
        If d - c < 1 Then
            Return zs
        End If
        '填写行数检查
        If sheet.LastRowNum < 1 Then
            Return zs
        End If
#End Region
        ' Row 0 is the header, so data starts at row 1. Physically missing rows are skipped.
        For i As Integer = 1 To sheet.LastRowNum
            Dim zst As New ZSExcel
            If IsNothing(sheet.GetRow(i)) Then
                Continue For
            End If

            ' Each non-empty cell is routed to a field by the header text in the same column.
            ' Columns with unknown headers are ignored, and numeric cells are kept as their string
            ' form.
            For j As Integer = 0 To sheet.GetRow(i).LastCellNum - 1
                If Not IsNothing(sheet.GetRow(i).GetCell(j)) AndAlso sheet.GetRow(i).GetCell(j).ToString <> "" Then
                    ' A column with no header cell maps to "", which matches no case, so its
                    ' values are dropped.
                    Dim headerName As String = If(IsNothing(sheet.GetRow(0).GetCell(j)), "", sheet.GetRow(0).GetCell(j).ToString)
                    Select Case headerName
                        Case "房间名"
                            zst.roomName = sheet.GetRow(i).GetCell(j).ToString
                        Case "楼地面"
                            zst.ldmName = sheet.GetRow(i).GetCell(j).ToString
                        Case "踢脚线"
                            zst.tjName = sheet.GetRow(i).GetCell(j).ToString
                        Case "踢脚线高度(mm)"
                            zst.tjHigh = sheet.GetRow(i).GetCell(j).ToString
                        Case "天棚"
                            zst.tpName = sheet.GetRow(i).GetCell(j).ToString
                        Case "吊顶高度(mm)"
                            zst.tpHigh = sheet.GetRow(i).GetCell(j).ToString
                        Case "内墙面"
                            zst.nqmName = sheet.GetRow(i).GetCell(j).ToString
                        Case "内墙面依附材质"
                            zst.nqmMaterial = sheet.GetRow(i).GetCell(j).ToString
                        Case "墙裙"
                            zst.qqName = sheet.GetRow(i).GetCell(j).ToString
                        Case "墙裙依附材质"
                            zst.qqMaterial = sheet.GetRow(i).GetCell(j).ToString
                        Case "墙裙高度(mm)"
                            zst.qqHigh = sheet.GetRow(i).GetCell(j).ToString
                    End Select
                End If
            Next
            ' Rows without a room name are discarded. Rows repeating a room name are kept as
            ' separate records.
            If zst.roomName <> "" Then
                zs.Add(zst)
            End If
        Next
        Return zs
    End Function


    ''' <summary>
    ''' 获取项目文件样板
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetZsDataAsList() As List(Of ZSExcel)
        '获取房间设置中的信息
        Dim ts As New Transaction(doc, "create") '创建事务
        ' The transaction exists only to create the settings type when it is absent. It is
        ' committed in both branches, so the later property reads run outside a transaction.
        ts.Start()
        Dim eleElementList As IList(Of Element) = GetElementType(doc, "房间设置")
        Dim newtxtType As TextNoteType = Nothing
        ' When several elements are returned, only the first is used as the settings holder.
        If eleElementList.Count = 0 Then
            newtxtType = NewTextNoteType(doc, "RoomSet", -1, 0, False, 0.004938)
            AddProperty(newtxtType, GetEntity("房间设置", doc, Nothing, ""))
        Else
            newtxtType = eleElementList.Item(0)
        End If
        ts.Commit()
        Dim zs As New List(Of ZSExcel)
        Dim col As Collection = New Collection
        ' Each property is a semicolon-separated list, parallel by position: entry i of every list
        ' belongs to names(i).
        Dim nameList As String = GetPropertyValue(newtxtType, "房间名", doc)
        Dim tpList As String = GetPropertyValue(newtxtType, "天棚", doc)
        Dim ldmList As String = GetPropertyValue(newtxtType, "楼地面", doc)
        Dim tjList As String = GetPropertyValue(newtxtType, "踢脚线", doc)
        Dim qmList As String = GetPropertyValue(newtxtType, "内墙面", doc)
        Dim qqList As String = GetPropertyValue(newtxtType, "墙裙", doc)

        Dim names() As String = nameList.Split(";")
        If names.Count = 0 Then
            Return zs
        End If
        Dim tps() As String = tpList.Split(";")
        Dim ldms() As String = ldmList.Split(";")
        Dim tjs() As String = tjList.Split(";")
        Dim nqms() As String = qmList.Split(";")
        Dim qqs() As String = qqList.Split(";")

        ' Every other list must have at least as many entries as names, because entry i is indexed
        ' in each one without a length check.
        For i As Integer = 0 To names.Count - 1
            ' Empty entries such as the one after a trailing ";" produce no record, but their
            ' positions still consume the matching entries of the other lists.
            If names(i) = "" Then Continue For
            Dim zst As New ZSExcel
            zst.roomName = names(i)
            ' "0" means no finish of that kind. Any other value is parsed with CInt as an element
            ' id, and an id with no element leaves the field at its default "".
            If ldms(i) = "0" Then
                zst.ldmName = ""
            Else
                Dim ele As Element = doc.GetElement(New ElementId(CInt(ldms(i))))
                If Not IsNothing(ele) Then
                    zst.ldmName = ele.Name
                End If
            End If
            If tps(i) = "0" Then
                zst.tpName = ""
                zst.tpHigh = ""
            Else
                Dim tp As Element = doc.GetElement(New ElementId(CInt(tps(i))))
                If Not IsNothing(tp) Then
                    zst.tpName = tp.Name
                    ' The ceiling height comes from the finish element's "天棚吊顶高度" parameter, while
                    ' the skirting height below uses "无连接高度".
                    zst.tpHigh = GetPropertyValue(tp, "天棚吊顶高度", doc)
                End If
            End If
            If tjs(i) = "0" Then
                zst.tjName = ""
                zst.tjHigh = ""
            Else
                Dim tj As Element = doc.GetElement(New ElementId(CInt(tjs(i))))
                If Not IsNothing(tj) Then
                    zst.tjName = tj.Name
                    zst.tjHigh = GetPropertyValue(tj, "无连接高度", doc)
                End If
            End If
            If nqms(i) = "0" Then
                zst.nqmName = ""
                zst.nqmMaterial = ""
            Else
                ' A wall finish entry may hold several comma-separated ids. For example, "12,34"
                ' yields "NameA,NameB" and "MatA,MatB". Unresolved ids are skipped in both strings
                ' together, so names and materials stay aligned.
                Dim s = nqms(i).Split(",")
                Dim name As String = ""
                Dim mat As String = ""
                For j As Integer = 0 To s.Count - 1
                    Dim nq As Element = doc.GetElement(New ElementId(CInt(s(j))))
                    If Not IsNothing(nq) Then
                        If name = "" Then
                            name = nq.Name
                            mat = GetPropertyValue(nq, "依附墙体材质", doc)
                        Else
                            name &= "," & nq.Name
                            mat &= "," & GetPropertyValue(nq, "依附墙体材质", doc)
                        End If


                    End If
                Next
                zst.nqmName = name
                zst.nqmMaterial = mat

            End If
            If qqs(i) = "0" Then
                zst.qqName = ""
                zst.qqMaterial = ""
                zst.qqHigh = ""
            Else
                ' Same joining as the wall finish, with a third comma list of heights kept in the
                ' same order as the names.
                Dim s = qqs(i).Split(",")
                Dim name As String = ""
                Dim mat As String = ""
                Dim high As String = ""
                For j As Integer = 0 To s.Count - 1
                    Dim qq As Element = doc.GetElement(New ElementId(CInt(s(j))))
                    If Not IsNothing(qq) Then
                        If name = "" Then
                            name = qq.Name
                            mat = GetPropertyValue(qq, "依附墙体材质", doc)
                            high = GetPropertyValue(qq, "无连接高度", doc)
                        Else
                            name &= "," & qq.Name
                            mat &= "," & GetPropertyValue(qq, "依附墙体材质", doc)
                            high &= "," & GetPropertyValue(qq, "无连接高度", doc)
                        End If
                    End If
                Next
                zst.qqName = name
                zst.qqMaterial = mat
                zst.qqHigh = high
            End If
            ' A record is added for every non-empty name, even when none of its ids resolve.
            zs.Add(zst)
        Next

        Return zs
    End Function

    ''' <summary>
    ''' 装饰用材质替换
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="type"></param>
    ''' <param name="MatName"></param>
    ''' <remarks></remarks>
    Sub SetZsMaterial(doc As Document, type As HostObjAttributes, MatName As String)
        ' Materials are matched by exact name. The query is deferred and is only enumerated at
        ' ToList and ElementAt.
        Dim mats = From Mat As Element In New FilteredElementCollector(doc).OfClass(GetType(Material))
                   Where Mat.Name = MatName
                   Select Mat
        NewMaterial(doc) '创建公共材质
        Dim newMat As Material = Nothing
        ' When no material has that name, the type is left unchanged.
        If mats.ToList.Count = 0 Then
            Return
        Else
            newMat = mats.ElementAt(0)
        End If
        ' Every layer gets the same material. The edited structure must be written back with
        ' SetLayers and SetCompoundStructure, and this needs a transaction opened by the caller.
        Dim comp As CompoundStructure = type.GetCompoundStructure()
        Dim layers As List(Of CompoundStructureLayer) = comp.GetLayers()
        For Each layer As CompoundStructureLayer In layers
            layer.MaterialId = newMat.Id
        Next
        comp.SetLayers(layers)
        type.SetCompoundStructure(comp)
    End Sub


    ''' <summary>
    ''' A modeless form cannot call the Revit API directly, so the click only records the operation
    ''' name and raises the external event for the handler to run.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        m_Handler.funName = "Import"
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' 导出数据
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Same deferred pattern as import, with the operation name "Exp".
        m_Handler.funName = "Exp"
        m_ExEvent.Raise()

    End Sub

    ''' <summary>
    ''' 编辑代码规则
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' The dialog is modal and has CheckBox1 hidden.
        Dim Frm As New ImportRuleFrm
        Frm.CheckBox1.Visible = False
        Frm.ShowDialog()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' The form is shown modeless, so this handler returns immediately.
        Dim frm As New AutoRoomJQFrm
        frm.Show()
    End Sub
    ''' <summary>
    ''' Holds one room's finishes as strings that default to "", so unset fields compare equal to
    ''' "". Fields covering several elements hold comma-joined values.
    ''' </summary>
    Public Class ZSExcel
        Public roomName As String = ""
        Public ldmName As String = ""
        Public tjName As String = ""
        Public tjHigh As String = ""
        Public tpName As String = ""
        Public tpHigh As String = ""
        Public nqmName As String = ""
        Public nqmMaterial As String = ""
        Public qqName As String = ""
        Public qqMaterial As String = ""
        Public qqHigh As String = ""
    End Class
    Public Class errorZs
        Public zsType As String = ""
        Public zsName As String = ""
    End Class

    Private Sub TypeGrid_Paint(sender As Object, e As Windows.Forms.PaintEventArgs) Handles TypeGrid.Paint
        ' A rectangle drawn with width W covers W+1 pixels, so the right and bottom edges would
        ' fall outside the control without the -1.
        Dim pe As New System.Drawing.Pen(System.Drawing.Color.FromArgb(206, 206, 206))
        '由外向内，并且要减1
        e.Graphics.DrawRectangle(pe, New System.Drawing.Rectangle(0, 0, TypeGrid.Width - 1, TypeGrid.Height - 1))
    End Sub

    ''' <summary>
    ''' Draws the same light-grey one-pixel border as the type grid.
    ''' </summary>
    Private Sub PropertyGrid_Paint(sender As Object, e As Windows.Forms.PaintEventArgs) Handles PropertyGrid.Paint
        Dim pe As New System.Drawing.Pen(System.Drawing.Color.FromArgb(206, 206, 206))
        '由外向内，并且要减1
        e.Graphics.DrawRectangle(pe, New System.Drawing.Rectangle(0, 0, PropertyGrid.Width - 1, PropertyGrid.Height - 1))
    End Sub

    Private Sub Btn_CreateRoom_Click(sender As Object, e As EventArgs) Handles Btn_CreateRoom.Click

        ' Only level-1 nodes are room types. The selected type's name is handed to the handler
        ' before the event is raised.
        If TreeViewRoom.SelectedNode Is Nothing OrElse TreeViewRoom.SelectedNode.Level <> 1 Then
            MsgBox("请选择房间类型再创建", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        m_Handler.SelectRoomName = TreeViewRoom.SelectedNode.Text
        m_Handler.funName = "CreateRoom"
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' 复制标高
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Btn_CopyLevel_Click(sender As Object, e As EventArgs) Handles Btn_CopyLevel.Click
        ' Raises the handler with the operation name "CopyLevel".
        m_Handler.funName = "CopyLevel"
        m_ExEvent.Raise()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' Adds the next free "房间N" name. The combo is then cleared and set back to its index so
        ' the selection actually changes and its change handlers run again. If nothing was
        ' selected (index -1), it stays unselected.
        CreateRoomType("房间")
        Dim i As Integer = LevelComboBox.SelectedIndex
        LevelComboBox.SelectedItem = Nothing
        LevelComboBox.SelectedIndex = i
    End Sub
    ''' <summary>
    ''' 创建房间类型
    ''' </summary>
    Private Sub CreateRoomType(TypeName As String)
        ' Tries n = 1, 2, … and stops at the first name not in m_roomTypes. For example, with 房间1
        ' and 房间2 present, 房间3 is added.
        Dim n As Integer = 1
        While n <= Integer.MaxValue
            Dim name As String = TypeName & n.ToString
            If Not m_roomTypes.Contains(name) Then
                m_roomTypes.Add(name)
                '需要先新建空间类型
                If Decorate.m_roomDataCol.Contains(name) Then
                    Dim dataTmp As RoomSettingData = CType(Decorate.m_roomDataCol(name), RoomSettingData)
                    dataTmp.bCreate = "1"
                Else
                    Dim tmp As New RoomSettingData
                    tmp.bCreate = "1"
                    tmp.Name = name
                    Decorate.m_roomDataCol.Add(tmp, name)
                End If
                Exit While
            End If
            n += 1
        End While
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' Deletion requires a selected room type. Unlike room creation, no name is passed to the
        ' handler here.
        If TreeViewRoom.SelectedNode Is Nothing OrElse TreeViewRoom.SelectedNode.Level <> 1 Then
            MsgBox("请选择房间类型再删除", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        m_Handler.funName = "DeleteRoomType"
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' 复制选择的空间类型
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        If TreeViewRoom.SelectedNode Is Nothing OrElse TreeViewRoom.SelectedNode.Level <> 1 Then
            MsgBox("请选择房间类型再复制", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        ' The selected name becomes the prefix, so copying "房间1" first tries "房间11", then "房间12".
        CreateRoomType(TreeViewRoom.SelectedNode.Text)
        Dim i As Integer = LevelComboBox.SelectedIndex
        LevelComboBox.SelectedItem = Nothing
        LevelComboBox.SelectedIndex = i
    End Sub

    Private Sub TreeViewRoom_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles TreeViewRoom.MouseDoubleClick
        ' Double-clicks on anything other than a room-type node are ignored; on a room type, the
        ' handler is asked to rename it.
        If TreeViewRoom.SelectedNode Is Nothing OrElse TreeViewRoom.SelectedNode.Level <> 1 Then
            Return
        End If
        m_Handler.funName = "ReNameRoom"
        m_ExEvent.Raise()
    End Sub
    ''' <summary>
    ''' 刷新下拉的标高属性
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ' In a plan view, selects the combo item whose text equals the view's associated level
        ' name. If no item matches, the combo stays cleared. In other views, the previous index is
        ' restored.
        Dim i As Integer = LevelComboBox.SelectedIndex
        LevelComboBox.SelectedItem = Nothing
        If doc.ActiveView.GetType.ToString().Contains("Plan") Then
            Dim Lev As Level = doc.ActiveView.GenLevel
            For j As Integer = 0 To LevelComboBox.Items.Count - 1
                If LevelComboBox.Items.Item(j).ToString = Lev.Name Then
                    LevelComboBox.SelectedIndex = j
                    Exit For
                End If
            Next
        Else
            LevelComboBox.SelectedIndex = i
        End If
    End Sub


    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        ' Raises the handler with the operation name "ImportByCad".
        m_Handler.funName = "ImportByCad"
        m_ExEvent.Raise()
    End Sub


End Class
