' Shows the girder span rows of a Revit document in a DevExpress WPF grid and controls how they
' are edited. Initdata fills `grid` with NewPFBGCalss rows built from `reObj`. ShowingEditor
' decides which cells may open an editor, based on the lock checkbox, the stair mode, the column's
' visible index, whether the row is row 0, and the girder's neighbour objects. The three
' button-edit columns open a limb chooser whose result is written back into the focused cell.
' CellValueChanged recomputes limb formulas, saves the edited column through updateColumnValue,
' then reloads everything with Initdata and restores focus, so `m_doc` must be set before any
' edit.
Imports System.Data.OleDb
Imports System.Data.SqlServerCe
Imports RebarUseControl.CommonConvert
Imports System.Windows.Controls.DataGridRow

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExternalService

Imports RevitLib
Imports RebarLib
Imports RebarFunc
Imports SqlDbOperating
Imports RebarEngine
Imports BaseControlLib
Imports Func
Imports RebarFunc.GirderBandedView
Imports RebarEngine.[Public]

Imports DevExpress.Xpf.Data
Imports DevExpress.Xpf.Editors
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid

Partial Public Class GirderBandedGridViewWpf
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Document used by every property read and element lookup here, including the reload after
    ''' each cell edit.
    ''' </summary>
    Public m_doc As Document
    ''' <summary>
    ''' Passed to GetGriderKsCol when Initdata rebuilds the rows.
    ''' </summary>
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    ''' <summary>
    ''' When checked, TableView1_ShowingEditor cancels every editor, so the whole grid becomes
    ''' read-only.
    ''' </summary>
    Friend WithEvents BeamEditedCheck As Global.DevExpress.Xpf.Editors.CheckEdit
    Public WithEvents grid As Global.DevExpress.Xpf.Grid.GridControl
    Friend WithEvents LeftLimbnum As Global.DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents RightLimbnum As Global.DevExpress.Xpf.Grid.GridColumn
    Public WithEvents TableView1 As Global.DevExpress.Xpf.Grid.TableView

    '获取单根独立梁对象属性-拼装工程信息-根据ELmid 返回拼装的字符串数组
    Private Function getdjxx(ByVal doc As Document, ByVal eleids As List(Of ElementId)) As List(Of String)
        ' Collects the ids from the stored records that still resolve to elements in the document;
        ' these ids are handed to GetKDGirdersDj.
        Dim ids As New List(Of ElementId)
        Dim elels As New List(Of Element)
        For Each eleid As ElementId In eleids
            elels.Add(doc.GetElement(eleid))
        Next

        Dim oristrid As New List(Of String)
        Dim propertyvalue As String
        For Each ele As Element In elels
            ' The property holds records separated by ";", and each record has comma-separated
            ' fields whose first field is an element id number. An empty value adds no records.
            propertyvalue = RevitDBOClass.GetPropertyValue(ele, SysParameterStrings.G_Standard_EleInfo)
            If propertyvalue <> "" Then
                oristrid.AddRange(Split(propertyvalue, ";").ToList())
            End If
        Next
        Dim revitIdArr() As String
        Dim strid As String = ""
        For Each strline As String In oristrid
            revitIdArr = Split(strline, ",")
            ' Rebuilds all records into one ";" string so that the same list can be split again
            ' after GetKDGirdersDj has filled `dic`.
            strid = strid & strline & ";"
            If doc.GetElement(New ElementId(revitIdArr(0))) IsNot Nothing Then
                ids.Add(New ElementId(revitIdArr(0)))
            End If
        Next
        strid = strid.TrimEnd(";")
        Dim dic As New Collection
        ' Fills `dic` with NewGriderInfo entries. It runs before the empty check below, so it is
        ' called even when no records were found.
        RebarGriderClass.GetKDGirdersDj(doc, doc.Application, elels, ids, dic)
        Dim objstrs() As String = Split(strid, ";")
        ' With no records, strid is "", and Split returns a single empty string, so an empty list
        ' is returned.
        If objstrs(0) = "" Then
            Return New List(Of String)
        End If
        '先获取所有的id
        Dim objids As New List(Of String)
        Dim objelids As New List(Of ElementId)
        For Each objstr As String In objstrs
            Dim infoes() As String = Split(objstr, ",")
            If Not objids.Contains(infoes(0)) Then
                objelids.Add(New ElementId(infoes(0)))
            End If
            objids.Add(infoes(0))
            Dim modid As New ElementId(infoes(0))
        Next
        Dim objfid As New List(Of String)
        ' Collection indexes start at 1. Every entry contributes the id of its leftObj, and only
        ' the last entry also contributes its rightObj. For example, with three spans the order is
        ' left1, left2, left3, right3. Integer ids become strings when added to objfid.
        For i As Integer = 1 To dic.Count
            Dim objinfo As NewGriderInfo = dic.Item(i)
            If i = dic.Count Then
                If objinfo.leftObj IsNot Nothing Then
                    objfid.Add(objinfo.leftObj.element.Id.IntegerValue)
                End If
                If objinfo.rightObj IsNot Nothing Then
                    objfid.Add(objinfo.rightObj.element.Id.IntegerValue)
                End If
                Exit For
            End If
            If objinfo.leftObj IsNot Nothing Then
                objfid.Add(objinfo.leftObj.element.Id.IntegerValue)
            End If
        Next
        Dim objstrout As New List(Of String)
        For Each iid As String In objfid
            ' Records are output in the order of the ids in objfid, so the result follows the span
            ' order and not the property order. A record that matches several ids is added several
            ' times.
            For Each objstr As String In objstrs
                Dim infoes() As String = Split(objstr, ",")
                If iid = infoes(0) Then
                    objstrout.Add(objstr)
                End If
            Next
        Next
        ' Distinct removes repeated records and keeps the first position of each.
        Dim retobjstrout As List(Of String) = objstrout.Distinct().ToList()
        Return retobjstrout
    End Function
    Public Sub Initdata(ByVal doc As Document)
        ' Fills `reObj` from the first element in `curEle`. If nothing is found, the grid keeps
        ' its previous ItemsSource.
        RebarFunc.RebarGriderClass.GetGriderKsCol(doc, m_app, curEle(0), reObj)
        If reObj.Count = 0 Then
            Exit Sub
        End If
        Dim newlist As List(Of RebarFunc.NewPFBGCalss) = GetGridDataSource(doc, reObj)
        grid.ItemsSource = newlist
    End Sub

    Private Sub TableView1_ShowingEditor(sender As Object, e As Global.DevExpress.Xpf.Grid.ShowingEditorEventArgs) Handles TableView1.ShowingEditor
        If BeamEditedCheck.IsChecked Then
            e.Cancel = True
            Exit Sub
        End If
        ' Stair girders follow a smaller set of column rules, chosen by `isStairGirder`.
        If isStairGirder Then
            SetStairPfEditor(e)
        Else
            SetPFSYEditor(e)
        End If
    End Sub
    Private Sub SetPFSYEditor(ByVal e As DevExpress.Xpf.Grid.ShowingEditorEventArgs)
        ' Columns 2, 6 and 8 can be edited only on row 0. Columns 3, 4, 5, 7, 9 and 13 to 19 can
        ' be edited only on the other rows. Columns 0, 1 and 10 to 12 are not restricted here.
        ' Each check can only set Cancel, so a later check never re-enables a cell.
        If e.Column.VisibleIndex = 2 AndAlso e.RowHandle > 0 Then
            e.Cancel = True
        End If
        If e.Column.VisibleIndex = 3 AndAlso e.RowHandle = 0 Then
            e.Cancel = True
        End If
        If e.Column.VisibleIndex = 4 AndAlso e.RowHandle = 0 Then
            e.Cancel = True
        End If
        If e.Column.VisibleIndex = 5 AndAlso e.RowHandle = 0 Then
            e.Cancel = True
        End If
        If e.Column.VisibleIndex = 6 AndAlso e.RowHandle > 0 Then
            e.Cancel = True
        End If
        If e.Column.VisibleIndex = 7 AndAlso e.RowHandle = 0 Then
            e.Cancel = True
        End If
        If e.Column.VisibleIndex = 8 AndAlso e.RowHandle > 0 Then
            e.Cancel = True
        End If
        If e.Column.VisibleIndex = 9 AndAlso e.RowHandle = 0 Then
            e.Cancel = True
        End If
        If e.Column.VisibleIndex = 13 AndAlso e.RowHandle = 0 Then
            e.Cancel = True
        End If
        If e.Column.VisibleIndex = 14 AndAlso e.RowHandle = 0 Then
            e.Cancel = True
        End If
        If e.Column.VisibleIndex = 15 AndAlso e.RowHandle = 0 Then
            e.Cancel = True
        End If
        If e.Column.VisibleIndex = 17 AndAlso e.RowHandle = 0 Then
            e.Cancel = True
        End If
        '第一排贯通钢筋
        If e.Column.VisibleIndex = 19 AndAlso e.RowHandle = 0 Then
            e.Cancel = True
        End If
        If (e.Column.VisibleIndex = 16 OrElse e.Column.VisibleIndex = 18) AndAlso e.RowHandle = 0 Then
            e.Cancel = True
        End If
        Dim RowHandle As Integer = e.RowHandle
        Dim GFK As NewPFBGCalss = TableView1.DataControl.GetRow(RowHandle)
        '左右节点标识不存在的时候退出
        If GFK.gInfo IsNot Nothing Then
            ' A "左节点" flag swaps the sides. Column 3 then needs a rightObj and column 5 needs a
            ' leftObj. Any other value, including an empty one, needs leftObj for column 3 and
            ' rightObj for column 5.
            Dim jdcheck = RevitDBOClass.GetPropertyValue(GFK.gInfo.Obj.element, DBObjectPropertyStrings.G_Standard_Griderndflag, m_doc)
            If jdcheck = "左节点" Then
                If e.Column.VisibleIndex = 3 AndAlso GFK.gInfo.rightObj Is Nothing Then
                    e.Cancel = True
                End If
            Else
                If e.Column.VisibleIndex = 3 AndAlso GFK.gInfo.leftObj Is Nothing Then
                    e.Cancel = True
                End If
            End If
            If jdcheck = "左节点" Then
                If e.Column.VisibleIndex = 5 AndAlso GFK.gInfo.leftObj Is Nothing Then
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                If e.Column.VisibleIndex = 5 AndAlso GFK.gInfo.rightObj Is Nothing Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
            Exit Sub
        End If
    End Sub
    Private Sub SetStairPfEditor(ByVal e As DevExpress.Xpf.Grid.ShowingEditorEventArgs)
        ' The stair rules keep the row-0 split for columns 2, 3, 5, 6 and 8 only, and leave
        ' columns 4, 7 and above 8 open.
        If e.Column.VisibleIndex = 2 AndAlso e.RowHandle > 0 Then
            e.Cancel = True
        End If
        If e.Column.VisibleIndex = 3 AndAlso e.RowHandle = 0 Then
            e.Cancel = True
        End If
        If e.Column.VisibleIndex = 5 AndAlso e.RowHandle = 0 Then
            e.Cancel = True
        End If
        If e.Column.VisibleIndex = 6 AndAlso e.RowHandle > 0 Then
            e.Cancel = True
        End If
        If e.Column.VisibleIndex = 8 AndAlso e.RowHandle > 0 Then
            e.Cancel = True
        End If
        Dim RowHandle As Integer = e.RowHandle
        Dim GFK As NewPFBGCalss = TableView1.DataControl.GetRow(RowHandle)
        '左右节点标识不存在的时候退出
        If GFK.gInfo IsNot Nothing Then

            '右向主梁
            If e.Column.VisibleIndex = 3 AndAlso GFK.gInfo.leftObj Is Nothing Then
                e.Cancel = True
                Exit Sub
            End If
            '左向主梁
            If e.Column.VisibleIndex = 5 AndAlso GFK.gInfo.rightObj Is Nothing Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    Private Sub ButtonEditSettings1_DefaultButtonClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ButtonEditSettings1.DefaultButtonClick

        Dim GFK As NewPFBGCalss = TableView1.DataControl.SelectedItem
        ' The three buttons differ only in which limb id of the selected row they pass on: the
        ' middle limb, the left limb or the right limb.
        SetLinbNumClick(GFK, GFK.LimbId)
    End Sub
    Private Sub ButtonEditSettings2_DefaultButtonClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ButtonEditSettings2.DefaultButtonClick

        Dim GFK As NewPFBGCalss = TableView1.DataControl.SelectedItem
        SetLinbNumClick(GFK, GFK.LeftLimbId)
    End Sub
    Private Sub ButtonEditSettings3_DefaultButtonClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ButtonEditSettings3.DefaultButtonClick

        Dim GFK As NewPFBGCalss = TableView1.DataControl.SelectedItem
        SetLinbNumClick(GFK, GFK.RightLimbId)
    End Sub
    '设置肢数回调函数
    Private Sub SetLinbNumClick(ByVal GFK As NewPFBGCalss, LimbId As String)
        If TableView1.DataControl.SelectedItem Is Nothing Then Exit Sub
        Dim col As Collection = GFK.JzColValue
        Dim pubid As Integer = GFK.Pubid
        Dim classTypeName As String = DBOperationClass.GetClassTypeBypubId(DBOperationClass.GetPubId(pubid))
        '获取到当前梁的Element（梁段信息）
        Dim oneEle As Element = Nothing
        ' The calculation base is built from a family type. An instance is resolved to its Symbol.
        ' If no element is attached, the Revit id is looked up from `pubid`.
        If GFK.EleIns IsNot Nothing Then
            If TypeOf GFK.EleIns Is FamilySymbol Then
                oneEle = TryCast(GFK.EleIns, FamilySymbol)
            ElseIf TypeOf GFK.EleIns Is FamilyInstance Then
                oneEle = TryCast(GFK.EleIns, FamilyInstance).Symbol
            End If
        End If
        If oneEle Is Nothing Then
            Dim Rid As Integer = SqlRebarData.GetRevitidByInsId(pubid)
            oneEle = m_doc.GetElement(New ElementId(Rid))
        End If
        Dim gid As String = ""
        If col.Contains("跨号") Then
            gid = col("跨号").ToString()
        End If
        Dim LimbNum As Integer = 0
        ' A numeric limb id takes priority over the "跨号" value from JzColValue, and both are
        ' converted to Integer. For example, LimbId "" and gid "" give 0, which becomes 16. LimbId
        ' "4" gives 4.
        If GFK IsNot Nothing AndAlso IsNumeric(LimbId) Then
            LimbNum = LimbId
        ElseIf gid IsNot Nothing AndAlso gid <> "" Then
            LimbNum = gid
        End If
        '第一次使用2只有传入的数据为16的时候才是2支
        If LimbNum = 0 OrElse LimbNum = 2 Then
            LimbNum = 16
        End If
        Dim sbt As String = col("上部钢筋图").ToString()
        Dim xbt As String = col("下部钢筋图").ToString()
        ' If any left, centre or right steel text exists, the largest one replaces a diagram. For
        ' the default girder type it replaces the bottom diagram; for other types it replaces the
        ' top diagram, called with True. Bottomsteel then overrides the opposite diagram, so the
        ' default girder type swaps the top and bottom roles.
        If GFK.Centersteel.Length > 0 OrElse GFK.Leftsteel.Length > 0 OrElse GFK.Rightsteel.Length > 0 Then
            If (classTypeName.Equals(ObjectName.G_DefaultGirderObjectRevitType)) Then
                xbt = RebarEngine.BeamCheckClass.GetMaxGSBeamInfo(GFK.Leftsteel, GFK.Centersteel, GFK.Rightsteel)
            Else
                sbt = RebarEngine.BeamCheckClass.GetMaxGSBeamInfo(GFK.Leftsteel, GFK.Centersteel, GFK.Rightsteel, True)
            End If

        End If
        If GFK.Bottomsteel.Length > 0 Then
            If (classTypeName.Equals(ObjectName.G_DefaultGirderObjectRevitType)) Then
                sbt = GFK.Bottomsteel
            Else
                xbt = GFK.Bottomsteel
            End If

        End If

        Dim sf As MxDrawFunction.LimbChooseForm = New MxDrawFunction.LimbChooseForm()
        BaseControlLib.ControlHelper.FormTool.SetFormCurrentScreen(sf)
        sf.sbtcj = sbt
        sf.xbtcj = xbt
        sf.isPFSR = True
        Dim calbase As RebarEngine.Calculate.CalBase = RebarEngine.PubModule.CalDoc.CreateCalBaseType(oneEle.Id.IntegerValue)
        sf.Init(calbase, pubid, "普通标筋", col, LimbNum, gid, True)
        ' The dialog is modal and owned by the window behind `pub_handle`. Only OK writes the
        ' chosen `gjid` into the focused row's current column. An error while writing is ignored,
        ' but the grid is still refreshed.
        If sf.ShowDialog(System.Windows.Forms.Control.FromHandle(pub_handle)) = System.Windows.Forms.DialogResult.OK Then
            Try
                grid.SetCellValue(TableView1.FocusedRowHandle, TableView1.DataControl.CurrentColumn, sf.gjid.ToString())
            Catch ex As Exception

            End Try
            grid.RefreshData()
        End If
        ' The hint appears whenever the dialog sets `isShowMsg`, whether or not OK was pressed.
        If sf.isShowMsg Then
            MsgBox("请检查系统插筋箍筋下拉内容，如含有插筋信息，请手动生成！", vbInformation, "提示")
        End If
    End Sub
    Private Sub TableView1_CellValueChanged(sender As Object, e As Global.DevExpress.Xpf.Grid.CellValueChangedEventArgs) Handles TableView1.CellValueChanged

        ' During batch updates, all recalculation, saving and reloading below is skipped.
        If IsBatchUpdate = True Then
            Exit Sub
        End If
        If (CType(TableView1.DataControl.GetRow(e.RowHandle), RebarFunc.NewPFBGCalss)).Ks = "跨号" Then
            RebarFunc.RebarDbClass.IsUpdatGirderProper = True
            Dim curRowNewPfBgCalss As RebarFunc.NewPFBGCalss = Me.TableView1.DataControl.GetRow(e.RowHandle)
            Dim colHeader = e.Column.Header
            ' AndAlso binds tighter than OrElse, so this is true only for the headers "左肢", "右肢"
            ' and "中间跨面筋". An edit to "底筋" makes the inner OrElse true and the whole condition
            ' false.
            If Not (colHeader <> "左肢" AndAlso colHeader <> "右肢" AndAlso colHeader <> "中间跨面筋" OrElse colHeader = "底筋") Then
                Dim IsNeedUpdateOther As Boolean = False
                ' Starts at row 1, so the edited span row itself is never recalculated. Each limb
                ' column with an id gets a formula from that row's own limb number, centre steel
                ' and bottom steel, combined with the edited span row.
                For index = 1 To Me.TableView1.DataControl.VisibleRowCount - 1
                    Dim newPFBG As RebarFunc.NewPFBGCalss = Me.TableView1.DataControl.GetRow(index)

                    Dim FormulaStrForColumn As String = ""
                    If newPFBG.LimbId <> "" Then
                        FormulaStrForColumn = Me.GetGirderGjzs(newPFBG.Limbnum, newPFBG.Centersteel, newPFBG.Bottomsteel, curRowNewPfBgCalss)
                    End If
                    If FormulaStrForColumn.Length > 0 Then
                        ' The result is written to the backing field and not the property, so no
                        ' further change handling runs. An empty result leaves the old value in
                        ' place. RefreshData afterwards redraws the rows.
                        newPFBG._limbnum = FormulaStrForColumn
                    End If

                    FormulaStrForColumn = ""
                    If newPFBG.LeftLimbId <> "" Then
                        FormulaStrForColumn = Me.GetGirderGjzs(newPFBG.LeftLimbnum, newPFBG.Centersteel, newPFBG.Bottomsteel, curRowNewPfBgCalss)
                    End If

                    If FormulaStrForColumn.Length > 0 Then
                        newPFBG._leftlimbnum = FormulaStrForColumn
                    End If

                    FormulaStrForColumn = ""
                    If newPFBG.RightLimbId <> "" Then
                        FormulaStrForColumn = Me.GetGirderGjzs(newPFBG.RightLimbnum, newPFBG.Centersteel, newPFBG.Bottomsteel, curRowNewPfBgCalss)
                    End If

                    If FormulaStrForColumn.Length > 0 Then
                        newPFBG._rightlimbnum = FormulaStrForColumn
                    End If
                Next
                Me.TableView1.DataControl.RefreshData()
            End If
            If PubpropertyWpf IsNot Nothing Then
                PubpropertyWpf.InsElm = Nothing
            End If
        End If
        Dim propertyName As String = ""
        ' Maps the column header to a property name. Columns without a mapping are not saved, but
        ' the grid is still reloaded below.
        GetRowHandle(e.Column.Header, propertyName)
        If propertyName IsNot Nothing AndAlso propertyName <> "" Then
            Me.updateColumnValue(e.RowHandle, propertyName)
        End If
        Try
            '重新加载数据源后行会消失，所以要重新定位到新的数据源中的行，然后重新设置列和行
            Dim column0 As ColumnBase = TableView1.DataControl.CurrentColumn
            Dim rowhandle0 As Integer = TableView1.FocusedRowHandle
            Dim column As ColumnBase = TableView1.DataControl.CurrentColumn
            ' Initdata replaces ItemsSource. The column and the row handle are captured first so
            ' that the editor can be reopened at the same position. If the reload or the refocus
            ' fails, the error message is shown in a box.
            Initdata(m_doc)
            TableView1.DataControl.CurrentColumn = column0
            TableView1.FocusedRowHandle = rowhandle0
            TableView1.ShowEditor()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "")
        End Try
    End Sub

End Class
