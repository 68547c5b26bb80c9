''' <summary>
''' Shows the CAD layer visibility settings stored in prj_layerCAD_set as a three-level TreeView: a
''' root "全部" node, one node per file and one node per layer. It also turns check changes into
''' database updates and CAD layer visibility changes. dbData and CadObj must be assigned before any
''' call. LayerLoad rebuilds the tree with IsLoad set, and TreeLayer_AfterCheck returns at once
''' while IsLoad is set, so checks made during the build are not written back.
''' </summary>
Public Class LayerCADClass
    Public dbData As SqlDB.DbClass
    Public CadObj As CadLib.CadCore


    Dim sSql As String = ""

    Dim IsLoad As Boolean = False

    ''' <summary>
    ''' Set around the child loops in TreeLayer_AfterCheck; the layer branch clears both, and the
    ''' repaint at the end runs only if both are False.
    ''' </summary>
    Dim IsLeveTow As Boolean = False
    Dim IsLeveOne As Boolean = False

    Public Sub LayerLoad(ByVal TreeLayer As System.Windows.Forms.TreeView)
        IsLoad = True
        InitNode(TreeLayer)
        IsLoad = False
    End Sub

    Public Function GetIsLoad() As Boolean
        Return IsLoad
    End Function

    Private Sub InitNode(ByVal TreeLayer As System.Windows.Forms.TreeView)
        TreeLayer.Nodes.Clear()

        Dim dsData As DataSet = Nothing
        Dim rowItem As DataRow

        dbData.SqlParameters.Clear()
        ' On query failure or no rows the tree stays empty. There is no ORDER BY, and the loop
        ' groups layers only while consecutive rows share a fileName, so rows of one file that
        ' arrive apart give that file more than one node.
        If Not dbData.QueryInterfacePara("select  fileName,layername,layershow from prj_layerCAD_set ", dsData, "查询图层信息") Then
            Exit Sub
        End If

        If dsData.Tables(0).Rows.Count = 0 Then
            dsData.Dispose()
            dsData = Nothing
            Exit Sub
        End If

        Dim tempNode As System.Windows.Forms.TreeNode
        Dim tempnodefile As System.Windows.Forms.TreeNode
        Dim tempFileName As String
        '图层设置
        TreeLayer.Nodes.Clear()
        Dim allListNode As System.Windows.Forms.TreeNode = TreeLayer.Nodes.Add("全部")

        tempFileName = dsData.Tables(0).Rows(0)("fileName")
        tempnodefile = allListNode.Nodes.Add(tempFileName)
        Dim showchecked As Boolean = True
        For Each rowItem In dsData.Tables(0).Rows
            If tempFileName <> CStr(rowItem("filename")) Then
                tempFileName = rowItem("filename")
                tempnodefile = allListNode.Nodes.Add(tempFileName)
            End If
            ' A file node becomes checked once any of its layers has layershow 1 and is never
            ' unchecked here. For example, layers 0,1 leave the file checked, while 0,0 leave it
            ' unchecked.
            showchecked = True
            tempNode = tempnodefile.Nodes.Add(CStr(rowItem("layername")))
            If CInt(rowItem("layershow")) = 1 Then
                tempNode.Checked = True
            Else
                tempNode.Checked = False
                showchecked = False
            End If

            If showchecked Then
                tempnodefile.Checked = True
            End If
        Next

        TreeLayer.Nodes(0).Expand()

        dsData.Dispose()
        dsData = Nothing
    End Sub

    Public Sub TreeLayer_AfterCheck(ByVal CurNode As System.Windows.Forms.TreeNode)

        If IsLoad = True Then
            Exit Sub
        End If
        ' Root and file nodes only set Checked on their children; the database and CAD change
        ' happen for layer nodes.
        If CurNode.Level = 0 Then
            '全选
            IsLeveOne = True
            Dim tnChildNode As System.Windows.Forms.TreeNode = Nothing
            For Each tnChildNode In CurNode.Nodes
                tnChildNode.Checked = CurNode.Checked
            Next
            IsLeveOne = False
        ElseIf CurNode.Level = 1 Then
            '选择一个cad文件的所有图层
            IsLeveTow = True
            Dim tnChildNode As System.Windows.Forms.TreeNode = Nothing
            For Each tnChildNode In CurNode.Nodes
                tnChildNode.Checked = CurNode.Checked
            Next
            IsLeveTow = False
        Else
            IsLeveOne = False
            IsLeveTow = False

            ' The placeholders are positional, so parameters are added in this order: layershow (1
            ' or 0), the file name from the parent node, then the layer name.
            Dim sSql As String = "update prj_layerCAD_set set layershow =? where filename=? and layername=?"
            dbData.SqlParameters.Clear()
            If CurNode.Checked Then
                dbData.SqlParameters.Add(1, Nothing, Nothing, Nothing)
            Else
                dbData.SqlParameters.Add(0, Nothing, Nothing, Nothing)
            End If
            dbData.SqlParameters.Add(CurNode.Parent.Text, Nothing, Nothing, Nothing)
            dbData.SqlParameters.Add(CurNode.Text, Nothing, Nothing, Nothing)
            If Not dbData.ExecSQLPara(sSql, True, "图层处理", CommandType.Text) Then
                Exit Sub
            End If

            Dim dsLayer As DataSet = Nothing

            sSql = "select fno from prj_layer_cad where filename=? and layername=?"
            dbData.SqlParameters.Clear()
            dbData.SqlParameters.Add(CurNode.Parent.Text, Nothing, Nothing, Nothing)
            dbData.SqlParameters.Add(CurNode.Text, Nothing, Nothing, Nothing)
            If Not dbData.QueryInterfacePara(sSql, dsLayer, "查询图层信息") Then
                Exit Sub
            End If


            ' A layer with no prj_layer_cad row keeps its saved setting but changes nothing in CAD
            ' and is not repainted.
            If dsLayer.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If

            Dim tempLayer As New CadLib.GLayer

            ' The CAD layer id is fno plus CADpaperid times 100000, so fno 12 on paper 3 gives
            ' 300012. The layer is read, only Visiable is changed, and it is written back so its
            ' other properties keep their values.
            CadObj.GetLayerInfo(CInt(dsLayer.Tables(0).Rows(0)(0)) + PubModule.CADpaperid * 100000, tempLayer)
            tempLayer.Visiable = CurNode.Checked
            CadObj.SetLayerInfo(CInt(dsLayer.Tables(0).Rows(0)(0)) + PubModule.CADpaperid * 100000, tempLayer)

        End If
        If (IsLeveOne Or IsLeveTow) Then Exit Sub

        CadObj.Repaint(1)
    End Sub

End Class
