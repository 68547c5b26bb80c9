' A Windows form lists rooms whose placement is incomplete, lets the user filter them by level,
' shows each room's item names and reasons in a grid, and centres the Revit view on the chosen
' room when a grid cell is double-clicked. The caller must run init before the form loads. On
' load, selecting the first level entry changes the combo text, which runs LoadRoom through
' TextChanged. LoadRoom rebuilds the tree and selects its first room, and AfterSelect then fills
' the grid and stores roomId for the double-click handler.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ComponentFunctionLib.GeometryClass
Imports RevitLibIxreVik.RevitFloorClass

''' <summary>
''' 布置结果
''' </summary>
''' <remarks></remarks>
Public Class ErrorReport
    Dim m_uiapp As UIApplication
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Document
    Dim imperfectRooms As New List(Of RoomAuto.UnZs)
    Dim roomId As ElementId
    ''' <summary>
    ''' Call this before the form is shown, because Load reads m_activeDoc. If the document is
    ''' Nothing, no field is set.
    ''' </summary>
    Sub init(ByVal imperfectRoom As List(Of RoomAuto.UnZs), ByVal uiapp As UIApplication, ByVal m_activeDoc As Document)
        If m_activeDoc Is Nothing Then Return
        imperfectRooms = imperfectRoom
        m_uiapp = uiapp
        Me.m_activeDoc = m_activeDoc
    End Sub

    Private Sub ErrorReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim listLevel As IList(Of Autodesk.Revit.DB.Level) = GetFloorLevels(m_activeDoc)
        ' Index 0 stands for every level; LoadRoom treats index 0 as "no filter".
        CBBLevel.Items.Add("全部")
        For Each L As Autodesk.Revit.DB.Level In listLevel
            CBBLevel.Items.Add(L.Name)
        Next
        CBBLevel.SelectedIndex = 0
        If TVRoom.Nodes(0).Nodes.Count > 0 Then TVRoom.SelectedNode = TVRoom.Nodes(0).Nodes(0)
    End Sub

    ''' <summary>
    ''' 加载房间结果
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadRoom()
        TVRoom.Nodes(0).Nodes.Clear()
        If CBBLevel.SelectedIndex = 0 Then
            For i As Integer = 0 To imperfectRooms.Count - 1
                ' Each room adds exactly one node here, so node i matches room i. The node Name
                ' holds the Id text that AfterSelect matches on.
                TVRoom.Nodes(0).Nodes.Add(imperfectRooms(i).RoomName + " " + imperfectRooms(i).Id.ToString)
                TVRoom.Nodes(0).Nodes(i).Name = imperfectRooms(i).Id.ToString
            Next
        Else
            For i As Integer = 0 To imperfectRooms.Count - 1
                If imperfectRooms(i).level.Name = CBBLevel.SelectedItem.ToString Then
                    TVRoom.Nodes(0).Nodes.Add(imperfectRooms(i).RoomName + " " + imperfectRooms(i).Id.ToString)
                    ' In the filtered branch, node positions no longer follow i, so the node just
                    ' added is found as the last one.
                    Dim j As Integer = TVRoom.Nodes(0).Nodes.Count - 1
                    TVRoom.Nodes(0).Nodes(j).Name = imperfectRooms(i).Id.ToString
                End If
            Next
        End If
        TVRoom.ExpandAll()
        If TVRoom.Nodes(0).Nodes.Count > 0 Then

            TVRoom.SelectedNode = TVRoom.Nodes(0).Nodes(0)
        End If
    End Sub

    Private Sub CBBLevel_TextChanged(sender As Object, e As EventArgs) Handles CBBLevel.TextChanged
        LoadRoom()
    End Sub

    Private Sub TVRoom_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TVRoom.AfterSelect
        For i As Integer = 0 To imperfectRooms.Count - 1
            ' ZsName and Reason are read as parallel lists by index j, so Reason needs at least as
            ' many entries as ZsName.
            If imperfectRooms(i).Id.ToString = TVRoom.SelectedNode.Name Then
                DGVZs.Rows.Clear()
                For j As Integer = 0 To imperfectRooms(i).ZsName.Count - 1
                    ' Setting RowCount creates the rows before their cells are written.
                    DGVZs.RowCount = imperfectRooms(i).ZsName.Count
                    DGVZs.Rows(j).Cells(0).Value = imperfectRooms(i).ZsName(j)
                    DGVZs.Rows(j).Cells(1).Value = imperfectRooms(i).Reason(j)
                Next
                ' The id is kept for the double-click handler, which locates this room.
                roomId = imperfectRooms(i).Id
            End If
        Next
        If TVRoom.SelectedNode Is Nothing Then
            Exit Sub
        End If
        ' Level 0 is the root node, so only room nodes are greyed. BeforeSelect clears the grey
        ' from the node being left.
        If Not TVRoom.SelectedNode.Level = 0 Then
            TVRoom.SelectedNode.BackColor = System.Drawing.Color.Gray
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub DGVZs_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGVZs.CellDoubleClick
        ' A double-click on any cell locates the whole room, not the row's item.
        ShowElementsCenterAndHighlight(m_uiapp.ActiveUIDocument, roomId.IntegerValue)
    End Sub

    Private Sub TVRoom_BeforeSelect(sender As Object, e As TreeViewCancelEventArgs) Handles TVRoom.BeforeSelect
        If TVRoom.SelectedNode Is Nothing Then
            Exit Sub
        End If
        TVRoom.SelectedNode.BackColor = Nothing
    End Sub
   
    ''' <summary>
    ''' 定位到构件
    ''' </summary>
    ''' <param name="fid"></param>
    ''' <remarks></remarks>
    Public Sub ShowElementsCenterAndHighlight(ByVal uiDoc As UIDocument, ByVal fid As Integer)
        ' Ids of zero or less are ignored, so fid = 0 leaves the view untouched.
        If fid <= 0 Then Return
        Dim newId As New ElementId(fid)
        Dim element As Element = uiDoc.Document.GetElement(newId)

        CenterInView(uiDoc, element, 5)
    End Sub
End Class
