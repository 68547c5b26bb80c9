' Builds a two-level layer tree from the prj_layer table and turns check changes on its nodes into
' 3D layer and element visibility changes. The shared nodeName collection holds the texts of
' checked nodes. PaperViewComponent fills it, and InitNode reads it to restore check marks
' whenever the tree is rebuilt. dbData must be assigned before LayerLoad or any check is handled.
' For each checked or unchecked layer, TreeLayer3D_AfterCheck cascades the state to child nodes.
' It then looks up the layer's fno rows and pen code and calls Cad3D for every paper type, using
' the key papertype*100000 + fno. It finishes with one Render.
Imports CadLib
Imports SqlDB
Public Class Layer3DClass1
    ''' <summary>
    ''' Every query in the class goes through this object except the one in CalPapertypeId. Each
    ''' query clears its parameter list first, so parameters from an earlier query never leak in.
    ''' </summary>
    Public dbData As DbClass
    Public CadObj As CadLib.CadCore
    Private sSql As String = ""

    '控制加载时图层管理中依然可以选择
    Private IsLoad As Boolean = False
    ''' <summary>
    ''' These flags are set while a check cascades down from a level-1 node (IsLeveTow) or a level-0
    ''' node (IsLeveOne). Nested calls made meanwhile skip the final Render, so only the outermost
    ''' call redraws.
    ''' </summary>
    Private IsLeveTow As Boolean = False
    Private IsLeveOne As Boolean = False

    ''' <summary>
    ''' Shared by all instances and keyed by node text, so checked names outlive any single tree or
    ''' form. A name is stored once even if several nodes carry that text.
    ''' </summary>
    Public Shared nodeName As New Collection


    ''' <summary>
    ''' IsLoad is True only while InitNode runs, so check marks set during the rebuild are ignored
    ''' by TreeLayer3D_AfterCheck.
    ''' </summary>
    Public Sub LayerLoad(ByVal TreeLayer As TreeView)
        IsLoad = True
        InitNode(TreeLayer)
        IsLoad = False
    End Sub
    Public Function GetIsLoad() As Boolean
        Return IsLoad
    End Function
    Private Sub InitNode(ByVal TreeLayer As TreeView)

        Dim LayerRow As DataRow
        Dim layerDtl As DataSet
        layerDtl = Nothing
        dbData.SqlParameters.Clear()
        ' If the query fails or returns no rows, the existing tree is left as it was; the tree is
        ' only cleared once there are rows to show.
        If Not dbData.QueryInterfacePara("select  * from prj_layer where parentname is null  order by id", layerDtl, "查询图层信息") Then
            Return
        End If

        If layerDtl.Tables(0).Rows.Count = 0 Then
            layerDtl.Dispose()
            layerDtl = Nothing
            Return
        End If
        TreeLayer.Nodes.Clear()
        Dim PNode As TreeNode = TreeLayer.Nodes.Add("全部")
        For Each LayerRow In layerDtl.Tables(0).Rows
            ' These two top-level layers never appear in the tree.
            If LayerRow.Item("name") = "辅助线" Or LayerRow.Item("name") = "尺寸标注" Then
                Continue For
            End If
            Dim ChildNode As TreeNode = PNode.Nodes.Add(LayerRow.Item("name"))
            Call AddSubNode(ChildNode, LayerRow.Item("name"))
            ' A node's check mark comes only from nodeName, not from its parent, so children can
            ' stay checked under an unchecked parent.
            If (nodeName.Contains(LayerRow.Item("name"))) Then
                ChildNode.Checked = True
            Else
                ChildNode.Checked = False
            End If

        Next
        layerDtl.Dispose()
        layerDtl = Nothing

    End Sub
    Private Sub AddSubNode(ByRef PNode As TreeNode, ByVal LayerName As String)
        Dim ds As DataSet = Nothing
        Dim i As Integer
        Dim FndChildNode As TreeNode
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(LayerName)
        If Not dbData.QueryInterfacePara("select name ,layername  from prj_layer where parentname=? order by id", ds, "查询图层信息出错！") Then
            Return
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Return
        End If

        For i = 0 To ds.Tables(0).Rows.Count - 1
            ' These two child rows are never shown, so they can never be toggled from this tree.
            If ds.Tables(0).Rows(i).Item("name") = "0墙" Then
                Continue For
            End If
            If ds.Tables(0).Rows(i).Item("name") = "直形楼梯" Then
                Continue For
            End If

            FndChildNode = PNode.Nodes.Add(ds.Tables(0).Rows(i).Item("name"))
            ' Node.Name carries the layername column; TreeLayer3D_AfterCheck later uses it as the
            ' key for the prj_layer_fno and prj_layer_sub lookups.
            FndChildNode.Name = ds.Tables(0).Rows(i).Item("layername")
            If (nodeName.Contains(ds.Tables(0).Rows(i).Item("name"))) Then
                FndChildNode.Checked = True
            Else
                FndChildNode.Checked = False
            End If
        Next
        ds.Dispose()
        ds = Nothing
    End Sub
    Public Sub TreeLayer3D_AfterCheck(ByVal CurNode As TreeNode)
        If IsLoad Then
            Exit Sub
        End If
        ' nodeName is updated before any cascade, so every node whose check changes is recorded by
        ' its own call.
        If CurNode.Checked Then
            If Not (nodeName.Contains(CurNode.Text)) Then
                nodeName.Add(CurNode.Text, CurNode.Text)
            End If
        Else
            If (nodeName.Contains(CurNode.Text)) Then
                nodeName.Remove(CurNode.Text)
            End If
        End If
        If CurNode.Level = 0 Then
            IsLeveOne = True
            Dim Fnode As TreeNode = Nothing, Fnode2 As TreeNode = Nothing
            ' Level 0 sets both lower levels directly; level 1 sets only its children.
            For Each Fnode In CurNode.Nodes
                Fnode.Checked = CurNode.Checked
                For Each Fnode2 In Fnode.Nodes
                    Fnode2.Checked = Fnode.Checked
                Next
            Next
            IsLeveOne = False
        ElseIf CurNode.Level = 1 Then

            ' The axis node skips the fno lookup and Render entirely; SetAxisVisiable does its
            ' work and the method returns here.
            If CurNode.Text = "轴网" Then

                Call SetAxisVisiable(CurNode.Checked)

                Return
            Else
                IsLeveTow = True
                Dim Fnode As TreeNode = Nothing
                For Each Fnode In CurNode.Nodes
                    Fnode.Checked = CurNode.Checked
                Next
                IsLeveTow = False
            End If

        End If
        If Not in3DState Then Exit Sub
        ' The root node has no parent, so it goes straight to the render step without changing any
        ' visibility.
        If CurNode.Parent Is Nothing Then GoTo dfd
        Dim papertypes() As Integer
        papertypes = Nothing
        Func.PaperClass.GetTypePapers(CurNode.Parent.Text, papertypes)
        ' If no paper-type array comes back, the method still renders. An empty array ends the
        ' method with no render at all.
        If papertypes Is Nothing Then
            GoTo dfd
        End If
        If papertypes.Length = 0 Then
            Exit Sub
        End If

        Dim LayerRow As DataRow
        Dim layerDtl As DataSet
        Dim sFno As Integer
        Dim p As Integer
        layerDtl = Nothing
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(CurNode.Name)
        sSql = "select * from prj_layer_fno where name=?"
        If Not dbData.QueryInterfacePara(sSql, layerDtl, "查询图层信息") Then
            Return
        End If

        If layerDtl.Tables(0).Rows.Count = 0 Then
            layerDtl.Dispose()
            layerDtl = Nothing
            Return
        End If

        Dim PenCode As Integer = 0
        ' PenCode stays 0 when prj_layer_sub has no row for this text and layername.
        Call GetPencode(CurNode.Text, CurNode.Name, PenCode)

        For p = 0 To papertypes.Length - 1
            For Each LayerRow In layerDtl.Tables(0).Rows
                ' For example, paper type 2 and fno 401 give sFno 200401. That row also toggles
                ' elements drawn with pen PenCode+1.
                sFno = papertypes(p) * 100000 + LayerRow.Item("fno")
                Cad3D.SetLayerVisiable(sFno, PenCode, CurNode.Checked)
                Cad3D.SetElementVisiable(sFno, PenCode, CurNode.Checked)
                If LayerRow.Item("fno") = 401 Then
                    Cad3D.SetElementVisiable(sFno, PenCode + 1, CurNode.Checked)
                End If
                ' The four beam types also switch the PenCode+1 layer and the pen-7 layer.
                ' Foundation beams switch the pen-3 layer instead.
                If CurNode.Text = "框架梁" Or CurNode.Text = "次梁" Or CurNode.Text = "独立梁" OrElse CurNode.Text = "连梁" Then
                    Cad3D.SetLayerVisiable(sFno, PenCode + 1, CurNode.Checked)
                    Cad3D.SetLayerVisiable(sFno, 7, CurNode.Checked) '构件负筋
                End If
                If CurNode.Text = "基础梁" Then
                    Cad3D.SetLayerVisiable(sFno, PenCode + 1, CurNode.Checked)
                    Cad3D.SetLayerVisiable(sFno, 3, CurNode.Checked)
                End If
            Next
        Next
        layerDtl.Dispose()
        layerDtl = Nothing

dfd:
        If (Not in3DState) Then Exit Sub
        ' Render runs only for the outermost call, not for calls nested inside a cascade.
        If IsLeveOne Or IsLeveTow Then Exit Sub
        Cad3D.Render()

    End Sub


    Public Sub SetAxisVisiable(ByVal AxisVisible As Boolean)
        If (Not in3DState) Then Exit Sub
        Dim papertypes() As Integer
        papertypes = Nothing
        Func.PaperClass.GetTypePapers("轴网", papertypes)
        If papertypes IsNot Nothing Then


            If papertypes.Length = 0 Then
                Exit Sub
            End If

            Dim LayerRow As DataRow
            Dim layerDtl As DataSet
            Dim sFno As Integer
            Dim p As Integer
            layerDtl = Nothing
            dbData.SqlParameters.Clear()
            dbData.SqlParameters.Add("轴网")
            sSql = "select * from prj_layer_fno where name=?"
            If Not dbData.QueryInterfacePara(sSql, layerDtl, "查询图层信息") Then
                Return
            End If

            If layerDtl.Tables(0).Rows.Count = 0 Then
                layerDtl.Dispose()
                layerDtl = Nothing
                Return
            End If
            ' Axis visibility always uses pen 0 and touches only layers, never elements. Nothing
            ' is rendered here, so the caller's redraw decides when the change shows.
            Dim PenCode As Integer = 0

            For p = 0 To papertypes.Length - 1
                For Each LayerRow In layerDtl.Tables(0).Rows
                    sFno = papertypes(p) * 100000 + LayerRow.Item("fno")
                    Cad3D.SetLayerVisiable(sFno, PenCode, AxisVisible)
                Next
            Next
            layerDtl.Dispose()
            layerDtl = Nothing

        End If
    End Sub
    Private Sub GetPencode(ByVal name As String, ByVal layername As String, ByRef pencode As Integer)
        Dim ds As DataSet = Nothing
        Dim sSql As String
        sSql = "select pencode  from prj_layer_sub where layername=? and name=? "
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(layername)
        dbData.SqlParameters.Add(name)

        If Not dbData.QueryInterfacePara(sSql, ds, "") Then
            Return
        End If

        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Return
        End If

        ' Only the first matching row is read; extra rows are ignored.
        pencode = ds.Tables(0).Rows(0)(0)
        ds.Dispose()
        ds = Nothing
    End Sub

    ''' <summary>
    ''' Returns 0 both when the query fails and when no class name matches. Otherwise it returns the
    ''' first pid found through g_db.
    ''' </summary>
    Private Function CalPapertypeId(ByVal layername As String) As Integer
        Dim ds As DataSet = Nothing
        Dim ssql As String = "select pid from prj_papertype_classname where Classtypename=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(layername)
        If Not g_db.QueryInterfacePara(ssql, ds, "") Then
            Return 0
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        Return ds.Tables(0).Rows(0)(0)
    End Function
End Class
