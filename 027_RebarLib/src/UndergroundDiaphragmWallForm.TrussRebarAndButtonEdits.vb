' Persists and reloads truss-rebar choices for the wall host selected in TreeView1, and checks
' whether a host's stored wall heights still match the model. Each selection button opens
' TrussRebarSelectFrm, replaces one in-memory TrussRebar with a template from the XML library,
' saves through UpDataTrussRebarSql, then rebuilds the image panels through RefreshImagePanel.
' currType chooses the storage: 1 uses mTrussRebar and BT_TCB_Truss_PARAMETER, 2 uses the four
' left/right connector and catheter objects and BT_YY_Other_PARAMETER. Every parameterised
' statement clears g_db.SqlParameters and refills it in the order the @Para placeholders appear.
' The selected node's Tag is the row key.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraEditors.Repository
Imports RebarEngine
Imports RebarEngine.XmlRebarData
Imports System.Collections.ObjectModel
Imports System.Windows.Media.Media3D
Imports ElevationLib
Imports SqlDbOperating
Imports System.Windows.Forms

Partial Public Class UndergroundDiaphragmWallForm
    Inherits System.Windows.Forms.Form
    Implements RebarEngine.IBExcutePro

    ''' <summary>
    ''' Returns True only when two things hold. At least one of BT_YY_Other, BT_YY_Connector or
    ''' BT_YY_CatheterRebar must have a row for the host's id, and the truss row's stored heights
    ''' must differ from the absolute heights GetWallAbsoluteUDHeight now computes. Example: stored
    ''' 3000/1500 and current 3000/1200 gives True. With no BT_YY rows the result is False whatever
    ''' the heights are.
    ''' </summary>
    Public Shared Function IsChangeWallHeigh(ByVal doc As Document, ByVal Host As Element) As Boolean

        Dim elem As Element = Host
        Dim isHasExistRebar As Boolean = False
        ' The element id text is the key for all four lookups below.
        Dim RebarID As String = elem.Id.ToString
        '钢筋筋信息
        Dim set1 As New DataSet()
        Dim sqlstr As String = ""
        '查询钢筋信息
        sqlstr = "select * from BT_YY_Other_PARAMETER where YYTCBRebarID = " & RebarID
        g_db.QueryInterfacePara(sqlstr, set1, "")
        If Not set1 Is Nothing AndAlso set1.Tables.Count <> 0 AndAlso set1.Tables(0).Rows.Count <> 0 Then
            isHasExistRebar = True
        End If

        ' Each table gets a fresh DataSet so that rows from the previous query cannot satisfy this
        ' check; isHasExistRebar can only change from False to True.
        set1 = New DataSet()
        sqlstr = "select * from BT_YY_Connector_PARAMETER where YYTCBRebarID = " & RebarID
        g_db.QueryInterfacePara(sqlstr, set1, "")
        If Not set1 Is Nothing AndAlso set1.Tables.Count <> 0 AndAlso set1.Tables(0).Rows.Count <> 0 Then
            isHasExistRebar = True
        End If

        set1 = New DataSet()
        sqlstr = "select * from BT_YY_CatheterRebar_PARAMETER where YYTCBRebarID = " & RebarID
        g_db.QueryInterfacePara(sqlstr, set1, "")
        If Not set1 Is Nothing AndAlso set1.Tables.Count <> 0 AndAlso set1.Tables(0).Rows.Count <> 0 Then
            isHasExistRebar = True
        End If

        set1 = New DataSet()
        ' The truss row is always queried, but its heights are compared only when one of the three
        ' earlier tables matched.
        sqlstr = "select * from BT_TCB_Truss_PARAMETER where TCBRebarID = " & RebarID
        g_db.QueryInterfacePara(sqlstr, set1, "")
        If isHasExistRebar Then
            If Not set1 Is Nothing AndAlso set1.Tables.Count <> 0 AndAlso set1.Tables(0).Rows.Count <> 0 Then
                ' Only the first matching row is read; any further rows for the same id are
                ' ignored.
                Dim row As DataRow = set1.Tables(0).Rows(0)
                '获取钢筋信息
                Dim iWallAboveHeight As Integer = CInt(row("WallAboveHeight"))
                Dim iWallBelowHeight As Integer = CInt(row("WallBelowHeight"))

                Dim WallAAboveHeight As Integer = 0
                Dim WallABelowHeight As Integer = 0
                MemoryProperDataClass.colComponentProper = New Collection
                MemoryProperDataClass.GetWallAbsoluteUDHeight(doc, Host, WallAAboveHeight, WallABelowHeight)
                ' A difference in either height is enough. If both are equal, control falls
                ' through to Return False.
                If CInt(iWallAboveHeight) <> CInt(WallAAboveHeight) OrElse CInt(iWallBelowHeight) <> CInt(WallABelowHeight) Then
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    Private Sub Panel_SPFBJ_MouseMove(sender As Object, e As MouseEventArgs)
    End Sub

    Private Sub Panel_CZFBJ_MouseMove(sender As Object, e As MouseEventArgs)
    End Sub

    ''' <summary>
    ''' Upserts the current selection: it looks for a row keyed by the node's id, inserts one if
    ''' none exists and otherwise updates it. currType 1 writes mTrussRebar, currType 2 writes the
    ''' four connector/catheter objects, and any other currType writes nothing. It returns silently
    ''' when no node is selected or a required object is Nothing.
    ''' </summary>
    Private Sub UpDataTrussRebarSql()
        If TreeView1.SelectedNode Is Nothing Then Return
        ' The node Tag must convert to Integer, because CInt throws on anything else.
        Dim TcbID As Integer = CInt(TreeView1.SelectedNode.Tag)
        If currType = 1 Then
            If mTrussRebar Is Nothing Then Exit Sub
            Dim sqlstr As String = "select * from BT_TCB_Truss_PARAMETER where TCBRebarID = @Para"
            Dim set1 As New DataSet()
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(TcbID, Nothing, Nothing, Nothing)
            g_db.QueryInterfacePara(sqlstr, set1, "")
            If set1 Is Nothing OrElse set1.Tables.Count = 0 OrElse set1.Tables(0).Rows.Count = 0 Then
                ' The 11 placeholders are filled in column order: id, Name, GetInfoStr(1) and (2),
                ' then GetInfoInt(3) to (9). Indices 1 to 9 are therefore paired with YZCInfo
                ' through BLInfo in sequence, and changing either list alone shifts every later
                ' value into the wrong column.
                sqlstr = "Insert into BT_TCB_Truss_PARAMETER (TCBRebarID,Name,YZCInfo,ZCPSRInfo,WallAboveHeight,WallBelowHeight,ZXLBInfo,YBInfo,YBInfo2,WBHPDBInfo,BLInfo)Values(@Para,@Para,@Para,@Para,@Para,@Para,@Para,@Para,@Para,@Para,@Para)"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(TcbID, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.Name, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoStr(1), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoStr(2), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoInt(3), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoInt(4), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoInt(5), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoInt(6), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoInt(7), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoInt(8), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoInt(9), Nothing, Nothing, Nothing)
                g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
            Else
                ' The id is added last here because the WHERE placeholder comes after the ten SET
                ' placeholders. This is the reverse of the insert order above.
                sqlstr = "update BT_TCB_Truss_PARAMETER set Name = @Para, YZCInfo = @Para, ZCPSRInfo = @Para, WallAboveHeight = @Para, WallBelowHeight = @Para, ZXLBInfo = @Para, YBInfo = @Para, YBInfo2 = @Para, WBHPDBInfo = @Para, BLInfo = @Para where TCBRebarID = @Para;"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(mTrussRebar.Name, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoStr(1), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoStr(2), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoInt(3), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoInt(4), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoInt(5), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoInt(6), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoInt(7), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoInt(8), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mTrussRebar.GetInfoInt(9), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(TcbID, Nothing, Nothing, Nothing)
                g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
            End If
        ElseIf currType = 2 Then
            ' All four objects are needed for either statement; if any is Nothing, the whole save
            ' is skipped.
            If mLeftConnector Is Nothing OrElse mLeftCatheterRebar Is Nothing OrElse mRightConnector Is Nothing OrElse mRightCatheterRebar Is Nothing Then Exit Sub


            Dim sqlstr As String = "select * from BT_YY_Other_PARAMETER where YYTCBRebarID = @Para"
            Dim set1 As New DataSet()
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(TcbID, Nothing, Nothing, Nothing)
            g_db.QueryInterfacePara(sqlstr, set1, "")
            If set1 Is Nothing OrElse set1.Tables.Count = 0 OrElse set1.Tables(0).Rows.Count = 0 Then
                ' RightCatheterRebarInfo comes before RightConnectorInfo in the column list, so
                ' the parameters are added in that same order.
                sqlstr = "Insert into BT_YY_Other_PARAMETER (YYTCBRebarID,LeftConnectorInfo,LeftCatheterRebarInfo,RightCatheterRebarInfo,RightConnectorInfo)Values(@Para,@Para,@Para,@Para,@Para)"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(TcbID, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mLeftConnector.GetOtherInfo, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mLeftCatheterRebar.GetOtherInfo, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mRightCatheterRebar.GetOtherInfo, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mRightConnector.GetOtherInfo, Nothing, Nothing, Nothing)
                g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
            Else
                ' As with the truss update, the id is added last to match the trailing WHERE
                ' placeholder.
                sqlstr = "update BT_YY_Other_PARAMETER set LeftConnectorInfo = @Para, LeftCatheterRebarInfo = @Para, RightCatheterRebarInfo = @Para, RightConnectorInfo = @Para  where YYTCBRebarID = @Para;"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(mLeftConnector.GetOtherInfo, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mLeftCatheterRebar.GetOtherInfo, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mRightCatheterRebar.GetOtherInfo, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(mRightConnector.GetOtherInfo, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(TcbID, Nothing, Nothing, Nothing)
                g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Parses text shaped "type+key,value;key,value;" into typeStr and an ordered key/value list.
    ''' Example: "T+a,1;;b;c,2,3" gives typeStr "T" and only (a,1). The empty segment, the one
    ''' without a comma and the one with two commas are all dropped. Text after a second "+" is
    ''' ignored. The input must contain "+", or strs(1) throws, which is why callers check
    ''' Contains("+") first.
    ''' </summary>
    Public Function AnalysisTrussInfo(ByVal trussInfo As String, ByRef typeStr As String) As List(Of KeyValuePair(Of String, String))
        Dim listInfo As New List(Of KeyValuePair(Of String, String))

        Dim strs = trussInfo.Split("+"c)

        typeStr = strs(0)
        Dim strInfo As String = strs(1)

        Dim infos = strInfo.Split(";"c)
        For Each sinfo As String In infos
            If sinfo = "" Then Continue For
            Dim keyValues = sinfo.Split(","c)
            If keyValues.Count <> 2 Then Continue For
            ' Duplicate keys are kept in the order they appear; GetInfoValue then resolves a
            ' duplicate to its earliest entry.
            listInfo.Add(New KeyValuePair(Of String, String)(keyValues(0), keyValues(1)))
        Next

        Return listInfo
    End Function

    ''' <summary>
    ''' Uses a linear scan and returns the first matching value. An absent key yields "", so a field
    ''' missing from the saved text shows as empty rather than taking its template default.
    ''' </summary>
    Public Function GetInfoValue(ByVal listInfo As List(Of KeyValuePair(Of String, String)), ByVal pKey As String) As String
        For Each kv In listInfo
            If kv.Key = pKey Then
                Return kv.Value
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Builds a new TrussRebar from the library template named by pInfoStr, so the template's own
    ''' field list is not modified here. Each field's text comes from the parsed saved values in the
    ''' "+" form, or from the template's DefaultInfo otherwise. A caption is then drawn on
    ''' ImagePanel for each field. When no template matches, pTrussRebar keeps the value passed in
    ''' and the captions are drawn from that object.
    ''' </summary>
    Public Sub GetOtherTrussRebar(mUnderWallTrussRebar As UnderWallTrussRebar, ByVal pInfoStr As String, ImagePanel As System.Windows.Forms.Panel, ByRef pTrussRebar As TrussRebar)
        If pInfoStr.Contains("+") Then
            Dim typeStr As String = ""
            Dim listInfo = AnalysisTrussInfo(pInfoStr, typeStr)
            Dim trussRebar = mUnderWallTrussRebar.GetCurrTrussRebar(typeStr)
            If Not trussRebar Is Nothing Then
                pTrussRebar = New TrussRebar(trussRebar.Name)
                pTrussRebar.ImageName = trussRebar.ImageName
                pTrussRebar.ImageInfo = trussRebar.ImageInfo
                For Each trussRebarType In trussRebar._listTrussRebarType
                    Dim infoStr As String = ""
                    ' Fields are matched to saved values by TrussRebarType.Name, so renaming a
                    ' field in the XML breaks the link to values already stored.
                    infoStr = GetInfoValue(listInfo, trussRebarType.Name)
                    pTrussRebar._listTrussRebarType.Add(New TrussRebarType(trussRebarType.Name, infoStr, trussRebarType.Hint, trussRebarType.X, _
                trussRebarType.Y, trussRebarType.TextWidth))
                Next
            End If
        Else
            ' A string without "+", including the "" passed when no row exists, is treated as a
            ' bare type name.
            Dim trussRebar = mUnderWallTrussRebar.GetCurrTrussRebar(pInfoStr)
            If Not trussRebar Is Nothing Then
                pTrussRebar = New TrussRebar(trussRebar.Name)
                pTrussRebar.ImageName = trussRebar.ImageName
                pTrussRebar.ImageInfo = trussRebar.ImageInfo
                For Each trussRebarType In trussRebar._listTrussRebarType
                    pTrussRebar._listTrussRebarType.Add(New TrussRebarType(trussRebarType.Name, trussRebarType.DefaultInfo, trussRebarType.Hint, trussRebarType.X, _
                trussRebarType.Y, trussRebarType.TextWidth))
                Next
            End If

        End If

        For i As Integer = 0 To pTrussRebar._listTrussRebarType.Count - 1
            DrawCaption(pTrussRebar._listTrussRebarType(i), ImagePanel)
        Next

    End Sub

    ''' <summary>
    ''' The "蝉指连接" selection rebuilds the four connector/catheter panels from BT_YY_Other_PARAMETER.
    ''' Any other value rebuilds the single ImagePanel from BT_TCB_Truss_PARAMETER. Each branch
    ''' clears its panels' controls before DrawCaption adds new ones, and sets the other mode's
    ''' objects to Nothing.
    ''' </summary>
    Private Sub RefreshImagePanel(ByVal selectType As String)
        If TreeView1.SelectedNode Is Nothing Then Return
        Dim TcbID As Integer = CInt(TreeView1.SelectedNode.Tag)
        If selectType = "蝉指连接" Then
            ImagePanelLeftConnector.Controls.Clear()
            ImagePanelLeftCatheterRebar.Controls.Clear()
            ImagePanelRightCatheterRebar.Controls.Clear()
            ImagePanelRightConnector.Controls.Clear()
            mTrussRebar = Nothing
            '加载
            Dim mUnderWallTrussRebar = LoadOtherUnderWallTrussRebarXML()

            Dim sqlstr = "select * from BT_YY_Other_PARAMETER where YYTCBRebarID = @Para"
            Dim set1 As New DataSet()
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(TcbID, Nothing, Nothing, Nothing)
            g_db.QueryInterfacePara(sqlstr, set1, "")
            If Not set1 Is Nothing AndAlso set1.Tables.Count <> 0 AndAlso set1.Tables(0).Rows.Count <> 0 Then
                Dim row As DataRow = set1.Tables(0).Rows(0)
                GetOtherTrussRebar(mUnderWallTrussRebar, CStr(row("LeftConnectorInfo")), ImagePanelLeftConnector, mLeftConnector)
                GetOtherTrussRebar(mUnderWallTrussRebar, CStr(row("LeftCatheterRebarInfo")), ImagePanelLeftCatheterRebar, mLeftCatheterRebar)
                ' The right-side columns are checked for DBNull and turned into "", which makes
                ' GetOtherTrussRebar fall back to the template's default values.
                Dim vRightCatheterRebarInfo = row("RightCatheterRebarInfo")
                Dim RightCatheterRebarInfo As String = ""
                If vRightCatheterRebarInfo Is DBNull.Value Then
                    RightCatheterRebarInfo = ""
                Else
                    RightCatheterRebarInfo = CStr(vRightCatheterRebarInfo)
                End If

                Dim vRightConnectorInfo = row("RightConnectorInfo")
                Dim RightConnectorInfo As String = ""
                If vRightConnectorInfo Is DBNull.Value Then
                    RightConnectorInfo = ""
                Else
                    RightConnectorInfo = CStr(vRightConnectorInfo)
                End If

                GetOtherTrussRebar(mUnderWallTrussRebar, RightCatheterRebarInfo, ImagePanelRightCatheterRebar, mRightCatheterRebar)
                GetOtherTrussRebar(mUnderWallTrussRebar, RightConnectorInfo, ImagePanelRightConnector, mRightConnector)
            Else
                ' With no saved row, all four objects are built from their template defaults.
                GetOtherTrussRebar(mUnderWallTrussRebar, "", ImagePanelLeftConnector, mLeftConnector)
                GetOtherTrussRebar(mUnderWallTrussRebar, "", ImagePanelLeftCatheterRebar, mLeftCatheterRebar)

                GetOtherTrussRebar(mUnderWallTrussRebar, "", ImagePanelRightCatheterRebar, mRightCatheterRebar)
                GetOtherTrussRebar(mUnderWallTrussRebar, "", ImagePanelRightConnector, mRightConnector)
            End If

            ' Each panel is redrawn after its caption controls have been rebuilt.
            ImagePanelLeftConnector.Refresh()
            ImagePanelLeftCatheterRebar.Refresh()
            ImagePanelRightCatheterRebar.Refresh()
            ImagePanelRightConnector.Refresh()
        Else
            ImagePanel.Controls.Clear()
            mLeftConnector = Nothing
            mLeftCatheterRebar = Nothing
            mRightCatheterRebar = Nothing
            mRightConnector = Nothing


            '加载
            Dim mUnderWallTrussRebar = LoadUnderWallTrussRebarXML()

            Dim sqlstr As String = "select * from BT_TCB_Truss_PARAMETER where TCBRebarID = @Para"
            Dim set1 As New DataSet()
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(TcbID, Nothing, Nothing, Nothing)
            g_db.QueryInterfacePara(sqlstr, set1, "")
            If Not set1 Is Nothing AndAlso set1.Tables.Count <> 0 AndAlso set1.Tables(0).Rows.Count <> 0 Then

                Dim row As DataRow = set1.Tables(0).Rows(0)
                '获取钢筋信息
                Dim Lb As String = CStr(row("ZXLBInfo"))
                Dim trussRebar = mUnderWallTrussRebar.GetCurrTrussRebar(Lb)
                If Not trussRebar Is Nothing Then
                    mTrussRebar = New TrussRebar(trussRebar.Name)
                    mTrussRebar.ImageName = trussRebar.ImageName
                    mTrussRebar.ImageInfo = trussRebar.ImageInfo

                    For Each trussRebarType In trussRebar._listTrussRebarType
                        Dim infoStr As String = ""
                        infoStr = CStr(row(trussRebarType.Name))
                        mTrussRebar._listTrussRebarType.Add(New TrussRebarType(trussRebarType.Name, infoStr, trussRebarType.Hint, trussRebarType.X, _
                    trussRebarType.Y, trussRebarType.TextWidth))
                    Next
                End If

            Else
                ' With no saved row, mTrussRebar is the object GetCurrTrussRebar returns for
                ' selectType, not a new copy, and its captions show that object's current values.
                mTrussRebar = mUnderWallTrussRebar.GetCurrTrussRebar(selectType)
            End If


            For i As Integer = 0 To mTrussRebar._listTrussRebarType.Count - 1
                DrawCaption(mTrussRebar._listTrussRebarType(i), ImagePanel)
            Next

            ImagePanel.Refresh()
        End If


    End Sub

    ''' <summary>
    ''' Opens the picker preset to the current type. If the returned name is unchanged, the handler
    ''' returns without saving or redrawing. Otherwise it saves before refreshing, because
    ''' RefreshImagePanel reads the type back from the database row. The save happens only when
    ''' currType is 1.
    ''' </summary>
    Private Sub ButtonEdit1_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ButtonEdit1.ButtonClick
        Dim selectForm As New TrussRebarSelectFrm
        selectForm.selectType = mTrussRebar.Name
        selectForm.ShowDialog(Me)
        If selectForm.selectType = mTrussRebar.Name Then Return
        mTrussRebar = LoadUnderWallTrussRebarXML().GetCurrTrussRebar(selectForm.selectType)
        UpDataTrussRebarSql()
        RefreshImagePanel(selectForm.selectType)
    End Sub

    ''' <summary>
    ''' Follows the same pick, save and refresh pattern for the left connector, loading from the
    ''' other library. When a stored row exists, RefreshImagePanel rebuilds all four objects from
    ''' it, so the refresh shows the new choice only if the save ran first.
    ''' </summary>
    Private Sub ButtonEditLeftConnector_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ButtonEditLeftConnector.ButtonClick
        Dim selectForm As New TrussRebarSelectFrm
        selectForm.selectType = mLeftConnector.Name
        selectForm.ShowDialog(Me)
        If selectForm.selectType = mLeftConnector.Name Then Return
        mLeftConnector = LoadOtherUnderWallTrussRebarXML().GetCurrTrussRebar(selectForm.selectType)
        UpDataTrussRebarSql()
        RefreshImagePanel("蝉指连接")
    End Sub

    ''' <summary>
    ''' Follows the same pattern for the left catheter rebar; the whole four-panel group is reloaded
    ''' after saving.
    ''' </summary>
    Private Sub ButtonEditLeftCatheterRebar_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ButtonEditLeftCatheterRebar.ButtonClick
        Dim selectForm As New TrussRebarSelectFrm
        selectForm.selectType = mLeftCatheterRebar.Name
        selectForm.ShowDialog(Me)
        If selectForm.selectType = mLeftCatheterRebar.Name Then Return
        mLeftCatheterRebar = LoadOtherUnderWallTrussRebarXML().GetCurrTrussRebar(selectForm.selectType)
        UpDataTrussRebarSql()
        RefreshImagePanel("蝉指连接")
    End Sub

    ''' <summary>
    ''' Follows the same pattern for the right catheter rebar.
    ''' </summary>
    Private Sub ButtonEditRightCatheterRebar_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ButtonEditRightCatheterRebar.ButtonClick
        Dim selectForm As New TrussRebarSelectFrm
        selectForm.selectType = mRightCatheterRebar.Name
        selectForm.ShowDialog(Me)
        If selectForm.selectType = mRightCatheterRebar.Name Then Return
        mRightCatheterRebar = LoadOtherUnderWallTrussRebarXML().GetCurrTrussRebar(selectForm.selectType)
        UpDataTrussRebarSql()
        RefreshImagePanel("蝉指连接")
    End Sub

    ''' <summary>
    ''' Follows the same pattern for the right connector; the save depends on currType being 2 and
    ''' on all four objects being present.
    ''' </summary>
    Private Sub ButtonEditRightConnector_ButtonClick_1(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ButtonEditRightConnector.ButtonClick
        Dim selectForm As New TrussRebarSelectFrm
        selectForm.selectType = mRightConnector.Name
        selectForm.ShowDialog(Me)
        If selectForm.selectType = mRightConnector.Name Then Return
        mRightConnector = LoadOtherUnderWallTrussRebarXML().GetCurrTrussRebar(selectForm.selectType)
        UpDataTrussRebarSql()
        RefreshImagePanel("蝉指连接")
    End Sub

End Class
