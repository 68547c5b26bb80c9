' Converts placed rooms into named rooms by matching CAD text labels against each room's outline,
' after the user confirms in a grid which label texts count as room names. ChangZD merges the
' ticked grid names into the parent RoomChange form's comma list and keeps only text blocks that
' contain one of those names. It then gives each room the texts whose box centre lies inside its
' graphics, and renames, moves or copies rooms and retypes or creates their tags in one
' transaction. Per-room outcomes are collected in mReFailList and shown in a summary dialog and in
' InspectForm. ChangeModel is reached back through m_RevitHandler: a RoomName row draws a revision
' cloud around its text, and integer codes 1 and 2 delete those clouds, with code 1 also deleting
' the rooms left in changle.RoomIdList.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports RebarChange
Imports RevitLibIxreVik
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.UI.Selection
Imports Newtonsoft.Json
Imports FuncIxreVik
Imports PublicLib
Imports RevitAPIUI
Imports System.ComponentModel
Imports System.Text.RegularExpressions.Regex
Imports dotnetCHelper
Imports DevExpress.XtraGrid.Views
Imports Autodesk.Revit.DB.Architecture
Imports BaseControlLib.Progress
''' <summary>
''' Grid form for confirming room-name texts; it works on the parent form held in changle and hands
''' Revit work to m_RevitHandler, which calls back into ChangeModel or ChangZD.
''' </summary>
Public Class RoomConfirmation
    Implements BaseFormInterFace
    Implements FuncIxreVik.IModelChangeUpdata
    ''' <summary>
    ''' One grid row. Id doubles as the row number and is passed to the revision cloud. PName is the
    ''' room name, and Text is the CAD text block, which is Nothing for rows added by hand. The
    ''' constructor stores its second argument in PName.
    ''' </summary>
    Public Class RoomName
        Public Property Id As String
        Public Property PName As String
        Public Property Text As TextObjectBlock
        Public Sub New(id As String, len As String, word As TextObjectBlock)
            Me.Id = id
            Me.PName = len
            Me.Text = word
        End Sub
    End Class
    ''' <summary>
    ''' Parent RoomChange form supplying the name list text box, the candidate room ids, the view
    ''' name and the graphics lookup; it is shown again whenever this form closes.
    ''' </summary>
    Public changle As RoomChange = Nothing
    ''' <summary>
    ''' 1-based VB Collection of TextObjectBlock. ChangZD filters it and takes matched texts out of
    ''' it, so what remains afterwards are texts no room claimed.
    ''' </summary>
    Public RoomNameCol As New Collection
    ''' <summary>
    ''' False makes ChangZD delete rooms with no matching text; True keeps them and reports each one
    ''' as NonNameErr.
    ''' </summary>
    Public cbChangeNoNameRoom As Boolean = False
    ''' <summary>
    ''' Result records for the inspect form, successes included; ChangZD clears it before filling
    ''' it.
    ''' </summary>
    Public mReFailList As New List(Of InspectClass)
    ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return "房间"
        End Get
    End Property
#Region "模型变更"
    ''' <summary>
    ''' 模型变更
    ''' </summary>
    Public DelList As New List(Of ElementId)

    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
    End Sub

    Public Sub FormReLoad() Implements FuncIxreVik.BaseFormInterFace.FormReLoad
    End Sub

    Public Sub PickBoxChange(pickBox As Autodesk.Revit.UI.Selection.PickedBox) Implements BaseFormInterFace.PickBoxChange
    End Sub

    ''' <summary>
    ''' Runs the conversion in one transaction, then a clean-up pass in a second use of the same
    ''' Transaction object, then reports the results. It returns True on every path, even after an
    ''' exception.
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        Dim trans As New Transaction(m_doc, "Import CAD")
        Try

            MarqueeProgress.Start()
            MarqueeProgress.SetTipInfo("正在进行房间转化")
            Dim tt1 = Date.Now
            ' Empty entries are dropped, so "A,,B" yields A and B.
            Dim RoomNameArr = changle.txtRoomName.Text.Split(",")
            Dim RoomNameStrList As New List(Of String)
            For i = 0 To RoomNameArr.Length - 1
                If RoomNameArr(i) = "" Then
                    Continue For
                End If
                RoomNameStrList.Add(RoomNameArr(i))
            Next
            ' Each ticked row with a non-empty name is appended once; names already in the list
            ' are not added twice.
            Dim selectedRows As Integer() = GridView1.GetSelectedRows()
            For Each rowHandle As Integer In selectedRows
                Dim selectedRow As Object = GridView1.GetRow(rowHandle)
                If String.IsNullOrEmpty((CType(selectedRow, RoomName).PName)) Then
                Else
                    Dim value = (CType(selectedRow, RoomName).PName)
                    If Not RoomNameStrList.Contains(value) Then
                        RoomNameStrList.Add(value)
                    End If
                End If
            Next
            ' Writes the merged list back to the parent, e.g. {A, B, C} becomes "A,B,C", so the
            ' parent keeps the ticked names for later runs.
            If RoomNameStrList.Count > 0 Then
                changle.txtRoomName.Text = RoomNameStrList(0)
                For i = 1 To RoomNameStrList.Count - 1
                    changle.txtRoomName.Text += "," & RoomNameStrList(i)
                Next
            End If

            Dim RoomList As List(Of Element) = New List(Of Element)
            Dim RoomList2 As List(Of Room) = New List(Of Room)
            Try

                trans.Start()
                ' Rooms may be hidden in the active view; each unhide failure is ignored so one
                ' bad id does not stop the rest.
                For Each eId In changle.RoomIdList
                    Try
                        m_doc.ActiveView.UnhideElements(New List(Of ElementId) From {eId})
                    Catch ex As Exception

                    End Try
                Next
                ' Keeps only texts containing some configured name, matched as a substring. i
                ' advances only when a text is kept, because Remove(i) shifts later items down.
                ' With names {Kitchen} and texts "Kitchen 1", "Note", "Kitchen 2", "Note" is
                ' removed at i=2 and "Kitchen 2" moves into slot 2 for the next pass.
                Dim i As Integer = 1
                While i <= RoomNameCol.Count
                    Dim itemtext As TextObjectBlock = RoomNameCol.Item(i)
                    For Each mn In RoomNameStrList
                        If itemtext.TextStr.Contains(mn) Then
                            i = i + 1
                            GoTo CONTINUENEXT
                        End If
                    Next
                    RoomNameCol.Remove(i)
CONTINUENEXT:
                End While


                ' i advances only for rooms left unmatched. A matched room is removed from
                ' RoomIdList, so the same index then holds the next room. When the loop ends,
                ' RoomIdList holds only rooms with no text inside.
                i = 0
                Dim mRoomReGraphyDic As New Dictionary(Of Room, List(Of TextObjectBlock))
                While i < changle.RoomIdList.Count
                    Dim aRoom As Room = m_doc.GetElement(changle.RoomIdList(i))
                    ' A room without graphics is skipped and stays in RoomIdList as unmatched.
                    Dim aGras As GraphicsBlock() = changle.GetRoomGraphicsBlock(aRoom)
                    If aGras Is Nothing Then
                        i = i + 1
                        Continue While
                    End If
                    Dim aGra As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(aGras)
                    Dim j As Integer = 1
                    Dim TextList As New List(Of TextObjectBlock)
                    ' A text inside the room is taken out of RoomNameCol, so each text goes to at
                    ' most one room: the first room in list order that contains it.
                    While j <= RoomNameCol.Count
                        Dim item As TextObjectBlock = RoomNameCol.Item(j)
                        ' The test point is the box centre; a box from X 0 to 2000 and Y 0 to 1000
                        ' gives the point (1000, 500).
                        Dim mPt = New PointDouble((item.DblMbr.XMin + item.DblMbr.XMax) / 2, (item.DblMbr.YMin + item.DblMbr.YMax) / 2)
                        Dim isYes = GraphicsMathLib.OverlayClass.IsPointInGraphy(aGra, mPt)
                        If isYes Then
                            TextList.Add(item)
                            RoomNameCol.Remove(j)
                            Continue While
                        End If
                        j = j + 1

                    End While

                    If TextList.Count > 0 Then
                        mRoomReGraphyDic.Add(aRoom, TextList)
                        changle.RoomIdList.RemoveAt(i)
                    Else
                        i = i + 1

                    End If
                End While


                mReFailList.Clear()
                ' Room tags owned by the active view, searched later by the id of the room they
                ' tag.
                Dim DelEleColl As IList(Of Element) = (New FilteredElementCollector(m_doc)).OfCategory(BuiltInCategory.OST_RoomTags).WhereElementIsNotElementType().ToElements()
                RoomList = DelEleColl.Where(Function(x) x.OwnerViewId = m_doc.ActiveView.Id).ToList
                ' The tag family is looked up by name, and its first symbol becomes the type for
                ' every tag retyped or created below.
                Dim mFamily As Family = CreateDetailElement.GetFamily(m_doc, "房间转化标记-橄榄绿-2.5-黑体")

                Dim mFamilySymbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(mFamily)

                For Each RoomPair In mRoomReGraphyDic
                    RoomList2.Add(RoomPair.Key)

                    ' With a single text, the room takes the trimmed text as its name. Type keeps
                    ' the name up to the first space, e.g. "Kitchen 101" gives "Kitchen". A room
                    ' with no tag in this view is renamed but gets no record.
                    If RoomPair.Value.Count = 1 Then
                        CType(RoomPair.Key, SpatialElement).Name = RoomPair.Value(0).TextStr.Trim(" "c)

                        Dim mTag As Element = RoomList.Find(Function(x) CType(x, RoomTag).Room.Id.IntegerValue = CType(RoomPair.Key, SpatialElement).Id.IntegerValue)
                        If mTag Is Nothing Then
                            Continue For
                        End If
                        mTag.ChangeTypeId(mFamilySymbols(0).Id)

                        Dim re As New InspectClass
                        re.InsId = CType(RoomPair.Key, SpatialElement).Id
                        re.Type = CType(RoomPair.Key, SpatialElement).Name.Split(" "c).First()
                        re.ErrList.Add(IssueEnum.Succes)
                        mReFailList.Add(re)
                        Continue For
                    End If
                    ' With several texts, the first text positions the room itself and each
                    ' further text gets a copy of the room, with all of them recorded in one
                    ' NonLineErr record.
                    If RoomPair.Value.Count > 1 Then
                        Dim re As New InspectClass

                        For i = 0 To RoomPair.Value.Count - 1
                            If i = 0 Then
                                ' Z comes from the room's current location, while X and Y are the
                                ' text box centre divided by 304.8. For example, XMin 3048 and
                                ' XMax 6096 give 4572 / 304.8 = 15.
                                Dim ll As New XYZ((RoomPair.Value(i).DblMbr.XMax + RoomPair.Value(i).DblMbr.XMin) / 2 / 304.8, (RoomPair.Value(i).DblMbr.YMax + RoomPair.Value(i).DblMbr.YMin) / 2 / 304.8, CType(CType(RoomPair.Key, SpatialElement).Location, LocationPoint).Point.Z)
                                Try

                                    CType(CType(RoomPair.Key, SpatialElement).Location, LocationPoint).Point = ll
                                    Dim mTag As Element = RoomList.Find(Function(x) CType(x, RoomTag).Room.Id.IntegerValue = CType(RoomPair.Key, SpatialElement).Id.IntegerValue)
                                    If mTag IsNot Nothing Then
                                        mTag.ChangeTypeId(mFamilySymbols(0).Id)
                                        CType(mTag.Location, LocationPoint).Point = New XYZ((RoomPair.Value(i).DblMbr.XMax + RoomPair.Value(i).DblMbr.XMin) / 2 / 304.8, (RoomPair.Value(i).DblMbr.YMax + RoomPair.Value(i).DblMbr.YMin) / 2 / 304.8, CType(CType(RoomPair.Key, SpatialElement).Location, LocationPoint).Point.Z)
                                    End If

                                    CType(RoomPair.Key, SpatialElement).Name = RoomPair.Value(0).TextStr.Trim(" "c)

                                    re.InsIdList.Add(CType(RoomPair.Key, SpatialElement).Id)
                                    re.Type = CType(RoomPair.Key, SpatialElement).Name.Split(" "c).First()
                                Catch ex As Exception
                                    CType(RoomPair.Key, SpatialElement).Name = RoomPair.Value(0).TextStr.Trim(" "c)
                                    re.InsIdList.Add(CType(RoomPair.Key, SpatialElement).Id)
                                    re.Type = CType(RoomPair.Key, SpatialElement).Name.Split(" "c).First()
                                End Try
                                Continue For
                            End If

                            ' The copy is made at zero offset and then moved to its own text
                            ' centre; it goes into RoomList2 so the clean-up pass below also sees
                            ' it.
                            Dim mlist = ElementTransformUtils.CopyElement(m_doc, CType(RoomPair.Key, SpatialElement).Id, New XYZ(0, 0, 0))
                            Dim l As Element = m_doc.GetElement(mlist(0))
                            RoomList2.Add(l)
                            Try
                                CType(l.Location, LocationPoint).Point = New XYZ((RoomPair.Value(i).DblMbr.XMax + RoomPair.Value(i).DblMbr.XMin) / 2 / 304.8, (RoomPair.Value(i).DblMbr.YMax + RoomPair.Value(i).DblMbr.YMin) / 2 / 304.8, CType(CType(RoomPair.Key, SpatialElement).Location, LocationPoint).Point.Z)
                                l.Name = RoomPair.Value(i).TextStr.Trim(" "c)
                                Dim tag = m_doc.Create.NewRoomTag(New LinkElementId(l.Id), New UV((RoomPair.Value(i).DblMbr.XMax + RoomPair.Value(i).DblMbr.XMin) / 2 / 304.8,
                                                                                                   (RoomPair.Value(i).DblMbr.YMax + RoomPair.Value(i).DblMbr.YMin) / 2 / 304.8), m_doc.ActiveView.Id)
                                tag.ChangeTypeId(mFamilySymbols(0).Id)

                                re.InsIdList.Add(mlist(0))
                                ' Type joins the names by their first word, e.g. "Kitchen/Bath"
                                ' for two texts.
                                re.Type &= "/" & l.Name.Split(" "c).First()
                            Catch ex As Exception
                                re.InsIdList.Add(mlist(0))
                                re.Type &= "/" & l.Name.Split(" "c).First()
                            End Try

                        Next
                        re.ErrList.Add(IssueEnum.NonLineErr)
                        mReFailList.Add(re)
                    End If


                Next
                ' RoomIdList now holds only the rooms no text matched.
                If cbChangeNoNameRoom = False Then
                    For Each txt In changle.RoomIdList
                        Try
                            m_doc.Delete(txt)
                        Catch ex As Exception

                        End Try
                    Next
                Else
                    For Each txt In changle.RoomIdList
                        RoomList2.Add(FuncIxreVik.PubModule.doc.GetElement(txt))

                        Dim mTag As Element = RoomList.Find(Function(x) CType(x, RoomTag).Room.Id.IntegerValue = txt.IntegerValue)
                        If mTag Is Nothing Then
                            Continue For
                        End If
                        mTag.ChangeTypeId(mFamilySymbols(0).Id)
                        Dim re As New InspectClass
                        re.InsId = txt
                        re.Type = m_doc.GetElement(txt).Name.Split(" "c).First()
                        re.ErrList.Add(IssueEnum.NonNameErr)
                        mReFailList.Add(re)


                    Next
                    ' Emptied so that ChangeModel code 1, which runs when this form closes, does
                    ' not delete the rooms just kept.
                    changle.RoomIdList.Clear()
                End If
                RoomChange.sectioning(m_doc, m_doc.ActiveView, 2100, 0, False)

                ' Showing the room categories is no part of the conversion; its failure undoes nothing.
                Try
                RevitVersionClass.SetCategoryHidden(m_doc.ActiveView, m_doc.Settings.Categories(BuiltInCategory.OST_Rooms), False)
                RevitVersionClass.SetCategoryHidden(m_doc.ActiveView, m_doc.Settings.Categories(CType(-2000551, BuiltInCategory)), False)
                RevitVersionClass.SetCategoryHidden(m_doc.ActiveView, m_doc.Settings.Categories(CType(-2000161, BuiltInCategory)), False)
                RevitVersionClass.SetCategoryHidden(m_doc.ActiveView, m_doc.Settings.Categories(CType(-2000162, BuiltInCategory)), False)
                Catch ex As Exception
                End Try
            Catch ex As Exception
                If trans.GetStatus() = TransactionStatus.Started Then
                    trans.RollBack()
                End If
                ' Nothing of this step stays, so nothing of it is reported.
                mReFailList.Clear()
                RoomList2.Clear()
                Me.Focus()
                TaskDialog.Show("提示", ex.Message.ToString() & ex.StackTrace)
            Finally
                ' The commit runs only when no error occurred. After an error the changes are
                ' rolled back.
                If trans.GetStatus() = TransactionStatus.Started Then
                    trans.Commit()
                End If
            End Try
            ' Tags are collected again after the commit so that tags made by NewRoomTag are
            ' included.
            Dim DelEleColl2 As IList(Of Element) = (New FilteredElementCollector(m_doc)).OfCategory(BuiltInCategory.OST_RoomTags).WhereElementIsNotElementType().ToElements()
            RoomList = DelEleColl2.Where(Function(x) x.OwnerViewId = m_doc.ActiveView.Id).ToList
            Try
                trans.Start()
                ' The clean-up pass runs in its own transaction, so a failure here rolls back only
                ' this step and leaves the committed conversion in place.
                changle.DelSamGraEle(RoomList2, RoomList, mReFailList, changle.IsChangeName)
                trans.Commit()
            Catch ex As Exception
                trans.RollBack()
            End Try

            MarqueeProgress.close()

            Me.Focus()
            ' Leftover texts containing any of the listed punctuation marks or "/" are passed
            ' over; every other leftover is reported as a NameErr with its text object.
            For Each mtext In RoomNameCol
                Dim mb = CType(mtext, TextObjectBlock)
                Dim str = mb.TextStr
                If str.Contains("。") OrElse str.Contains(".") OrElse str.Contains("，") OrElse str.Contains(",") OrElse str.Contains("、") Then

                ElseIf str.Contains("/") Then

                Else

                    Dim re As New InspectClass
                    re.TextObj = mb
                    re.Type = str
                    re.ErrList.Add(IssueEnum.NameErr)
                    mReFailList.Add(re)
                End If

            Next
            Dim tt2 = Date.Now
            Dim tspan = tt2.Subtract(tt1)
            Me.Focus()
            ' Counts records whose first error is Succes or NonLineErr. A NonLineErr record
            ' covering a room and its copies counts as one.
            Dim num As Integer = 0
            If mReFailList Is Nothing OrElse mReFailList.Count = 0 Then
            Else
                num = mReFailList.Where(Function(x) x.ErrList.FirstOrDefault() = IssueEnum.Succes OrElse
                                 x.ErrList.FirstOrDefault() = IssueEnum.NonLineErr).ToList().Count()
            End If
            TaskDialog.Show("提示", "成功识别" & num.ToString & "个房间" & vbCrLf & "生成时间：" & tspan.Hours & "时" & tspan.Minutes & "分" & tspan.Seconds & "秒")
            ' With no records the parent form is shown directly; otherwise the inspect form is
            ' opened, or an already open one is brought forward.
            If mReFailList Is Nothing OrElse mReFailList.Count = 0 Then

                AnalogButton.AnalogButton.SetOk()
                m_Handler.m_Form = changle
                changle.Visible = True
                Me.Close()

                Return True
            Else
                Dim openedForm As System.Windows.Forms.Form = Application.OpenForms("InspectForm")
                If openedForm Is Nothing OrElse openedForm.IsDisposed Then
                    Dim TypeName As String = "房间"
                    Dim m_InspectForm As New InspectForm()

                    m_InspectForm.Init(mReFailList, TypeName)
                    ' The inspect form is shown only if it reports errors, and it is owned by the
                    ' main window of the current process.
                    If m_InspectForm.IsExistErr() Then
                        m_RevitHandler.mIObj = m_InspectForm
                        Dim t As Process = Process.GetCurrentProcess()
                        Dim b_Handle As IntPtr = t.MainWindowHandle
                        m_InspectForm.Show(System.Windows.Forms.Control.FromHandle(b_Handle))
                    End If

                Else
                    openedForm.Activate()
                    openedForm.WindowState = FormWindowState.Normal
                End If

                AnalogButton.AnalogButton.SetOk()
                m_Handler.m_Form = changle
                changle.Visible = True
                Me.Close()
                Return True
            End If
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("Exception", ex.Message & ex.StackTrace)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Callback from m_RevitHandler. A RoomName shows its text with a revision cloud, code 1 clears
    ''' clouds and unconverted rooms, and code 2 clears only clouds. Any other value does nothing.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements FuncIxreVik.IModelChangeUpdata.ChangeModel
        If TypeOf obj Is RoomName Then
            Dim newObj As RoomName = obj
            ' Rows added by hand have no text, so there is nothing to outline.
            If newObj.Text Is Nothing Then Exit Sub
            Dim trans As New Transaction(m_doc, "Create")
            Dim mRec As RevisionCloud = Nothing
            Try
                trans.Start()
                ' The cloud follows the outline built from the text's bounding box and is given
                ' the row Id.
                mRec = PublicMethod.DrawRevisionCloud(CADCommGraphyClass.GetUnionGraphyByMbr(newObj.Text.DblMbr), newObj.Id, 500)
            Catch ex As Exception
                trans.RollBack()
                mRec = Nothing
            Finally
                If trans.GetStatus() = TransactionStatus.Started Then
                    trans.Commit()
                End If
            End Try

            If mRec IsNot Nothing Then
                ' The view is centred on the new cloud, and its id is kept in DelList for removal
                ' by code 1 or 2.
                ComponentFunctionLib.GeometryClass.CenterInView(commandData.Application.ActiveUIDocument, mRec, 5)
                DelList.Add(mRec.Id)
            End If
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = 1 Then
            Dim trans As New Transaction(m_doc, "Create")
            Try
                trans.Start()
                If DelList IsNot Nothing AndAlso DelList.Count > 0 Then
                    ' Each delete is tried on its own; an id that is already gone does not stop
                    ' the others.
                    For Each eid In DelList
                        Try
                            m_doc.Delete(eid)
                        Catch ex As Exception

                        End Try
                    Next
                    DelList.Clear()
                End If
                ' Rooms still in RoomIdList are those not converted; they are deleted and the list
                ' is cleared.
                If changle.RoomIdList IsNot Nothing AndAlso changle.RoomIdList.Count > 0 Then
                    For Each roomId In changle.RoomIdList
                        Try
                            m_doc.Delete(roomId)
                        Catch ex As Exception

                        End Try

                    Next
                    changle.RoomIdList.Clear()
                End If
            Catch ex As Exception
                trans.RollBack()
            Finally
                trans.Commit()
            End Try
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = 2 Then
            Dim trans As New Transaction(m_doc, "Create")
            Try
                trans.Start()
                If DelList IsNot Nothing AndAlso DelList.Count > 0 Then
                    For Each eid In DelList
                        Try
                            m_doc.Delete(eid)
                        Catch ex As Exception

                        End Try
                    Next
                    DelList.Clear()
                End If

            Catch ex As Exception
                trans.RollBack()
            Finally
                trans.Commit()
            End Try
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Code 2 first removes the clouds. Only when the active view is the parent's view are the
    ''' ticked names merged, as in ChangZD, before this form hides and RoomNextNo is raised. The
    ''' merge skips names already present, so repeating it in ChangZD adds nothing.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        If changle Is Nothing Then Exit Sub
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
        If (m_doc.ActiveView.Name = changle.ViewName) Then
            AnalogButton.AnalogButton.SetOk()
            m_Handler.m_Form = Me
            Dim RoomNameArr = changle.txtRoomName.Text.Split(",")
            Dim RoomNameStrList As New List(Of String)
            For i = 0 To RoomNameArr.Length - 1
                If RoomNameArr(i) = "" Then
                    Continue For
                End If
                RoomNameStrList.Add(RoomNameArr(i))
            Next
            Dim selectedRows As Integer() = GridView1.GetSelectedRows()
            For Each rowHandle As Integer In selectedRows
                Dim selectedRow As Object = GridView1.GetRow(rowHandle)
                If String.IsNullOrEmpty((CType(selectedRow, RoomConfirmation.RoomName).PName)) Then
                Else
                    Dim value = (CType(selectedRow, RoomConfirmation.RoomName).PName)
                    ' Ticked names are added only if they are not already configured.
                    If Not RoomNameStrList.Contains(value) Then
                        RoomNameStrList.Add(value)
                    End If
                End If
            Next
            If RoomNameStrList.Count > 0 Then
                changle.txtRoomName.Text = RoomNameStrList(0)
                For i = 1 To RoomNameStrList.Count - 1
                    changle.txtRoomName.Text += "," & RoomNameStrList(i)
                Next
            End If
            Me.Visible = False
            m_Handler.EventRaise(EnumButtonType.RoomNextNo)
        End If
    End Sub
    ''' <summary>
    ''' Win32 keyboard input, used by btnAdd to send an Enter press followed by a release (flag 2
    ''' marks the key-up).
    ''' </summary>
    Public Declare Sub keybd_event Lib "user32.dll" (ByVal bVk As System.Windows.Forms.Keys, ByVal bScan As Byte, ByVal dwFlags As UInteger, ByVal dwExtraInfo As UInteger)
    ''' <summary>
    ''' Data source of the grid. The buttons treat row handles as indexes into this list.
    ''' </summary>
    Public RoomNamelist As New List(Of RoomName)
    Private Sub btnCheckAll_Click(sender As Object, e As EventArgs) Handles btnCheckAll.Click

        GridView1.SelectAll()
    End Sub

    Private Sub btnUncheckAll_Click(sender As Object, e As EventArgs) Handles btnUncheckAll.Click
        ' Unselects every row index from 0 up to the list's last index.
        For i = 0 To RoomNamelist.Count - 1
            GridView1.UnselectRow(i)
        Next

    End Sub

    ''' <summary>
    ''' Removes the focused row and then restores the selection. Handles below the removed row stay,
    ''' handles above it shift down by one, and the removed handle is dropped. With {0, 2, 4}
    ''' selected and focus on 2, rows 0 and 3 end up selected.
    ''' </summary>
    Private Sub btnDel_Click(sender As Object, e As EventArgs) Handles btnDel.Click
        If RoomNamelist Is Nothing OrElse RoomNamelist.Count = 0 Then Exit Sub

        Dim FocusHanld = GridView1.FocusedRowHandle
        Dim selectedRows As Integer() = GridView1.GetSelectedRows()
        RoomNamelist.RemoveAt(FocusHanld)
        For i = 0 To RoomNamelist.Count - 1
            GridView1.UnselectRow(i)
        Next
        For Each rowHandle As Integer In selectedRows
            If rowHandle < FocusHanld Then
                GridView1.SelectRow(rowHandle)
            ElseIf rowHandle > FocusHanld Then
                GridView1.SelectRow(rowHandle - 1)
            End If

        Next
        GridControl1.DataSource = RoomNamelist
        GridView1.RefreshData()

    End Sub

    ''' <summary>
    ''' The new Id is the largest numeric Id plus one, and non-numeric Ids are ignored; Ids "1",
    ''' "3", "x" give "4". The row starts with an empty name.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

        Dim maxId As Integer = 0
        For Each r In RoomNamelist
            Dim n As Integer
            If Integer.TryParse(r.Id, n) AndAlso n > maxId Then maxId = n
        Next
        Dim v = New RoomName((maxId + 1).ToString, "100", Nothing)
        v.PName = ""
        RoomNamelist.Add(v)
        GridControl1.DataSource = RoomNamelist
        GridView1.SelectRow(RoomNamelist.Count - 1)
        GridView1.Focus()
        ' The new row's second column is focused and selected before Enter is sent, so the key
        ' lands on that cell.
        GridView1.FocusedRowHandle = RoomNamelist.Count - 1
        GridView1.FocusedColumn = GridView1.Columns(1)
        GridView1.SelectCells(RoomNamelist.Count - 1, GridView1.Columns(1), RoomNamelist.Count - 1, GridView1.Columns(1))
        GridView1.RefreshData()
        keybd_event(Keys.Enter, 0, 0, 0)
        keybd_event(Keys.Enter, 0, 2, 0)

    End Sub

    ''' <summary>
    ''' Code 1 removes the clouds and the unconverted rooms; then the parent is shown and this form
    ''' closes, which raises code 1 again through the Closed handler.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(1)

        changle.Visible = True
        changle.Focus()
        Me.Close()
    End Sub

    ''' <summary>
    ''' A double-click on the "序号" column of a data row sends that RoomName to ChangeModel, which
    ''' outlines its text. Negative handles, for hits outside data rows, are ignored.
    ''' </summary>
    Private Sub GridView1_DoubleClick(sender As Object, e As EventArgs) Handles GridView1.DoubleClick
        Dim args = TryCast(e, MouseEventArgs)
        If args Is Nothing Then Exit Sub
        Dim hitInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = GridView1.CalcHitInfo(New System.Drawing.Point(args.X, args.Y))
        If hitInfo.RowHandle < 0 Then
            Exit Sub
        End If
        If hitInfo.Column IsNot Nothing AndAlso hitInfo.Column.Caption = "序号" Then
            Dim selectedRow As Object = GridView1.GetRow(hitInfo.RowHandle)
            m_RevitHandler.mIObj = Me
            m_RevitHandler.EventRaise(selectedRow)

        End If


    End Sub

    ''' <summary>
    ''' Runs on every close, including the close at the end of ChangZD, so code 1 always clears the
    ''' clouds and whatever rooms remain in RoomIdList.
    ''' </summary>
    Private Sub RoomConfirmation_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(1)
        changle.Visible = True
        changle.Focus()

    End Sub

End Class
