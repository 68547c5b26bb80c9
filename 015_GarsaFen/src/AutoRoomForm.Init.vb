' Prepares the room form for a Revit document by linking an external-event handler back to the
' form, building the room type list, filling the level picker and preselecting a first room, zone
' class and type. Room names come from the model plus saved settings flagged for creation. Every
' name then gets an entry, keyed by name, in the shared Decorate.m_roomDataCol.
#Region "Class Imports"
Imports System.IO
Imports System.Security
Imports System.Runtime.InteropServices
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports ComponentFunctionLib
Imports FuncIxreVik
#End Region

Partial Public Class AutoRoomForm
    Inherits System.Windows.Forms.Form

    Public Function Init(doc As Document) As Boolean
        Me.doc = doc
        m_TypeIdColl = New Collection
        TypeGrid.Columns(3).ReadOnly = True
        m_Handler = New RoomAutoEx
        ' The handler keeps a reference back to this form, and m_ExEvent wraps the handler so
        ' Revit can run it later.
        m_Handler.RoomForm = Me
        m_ExEvent = ExternalEvent.Create(m_Handler)

        ''top空间类型
        m_roomTypes = GeometryClass.GetRoomNames(doc, True)


        '自定义的不在空间里也加入
        Dim trans As Transaction = New Transaction(doc, "Other")
        trans.Start()
        Decorate.m_roomDataCol = SettingClass.ReadRoomSet(doc)
        If Decorate.m_roomDataCol.Count > 0 Then
            ' The settings collection is a 1-based Collection, so indices run from 1 to Count.
            For i As Integer = 1 To Decorate.m_roomDataCol.Count
                Dim roomData = CType(Decorate.m_roomDataCol.Item(i), RoomSettingData)

                If Not m_roomTypes.Contains(roomData.Name) AndAlso roomData.bCreate = "1" Then
                    m_roomTypes.Add(roomData.Name)
                End If
            Next
        End If
        trans.Commit()

        For Each roomName In m_roomTypes
            ' Contains checks by key, the room name, so only names without saved settings get a
            ' default RoomSettingData.
            If Not Decorate.m_roomDataCol.Contains(roomName) Then
                Dim roomData = New RoomSettingData
                roomData.Name = roomName
                Decorate.m_roomDataCol.Add(roomData, roomName)
            End If
        Next

        m_levels = RevitLibIxreVik.RevitFloorClass.GetFloorLevels(doc)
        ' Index 0 is the all-levels entry, so level i of m_levels sits at combo index i+1.
        LevelComboBox.Items.Add("全部")
        For Each lev In m_levels
            LevelComboBox.Items.Add(lev.Name)
        Next
        Dim activeview As Autodesk.Revit.DB.View = doc.ActiveView
        ' If no entry matches the view's level name, the selection stays unchanged.
        If activeview.GetType().ToString().Contains("Plan") Then
            Dim view = activeview.GenLevel
            For i As Integer = 0 To LevelComboBox.Items.Count - 1
                If LevelComboBox.Items(i).ToString() = view.Name Then
                    LevelComboBox.SelectedIndex = i
                    Exit For
                End If
            Next
        Else
            LevelComboBox.SelectedIndex = 0
        End If

        '随机添加个默认选中
        If TreeViewRoom.Nodes(0).Nodes.Count > 0 Then
            TreeViewRoom.SelectedNode = TreeViewRoom.Nodes(0).FirstNode
            UpdateRoomZsTree(TreeViewRoom.SelectedNode.Text)

            If TreeViewRoomZS.Nodes.Count > 0 Then

                TreeViewRoomZS.SelectedNode = TreeViewRoomZS.Nodes(0).FirstNode
                m_selectZsClassName = TreeViewRoomZS.SelectedNode.Name
                UpdateTypeGrid(TreeViewRoomZS.SelectedNode.Name, "")
                If TypeGrid.RowCount <> 0 Then

                    ' Cell 0 of the first row is read as the integer id of the preselected type.
                    m_SelectTypeId = New ElementId(CInt(TypeGrid.Rows(0).Cells(0).Value))

                End If

            End If

        End If

        Return True
    End Function


End Class
