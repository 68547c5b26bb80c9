' Holds shared Revit context and element-id caches for decoration drawing, and drives the workflow
' that draws lines and labels them. Init, or one of the GetElemIds overloads, fills the wall,
' column, beam and floor id lists for a level before other code reads them. NewLines hides the
' other decoration classes, posts Revit's detail-line or model-line command and hooks
' DrawDetailLine onto it. NewGroup1 turns each drawn curve into a group made of the curve and a
' text note that carries the type's name and host data. All state lives in Shared fields, so every
' caller sees the document and lists set by the most recent Init.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports ComponentFunctionLib.GeometryClass
Imports ComponentFunctionLib.GeometryMath

Imports RevitGeometryLib.MeMatrix

Imports RevitLibIxreVik.GetRevitElementClass
Imports RevitLibIxreVik.RevitClass
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.RevitFloorClass
Imports RevitLibIxreVik.RevitVersionClass

Partial Public Class Decorate
    ''' <summary>
    ''' Set to Nothing by Init; the document, application and UI handles below are the ones every
    ''' shared method works against.
    ''' </summary>
    Public Shared m_revit As ExternalCommandData = Nothing
    Public Shared m_app As Application
    Public Shared m_activeDoc As Document
    Public Shared m_uidoc As UIDocument
    Public Shared m_uiapp As UIApplication
    ''' <summary>
    ''' 记录事件方法的外部命令类
    ''' </summary>
    Private Shared m_externalEvent As ExternalEvent = Nothing
    ''' <summary>
    ''' Created on the first NewLines call and then reused, so later calls add their handler to this
    ''' same binding.
    ''' </summary>
    Private Shared m_commandBinding As AddInCommandBinding = Nothing
    ''' <summary>
    ''' 记录命令id
    ''' </summary>
    Private Shared m_commandId As RevitCommandId
    ''' <summary>
    ''' Ids of lines drawn in the current session; NewLines deletes them before a new drawing
    ''' starts, and Init empties the list.
    ''' </summary>
    Public Shared m_LineIds As List(Of ElementId) = New List(Of ElementId)
    Public Shared m_NoDelLines As List(Of String) = New List(Of String)
    Public Shared m_drawType As DrawType = DrawType.Manual
    Public Shared m_classId As Integer = 0
    Public Shared m_TypeId_tqbw As ElementId = Nothing
    Public Shared m_TypeId_zqbw As ElementId = Nothing
    Public Shared m_TypeId_tqwqm As ElementId = Nothing
    Public Shared m_TypeId_zqwqm As ElementId = Nothing

    Public Shared m_TypeId As ElementId = Nothing
    Public Shared funcName As String = "" '家装功能名
    Public Shared m_roomDataCol As Collection


    Public Shared m_WallTagType As FamilySymbol '墙标记
    Public Shared m_FloorTagType As FamilySymbol    '楼板标记

    ''' <summary>
    ''' Elements that HideDecorate hid in the active view; ShowDecorate unhides exactly this set.
    ''' </summary>
    Public Shared m_AllelemIds As List(Of ElementId) = New List(Of ElementId)
    Public Shared m_OpeningFloorDatas As List(Of OpeningFloorData)
    ''' <summary>
    ''' The wall, column and beam lists are rebuilt for one level by Init or GetElemIds.
    ''' </summary>
    Public Shared m_AllWallIds As List(Of ElementId) = New List(Of ElementId)
    Public Shared m_AllColumnIds As List(Of ElementId) = New List(Of ElementId)
    Public Shared m_AllBeamIds As List(Of ElementId) = New List(Of ElementId)
    Public Shared m_AllFloorIds As List(Of ElementId) = New List(Of ElementId)
    ''' <summary>
    ''' For a single level, floors hosted on that level go here and floors on the next level go to
    ''' m_AllFloorIds; the multi-level GetElemIds fills these two lists by class name instead.
    ''' </summary>
    Public Shared m_AllLastlevelFloorIds As List(Of ElementId) = New List(Of ElementId)

    Public Shared crs As List(Of ComponentFunctionLib.CheckResult) = New List(Of ComponentFunctionLib.CheckResult)

    ''' <summary>
    ''' Only this seven-entry wall list is read in this class; the variants below add 幕墙, keep only
    ''' the four main wall types, or swap in 栏杆.
    ''' </summary>
    Public Shared m_WallClassNames As String() = New String() {"砌体内墙", "砌体外墙", "砼内墙", "砼外墙",
                                                                "砖基础", "间壁墙", "栏板"}

    ''' <summary>
    ''' Same entries as m_WallClassNames4.
    ''' </summary>
    Public Shared m_WallClassNames1 As String() = New String() {"砌体内墙", "砌体外墙", "砼内墙", "砼外墙",
                                                                "砖基础", "间壁墙", "栏板", "幕墙"}
    Public Shared m_WallClassNames2 As String() = New String() {"砌体内墙", "砌体外墙", "砼内墙", "砼外墙"}
    Public Shared m_WallClassNames3 As String() = New String() {"砌体内墙", "砌体外墙", "砼内墙", "砼外墙",
                                                                "栏杆", "栏板", "幕墙"}
    Public Shared m_WallClassNames4 As String() = New String() {"砌体内墙", "砌体外墙", "砼内墙", "砼外墙",
                                                                      "砖基础", "间壁墙", "栏板", "幕墙"}
    ''' <summary>
    ''' Multiplied by levelNum in NewGroup1, so it adds no offset there while levelNum stays 0.
    ''' </summary>
    Private Shared TextSpace As Double = 0.6

    Public Shared m_setStyle As Integer = 0
    ''' <summary>
    ''' 记录房间标记类的id
    ''' </summary>
    Public Shared roomClassid As Integer = 10000

    ''' <summary>
    ''' Class ids follow roomClassid in one sequence, from 10001 up to 10022.
    ''' </summary>
    Public Shared tpClassid As Integer = 10001
    Public Shared ldmClassid As Integer = 10002
    Public Shared tjxClassid As Integer = 10003
    Public Shared nqmClassid As Integer = 10004
    Public Shared qqClassid As Integer = 10005
    Public Shared wqmClassid As Integer = 10006
    Public Shared dlzmClassid As Integer = 10007
    Public Shared wmClassid As Integer = 10008
    Public Shared lczsClassid As Integer = 10009
    Public Shared bwClassid As Integer = 10010
    Public Shared tqbwClassid As Integer = 10011
    Public Shared zqbwClassid As Integer = 10012
    Public Shared jzmjClassid As Integer = 10013
    Public Shared jsjClassid As Integer = 10014
    Public Shared dtjbClassid As Integer = 10015
    Public Shared zbwClassid As Integer = 10016
    Public Shared lbwClassid As Integer = 10017
    Public Shared wqfsClassid As Integer = 10018
    Public Shared wmqjClassid As Integer = 10019
    Public Shared floorClassid As Integer = 10020
    Public Shared baseFloorClassid As Integer = 10021
    Public Shared ldmqjClassid As Integer = 10022
    Public Shared TextNoteSpace As Double = 1.1
    ''' <summary>
    ''' Returns False only when the handler's form is already open; both a non-plan view and a
    ''' completed collection return True. The context fields, m_LineIds and the result lists are
    ''' reset before either exit.
    ''' </summary>
    Public Shared Function Init(uiapp As UIApplication, uidoc As UIDocument, classId As Integer) As Boolean
        m_revit = Nothing
        m_app = uiapp.Application
        m_uiapp = uiapp
        m_uidoc = uidoc
        m_activeDoc = uidoc.Document
        m_classId = classId
        m_LineIds.Clear()
        m_OpeningFloorDatas = New List(Of OpeningFloorData)
        crs = New List(Of ComponentFunctionLib.CheckResult)
        ' The early return leaves the context refreshed but does not touch the element-id caches.
        If FuncIxreVik.PubModule.m_Handler.m_Form IsNot Nothing Then
            Return False
        End If

        ' With no plan view there is no level to collect from, so the caches keep whatever a
        ' previous call left in them.
        Dim activeView As ViewPlan = TryCast(m_activeDoc.ActiveView, ViewPlan)
        If activeView Is Nothing Then
            Return True
        End If

        m_AllWallIds.Clear()
        m_AllColumnIds.Clear()
        m_AllBeamIds.Clear()
        m_AllFloorIds.Clear()
        m_AllLastlevelFloorIds.Clear()


        ' The level comes from the view's generating level through GetFloorLevel; when it resolves
        ' to Nothing, all five lists stay empty.
        Dim curLevel As Level = GetFloorLevel(m_activeDoc, m_activeDoc.ActiveView.GenLevel)
        If curLevel IsNot Nothing Then
            For Each className In m_WallClassNames
                m_AllWallIds.AddRange(GetLevelBoxElementIdByClassName(m_activeDoc, className, curLevel))
            Next
            For Each className In m_ColumnClassNames
                m_AllColumnIds.AddRange(GetLevelBoxElementIdByClassName(m_activeDoc, className, curLevel))
            Next
            For Each className In RevitLibIxreVik.RevitDBOClass.m_BeamClassNames
                m_AllBeamIds.AddRange(GetLevelBoxElementIdByClassName(m_activeDoc, className, curLevel))
            Next
            ' 圈梁 is queried on top of m_BeamClassNames, so ring beams end up in the beam list as
            ' well.
            m_AllBeamIds.AddRange(GetLevelBoxElementIdByClassName(m_activeDoc, "圈梁", curLevel))

            ' Floors are split by LevelId. A floor on the current level counts as the lower floor,
            ' and one on the next level counts as the floor of this storey; a floor on any other
            ' level is ignored.
            Dim nextLevel As Level = GetNextFloorLevel(m_activeDoc, curLevel)
            Dim floors As IList(Of Element) = New FilteredElementCollector(m_activeDoc).OfClass(GetType(Floor)).ToElements()
            ' Example: with levels L1 and L2 and the view on L1, a floor on L1 goes to
            ' m_AllLastlevelFloorIds and a floor on L2 goes to m_AllFloorIds.
            For Each floorElem In floors
                If floorElem.LevelId.IntegerValue = curLevel.Id.IntegerValue Then
                    m_AllLastlevelFloorIds.Add(floorElem.Id)
                ElseIf nextLevel IsNot Nothing AndAlso floorElem.LevelId.IntegerValue = nextLevel.Id.IntegerValue Then
                    m_AllFloorIds.Add(floorElem.Id)
                End If
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Rebuilds only the two floor lists with the same split as Init and leaves the walls, columns
    ''' and beams untouched; it relies on m_activeDoc being set.
    ''' </summary>
    Public Shared Sub refreshFloor()
        m_AllFloorIds.Clear()
        m_AllLastlevelFloorIds.Clear()
        Dim curLevel As Level = GetFloorLevel(m_activeDoc, m_activeDoc.ActiveView.GenLevel)
        Dim nextLevel As Level = GetNextFloorLevel(m_activeDoc, curLevel)
        Dim floors As IList(Of Element) = New FilteredElementCollector(m_activeDoc).OfClass(GetType(Floor)).ToElements()
        For Each floorElem In floors
            If floorElem.LevelId.IntegerValue = curLevel.Id.IntegerValue Then
                m_AllLastlevelFloorIds.Add(floorElem.Id)
            ElseIf nextLevel IsNot Nothing AndAlso floorElem.LevelId.IntegerValue = nextLevel.Id.IntegerValue Then
                m_AllFloorIds.Add(floorElem.Id)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Accepts the active view directly when it is a floor or structural plan; otherwise the user
    ''' must confirm a level in SelectFloorForm, and only an OK result returns True.
    ''' </summary>
    Public Shared Function CheckViewPlan(uiapp As UIApplication, doc As Document) As Boolean
        Dim activeView As ViewPlan = TryCast(doc.ActiveView, ViewPlan)
        If activeView Is Nothing Then
            Dim selFloorForm As New SelectFloorForm
            selFloorForm.init(uiapp)
            selFloorForm.ShowDialog()
            If selFloorForm.DialogResult = System.Windows.Forms.DialogResult.OK Then
                Return True
            Else
                Return False
            End If
        Else
            ' The view family is compared through its enum name, so any plan type other than
            ' FloorPlan or StructuralPlan also opens the dialog.
            Dim vftype As ViewFamilyType = TryCast(doc.GetElement(activeView.GetTypeId()), ViewFamilyType)
            If vftype.ViewFamily.ToString <> "FloorPlan" AndAlso vftype.ViewFamily.ToString <> "StructuralPlan" Then
                Dim selFloorForm As New SelectFloorForm
                selFloorForm.init(uiapp)
                selFloorForm.ShowDialog()
                If selFloorForm.DialogResult = System.Windows.Forms.DialogResult.OK Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Single-level collection that queries by category name through GetElementIdListByLevel2, not
    ''' by the class-name lists Init uses.
    ''' </summary>
    Public Shared Sub GetElemIds(level As Level)
        m_AllWallIds.Clear()
        m_AllColumnIds.Clear()
        m_AllBeamIds.Clear()
        m_AllFloorIds.Clear()
        m_AllLastlevelFloorIds.Clear()

        ' These assignments replace the list objects rather than refilling them, so a reference to
        ' the old lists taken earlier does not see the new ids.
        m_AllWallIds = GetElementIdListByLevel2(m_activeDoc, "墙", level.Id).ToList
        m_AllColumnIds = GetElementIdListByLevel2(m_activeDoc, "柱", level.Id).ToList
        m_AllBeamIds = GetElementIdListByLevel2(m_activeDoc, "梁", level.Id).ToList

        ' The floor split matches Init: floors on the given level go to the lower list, and floors
        ' on the level above go to m_AllFloorIds.
        Dim nextLevel As Level = GetNextFloorLevel(m_activeDoc, level)
        Dim floors As IList(Of Element) = New FilteredElementCollector(m_activeDoc).OfClass(GetType(Floor)).ToElements()
        For Each floorElem In floors
            If floorElem.LevelId.IntegerValue = level.Id.IntegerValue Then
                m_AllLastlevelFloorIds.Add(floorElem.Id)
            ElseIf nextLevel IsNot Nothing AndAlso floorElem.LevelId.IntegerValue = nextLevel.Id.IntegerValue Then
                m_AllFloorIds.Add(floorElem.Id)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Accumulates ids over every level in the list. Both floor lists come from class-name queries
    ''' here: 现浇板 on each level becomes its floor, and the lower floor is taken from the level
    ''' returned by GetLastFloorLevel.
    ''' </summary>
    Public Shared Sub GetElemIds(levels As List(Of Level))
        m_AllWallIds.Clear()
        m_AllColumnIds.Clear()
        m_AllBeamIds.Clear()
        m_AllFloorIds.Clear()
        m_AllLastlevelFloorIds.Clear()

        For Each lvl As Level In levels

            For Each className In m_WallClassNames
                m_AllWallIds.AddRange(GetLevelBoxElementIdByClassName(m_activeDoc, className, lvl))
            Next
            For Each className In m_ColumnClassNames
                m_AllColumnIds.AddRange(GetLevelBoxElementIdByClassName(m_activeDoc, className, lvl))
            Next
            For Each className In RevitLibIxreVik.RevitDBOClass.m_BeamClassNames
                m_AllBeamIds.AddRange(GetLevelBoxElementIdByClassName(m_activeDoc, className, lvl))
            Next
            m_AllBeamIds.AddRange(GetLevelBoxElementIdByClassName(m_activeDoc, "圈梁", lvl))
            ' 现浇板 on the level itself is treated as that level's floor in this overload.
            m_AllFloorIds.AddRange(GetLevelBoxElementIdByClassName(m_activeDoc, "现浇板", lvl))

            ' Without a level below, the raft foundation 筏板基础 on the same level stands in as the
            ' lower floor; otherwise the 现浇板 slabs of the level below are used.
            Dim nextLevel As Level = GetLastFloorLevel(m_activeDoc, lvl)
            If nextLevel Is Nothing Then
                m_AllLastlevelFloorIds.AddRange(GetLevelBoxElementIdByClassName(m_activeDoc, "筏板基础", lvl))
            Else
                m_AllLastlevelFloorIds.AddRange(GetLevelBoxElementIdByClassName(m_activeDoc, "现浇板", nextLevel))
            End If
        Next
    End Sub
    ''' <summary>
    ''' 选择房间
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function SelectRooms() As List(Of Element)
        ' Any exception from picking, such as the user cancelling, returns an empty list; callers
        ' treat an empty result as "stop".
        Dim roomList As IList(Of Reference) = Nothing
        Dim rooms As List(Of Element) = New List(Of Element)
        Dim bJXSElem As Boolean = True
        Try
            roomList = m_uidoc.Selection.PickObjects(ObjectType.Element, New ComponentFunctionLib.RoomSelectFilter(), "选择房间")
        Catch e As Exception
            Return rooms
        End Try
        ' On an empty pick, Yes re-enters the pick loop until at least one element is chosen, and
        ' No returns the empty list.
        If roomList.Count = 0 Then
            If MsgBox("提取房间个数为0，是否继续选择：" & vbCrLf & "点击【是】返回选择房间界面；" & vbCrLf & "点击【否】退出" & funcName & "功能。" & vbCrLf & "如果视图中无法查看和选择到任何房间，建议检查视图剖切是否在门窗位置，平面房间是否定义和房间是否被隐藏。", MsgBoxStyle.YesNo, "提示") = vbYes Then
                Do While bJXSElem
                    Try
                        roomList = m_uidoc.Selection.PickObjects(ObjectType.Element, New ComponentFunctionLib.RoomSelectFilter(), "选择房间")
                        If roomList.Count = 0 Then
                            If MsgBox("提取房间个数为0，是否继续选择：" & vbCrLf & "点击【是】返回选择房间界面；" & vbCrLf & "点击【否】退出" & funcName & "功能。" & vbCrLf & "如果视图中无法查看和选择到任何房间，建议检查视图剖切是否在门窗位置，平面房间是否定义和房间是否被隐藏。", MsgBoxStyle.YesNo, "提示") = vbNo Then
                                Return rooms
                            End If
                        Else
                            bJXSElem = False
                        End If
                    Catch e As Exception
                        Return rooms
                    End Try
                Loop
            Else
                Return rooms
            End If
        End If

        ' Only elements in the Rooms category are kept, as a second check on top of
        ' RoomSelectFilter.
        For Each ref As Reference In roomList
            Dim elem As Element = m_activeDoc.GetElement(ref.ElementId)
            If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Rooms Then
                rooms.Add(elem)
            End If
        Next
        Return rooms
    End Function
    ''' <summary>
    ''' Returns True once the line command is posted; the drawing itself happens after this method
    ''' returns, when Revit runs the posted command and BeforeExecuted calls DrawDetailLine.
    ''' </summary>
    Public Shared Function NewLines(Optional bDetailLine As Boolean = True) As Boolean
        ' Lines left from the previous drawing are removed first, so m_LineIds only ever describes
        ' one drawing session.
        DeleteDetailCurves(m_LineIds, False)

        ' Hiding changes the view, so it must run inside a transaction; other decoration classes
        ' are hidden so that the lines the user draws are not confused with them.
        Dim t As Transaction = New Transaction(m_activeDoc, "Hide")
        t.Start()
        HideDecorate(m_activeDoc)
        t.Commit()

        ' The CommandEventZS handler is wrapped in an external event because Revit API calls from
        ' outside a command context have to be raised this way.
        m_externalEvent = ExternalEvent.Create(New CommandEventZS())

        ' bDetailLine picks the view-specific detail line command; False uses the model line
        ' command.
        If bDetailLine Then
            m_commandId = RevitCommandId.LookupPostableCommandId(PostableCommand.DetailLine)
        Else
            m_commandId = RevitCommandId.LookupPostableCommandId(PostableCommand.ModelLine)
        End If


        ' If the command cannot be posted, the same transaction object is started again to unhide
        ' the elements, so the view is left as it was before the call.
        If Not (m_uiapp.CanPostCommand(m_commandId)) Then
            t.Start()
            ShowDecorate(m_activeDoc)
            t.Commit()
            Return False
        End If

        ' The binding is created only for the first command id looked up; later calls reuse it.
        If m_commandBinding Is Nothing Then
            m_commandBinding = m_uiapp.CreateAddInCommandBinding(m_commandId)
        End If
        AddHandler m_commandBinding.BeforeExecuted, AddressOf DrawDetailLine

        ' PostCommand only queues the command, and Revit runs it after the current external
        ' command ends.
        m_uiapp.PostCommand(m_commandId)
        Return True
    End Function
    ''' <summary>
    ''' Collects every decoration class except the one the form is currently working on, keeps only
    ''' elements still visible in the active view, and hides them. The caller must have an open
    ''' transaction.
    ''' </summary>
    Public Shared Sub HideDecorate(doc As Document)
        m_AllelemIds.Clear()
        For Each clsName As String In RevitLibIxreVik.RevitDBOClass.m_DecorateClassNames
            ' Skipping the current class keeps its existing decorations on screen while new ones
            ' are drawn.
            If clsName = DecorateForm.m_className Then
                Continue For
            End If

            Dim lst As List(Of ElementId) = New List(Of ElementId)
            lst = GetElementIdByClassName(doc, clsName).ToList
            For Each elem As ElementId In lst
                ' Elements that were already hidden are left out, so ShowDecorate will not reveal
                ' anything the user had hidden on purpose.
                If doc.GetElement(elem).IsHidden(doc.ActiveView) = False Then
                    m_AllelemIds.Add(elem)
                End If
            Next
        Next

        If m_AllelemIds.Count <> 0 Then
            HideElements(doc, doc.ActiveView, m_AllelemIds)
        End If
    End Sub
    ''' <summary>
    ''' Unhides the set recorded by the last HideDecorate call; it needs an open transaction, as
    ''' NewLines provides.
    ''' </summary>
    Public Shared Sub ShowDecorate(doc As Document)
        If m_AllelemIds.Count <> 0 Then
            UnhideElements(doc, doc.ActiveView, m_AllelemIds)
        End If
    End Sub
    ''' <summary>
    ''' For each curve in LineIds, places a text note holding the type's name at the curve's middle,
    ''' groups the note with the curve, and tags the group with properties and its host. An empty
    ''' list or a Nothing typeId returns without opening a transaction.
    ''' </summary>
    Private Shared Sub NewGroup1(LineIds As List(Of ElementId), typeId As ElementId, curView As View, Optional hostElem As Element = Nothing)
        If LineIds.Count = 0 Then
            Return
        End If
        If typeId Is Nothing Then
            Return
        End If

        ' typeId is used both for the label text (the type's name) and, below, as the TextNoteType
        ' of the note.
        Dim str As String = m_activeDoc.GetElement(typeId).Name
        ' Decorations already in the view are read once before the loop and passed to
        ' InspectRepeatDecorate for each new note.
        Dim oldIds As IList(Of Element) = GetDecorateFromView(m_activeDoc, curView.Id)

        Dim gpis As List(Of ElementId) = New List(Of ElementId)
        Dim t As New Transaction(m_activeDoc, "New Group")
        t.Start()
        Try
            For Each id As ElementId In LineIds
                Dim elem As Element = m_activeDoc.GetElement(id)
                Dim c As CurveElement = TryCast(elem, CurveElement)

                If c Is Nothing Then
                    Continue For
                End If
                Dim crv As Curve = c.GeometryCurve
                Dim levelNum As Integer = 0
                Dim arcHigh As Double = 0

                ' For anything other than a line or an arc, the text runs along X with up along Y.
                Dim textDir As XYZ = XYZ.BasisX
                Dim textUp As XYZ = XYZ.BasisY
                ' For a line, the text runs along the line, and the up vector comes from
                ' MatrixRotationOnZ with an angle of −π/2.
                If crv.GetType() Is GetType(Line) Then
                    textDir = TryCast(crv, Line).Direction
                    textUp = MatrixRotationOnZ(textDir, -System.Math.PI / 2)
                ElseIf crv.GetType() Is GetType(Arc) Then
                    ' textUp starts as the vector from the arc's centre to the chord midpoint; its
                    ' length d is the distance the text must move to land on the arc.
                    Dim mid As XYZ = (crv.GetEndPoint(0) + crv.GetEndPoint(1)) / 2
                    textUp = mid - TryCast(crv, Arc).Center
                    ' When the chord midpoint sits on the centre, the vector has no direction, so
                    ' BasisY is used instead.
                    If textUp.GetLength() < Precision Then
                        textUp = XYZ.BasisY
                    End If

                    ' Sweep under π: the chord midpoint lies between the centre and the arc, so
                    ' moving outward by R − d reaches the arc's midpoint. Example: R = 2 with a
                    ' 90° sweep gives d ≈ 1.414 and a shift of ≈ 0.586.
                    If (crv.GetEndParameter(1) - crv.GetEndParameter(0)) < System.Math.PI Then
                        arcHigh = TryCast(crv, Arc).Radius - textUp.GetLength()
                        textUp = textUp.Normalize()
                    Else
                        ' Sweep over π: the arc's middle is on the far side of the centre, so the
                        ' direction is reversed and the move is R + d, through the centre and out
                        ' to the arc.
                        arcHigh = TryCast(crv, Arc).Radius + textUp.GetLength()
                        textUp = textUp.Normalize()
                        textUp = -textUp
                    End If
                    ' The text direction is the up vector passed to MatrixRotationOnZ with +π/2,
                    ' so the reading direction follows the arc's tangent at its middle.
                    textDir = MatrixRotationOnZ(textUp, System.Math.PI / 2)
                End If

                Dim textType As TextNoteType = CType(m_activeDoc.GetElement(typeId), TextNoteType)
                ' Start at the chord midpoint and add arcHigh along textUp; for a line arcHigh is
                ' 0, and the levelNum term is 0 as well, so the note sits at the line's midpoint.
                Dim point As XYZ = (crv.GetEndPoint(0) + crv.GetEndPoint(1)) / 2 - textUp * TextSpace * levelNum + arcHigh * textUp
                ' The width argument grows with the label length, 0.005 per character, and the
                ' note is centre-aligned at the computed point.
                Dim tn As TextNote = ComponentFunctionLib.GeometryClass.NewTextNote(m_activeDoc, curView, textType, point, textDir, textUp, str.Length * 0.005, TextAlignFlags.TEF_ALIGN_CENTER, str)

                Dim newIds1 As List(Of ElementId) = New List(Of ElementId)
                newIds1.Add(id)
                ' Called before grouping, while the note and curve are still separate elements.
                InspectRepeatDecorate(m_activeDoc, oldIds, newIds1, point, tn)

                Dim newIds As List(Of ElementId) = New List(Of ElementId)
                newIds.Add(id)
                newIds.Add(tn.Id)
                ' Each curve gets its own group of exactly two elements, the curve and its note; a
                ' group that comes back as Nothing is skipped and never recorded.
                Dim grp As Group = m_activeDoc.Create.NewGroup(newIds)
                If grp IsNot Nothing Then
                    Dim propEntity As Entity = Nothing
                    propEntity = GetPropertyEntity(tn.TextNoteType)
                    AddProperty(grp, propEntity)
                    ' The host id is stored as text under 所属房间 for rooms, and under 所属构件 for any
                    ' other element.
                    If hostElem IsNot Nothing Then
                        Dim sHostName As String = "所属构件"
                        If TypeOf (hostElem) Is Architecture.Room Then
                            sHostName = "所属房间"
                        End If
                        SetPropertyValue(grp, sHostName, hostElem.Id.ToString(), m_activeDoc)
                    End If
                    gpis.Add(grp.Id)
                End If
            Next
            ' TryCast gives Nothing when the host is not a room or when no host was passed, and
            ' the room decorate data is updated with that value.
            DecorateData.UpdateRoomDecorateData(m_activeDoc, TryCast(hostElem, Room), gpis)
        Catch ex As Exception
            MsgBox("成组异常", MsgBoxStyle.OkOnly, "异常")
        Finally
            ' The commit runs in Finally, so groups made before an exception are kept; the user
            ' only gets the 成组异常 message.
            t.Commit()
        End Try

    End Sub
End Class
