' Copies one room's name onto other rooms by clicking, after a licence check. The user supplies a
' source room, either directly or through its tag, and then clicks points in a plan view one after
' another. Each click renames the room on the view's level that contains the point, or creates a
' tagged room there and names it. Each click is its own Transaction inside one TransactionGroup,
' and the loop runs until a pick or an edit throws, typically when the user presses Esc.
Imports System.Collections.Generic
Imports System.Linq
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection

Imports RevitDevHelper
Imports System.Math
Imports ComponentFunctionLib.MetalPlateClass
Imports NetExtension.ElementExt
Imports NetExtension.WallExt
Imports Autodesk.Revit.DB.Architecture
Imports WelreMex.FamInstancExt
Imports WelreMex.FloorExt
Imports WelreMex.ReferenceExt
Imports ComponentFunctionLib.GeometryClass


''' <summary>
''' 修改房间名称
''' </summary>
<TransactionAttribute(TransactionMode.Manual)> _
<RegenerationAttribute(RegenerationOption.Manual)> _
<JournalingAttribute(JournalingMode.UsingCommandData)> _
Public Class ChangeRoomName
    Implements Autodesk.Revit.UI.IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Result Implements IExternalCommand.Execute
        ' The result of IsCheckMajor is cast to Tuple(Of Boolean, String) and only Item1 decides.
        ' When it is False, the command shows a notice and returns -1 as its Result.
        If Not CType(LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.Family), Tuple(Of Boolean, String)).Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return -1
        End If
        Return ChangeNames(commandData)
    End Function

    ''' <summary>What the command runs once its licence check has passed.</summary>
    Private Function ChangeNames(ByVal commandData As ExternalCommandData) As Result
        ' While any modeless form is registered in m_Handler.m_Form (PickFaceZS registers
        ' DecorateXM there), this command refuses to run.
        If FuncIxreVik.PubModule.m_Handler.m_Form IsNot Nothing Then
            Return -1
        End If
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        If Not Decorate.CheckViewPlan(commandData.Application, commandData.Application.ActiveUIDocument.Document) Then
            Return Result.Succeeded
        End If
        Dim eleme As Element
        Dim r As Reference = Nothing
        Dim selectEs As List(Of Element)
        selectEs = RevitLibIxreVik.RevitVersionClass.GetSelectElems(m_revit.Application.ActiveUIDocument)
        ' An existing selection is used only when it is exactly one element of one of the two
        ' accepted category ids. Otherwise the user picks through RoomTagSelectFilter.
        If selectEs.Count = 1 AndAlso (selectEs(0).Category.Id.IntegerValue = -2000160 OrElse selectEs(0).Category.Id.IntegerValue = -2000480) Then
            eleme = selectEs(0)
        Else
            Try
                r = commandData.Application.ActiveUIDocument.Selection.PickObject(ObjectType.Element, New RoomTagSelectFilter, "选择一个房间来复制其名称。")
            Catch ex As Exception
                Return Autodesk.Revit.UI.Result.Cancelled
            End Try
            eleme = m_activeDoc.GetElement(r.ElementId)
        End If
        Dim se As Element = Nothing
        ' With the first id the element itself is the source. With the second id it is cast to
        ' RoomTag and its Room is used; that Room may be Nothing, which the check below catches.
        If eleme.Category.Id.IntegerValue = -2000160 Then
            se = eleme
        ElseIf eleme.Category.Id.IntegerValue = -2000480 Then
            se = CType(eleme, RoomTag).Room
        End If
        If se Is Nothing Then
            MsgBox("请选择正确的房间", , "提示")
            Return Autodesk.Revit.UI.Result.Cancelled
        End If
        Dim roomname = se.Parameter(BuiltInParameter.ROOM_NAME).AsString
        Dim rooms = ComponentFunctionLib.GeometryClass.GetRooms(m_activeDoc)
        Dim lev = m_activeDoc.ActiveView.GenLevel
        Dim tra2 As New TransactionGroup(m_activeDoc, "ChangeRoomName")
        Dim room1 As Room
        tra2.Start()

        Do
            Dim pt = XYZ.Zero
            Dim tran As New Transaction(m_activeDoc, "Change")
            tran.Start()
            Try
                pt = commandData.Application.ActiveUIDocument.Selection.PickPoint("选择一个房间来修改其名称。单击处若不存在房间，将会新建一个房间。")
                ' Z is replaced by the level elevation so that the containment test is made at the
                ' level's height rather than at the height of the picked work plane.
                pt = New XYZ(pt.X, pt.Y, lev.Elevation)
                Dim pt2 As XYZ = New XYZ(pt.X, pt.Y, lev.Elevation)
                Dim rp = False
                ' Rooms are re-read on each click, so a room created by an earlier click can be
                ' renamed by a later one.
                Dim rooms1 = ComponentFunctionLib.GeometryClass.GetRooms(m_activeDoc, lev)
                For Each ro In rooms1
                    If ro.IsPointInRoom(pt2) Then
                        ro.Parameter(BuiltInParameter.ROOM_NAME).Set(roomname)
                        rp = True
                        Exit For
                    End If
                Next
                If Not rp Then
                    room1 = m_activeDoc.Create.NewRoom(lev, New UV(pt.X, pt.Y))
                    If Not room1 Is Nothing Then
                        Dim le = New LinkElementId(room1.Id)
                        m_activeDoc.Create.NewRoomTag(le, New UV(pt2.X, pt2.Y), m_activeDoc.ActiveView.Id)
                        room1.Parameter(BuiltInParameter.ROOM_NAME).Set(roomname)

                    End If
                End If
                tran.Commit()
            Catch ex As Exception
                ' The transaction opened before PickPoint is still open when the pick is
                ' cancelled. It is committed so that no inner transaction is left open when the
                ' group commits.
                If tran.HasStarted Then tran.Commit()
                Exit Do
            End Try
        Loop

        tra2.Commit()
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
