' Runs a room cost comparison for the rooms the user has selected in Revit. Execute checks the
' license lock and floor setup, stores the document and application in PubModule, and turns the
' selection into rooms. It gathers each room's decoration elements, unjoins geometry across the
' whole model in one transaction, and runs the calculation on those elements. The calculation log
' is shown first, and the result form opens only if the log dialog returns OK. Shared PubModule
' and Init state is set up before the calculation and cleared again in the Finally block.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Attributes
Imports System.Collections.ObjectModel
Imports CPTCalc.DataClass

<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(JournalingMode.UsingCommandData)> _
Public Class RoomDecorateCalc
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' Area numbering is reset before anything else, so every run starts from the same state.
        BaseGraphy.InitAreaNum()
        '开始判断加密锁
        Dim bLockType As Boolean = LockClass.WELSAVIOLockClass.CheckDog
        If bLockType = False Then
            Return Autodesk.Revit.UI.Result.Failed
        End If
        FuncIxreVik.LogTextClass.WriteLogText("GCSL-房间造价对比开始")
        Dim uiApp As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document '获取doc 
        ' These PubModule fields are shared with the rest of the calculation code, so they are
        ' filled before Init touches the document.
        PubModule.m_doc = doc
        PubModule.m_app = uiApp
        PubModule.m_commandData = commandData
        PubModule.m_uiApp = commandData.Application
        '以下为变量
        Dim someID As Element = Nothing
        '初始化数据
        Dim init As New Init

        init.InitData(doc)

        ' PubModule.listProjectLevel is read after InitData. The user can still go on when no
        ' floors are divided, unless the prompt returns False.
        If Elevation.IsExistFloor(doc, PubModule.listProjectLevel) = False Then
            Dim mDialog As New Prompt
            If mDialog.ShowUnDiviseFloorMessage() = False Then
                Return Autodesk.Revit.UI.Result.Failed
            End If
        End If
        '判断锁类型
        '1.正式版
        '2.试用版    
        '3.时间到期
        '4.加密锁被拔出
        Dim bLock As Integer = LockClass.WELSAVIOLockClass.CaclTJCheckDog
        ' Codes 2 and 4 run in study mode, code 1 runs in full mode, and code 3 or any other value
        ' stops the command.
        If bLock = 2 Or bLock = 4 Then
            PubModule.IsStudyVersion = True
        ElseIf bLock = 3 Then
            Return Autodesk.Revit.UI.Result.Failed
        ElseIf bLock = 1 Then
            PubModule.IsStudyVersion = False
        Else
            Return Autodesk.Revit.UI.Result.Failed
        End If
        ' Called for its side effect of refreshing the record counts in PubModule.
        Dim recZdyCount As Double = GetRoomCalculatedCount()

        '从这里开始读取构件
        '【1】.选择要计算的构件
        '选取要计算的构件
        Dim listSelectedElems As List(Of Element) = RevitLib.RevitVersionClass.GetSelectElems(commandData.Application.ActiveUIDocument)
        '筛选出房间构件
        Dim listRoom As List(Of Element) = FilterRoomElements(listSelectedElems)
        ' FilterRoomElements returns Nothing for an empty selection, so both cases end with the
        ' same prompt.
        If listRoom Is Nothing OrElse listRoom.Count = 0 Then
            Dim prompt As New Prompt
            prompt.ShowUnselectedRoomMessage()
            Return Autodesk.Revit.UI.Result.Failed
        End If
        '选择房间相关联的室内装修，如踢脚线，吊顶等
        Dim listRoomDecorate As List(Of Element) = GetRoomDecorates(doc, listRoom)
        ' Collects every non-type element in the document, not just the selection, so the unjoin
        ' step covers the whole model.
        Dim listElems As List(Of Element) = New FilteredElementCollector(doc).WhereElementIsNotElementType().ToElements()

        '将模型中所有的构件解除连接
        UnJoinGeometry(doc, listElems)

        ' Condition and property initialisation runs after the unjoin transaction, so it sees the
        ' model without its joins.
        init.InitCondition(doc)
        init.InitMemoryProper()  ' 全局变量初始化，获取特性
        '------------------------------------------------

        PubModule.colHBLfids = New Microsoft.VisualBasic.Collection '防止二次计算这两图层内不能保留内部的所有构件信息
        Dim attachElem As Element = Nothing
        If BaseGraphy.IsAttachElem(someID, attachElem) Then someID = attachElem
        ' The flag stays True until the Finally block resets it, even when the calculation throws.
        PubModule.IsSomeComponentCalc = True
        Try
            PubModule.Zrdp = BaseGraphy.GetProjZrdpbg()
            PubModule.colProjectSettingFeature = BaseGraphy.GetProjectSettingFeature()
            Dim QDResult As Microsoft.VisualBasic.Collection = Nothing
            Dim ZDYResult As Microsoft.VisualBasic.Collection = Nothing
            Dim ZDYQDResult As Microsoft.VisualBasic.Collection = Nothing

            Dim calc As New CalcClass
            ' The three result collections are passed in as Nothing. After this call they are what
            ' the result form reads.
            calc.CalcSomeCPT(listRoomDecorate, True, False, 0, QDResult, ZDYResult, ZDYQDResult)
            Dim s As New SomeLogDlg
            s.logcol = BaseGraphy.LogRecond

            ' The log dialog is modal, and only OK leads on to the result form.
            Dim res As System.Windows.Forms.DialogResult = s.ShowDialog()

            If res = System.Windows.Forms.DialogResult.OK Then

                Dim songcalform As New RoomComputeResultForm
                songcalform.listRoom = listRoom
                songcalform.QDResult = QDResult
                songcalform.ZDYResult = ZDYResult
                songcalform.ZDYQDResult = ZDYQDResult
                ' The result form is shown modeless with Revit's main window as its owner, so it
                ' stays open after Execute returns.
                Dim piParentnptr As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
                Dim piParent As System.Windows.Forms.IWin32Window = System.Windows.Forms.Control.FromHandle(piParentnptr)
                songcalform.Show(piParent)
            End If
            Return Autodesk.Revit.UI.Result.Succeeded

        Catch ex As Exception
            Dim prompt As New Prompt
            ' someID is the element reported with the exception text.
            prompt.ShowExceptionMessage(someID, ex.ToString())
        Finally
            init.ClearMemoryProper()
            init.ClearData()
            PubModule.IsSomeComponentCalc = False
        End Try
    End Function

    ''' <summary>
    ''' 筛选房间构件，或者房间标记构件
    ''' </summary>
    ''' <param name="listElems"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FilterRoomElements(ByVal listElems As List(Of Element)) As List(Of Element)
        If listElems Is Nothing OrElse listElems.Count = 0 Then Return Nothing
        Dim listReturn As New List(Of Element)
        For Each elem As Element In listElems
            ' Only Room and RoomTag elements pass. A tag is replaced by the room it marks, and a
            ' tag with no room is dropped.
            If TypeOf elem Is Room = False AndAlso TypeOf elem Is RoomTag = False Then
                Continue For
            End If
            If TypeOf elem Is Room Then
                ' Duplicates are not removed here. A room selected both directly and through its
                ' tag appears twice, and GetRoomDecorates keys elements by id to absorb this.
                listReturn.Add(elem)
            Else
                If CType(elem, RoomTag).Room IsNot Nothing Then
                    listReturn.Add(CType(elem, RoomTag).Room)
                End If
            End If
        Next
        Return listReturn

    End Function

    ''' <summary>
    ''' 获取房间相关联的装修物体
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="listRoom"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRoomDecorates(ByVal doc As Document, ByVal listRoom As List(Of Element)) As List(Of Element)
        If listRoom Is Nothing OrElse listRoom.Count = 0 Then Return Nothing

        Dim listReturn As New List(Of Element)

        Dim BoundBox As BoundingBoxXYZ = Nothing
        Dim colfids As New Microsoft.VisualBasic.Collection
        For Each room As Element In listRoom
            ' The room's bounding box is taken in the view given by its OwnerViewId, and rooms
            ' without a box are skipped.
            BoundBox = room.BoundingBox(doc.GetElement(room.OwnerViewId))

            If BoundBox IsNot Nothing Then
                ' The box is widened by 0.03 ft on each horizontal side, raised 33 ft and lowered
                ' 2 ft. For example, z from 0 to 10 becomes -2 to 43, which reaches ceilings above
                ' and finishes below the room.
                Dim max As XYZ = BoundBox.Max + New XYZ(0.03, 0.03, 33.0)
                Dim min As XYZ = BoundBox.Min - New XYZ(0.03, 0.03, 2.0)
                BoundBox.Max = max
                BoundBox.Min = min
                Dim listElems As List(Of Element) = RevitLib.RevitIntersectClass.GetElementByBox(doc, BoundBox)
                If listElems Is Nothing OrElse listElems.Count = 0 Then
                    Continue For
                End If
                For Each elem As Element In listElems

                    ' Elements with no Component_Type are not calculation components and are
                    ' ignored.
                    Dim CompType As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, elem.Document, "Component_Type")
                    If CompType Is Nothing OrElse CompType = "" Then Continue For
                    '将不同的构件分开出来，分类保存存储

                    Dim sValue As String = RevitLib.RevitDBOClass.GetProperValue(elem, doc, "房间名称")
                    ' A decoration belongs to a room only when its room-name parameter holds that
                    ' room's integer id as text. For example, the value "12345" matches only the
                    ' room with Id 12345.
                    If sValue IsNot Nothing AndAlso sValue.Length <> 0 Then
                        If IsNumeric(sValue) Then
                            If sValue = room.Id.IntegerValue.ToString Then
                                ' Boxes of neighbouring rooms can overlap, so the element id is
                                ' used as the Collection key to keep each element once.
                                If colfids.Contains(elem.Id.IntegerValue.ToString) = False Then
                                    colfids.Add(elem, elem.Id.IntegerValue.ToString)
                                End If
                            End If
                        End If
                    End If
                Next
            End If

        Next
        If colfids.Count > 0 Then
            ' The Collection is enumerated in insertion order, so elements come out grouped by the
            ' order of the rooms.
            For Each Elemxx As Element In colfids
                listReturn.Add(Elemxx)
            Next

        End If
        Return listReturn

    End Function

    ''' <summary>
    ''' 将模型中所有的构件解除连接
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <remarks></remarks>
    Private Sub UnJoinGeometry(ByVal doc As Document, ByVal listElem As List(Of Element))
        ' All unjoins share one transaction. Any exception rolls back every change, leaving the
        ' model joined as before.
        Dim unjointr As Transaction
        unjointr = New Transaction(doc, "连接几何图形")
        unjointr.Start()

        Try
            Dim sValue As String = String.Empty

            For i As Integer = 0 To listElem.Count - 1
                sValue = RevitLib.RevitDBOClass.GetProperValue(listElem(i), doc, "Component_Type")

                If sValue IsNot Nothing AndAlso sValue.Length <> 0 Then

                    ' The unjoin routine is chosen by Component_Type, and elements with an empty
                    ' type are left untouched.
                    If sValue = "Stru_Dk" OrElse sValue = "Stru_ConsFoundDefn" Then
                        UnJoinElems.RemoveElementCutting(doc, listElem(i))
                    ElseIf sValue = "Stru_Wall" OrElse sValue = "Stru_Girder" OrElse sValue = "Stru_Beam" OrElse sValue = "Stru_ColumnMutilSection" _
                    OrElse sValue = "Stru_Column" OrElse sValue = "Stru_Pier" Then
                        UnJoinElems.UnjoinGirder(doc, listElem(i))
                    ElseIf sValue = "Stru_ConstructColumnCatalogSection" Then
                        RevitLib.RevitVersionClass.UnjoinGeometry(doc, listElem(i), True)
                    ElseIf sValue = "Screed" OrElse sValue = "Screed_closestool" OrElse sValue = "Screed_CoverFootwear" OrElse sValue = "Screed_skirtingLine" Then
                        ' Screed-type finishes are first unjoined from their wall, then unjoined
                        ' generally.
                        UnJoinElems.UnjoinWallSingleWithDecorate(doc, listElem(i))
                        RevitLib.RevitVersionClass.UnjoinGeometry(doc, listElem(i), False)
                    Else
                        ' Any other component type is unjoined and then has its cutting removed.
                        RevitLib.RevitVersionClass.UnjoinGeometry(doc, listElem(i), False)
                        UnJoinElems.RemoveElementCutting1(doc, listElem(i))
                    End If
                End If
            Next
            unjointr.Commit()
        Catch ex As Exception
            unjointr.RollBack()
        End Try
    End Sub

    Private Function GetRoomCalculatedCount() As Double
        '获取计算了的单个构件数量
        Dim sql As String = "select * from ZdySome_Specification "
        ' g_db is shared, so its parameters are cleared before each query to avoid leftovers from
        ' earlier calls.
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        Dim ds As DataSet = Nothing
        If SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sql, ds, "") = True Then
            ' The count is updated only when the query reports success; otherwise the previous
            ' PubModule value remains.
            PubModule.recordSomeZdyCount = ds.Tables(0).Rows.Count
        End If

        sql = "select * from TBL_Someproject_Object "
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        ds = Nothing
        If SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sql, ds, "") = True Then
            ' Row count of the project object table, stored the same way as the specification
            ' count.
            PubModule.recordSomeCount = ds.Tables(0).Rows.Count
        End If

    End Function

End Class
