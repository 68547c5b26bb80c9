' Lets the user hide CAD layers by clicking them on the drawing. Init calls SetInitState, which
' loads the layers currently flagged layershow=1 and builds one id per row. It stores each id's
' file and layer name in two collections keyed by that id, then hands the ids to CadObj.SetTool.
' LeftClick sets each selected layer invisible in the CAD object, and UpdateCADLay looks up the
' id's names in the collections to write layershow=0 back to prj_layerCAD_set. Right click and key
' press both reset the state.
Imports System.Data
Imports CadLib.CadDataTypeDef
Public Class DJCADLayClass
    Inherits BaseComponet
    ''' <summary>
    ''' Both collections use the same string key, CStr of the combined id, so they always hold
    ''' entries for the same ids.
    ''' </summary>
    Private filenameCol As New Collection
    Private layernameCol As New Collection

    Public Overrides Sub Init()
        SetInitState("选择要冻结的CAD图层")
    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ResetState()
    End Sub
    ''' <summary>
    ''' 单击左键响应
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="ret">返回是否有响应</param>
    ''' <remarks></remarks>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        If IsNothing(CadObj.SelectFno) Then
            Exit Sub
        End If
        If CadObj.SelectFno.Length = 0 Then
            Exit Sub
        End If

        Dim layer1 As New CadLib.GLayer
        Dim i As Integer
        For i = 0 To CadObj.SelectFno.Length - 1
            ' layer1 is reused on every pass: GetLayerInfo fills it for the current id, and only
            ' its visibility is changed before it is written back.
            CadObj.GetLayerInfo(CadObj.SelectFno(i), layer1)
            layer1.Visiable = False
            CadObj.SetLayerInfo(CadObj.SelectFno(i), layer1)
            ' Runs for each selected id so the database row matches the layer just hidden in the
            ' drawing.
            UpdateCADLay(CadObj.SelectFno(i))
        Next i
        ' Selection is cleared and the view repainted once, after all layers have been processed.
        CadObj.ClearSelected()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Private Sub UpdateCADLay(ByVal fno As Integer)
        Dim filename As String = ""
        Dim layername As String = ""
        ' Only ids recorded by SetInitState have names; for any other id the update runs with the
        ' initial values.
        If filenameCol.Contains(CStr(fno)) = True Then
            filename = filenameCol.Item(CStr(fno))
            layername = layernameCol.Item(CStr(fno))
        End If

        Dim sql As String = "update prj_layerCAD_set set layershow =? where filename=? and layername=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add(filename)
        g_db.SqlParameters.Add(layername)
        If g_db.ExecSQLPara(sql, True, "图层处理", CommandType.Text) = False Then Exit Sub

    End Sub
    Public Overrides Sub Leave()
    End Sub

    Private Function SetInitState(ByVal str As String) As Boolean
        ''1特殊图层
        Dim Sql_fno As String = "select fno,b.filename,a.layername from prj_layer_cad a,prj_layerCAD_set b where a.fileName=b.filename and a.layername=b.layername and b.layershow=1"
        Dim ds_fno As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(Sql_fno, ds_fno, "查询fno出错") Then
            ' With no flagged layers it returns False before the cursor and tip are set.
            If ds_fno.Tables(0).Rows.Count = 0 Then
                Return False
            End If
            '自动抓取特殊图层
            Dim selectfno(ds_fno.Tables(0).Rows.Count - 1) As Integer
            filenameCol.Clear()
            layernameCol.Clear()
            For i As Integer = 0 To ds_fno.Tables(0).Rows.Count - 1
                ' For example, with CADpaperid 3 and fno 12 the id is 3*100000+12 = 300012.
                selectfno(i) = CADpaperid * 100000 + CInt(ds_fno.Tables(0).Rows(i)(0))
                ' Collection.Add throws on a duplicate key, so for a repeated id only the first
                ' row's names are kept.
                If filenameCol.Contains(CStr(selectfno(i))) = False Then
                    filenameCol.Add(CStr(ds_fno.Tables(0).Rows(i).Item("filename")), CStr(selectfno(i)))
                    layernameCol.Add(CStr(ds_fno.Tables(0).Rows(i).Item("layername")), CStr(selectfno(i)))
                End If
            Next
            CadObj.SetTool(0, selectfno)
        Else
            Return False
        End If

        CadObj.SetCursor(2)
        CadObj.SetTipInfo(4, str)
        CadObj.ClearSelected()
        Return True

    End Function
End Class
