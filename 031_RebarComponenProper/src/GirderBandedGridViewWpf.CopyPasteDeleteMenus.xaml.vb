' Context-menu and toolbar handlers for the girder rebar grid (TableView1), whose rows are
' NewPFBGCalss objects. Copy keeps the selected row in the shared field obj and paste merges its
' non-empty fields into another row. Delete clears grid cells, and the copy-to-floor and rebar
' actions gather target elements. Each of these actions hands its data to m_Handler and raises
' m_ExEvent, so the Revit-side work runs later through the external event. The handler's fields
' are always set before ExternalEventRaise, since the handler reads them only when the event
' executes; IsBatchUpdate is held True while several cells are rewritten.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Markup
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls
Imports Autodesk.Revit.UI.Events
Imports System.IO
Imports SqlDbOperating
Imports System.Data.OleDb
Imports RevitLib
Imports RebarFunc
Imports Func
Imports MxDrawFunction

Partial Public Class GirderBandedGridViewWpf
    Inherits System.Windows.Controls.UserControl
    Implements IDockablePaneProvider, IComponentConnector



    ''' <summary>
    ''' Nothing is copied into a buffer here: the selected row object itself is kept in obj, so
    ''' later edits to that row are what a later paste will see.
    ''' </summary>
    Private Sub MenCopy_Click(sender As Object, e As RoutedEventArgs)
        If Me.TableView1.DataControl.VisibleRowCount = 0 Then
            Return
        End If
        If Me.TableView1.DataControl.SelectedItem Is Nothing Then
            Return
        End If


        obj = DirectCast(Me.TableView1.DataControl.SelectedItem, NewPFBGCalss)
        ' Rows whose Ks equals "跨" are refused as a copy source, and obj then still holds that
        ' refused row.
        If obj.Ks = "跨" Or obj Is Nothing Then
            MsgBox("请选中一处有数据的钢筋单元格进行粘贴!", MsgBoxStyle.OkOnly, RevitInfo)
            Return
        End If
        If obj IsNot Nothing Then
            MsgBox("复制成功!", MsgBoxStyle.OkOnly, RevitInfo)
        Else
            MsgBox("请先选择要复制的单元格!", MsgBoxStyle.OkOnly, RevitInfo)
        End If
    End Sub
    ''' <summary>
    ''' Pastes by merging field by field from obj into the selected row. A source field is copied
    ''' only when it is neither Nothing nor empty, so blanks never erase target data. For example, a
    ''' source with Leftsteel = "" and Centersteel set changes only the target's Centersteel.
    ''' </summary>
    Private Sub MenPaste_Click(sender As Object, e As RoutedEventArgs)
        If Me.TableView1.DataControl.VisibleRowCount = 0 Then
            Return
        End If
        If Me.TableView1.DataControl.SelectedItem Is Nothing Then
            Return
        End If
        Dim obj1 As NewPFBGCalss = DirectCast(Me.TableView1.DataControl.SelectedItem, NewPFBGCalss)
        If obj1.Ks = "跨" Or obj1 Is Nothing Then
            MsgBox("请选中一处有数据的钢筋单元格再进行键盘粘贴命令粘贴钢筋!", MsgBoxStyle.OkOnly, RevitInfo)
            Return
        End If
        If obj IsNot Nothing Then
            ' selObj and obj1 are the same selected row; selObj is only read in the limb check
            ' below.
            Dim selObj As NewPFBGCalss = DirectCast(Me.TableView1.DataControl.SelectedItem, NewPFBGCalss)

            If obj.Leftsteel IsNot Nothing Then
                If obj.Leftsteel.Length <> 0 Then
                    ' Left steel is pasted only when the target's gInfo has a leftObj; otherwise
                    ' the target keeps its own value.
                    If obj1.gInfo.leftObj Is Nothing Then
                    Else
                        obj1.Leftsteel = obj.Leftsteel
                    End If

                End If
            End If
            If obj.Centersteel IsNot Nothing Then
                If obj.Centersteel.Length <> 0 Then
                    obj1.Centersteel = obj.Centersteel
                End If
            End If
            If obj.Rightsteel IsNot Nothing Then
                If obj.Rightsteel.Length <> 0 Then
                    ' Right steel follows the same rule using gInfo.rightObj.
                    If obj1.gInfo.rightObj Is Nothing Then
                    Else
                        obj1.Rightsteel = obj.Rightsteel
                    End If

                End If
            End If
            If obj.Bottomsteel IsNot Nothing Then
                If obj.Bottomsteel.Length <> 0 Then
                    obj1.Bottomsteel = obj.Bottomsteel
                End If
            End If
            If obj.Sidesteel IsNot Nothing Then
                If obj.Sidesteel.Length <> 0 Then
                    obj1.Sidesteel = obj.Sidesteel
                End If
            End If
            If obj.Tiepiece IsNot Nothing Then
                If obj.Tiepiece.Length <> 0 Then
                    obj1.Tiepiece = obj.Tiepiece
                End If
            End If
            If obj.Hooppj IsNot Nothing Then
                If obj.Hooppj.Length <> 0 Then
                    obj1.Hooppj = obj.Hooppj
                End If
            End If

            ' The middle limb number is pasted only when the target has none yet, and its LimbId
            ' travels with it so the pair stays consistent.
            If obj.Limbnum IsNot Nothing AndAlso (selObj.Limbnum Is Nothing OrElse selObj.Limbnum = "") Then
                obj1.LimbId = obj.LimbId
                obj1.Limbnum = obj.Limbnum
            End If
            ' Unlike the text fields above, left and right limb data are pasted whenever the
            ' source value is not Nothing, even if it is an empty string.
            If obj.LeftLimbnum IsNot Nothing Then
                obj1.LeftLimbnum = obj.LeftLimbnum
                obj1.LeftLimbId = obj.LeftLimbId
            End If
            If obj.RightLimbnum IsNot Nothing Then
                obj1.RightLimbnum = obj.RightLimbnum
                obj1.RightLimbId = obj.RightLimbId
            End If

            If obj.Leftencryptlentgh IsNot Nothing Then
                If obj.Leftencryptlentgh.Length <> 0 Then
                    obj1.Leftencryptlentgh = obj.Leftencryptlentgh
                End If
            End If
            If obj.Rightencryptlength IsNot Nothing Then
                If obj.Rightencryptlength.Length <> 0 Then
                    obj1.Rightencryptlength = obj.Rightencryptlength
                End If
            End If

            If obj.Leftencryptpj IsNot Nothing Then
                If obj.Leftencryptpj.Length <> 0 Then
                    obj1.Leftencryptpj = obj.Leftencryptpj
                End If
            End If
            If obj.Rightencryptpj IsNot Nothing Then
                If obj.Rightencryptpj.Length <> 0 Then
                    obj1.Rightencryptpj = obj.Rightencryptpj
                End If
            End If
            If obj.Secondwidth IsNot Nothing Then
                If obj.Secondwidth.Length <> 0 Then
                    obj1.Secondwidth = obj.Secondwidth
                End If
            End If
            If obj.Additionhoop IsNot Nothing Then
                If obj.Additionhoop.Length <> 0 Then
                    obj1.Additionhoop = obj.Additionhoop
                End If
            End If
            If obj.Hangsteel IsNot Nothing Then
                If obj.Hangsteel.Length <> 0 Then
                    obj1.Hangsteel = obj.Hangsteel
                End If
            End If

            ' The edits were made on the row objects directly, so the grid is refreshed to display
            ' them.
            Me.TableView1.DataControl.RefreshData()

        Else
            MsgBox("请先复制一个钢筋信息,然后才可以粘贴钢筋!", MsgBoxStyle.OkOnly, RevitInfo)
        End If
    End Sub
    ''' <summary>
    ''' Clears the current column for every visible row from row handle 1 onward; row handle 0 is
    ''' not touched. For each row, it resolves a column name and passes it with the PFSR element
    ''' list to GetPfsrEle, which fills addList and DelList.
    ''' </summary>
    Private Sub MenDel_Click(sender As Object, e As RoutedEventArgs) Handles MenDel.Click
        If Me.TableView1.DataControl.VisibleRowCount = 0 Then
            Return
        End If
        Dim addList As New List(Of Element)
        Dim DelList As New List(Of Element)
        Try

            Dim pfsrobjList = New List(Of Element)
            ' PFSR elements are collected once, before the loop, and shared by every GetPfsrEle
            ' call.
            pfsrobjList.AddRange(GetRevitElementClass.GetElementByClassName(m_doc, "PFSR"))
            IsBatchUpdate = True

            '需将列数据属性得到
            For rowhandle = 1 To Me.TableView1.DataControl.VisibleRowCount - 1
                ' The cell is blanked before the column name is checked, so rows skipped by
                ' Continue For are still cleared in the grid.
                grid.SetCellValue(rowhandle, TableView1.DataControl.CurrentColumn, "")
                Dim colName As String = ""
                GetRowHandle(TableView1.DataControl.CurrentColumn.Header, colName)
                ' In the 箍筋 column, rows whose Ks is "PFSR" are treated under the name "PFSR"
                ' instead of 箍筋.
                If CStr(TableView1.DataControl.CurrentColumn.Header) = "箍筋" Then
                    colName = If(CType(TableView1.DataControl.GetRow(rowhandle), NewPFBGCalss).Ks = "PFSR", "PFSR", "箍筋")
                End If
                If colName Is Nothing OrElse colName = "" Then
                    Continue For
                End If
                GetPfsrEle(pfsrobjList, rowhandle, colName, addList, DelList)

            Next
            MsgBox("删除完毕!", MsgBoxStyle.OkOnly, RevitInfo)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, RevitInfo)
        Finally
            ' Reset in Finally so a failure inside the loop does not leave batch mode switched on.
            IsBatchUpdate = False
        End Try

        ' This runs after the Try block whether or not the loop threw, so the handler gets
        ' whatever addList held at that point.
        m_Handler.m_Event = EnumGirderEvent.UpdatePFSR
        m_Handler.col = reObj
        m_Handler.UpdataPFSRList = addList
        ExternalEventRaise(m_ExEvent)
    End Sub
    ''' <summary>
    ''' Copies the current span's data to other elements on the same level. A target must not be
    ''' part of the current span set, must have the same 名称 value as curEle(0), and must have the
    ''' same element Name.
    ''' </summary>
    Private Sub MenYYName_Click(sender As Object, e As RoutedEventArgs) Handles MenYYName.Click
        If Me.TableView1.DataControl.VisibleRowCount = 0 Then
            Return
        End If

        Dim ksStr As String = GetPropertyValue(curEle(0), "名称", m_doc)

        ' Rebuilds reObj for the current element before its element ids are read.
        Call GetGriderKsCol(m_doc, m_app,
            ele, reObj)
        Dim eleIdList = New List(Of ElementId)
        GetObjEleList(reObj, eleIdList)

        Dim Luceng As String = ""
        ' Luceng is the level text from SCHEDULE_LEVEL_PARAM; it is used only in the second
        ' not-found message.
        If m_doc.GetElement(curEle(0).Id).get_Parameter(BuiltInParameter.SCHEDULE_LEVEL_PARAM) IsNot Nothing Then
            Luceng = m_doc.GetElement(curEle(0).Id).get_Parameter(BuiltInParameter.SCHEDULE_LEVEL_PARAM).AsValueString()
        End If
        ' ksEleList is filled from the same reObj as eleIdList; it is used only to exclude the
        ' span's own elements from the targets.
        Dim ksEleList = New List(Of ElementId)
        GetObjEleList(reObj, ksEleList)



        Dim fl As Level = GetElemFloorLevel(m_doc, curEle(0))
        Dim allobjList = DirectCast(GetRevitElementClass.GetElementByClassName(m_doc, ksStr, fl), List(Of Element))
        Dim eleLevelIdDic As Dictionary(Of ElementId, String) = New Dictionary(Of ElementId, String)
        ' Each candidate's id is mapped to the level id of curEle(0); a duplicate id keeps its
        ' first entry.
        For Each t In allobjList
            If eleLevelIdDic.ContainsKey(t.Id) Then
            Else
                eleLevelIdDic.Add(t.Id, fl.Id.ToString)
            End If
        Next

        If allobjList Is Nothing OrElse allobjList.Count = 0 Then
            MsgBox("楼层中不存在名称为【" & ksStr & "】的图元,请先添加到本层并设置好相同的梁跨名称后再复制钢筋信息", vbInformation, RevitInfo)
            Return
        End If
        Dim selObjList = New List(Of Element)

        ' The candidate must pass all three filters. For example, an element with the same 名称 but
        ' a different Name is skipped, and so is any element already in the span set.
        For Each t In allobjList
            If ksEleList.Contains(t.Id) Then
                Continue For
            End If
            If GetPropertyValue(t, "名称", m_doc) <> ksStr Then
                Continue For
            End If
            If t.Name = curEle(0).Name Then
                selObjList.Add(t)
            End If

        Next
        If selObjList.Count = 0 Then
            MsgBox("楼层中不存在名称为【" & ksStr & Luceng & "】的图元,请先添加到本层并设置好相同的梁跨名称后再复制钢筋信息", vbInformation, RevitInfo)
            Return
        End If

        ' ksCol1 and the handler share the same reObj collection; eleIdList gives the source
        ' elements and list gives the targets for CopyGirderKsData.
        ksCol1 = reObj
        m_Handler.EleListAndLevlIdDic = eleLevelIdDic
        m_Handler.col = reObj

        m_Handler.list = selObjList
        m_Handler.eleIdList = eleIdList
        m_Handler.curEle = curEle
        m_Handler.m_Event = EnumGirderEvent.CopyGirderKsData
        ExternalEventRaise(m_ExEvent)


    End Sub

    ''' <summary>
    ''' Same-floor copy where the user picks targets in the CopyMeFloor dialog, which receives the
    ''' current element, its level and the stair flag. Cancel stops before reObj is rebuilt or the
    ''' event is raised.
    ''' </summary>
    Private Sub MenCopyThisFloor_Click(sender As Object, e As RoutedEventArgs) Handles MenCopyThisFloor.Click
        If Me.TableView1.DataControl.VisibleRowCount = 0 Then
            Return
        End If
        Dim CopyMeFloor As New CopyMeFloor
        CopyMeFloor.m_doc = m_doc
        CopyMeFloor.m_app = m_app
        Dim levEle As Level = GetElemFloorLevel(m_doc, curEle(0))
        CopyMeFloor.CptOurEle = curEle(0)
        CopyMeFloor.isStairGirder = isStairGirder

        CopyMeFloor.LevelEle = levEle
        CopyMeFloor.ShowDialog()
        If CopyMeFloor.DialogResult = Forms.DialogResult.Cancel Then
            Return
        End If
        Dim ksStr As String = GetPropertyValue(curEle(0), "名称", m_doc)

        Call GetGriderKsCol(m_doc, m_app,
         ele, reObj)
        Dim eleIdList = New List(Of ElementId)
        GetObjEleList(reObj, eleIdList)
        ksCol1 = reObj
        m_Handler.eleIdList = eleIdList
        m_Handler.col = reObj
        ' Targets come from the dialog's RefListEle instead of a name search.
        m_Handler.list = CopyMeFloor.RefListEle
        m_Handler.curEle = curEle
        m_Handler.m_Event = EnumGirderEvent.CopyGirderKsData
        ExternalEventRaise(m_ExEvent)

    End Sub

    ''' <summary>
    ''' Other-floor copy through the CopyQtFloor dialog; here the dialog supplies both the target
    ''' list and the element-to-level dictionary given to the handler.
    ''' </summary>
    Private Sub MenCopyQtFloor_Click(sender As Object, e As RoutedEventArgs) Handles MenCopyQtFloor.Click
        If Me.TableView1.DataControl.VisibleRowCount = 0 Then
            Return
        End If
        Dim CopyQtFloor As New CopyQtFloor
        CopyQtFloor.m_doc = m_doc
        CopyQtFloor.m_app = m_app
        Dim levEle As Level = GetElemFloorLevel(m_doc, curEle(0))
        CopyQtFloor.CptOurEle = curEle(0)
        CopyQtFloor.LevelEle = levEle
        CopyQtFloor.isStairGirder = isStairGirder
        If CopyQtFloor.ShowDialog() = Forms.DialogResult.Cancel Then
            Return
        End If

        Dim ksStr As String = GetPropertyValue(curEle(0), "名称", m_doc)

        Call GetGriderKsCol(m_doc, m_app,
            ele, reObj)
        Dim eleIdList = New List(Of ElementId)
        GetObjEleList(reObj, eleIdList)
        ksCol1 = reObj

        m_Handler.EleListAndLevlIdDic = CopyQtFloor.EleListAndLevlIdDic
        m_Handler.col = reObj
        m_Handler.eleIdList = eleIdList
        m_Handler.list = CopyQtFloor.RefListEle
        m_Handler.curEle = curEle
        m_Handler.m_Event = EnumGirderEvent.CopyGirderKsData
        ExternalEventRaise(m_ExEvent)

    End Sub

    ''' <summary>
    ''' Sends the current elements and the command data to the handler as a OneRebar request; no
    ''' grid data is passed.
    ''' </summary>
    Private Sub MenRebar_Click(sender As Object, e As RoutedEventArgs) Handles MenRebar.Click
        If Me.TableView1.DataControl.VisibleRowCount = 0 Then
            Return
        End If
        m_Handler.curEle = curEle
        m_Handler.m_CommandData = commandData
        m_Handler.m_Event = EnumGirderEvent.OneRebar
        ExternalEventRaise(m_ExEvent)
    End Sub
    ''' <summary>
    ''' Starts a fresh reObj and points dialog at this control, loads data through Initdata, then
    ''' raises the Addzz request with reObj.
    ''' </summary>
    Public Sub initlkcz()

        reObj = New Collection
        dialog = Me


        Dim girderKsStr As String = GetPropertyValue(m_doc.GetElement(curEle(0).GetTypeId), "名称", m_doc)
        Initdata(m_doc)

        m_Handler.col = reObj
        m_Handler.m_Event = EnumGirderEvent.Addzz
        ExternalEventRaise(m_ExEvent)

    End Sub
    ''' <summary>
    ''' Same sequence as initlkcz, but raises Addlkcz instead of Addzz.
    ''' </summary>
    Public Sub init(Optional a As Boolean = False)
        reObj = New Collection
        dialog = Me


        Dim girderKsStr As String = GetPropertyValue(m_doc.GetElement(curEle(0).GetTypeId), "名称", m_doc)
        Initdata(m_doc)

        m_Handler.col = reObj
        m_Handler.m_Event = EnumGirderEvent.Addlkcz
        ExternalEventRaise(m_ExEvent)
    End Sub
    ''' <summary>
    ''' Replaces the handler and the external event with new instances and raises a Delete request
    ''' through them. The old event is disposed only when it is not pending; every later request in
    ''' this class goes through the new pair.
    ''' </summary>
    Public Sub DeletePFSREle()

        m_Handler = New NewConvertEventHandler
        If m_ExEvent IsNot Nothing AndAlso Not m_ExEvent.IsPending Then m_ExEvent.Dispose()
        m_ExEvent = ExternalEvent.Create(m_Handler)
        m_Handler.m_Event = EnumGirderEvent.Delete

        ExternalEventRaise(m_ExEvent)

    End Sub


    ''' <summary>
    ''' The target handlers never read sender or e, so passing Nothing is enough.
    ''' </summary>
    Private Sub MenCopyQtFloor1_Click(sender As Object, e As RoutedEventArgs) Handles MenCopyQtFloor1.Click
        MenCopyQtFloor_Click(Nothing, Nothing)
    End Sub

    Private Sub MenCopyThisFloor1_Click(sender As Object, e As RoutedEventArgs) Handles MenCopyThisFloor1.Click
        MenCopyThisFloor_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Works on the selected row only. Kh is converted to an integer and used as the grid row
    ''' handle. Left and right steel are cleared on the object and in columns 3 and 5, columns 10
    ''' and 11 take Tiepiece and Hooppj from row 0, and column 12 is set to "END".
    ''' </summary>
    Private Sub MenDelRow_Click(sender As Object, e As RoutedEventArgs) Handles MenDelRow.Click
        If Me.TableView1.DataControl.VisibleRowCount = 0 Then
            Return
        End If
        Dim addList As New List(Of Element)
        Try

            Dim pfsrobjList = New List(Of Element)
            pfsrobjList.AddRange(GetRevitElementClass.GetElementByClassName(m_doc, "PFSR"))
            IsBatchUpdate = True

            Dim tt As NewPFBGCalss = CType(TableView1.DataControl.SelectedItem, NewPFBGCalss)
            ' Returning inside Try still runs Finally, which resets IsBatchUpdate, but skips the
            ' UpdatePFSR request below.
            If tt.Ks.Equals("跨") Then
                MsgBox("请在钢筋区域单击选择要删除的行!", vbInformation, RevitInfo)
                Return
            End If

            Dim htList1 = CType(TableView1.DataControl.GetRow(0), NewPFBGCalss)
            Dim row1 As Integer = CInt(tt.Kh)
            tt.Leftsteel = ""
            tt.Rightsteel = ""
            grid.SetCellValue(row1, DirectCast(TableView1.DataControl, DevExpress.Xpf.Grid.GridControl).Columns(3), "")
            grid.SetCellValue(row1, DirectCast(TableView1.DataControl, DevExpress.Xpf.Grid.GridControl).Columns(5), "")
            grid.SetCellValue(row1, DirectCast(TableView1.DataControl, DevExpress.Xpf.Grid.GridControl).Columns(10), htList1.Tiepiece)
            grid.SetCellValue(row1, DirectCast(TableView1.DataControl, DevExpress.Xpf.Grid.GridControl).Columns(11), htList1.Hooppj)
            grid.SetCellValue(row1, DirectCast(TableView1.DataControl, DevExpress.Xpf.Grid.GridControl).Columns(12), "END")

            MsgBox("删除完毕!", MsgBoxStyle.OkOnly, RevitInfo)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, RevitInfo)
        Finally
            IsBatchUpdate = False
        End Try

        m_Handler.m_Event = EnumGirderEvent.UpdatePFSR
        m_Handler.col = reObj
        m_Handler.UpdataPFSRList = New List(Of Element)
        m_Handler.UpdataPFSRList = addList
        ExternalEventRaise(m_ExEvent)
    End Sub

    ''' <summary>
    ''' Builds one checkbox per grid column, pre-checked when the column is visible, stacked 22
    ''' units apart from y = 20 (j starts at -2, so -2 + 22 = 20, then 42, and so on). The form is
    ''' made 100 taller to fit them.
    ''' </summary>
    Private Sub MenTableStting_Click(sender As Object, e As RoutedEventArgs) Handles MenTableStting.Click
        Dim fs As New RebarUseControl.FormStyle
        fs.GroupBox1.Controls.Clear()
        Dim j As Integer
        With fs
            .Height += 100
        End With
        j = -2
        For Each col As DevExpress.Xpf.Grid.GridColumn In grid.Columns
            Dim ch As New System.Windows.Forms.CheckBox
            ch.Text = col.Header.ToString
            ch.Location = New System.Drawing.Point(6, j + 22)
            ch.Size = New System.Drawing.Size(130, 20)
            If col.Visible Then
                ch.Checked = True
            End If
            j += 22
            fs.GroupBox1.Controls.Add(ch)
        Next
        ' Only a Yes result applies; fs.temlist then holds the headers to show. Columns not in the
        ' list are hidden, and a band stays visible only if at least one of its columns does. For
        ' example, a band with columns A and B and a list containing only B shows B and keeps the
        ' band, while a list with neither hides the band.
        If fs.ShowDialog = Forms.DialogResult.Yes Then
            Dim listStr = fs.temlist
            Dim cc As Boolean
            For Each bd As DevExpress.Xpf.Grid.GridControlBand In grid.Bands
                cc = False
                For Each cc1 As DevExpress.Xpf.Grid.GridColumn In bd.Columns
                    If listStr.Contains(cc1.Header.ToString) = False Then
                        cc1.Visible = False
                    Else
                        cc = True
                        cc1.Visible = True
                    End If
                Next
                bd.Visible = cc
            Next

        End If
        Return
    End Sub

    ''' <summary>
    ''' Every change of the check box raises a PFSRShow request; no other handler fields are set
    ''' here.
    ''' </summary>
    Private Sub CheckEdit1_EditValueChanged(sender As Object, e As DevExpress.Xpf.Editors.EditValueChangedEventArgs) Handles CheckEdit1.EditValueChanged
        m_Handler.m_Event = EnumGirderEvent.PFSRShow

        ExternalEventRaise(m_ExEvent)


    End Sub

#Region "新版梁信息"
    ''' <summary>
    ''' Opens the limb editor for the current girder. reObj is rebuilt and turned into grid rows,
    ''' and the table name is derived from the first row's Pubid. The calculation base is created
    ''' from the integer id of curEle(0).
    ''' </summary>
    Private Sub LimbEditBtn_Click(sender As Object, e As RoutedEventArgs) Handles LimbEditBtn.Click

        If Me.TableView1.DataControl.VisibleRowCount = 0 Then
            Return
        End If

        GetGriderKsCol(m_doc, m_app,
ele, reObj)


        Dim GridSource = GetGridDataSource(PubModule.doc, reObj)
        Dim eleIdList = New List(Of ElementId)
        GetObjEleList(reObj, eleIdList)


        Dim pubid As Integer = GridSource(0).Pubid
        Dim tblName As String = DBOperationClass.GetClassTypeBypubId(DBOperationClass.GetPubId(pubid))

        Dim frm = New GirderLimbEditForm

        Dim cbFun As RebarEngine.Calculate.CalBase = RebarEngine.PubModule.CalDoc.CreateCalBase(curEle(0).Id.IntegerValue)
        frm.Init(cbFun, tblName, GridSource)
        ' The dialog is owned by the window found from PubModule.pub_handle.
        frm.ShowDialog(Forms.Control.FromHandle(PubModule.pub_handle))

        If frm.DialogResult = Forms.DialogResult.OK Then
            ' On OK the grid is reloaded from the first item of reObj; VB Collection indexes start
            ' at 1, so reObj(1) is that first item.
            Load1(PubModule.doc, DirectCast(reObj(1), NewGriderInfo).Obj.element.Id)
        End If

    End Sub
#End Region

End Class
