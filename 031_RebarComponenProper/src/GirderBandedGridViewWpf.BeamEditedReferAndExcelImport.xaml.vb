' Handles the girder rebar grid's edit-mode switch, row clearing, re-reading of the referenced
' girder and import of rebar values from an .xls workbook. The edit-mode check box decides which
' controls are usable, stores its state through SqlRebarData and reloads the grid with Load1. The
' refer menu rebuilds reObj and the grid from the element of the first row, then passes the
' collected element ids to dialog and raises its external event. Row 0 of the grid is the 柱号
' header row; the import writes the first returned record to it and each later record to the grid
' row with the same index.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Selection
Imports RevitGeometryLib
Imports ElevationLib.ShareFunc
Imports ElevationLib.rvtData
Imports System.Windows.Controls
Imports System.IO

Imports System.Windows
Imports System.Windows.Forms

Imports Autodesk.Revit.UI.Events
Imports System.Runtime.InteropServices

Imports Autodesk.Revit.DB.Architecture
Imports System.Runtime.CompilerServices

Imports System.Windows.Shapes
Imports Line = Autodesk.Revit.DB.Line
Imports NPOI.HSSF.UserModel
Imports NPOI.POIFS.FileSystem
Imports NPOI.HPSF
Imports RebarFunc
Imports RebarEngine
Imports Func


Partial Public Class GirderBandedGridViewWpf
    Inherits System.Windows.Controls.UserControl


    Private Sub BeamEditedCheck_EditValueChanged(sender As Object, e As DevExpress.Xpf.Editors.EditValueChangedEventArgs) Handles BeamEditedCheck.EditValueChanged

        ' The controls are switched before the IsCheckEnable guard, so the UI follows the check
        ' box even when the change is not saved.
        Call SetEditEnable(BeamEditedCheck.IsChecked.Value)
        If Not IsCheckEnable Then Exit Sub

        Dim dataSource = DirectCast(grid.ItemsSource, List(Of NewPFBGCalss))
        If dataSource Is Nothing Then Exit Sub
        If reObj.Count = 0 Then Exit Sub

        ' The flag is stored as the string 是 or 否; a null IsChecked counts as unchecked through
        ' GetValueOrDefault.
        Dim checkValue As String = "否"
        If BeamEditedCheck.IsChecked.GetValueOrDefault = True Then
            checkValue = "是"
        End If

        ' The value is saved under property 是否选限 for the Pubid of the first grid row, then Load1
        ' is called with the element id of reObj(1), cast to NewGriderInfo.
        Dim rowPubid As Integer = dataSource(0).Pubid
        SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(rowPubid, "是否选限", checkValue)
        Load1(doc, DirectCast(reObj(1), NewGriderInfo).Obj.element.Id)

    End Sub

    ''' <summary>
    ''' Checked enables only the limb edit button and disables CheckEdit1 and the write, copy, paste
    ''' and delete menus; unchecked reverses each of them, so the two groups are never enabled
    ''' together.
    ''' </summary>
    Private Sub SetEditEnable(isCheck As Boolean)
        If isCheck Then

            LimbEditBtn.IsEnabled = True

            CheckEdit1.IsEnabled = False
            MenWrite.IsEnabled = False
            MenCopy.IsEnabled = False
            MenPaste.IsEnabled = False
            MenDel.IsEnabled = False
        Else
            LimbEditBtn.IsEnabled = False

            CheckEdit1.IsEnabled = True
            MenWrite.IsEnabled = True
            MenCopy.IsEnabled = True
            MenPaste.IsEnabled = True
            MenDel.IsEnabled = True
        End If
    End Sub


    Private Sub MenRefer_Click(sender As Object, e As RoutedEventArgs) Handles MenRefer.Click

        ' TryCast yields Nothing when ItemsSource is not a List(Of NewPFBGCalss), which ends the
        ' handler without a message.
        Dim dataSource = TryCast(grid.ItemsSource, List(Of NewPFBGCalss))
        If dataSource Is Nothing Then Exit Sub

        ' The element stored on the first row is the base for the refer: GetIntellFilter fills
        ' ListEle and listProfile from it, and GetGriderKsCol then rebuilds reObj from that
        ' element and listProfile.
        Dim selVh As Autodesk.Revit.DB.Element = dataSource(0).EleIns
        Dim ListEle As New List(Of Autodesk.Revit.DB.Element)

        Dim listProfile As New List(Of Autodesk.Revit.DB.ElementId)

        Call RebarGriderClass.GetIntellFilter(doc, m_app, selVh, ListEle, listProfile)

        Call RebarGriderClass.GetGriderKsCol(doc, selVh, listProfile, Me.reObj)

        ' The grid is rebound to a new source built from the rebuilt reObj.
        Dim ShList = GetGridDataSource(doc, Me.reObj)

        grid.ItemsSource = ShList

        ' RfeleIdList is replaced rather than cleared and filled by GetObjEleList from reObj; the
        ' same list instance goes to dialog and is resolved through doc.GetElement into
        ' dialog.curEle.
        Me.RfeleIdList = New List(Of Autodesk.Revit.DB.ElementId)
        Call RebarGriderClass.GetObjEleList(Me.reObj, Me.RfeleIdList)

        dialog.eleIdList = Me.RfeleIdList
        Dim ListEleTest As New List(Of Autodesk.Revit.DB.Element)
        For Each idzz As ElementId In Me.RfeleIdList
            ListEleTest.Add(doc.GetElement(idzz))
        Next
        Me.ele = selVh


        dialog.curEle = ListEleTest

        ' The event kind follows dialog's own BeamEditedCheck, not this control's: Addlkcz when it
        ' is checked, Addzz otherwise. IsRefresh is set before the event is raised, and both
        ' trailing element lists are passed empty.
        Dim eventEnum = EnumGirderEvent.Addzz
        If dialog.BeamEditedCheck.IsChecked.GetValueOrDefault = True Then
            eventEnum = EnumGirderEvent.Addlkcz
        End If
        dialog.m_Handler.IsRefresh = True
        dialog.ExecuteExternalEvent(Me.RfeleIdList, dialog.reObj, eventEnum, New List(Of Autodesk.Revit.DB.Element), New List(Of Autodesk.Revit.DB.Element))

    End Sub

    Private Sub DelRowDel_Click(sender As Object, e As RoutedEventArgs) Handles DelRowDel.Click

        ' Row 0 is the 柱号 header row; its tie, hoop and limb values become the defaults restored
        ' on each cleared row.
        Dim r = DirectCast(TableView1.DataControl.GetRow(0), NewPFBGCalss)

        Dim items As IList = TableView1.DataControl.SelectedItems

        ' Selected rows whose Ks is 柱号 are left untouched; every other selected row has its
        ' encrypt and steel fields emptied.
        For Each row As NewPFBGCalss In items
            If row.Ks = "柱号" Then

            Else

                row.Leftencryptpj = ""
                row.Rightencryptpj = ""

                row.Leftsteel = ""
                row.Centersteel = ""
                row.Rightsteel = ""
                row.Bottomsteel = ""
                row.Sidesteel = ""


                row.Tiepiece = r.Tiepiece
                row.Hooppj = r.Hooppj


                ' Limb counts are copied only when the header's Limbnum is non-empty, so an empty
                ' header keeps each row's Limbnum, LeftLimbnum and RightLimbnum; a header value of
                ' 4 sets all three to 4.
                If r.Limbnum <> "" Then
                    row.Limbnum = r.Limbnum
                End If

                row.Leftencryptlentgh = ""
                row.Rightencryptlength = ""

                If r.Limbnum <> "" Then
                    row.LeftLimbnum = r.Limbnum
                End If

                If r.Limbnum <> "" Then
                    row.RightLimbnum = r.Limbnum
                End If

            End If


        Next

        ' MsgBox is modal and comes before RefreshData, so the grid shows the cleared values only
        ' after the message is dismissed.
        MsgBox("删除成功", MsgBoxStyle.OkOnly, "提示")
        TableView1.DataControl.RefreshData()
    End Sub


    Private Sub Button_Click(sender As Object, e As RoutedEventArgs) Handles Button.Click
        '创建打开文件的对话
        Dim fileDialog As New OpenFileDialog()

        '设置打开文件的默认类型
        fileDialog.Filter = "Excel(.xls)|*.xls"

        ' Only a Cancel result ends the handler here.
        If fileDialog.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        Dim workbook As HSSFWorkbook = Nothing


        '获取excel
        Try
            ' The stream is opened before the name checks and disposed when the Using block ends;
            ' HSSFWorkbook reads the stream in its constructor, and the workbook is used after the
            ' block.
            Using stream As New FileStream(fileDialog.FileName, FileMode.Open, FileAccess.Read)
                If fileDialog.FileName.Length = 0 Then Exit Sub
                ' The .xlsx test must come first because IndexOf(".xls") also matches inside
                ' ".xlsx", and HSSFWorkbook reads only the older binary format.
                If fileDialog.FileName.IndexOf(".xlsx", System.StringComparison.OrdinalIgnoreCase) > 0 Then

                    MsgBox("请选择03版xls文件！", MsgBoxStyle.Information, "提示")
                    Exit Sub
                ElseIf fileDialog.FileName.IndexOf(".xls", System.StringComparison.OrdinalIgnoreCase) > 0 Then
                    workbook = New HSSFWorkbook(stream)

                End If
            End Using
        Catch ex As Exception
            ' Any failure while opening or parsing the file ends the import with a message and
            ' leaves the grid unchanged.
            MsgBox("无法打开文件", MsgBoxStyle.Information, "提示")
            Exit Sub
        End Try

        ' Records are grouped by sheet name; workbook sheet names are unique, so Add does not
        ' collide.
        Dim keyValues As New Dictionary(Of String, List(Of GirderExcelDataClass))

        '循环所有sheet表
        For i As Integer = 0 To workbook.NumberOfSheets - 1

            Dim sheet As HSSFSheet = workbook.GetSheetAt(i)
            Dim key As String = sheet.SheetName
            Dim lists As New List(Of GirderExcelDataClass)


            '循环所有行
            For j As Integer = 2 To sheet.LastRowNum
                ' Reading starts at row index 2, so the first two rows of each sheet are skipped;
                ' a missing row ends that sheet.
                Dim row As HSSFRow = sheet.GetRow(j)

                If row Is Nothing Then
                    Exit For
                End If
                Dim excelData As New GirderExcelDataClass
                If row.GetCell(0) IsNot Nothing Then

                    excelData.kh = row.GetCell(0).ToString

                End If

                ' A 柱号 row holds the header values in columns 1, 5, 7, 9, 10 and 11. A numeric
                ' first cell marks a span row read from columns 2 to 20 except 5 and 7. Any other
                ' first cell, including an empty one, ends the sheet without adding that row.
                If excelData.kh = "柱号" Then
                    If row.GetCell(1) IsNot Nothing Then

                        excelData.stcj = row.GetCell(1).ToString

                    End If

                    If row.GetCell(5) IsNot Nothing Then

                        excelData.xtcj = row.GetCell(5).ToString

                    End If

                    If row.GetCell(7) IsNot Nothing Then

                        excelData.cmtcj = row.GetCell(7).ToString

                    End If
                    If row.GetCell(9) IsNot Nothing Then

                        excelData.lj = row.GetCell(9).ToString

                    End If
                    If row.GetCell(10) IsNot Nothing Then

                        excelData.gj = row.GetCell(10).ToString

                    End If
                    If row.GetCell(11) IsNot Nothing Then

                        excelData.zs = row.GetCell(11).ToString

                    End If
                Else
                    If IsNumeric(excelData.kh) Then
                        If row.GetCell(2) IsNot Nothing Then

                            excelData.zzzgj = row.GetCell(2).ToString

                        End If

                        If row.GetCell(3) IsNot Nothing Then

                            excelData.kzgj = row.GetCell(3).ToString

                        End If
                        If row.GetCell(4) IsNot Nothing Then

                            excelData.yzzgj = row.GetCell(4).ToString

                        End If
                        If row.GetCell(6) IsNot Nothing Then

                            excelData.xbgj = row.GetCell(6).ToString

                        End If
                        If row.GetCell(8) IsNot Nothing Then

                            excelData.cmywbzj = row.GetCell(8).ToString

                        End If

                        If row.GetCell(9) IsNot Nothing Then

                            excelData.lj = row.GetCell(9).ToString

                        End If

                        If row.GetCell(10) IsNot Nothing Then

                            excelData.gj = row.GetCell(10).ToString

                        End If

                        If row.GetCell(11) IsNot Nothing Then

                            excelData.zs = row.GetCell(11).ToString

                        End If

                        If row.GetCell(12) IsNot Nothing Then

                            excelData.zjmqcd = row.GetCell(12).ToString

                        End If
                        If row.GetCell(13) IsNot Nothing Then

                            excelData.yjmqcd = row.GetCell(13).ToString

                        End If
                        If row.GetCell(14) IsNot Nothing Then

                            excelData.zjmqpj = row.GetCell(14).ToString

                        End If
                        If row.GetCell(15) IsNot Nothing Then

                            excelData.zzs = row.GetCell(15).ToString

                        End If
                        If row.GetCell(16) IsNot Nothing Then

                            excelData.yjmqpj = row.GetCell(16).ToString

                        End If
                        If row.GetCell(17) IsNot Nothing Then

                            excelData.yzs = row.GetCell(17).ToString

                        End If
                        If row.GetCell(18) IsNot Nothing Then

                            excelData.cl = row.GetCell(18).ToString

                        End If
                        If row.GetCell(19) IsNot Nothing Then

                            excelData.fjgj = row.GetCell(19).ToString

                        End If

                        If row.GetCell(20) IsNot Nothing Then

                            excelData.dj = row.GetCell(20).ToString

                        End If

                    Else
                        Exit For
                    End If

                End If

                ' 柱号 rows and numeric rows are added in sheet order, so list position matches the
                ' grid row index used when writing back.
                lists.Add(excelData)
            Next
            keyValues.Add(key, lists)
        Next
        ' The form receives every sheet's records, and the import continues only on OK, using its
        ' listGirderExcelDataClass.
        Dim excelDataForm As New GirderExcelDataForm

        excelDataForm.dic = keyValues
        If excelDataForm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If excelDataForm.listGirderExcelDataClass.Count = 0 Then
                Exit Sub
            End If

            ' The record count must equal the visible grid rows, since record i is written to row
            ' i; a header plus three spans needs four records.
            If TableView1.DataControl.VisibleRowCount <> excelDataForm.listGirderExcelDataClass.Count Then
                MsgBox("轴线数量不一致，请先选择正确的料单～", MsgBoxStyle.OkOnly, "提示")
                Exit Sub
            End If
            If TableView1.DataControl.VisibleRowCount = 0 Then
                Exit Sub
            End If

            ' Record 0 fills the header row without blank checks, so a blank cell there overwrites
            ' the existing value with empty text.
            Dim r = DirectCast(TableView1.DataControl.GetRow(0), NewPFBGCalss)
            Dim girderExcelDataClass1 = excelDataForm.listGirderExcelDataClass(0)
            r.JzUp = girderExcelDataClass1.stcj
            r.JzDown = girderExcelDataClass1.xtcj
            r.JzSide = girderExcelDataClass1.cmtcj
            r.Tiepiece = girderExcelDataClass1.lj
            r.Hooppj = girderExcelDataClass1.gj
            r.Limbnum = girderExcelDataClass1.zs

            ' Later rows are updated only from non-blank cells, so empty Excel cells keep the
            ' grid's current values. Left and right support steel also need gInfo.leftObj or
            ' gInfo.rightObj to be present.
            For i As Integer = 1 To TableView1.DataControl.VisibleRowCount - 1
                Dim rInfo = DirectCast(TableView1.DataControl.GetRow(i), NewPFBGCalss)
                Dim excelData = excelDataForm.listGirderExcelDataClass(i)
                If Not String.IsNullOrWhiteSpace(excelData.zzzgj) AndAlso rInfo.gInfo.leftObj IsNot Nothing Then
                    rInfo.Leftsteel = excelData.zzzgj
                End If
                If Not String.IsNullOrWhiteSpace(excelData.kzgj) Then
                    rInfo.Centersteel = excelData.kzgj
                End If
                If Not String.IsNullOrWhiteSpace(excelData.yzzgj) AndAlso rInfo.gInfo.rightObj IsNot Nothing Then
                    rInfo.Rightsteel = excelData.yzzgj
                End If

                If Not String.IsNullOrWhiteSpace(excelData.xbgj) Then
                    rInfo.Bottomsteel = excelData.xbgj
                End If
                If Not String.IsNullOrWhiteSpace(excelData.cmywbzj) Then
                    rInfo.Sidesteel = excelData.cmywbzj
                End If

                If Not String.IsNullOrWhiteSpace(excelData.lj) Then
                    rInfo.Tiepiece = excelData.lj
                End If
                If Not String.IsNullOrWhiteSpace(excelData.gj) Then
                    rInfo.Hooppj = excelData.gj
                End If
                If Not String.IsNullOrWhiteSpace(excelData.zs) Then
                    rInfo.Limbnum = excelData.zs
                End If

                If Not String.IsNullOrWhiteSpace(excelData.zzs) Then
                    rInfo.LeftLimbnum = excelData.zzs
                End If

                If Not String.IsNullOrWhiteSpace(excelData.yzs) Then
                    rInfo.RightLimbnum = excelData.yzs
                End If

                If Not String.IsNullOrWhiteSpace(excelData.zjmqcd) Then
                    rInfo.Leftencryptlentgh = excelData.zjmqcd
                End If
                If Not String.IsNullOrWhiteSpace(excelData.yjmqcd) Then
                    rInfo.Rightencryptlength = excelData.yjmqcd
                End If
                If Not String.IsNullOrWhiteSpace(excelData.zjmqpj) Then
                    rInfo.Leftencryptpj = excelData.zjmqpj
                End If
                If Not String.IsNullOrWhiteSpace(excelData.yjmqpj) Then
                    rInfo.Rightencryptpj = excelData.yjmqpj
                End If
            Next

            ' RefreshData makes the grid show the changed row objects.
            TableView1.DataControl.RefreshData()

        End If
    End Sub

End Class
