' Lets the user sketch detail lines in a plan view and turns them into strip family instances or
' cut solids on the walls, floors and framing under each line. Execute is raised through an
' external event and branches on FunStr. The branches read settings from hjdForm, regenerate
' family types through GeometryClass, and save the chosen type ids into the form's data storage.
' For "CreateHJD", NewLines posts the native DetailLine command, and DrawDetailLine registers a
' LineUpdater that collects the new line ids into m_LineIds. NewLinesEnded must be called after
' sketching: it unhooks everything, places the strips, deletes the sketch lines and shows any
' CheckResult entries.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitDevHelper
Imports ComponentFunctionLib
Imports FuncIxreVik
Imports RevitLibIxreVik
Imports Autodesk.Revit
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI.Events
''' <summary>
''' The fields are Shared so that the Shared handlers DrawDetailLine and NewLinesEnded can reach the
''' application, document, command binding and type ids that the last Execute call stored. Those
''' handlers run outside any handler instance.
''' </summary>
Public Class HjdEx
    Implements IExternalEventHandler
    ''' <summary>
    ''' These three fields are overwritten at the start of every Execute call. Later Shared code
    ''' works against whichever document was active at that moment.
    ''' </summary>
    Private Shared m_uiapp As UIApplication
    Private Shared m_app As ApplicationServices.Application
    Private Shared m_activeDoc As Document
    ''' <summary>
    ''' A new external event for CommandEventHJD is created on each NewLines call. DrawDetailLine
    ''' raises it, and NewLinesEnded sets it to Nothing.
    ''' </summary>
    Private Shared m_externalEvent As ExternalEvent = Nothing
    ''' <summary>
    ''' Created only when Nothing. NewLinesEnded removes the binding and clears this field, so the
    ''' next sketch session creates a fresh binding.
    ''' </summary>
    Private Shared m_commandBinding As AddInCommandBinding = Nothing
    Private Shared m_commandId As RevitCommandId
    ''' <summary>
    ''' Replaced with a new list only in the "CreateHJD" branch. NewLBQHJD and NewDBHJD append a
    ''' problem record for each line where an expected host is not found, and NewLinesEnded shows
    ''' the form when the list has any entries.
    ''' </summary>
    Private Shared resultList As List(Of CheckResult)
    ''' <summary>
    ''' The same list object is handed to each LineUpdater, which fills it as detail lines are
    ''' added. NewLines clears it before each session. NewLBQHJD and NewDBHJD read it, and
    ''' NewLinesEnded then deletes the elements it names.
    ''' </summary>
    Public Shared m_LineIds As New List(Of ElementId)
    ''' <summary>
    ''' Copied from the form on each "CreateHJD". In NewLinesEnded the value 1 selects NewLBQHJD and
    ''' any other value selects NewDBHJD.
    ''' </summary>
    Private Shared m_BZLX As Integer = 1

    ''' <summary>
    ''' Five type-id slots, one per form tab. Nothing means never set and an id of -1 means no valid
    ''' type. Slots 1 to 3 drive NewLBQHJD, slots 4 and 5 drive NewDBHJD, and getMaxWidth reads all
    ''' five.
    ''' </summary>
    Private Shared m_TypeId1 As ElementId = Nothing '梁后浇带
    Private Shared m_TypeId2 As ElementId = Nothing '顶板后浇带
    Private Shared m_TypeId3 As ElementId = Nothing '墙后浇带
    Private Shared m_TypeId4 As ElementId = Nothing '筏板后浇带
    Private Shared m_TypeId5 As ElementId = Nothing  '基础梁后浇带

    ''' <summary>
    ''' Revit calls this when the external event is raised. The document and application are cached
    ''' first because every branch and the later Shared handlers depend on them. A FunStr value that
    ''' matches no case does nothing.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        m_activeDoc = app.ActiveUIDocument.Document
        m_app = app.Application
        m_uiapp = app
        Select Case FunStr
            Case "ccbChanged"
                ccbChanged()
            Case "selectHJDType"
                selectHJDType()
            Case "selectAllHJDType"
                selectAllHJDType()
            Case "CreateHJD"
                ' All five types are regenerated first, so that HJDLXData holds current ids before
                ' they are copied into the slots below.
                selectAllHJDType()
                resultList = New List(Of CheckResult)
                m_BZLX = hjdForm.m_BZLX

                ' If the view check fails, the method returns before any slot is updated or any
                ' command is posted.
                If Decorate.CheckViewPlan(m_uiapp, m_activeDoc) = False Then Return
                Dim strType As String = ""
                ' HJDLXData holds each id as a string. An empty string leaves the slot's previous
                ' id unchanged, and CInt raises an exception for non-numeric text. A stored "-1"
                ' becomes an id whose IntegerValue is -1.
                strType = hjdForm.HJDLXData.Lhjd
                If strType <> "" Then
                    m_TypeId1 = New ElementId(CInt(strType))
                End If
                strType = hjdForm.HJDLXData.Dbhjd
                If strType <> "" Then
                    m_TypeId2 = New ElementId(CInt(strType))
                End If
                strType = hjdForm.HJDLXData.Qhjd
                If strType <> "" Then
                    m_TypeId3 = New ElementId(CInt(strType))
                End If
                strType = hjdForm.HJDLXData.Fbhjd
                If strType <> "" Then
                    m_TypeId4 = New ElementId(CInt(strType))
                End If
                strType = hjdForm.HJDLXData.Jclhjd
                If strType <> "" Then
                    m_TypeId5 = New ElementId(CInt(strType))
                End If
                ' Mode 1 needs slots 1 to 3 all set and not -1; the other mode needs slots 4 and
                ' 5. For example, if the wall tab failed validation, Qhjd is "-1",
                ' m_TypeId3.IntegerValue is -1, and no sketch is started.
                If hjdForm.m_BZLX = 1 Then
                    If m_TypeId1 Is Nothing OrElse m_TypeId2 Is Nothing OrElse m_TypeId3 Is Nothing Then Return
                    If m_TypeId1.IntegerValue = -1 OrElse
                        m_TypeId2.IntegerValue = -1 OrElse
                        m_TypeId3.IntegerValue = -1 Then
                        Return
                    End If
                Else
                    If m_TypeId4 Is Nothing OrElse m_TypeId5 Is Nothing Then Return
                    If m_TypeId4.IntegerValue = -1 Then
                        Return
                    End If
                    If m_TypeId5.IntegerValue = -1 Then
                        Return
                    End If
                End If
                ' This only starts the sketching session. Placement happens later in
                ' NewLinesEnded, after the user has drawn lines.
                NewLines()
            Case "ts"
                ' Writes a single name/value pair from HjdTs into the form's storage. It uses its
                ' own transaction on PubModule.doc, named after the pair's name with "ts"
                ' appended.
                Dim hjdTransaction As Transaction = New Transaction(PubModule.doc, HjdTs.name & "ts")
                hjdTransaction.Start()
                hjdForm.dataSaveStorage.SetPropertyValue(HjdTs.name, HjdTs.val)
                hjdTransaction.Commit()
        End Select
    End Sub
    ''' <summary>
    ''' Shows the panel that matches the combo text and fills its text boxes from the HJDData
    ''' fields. Each field is a comma-separated string with one entry per tab, picked by m_TabIndex.
    ''' For example, zjk "800,800,600,1000,1000" with m_TabIndex 2 gives "600". ElementAt raises an
    ''' exception when the list has fewer entries than the index. Each case ends by regenerating the
    ''' current tab's type.
    ''' </summary>
    Private Sub ccbChanged()
        Select Case hjdForm.ComboBox.Text

            Case "矩形后浇带"
                hjdForm.PanelType1.Visible = True
                hjdForm.TextBox_T1_1.Text = hjdForm.HJDData1.zjk.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                Call selectHJDType()

            Case "矩形下沉后浇带"
                hjdForm.PanelType2.Visible = True
                hjdForm.TextBox_T2_1.Text = hjdForm.HJDData2.zjk.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T2_3.Text = hjdForm.HJDData2.jk1.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T2_4.Text = hjdForm.HJDData2.jk2.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T2_5.Text = hjdForm.HJDData2.txg.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T2_6.Text = hjdForm.HJDData2.pd.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                Call selectHJDType()

            Case "阶梯形后浇带"
                hjdForm.PanelType3.Visible = True
                hjdForm.TextBox_T3_1.Text = hjdForm.HJDData3.zjk.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T3_3.Text = hjdForm.HJDData3.jg1.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T3_4.Text = hjdForm.HJDData3.jk1.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                Call selectHJDType()

            Case "阶梯下沉后浇带"
                hjdForm.PanelType4.Visible = True
                hjdForm.TextBox_T4_1.Text = hjdForm.HJDData4.zjk.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T4_3.Text = hjdForm.HJDData4.jg1.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T4_4.Text = hjdForm.HJDData4.jk1.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T4_5.Text = hjdForm.HJDData4.jk2.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T4_6.Text = hjdForm.HJDData4.jk3.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T4_7.Text = hjdForm.HJDData4.txg.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T4_8.Text = hjdForm.HJDData4.pd.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                Call selectHJDType()

            Case "十字形后浇带"
                hjdForm.PanelType5.Visible = True
                hjdForm.TextBox_T5_1.Text = hjdForm.HJDData5.zjk.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T5_3.Text = hjdForm.HJDData5.jg1.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T5_4.Text = hjdForm.HJDData5.jg2.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T5_5.Text = hjdForm.HJDData5.jk1.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                Call selectHJDType()

            Case "十字形下沉后浇带"
                hjdForm.PanelType6.Visible = True
                hjdForm.TextBox_T6_1.Text = hjdForm.HJDData6.zjk.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T6_3.Text = hjdForm.HJDData6.jg1.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T6_4.Text = hjdForm.HJDData6.jg2.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T6_5.Text = hjdForm.HJDData6.jk1.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T6_6.Text = hjdForm.HJDData6.jk2.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T6_7.Text = hjdForm.HJDData6.jk3.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T6_8.Text = hjdForm.HJDData6.txg.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T6_9.Text = hjdForm.HJDData6.pd.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                Call selectHJDType()

            Case "内角下沉后浇带"
                hjdForm.PanelType7.Visible = True
                hjdForm.TextBox_T7_1.Text = hjdForm.HJDData7.zjk.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T7_3.Text = hjdForm.HJDData7.jg1.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T7_4.Text = hjdForm.HJDData7.jk1.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T7_5.Text = hjdForm.HJDData7.jk2.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T7_6.Text = hjdForm.HJDData7.txg.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T7_7.Text = hjdForm.HJDData7.pd.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                Call selectHJDType()

            Case "外角下沉后浇带"
                hjdForm.PanelType8.Visible = True
                hjdForm.TextBox_T8_1.Text = hjdForm.HJDData8.zjk.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T8_3.Text = hjdForm.HJDData8.jg1.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T8_4.Text = hjdForm.HJDData8.jk1.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T8_5.Text = hjdForm.HJDData8.jk2.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T8_6.Text = hjdForm.HJDData8.txg.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                hjdForm.TextBox_T8_7.Text = hjdForm.HJDData8.pd.ToString.Split(",").ElementAt(hjdForm.m_TabIndex)
                Call selectHJDType()

        End Select

    End Sub

    '选择后浇带类型
    Private Sub selectHJDType()
        ' Rebuilds the family type for the selected tab only. The transaction is committed in
        ' Finally, so a type created before an exception is kept. Because the exception still
        ' propagates, SetData is skipped in that case.
        Dim tran As New Transaction(m_activeDoc, "New Type")
        Dim HjdLXData As HJDLXDataclass = hjdForm.HJDLXData
        Try
            tran.Start()
            ' The tab text chooses which HJDLXData field and text box are updated. The last
            ' argument is True for the first three tabs and False for the two foundation-level
            ' tabs, and is passed on to GeometryClass.
            Select Case hjdForm.TabControl.SelectedTab.Text
                Case "梁后浇带"
                    Dim FamilyType As FamilySymbol = NewHjdType(hjdForm.TabControl.SelectedTab.Text, hjdForm.m_ComboBoxSelect_1, True)
                    If Not FamilyType Is Nothing Then
                        hjdForm.TextBox_1.Text = hjdForm.m_ComboBoxSelect_1
                        ' The integer id is stored into a string field through implicit
                        ' conversion. On failure, "-1" is stored, which the "CreateHJD" branch
                        ' treats as a reason to stop.
                        HjdLXData.Lhjd = FamilyType.Id.IntegerValue
                    Else
                        hjdForm.TextBox_1.Text = ""
                        HjdLXData.Lhjd = "-1"
                    End If
                Case "顶板后浇带"
                    Dim FamilyType As FamilySymbol = NewHjdType(hjdForm.TabControl.SelectedTab.Text, hjdForm.m_ComboBoxSelect_2, True)
                    If Not FamilyType Is Nothing Then
                        hjdForm.TextBox_2.Text = hjdForm.m_ComboBoxSelect_2
                        HjdLXData.Dbhjd = FamilyType.Id.IntegerValue
                    Else
                        hjdForm.TextBox_2.Text = ""
                        HjdLXData.Dbhjd = "-1"
                    End If
                Case "墙后浇带"
                    Dim FamilyType As FamilySymbol = NewHjdType(hjdForm.TabControl.SelectedTab.Text, hjdForm.m_ComboBoxSelect_3, True)
                    If Not FamilyType Is Nothing Then
                        hjdForm.TextBox_3.Text = hjdForm.m_ComboBoxSelect_3
                        HjdLXData.Qhjd = FamilyType.Id.IntegerValue
                    Else
                        hjdForm.TextBox_3.Text = ""
                        HjdLXData.Qhjd = "-1"
                    End If
                Case "筏板后浇带"
                    Dim FamilyType As FamilySymbol = NewHjdType(hjdForm.TabControl.SelectedTab.Text, hjdForm.m_ComboBoxSelect_4, False)
                    If Not FamilyType Is Nothing Then
                        hjdForm.TextBox_4.Text = hjdForm.m_ComboBoxSelect_4
                        HjdLXData.Fbhjd = FamilyType.Id.IntegerValue
                    Else
                        hjdForm.TextBox_4.Text = ""
                        HjdLXData.Fbhjd = "-1"
                    End If
                Case "基础梁后浇带"
                    Dim FamilyType As FamilySymbol = NewHjdType(hjdForm.TabControl.SelectedTab.Text, hjdForm.m_ComboBoxSelect_5, False)
                    If Not FamilyType Is Nothing Then
                        hjdForm.TextBox_5.Text = hjdForm.m_ComboBoxSelect_5
                        HjdLXData.Jclhjd = FamilyType.Id.IntegerValue
                    Else
                        hjdForm.TextBox_5.Text = ""
                        HjdLXData.Jclhjd = "-1"
                    End If
            End Select
        Finally
            tran.Commit()
        End Try
        ' Assigned back to the form before SetData, because SetData reads HJDLXData from hjdForm
        ' rather than from this local variable.
        hjdForm.HJDLXData = HjdLXData
        SetData()
    End Sub
    ''' <summary>
    ''' Maps the tab label to an index from 0 to 4. That index picks the matching comma-separated
    ''' entry of each HJDData field and is also passed to GeometryClass. An unrecognised label
    ''' leaves the index at 0. Every value is checked with InspectNumValue under a label such as
    ''' GJName &amp; "-总截宽", and the first failure returns Nothing so the caller records "-1".
    ''' </summary>
    Private Function NewHjdType(GJName As String, ByVal HJDLX As String, ByVal bLBQHJD As Boolean) As FamilySymbol
        Dim i As Integer = 0
        Select Case GJName
            Case "梁后浇带"
                i = 0
            Case "顶板后浇带"
                i = 1
            Case "墙后浇带"
                i = 2
            Case "筏板后浇带"
                i = 3
            Case "基础梁后浇带"
                i = 4
        End Select

        Dim FamilyType As FamilySymbol = Nothing
        ' The section-shape name chooses which HJDData set and which GeometryClass builder are
        ' used. For example, "阶梯形后浇带" on "墙后浇带" uses index 2 and reads the third entries of zjk,
        ' jg1 and jk1. An unknown shape returns Nothing.
        Select Case HJDLX
            Case "矩形后浇带"
                Dim strZJK As String = hjdForm.HJDData1.zjk.ToString.Split(",").ElementAt(i)
                If OtherClass.InspectNumValue(GJName & "-总截宽", strZJK) = False Then Return Nothing
                FamilyType = GeometryClass.NewHjdType1(m_activeDoc, strZJK, bLBQHJD, i)

            Case "矩形下沉后浇带"
                Dim strZJK As String = hjdForm.HJDData2.zjk.ToString.Split(",").ElementAt(i)
                Dim strJK1 As String = hjdForm.HJDData2.jk1.ToString.Split(",").ElementAt(i)
                Dim strJK2 As String = hjdForm.HJDData2.jk2.ToString.Split(",").ElementAt(i)
                Dim strTXG As String = hjdForm.HJDData2.txg.ToString.Split(",").ElementAt(i)
                Dim strPD As String = hjdForm.HJDData2.pd.ToString.Split(",").ElementAt(i)

                If OtherClass.InspectNumValue(GJName & "-总截宽", strZJK) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截宽1", strJK1) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截宽2", strJK2) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-梯形高", strTXG) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-坡度", strPD) = False Then Return Nothing
                ' CInt is applied to the slope text only after InspectNumValue has accepted it.
                FamilyType = GeometryClass.NewHjdType2(m_activeDoc, strZJK, strJK1, strJK2, strTXG, CInt(strPD), bLBQHJD, i)

            Case "阶梯形后浇带"
                Dim strZJK As String = hjdForm.HJDData3.zjk.ToString.Split(",").ElementAt(i)
                Dim strJG1 As String = hjdForm.HJDData3.jg1.ToString.Split(",").ElementAt(i)
                Dim strJK1 As String = hjdForm.HJDData3.jk1.ToString.Split(",").ElementAt(i)
                ' The form's ConvertValue rewrites the height text before validation, so
                ' InspectNumValue checks the rewritten value.
                hjdForm.ConvertValue(strJG1)

                If OtherClass.InspectNumValue(GJName & "-总截宽", strZJK) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截高1", strJG1) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截宽1", strJK1) = False Then Return Nothing
                FamilyType = GeometryClass.NewHjdType3(m_activeDoc, strZJK, strJG1, strJK1, bLBQHJD, i)

            Case "阶梯下沉后浇带"
                Dim strZJK As String = hjdForm.HJDData4.zjk.ToString.Split(",").ElementAt(i)
                Dim strJG1 As String = hjdForm.HJDData4.jg1.ToString.Split(",").ElementAt(i)
                Dim strJK1 As String = hjdForm.HJDData4.jk1.ToString.Split(",").ElementAt(i)
                Dim strJK2 As String = hjdForm.HJDData4.jk2.ToString.Split(",").ElementAt(i)
                Dim strJK3 As String = hjdForm.HJDData4.jk3.ToString.Split(",").ElementAt(i)
                Dim strTXG As String = hjdForm.HJDData4.txg.ToString.Split(",").ElementAt(i)
                Dim strPD As String = hjdForm.HJDData4.pd.ToString.Split(",").ElementAt(i)
                hjdForm.ConvertValue(strJG1)

                If OtherClass.InspectNumValue(GJName & "-总截宽", strZJK) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截高1", strJG1) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截宽1", strJK1) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截宽2", strJK2) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截宽3", strJK3) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-梯形高", strTXG) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-坡度", strPD) = False Then Return Nothing
                FamilyType = GeometryClass.NewHjdType4(m_activeDoc, strZJK, strJG1, strJK1, strJK2, strJK3, strTXG, CInt(strPD), bLBQHJD, i)

            Case "十字形后浇带"
                Dim strZJK As String = hjdForm.HJDData5.zjk.ToString.Split(",").ElementAt(i)
                Dim strJG1 As String = hjdForm.HJDData5.jg1.ToString.Split(",").ElementAt(i)
                Dim strJG2 As String = hjdForm.HJDData5.jg2.ToString.Split(",").ElementAt(i)
                Dim strJK1 As String = hjdForm.HJDData5.jk1.ToString.Split(",").ElementAt(i)
                hjdForm.ConvertValue(strJG1)
                hjdForm.ConvertValue(strJG2)

                If OtherClass.InspectNumValue(GJName & "-总截宽", strZJK) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截高1", strJG1) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截高2", strJG2) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截宽1", strJK1) = False Then Return Nothing
                FamilyType = GeometryClass.NewHjdType5(m_activeDoc, strZJK, strJG1, strJG2, strJK1, bLBQHJD, i)
            Case "十字形下沉后浇带"
                Dim strZJK As String = hjdForm.HJDData6.zjk.ToString.Split(",").ElementAt(i)
                Dim strJG1 As String = hjdForm.HJDData6.jg1.ToString.Split(",").ElementAt(i)
                Dim strJG2 As String = hjdForm.HJDData6.jg2.ToString.Split(",").ElementAt(i)
                Dim strJK1 As String = hjdForm.HJDData6.jk1.ToString.Split(",").ElementAt(i)
                Dim strJK2 As String = hjdForm.HJDData6.jk2.ToString.Split(",").ElementAt(i)
                Dim strJK3 As String = hjdForm.HJDData6.jk3.ToString.Split(",").ElementAt(i)
                Dim strTXG As String = hjdForm.HJDData6.txg.ToString.Split(",").ElementAt(i)
                Dim strPD As String = hjdForm.HJDData6.pd.ToString.Split(",").ElementAt(i)
                hjdForm.ConvertValue(strJG1)
                hjdForm.ConvertValue(strJG2)

                If OtherClass.InspectNumValue(GJName & "-总截宽", strZJK) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截高1", strJG1) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截高2", strJG2) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截宽1", strJK1) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截宽2", strJK2) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截宽3", strJK3) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-梯形高", strTXG) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-坡度", strPD) = False Then Return Nothing
                FamilyType = GeometryClass.NewHjdType6(m_activeDoc, strZJK, strJG1, strJG2, strJK1, strJK2, strJK3, hjdForm.TextBox_T6_8.Text, CInt(hjdForm.TextBox_T6_9.Text), bLBQHJD, i)
            Case "内角下沉后浇带"
                Dim strZJK As String = hjdForm.HJDData7.zjk.ToString.Split(",").ElementAt(i)
                Dim strJG1 As String = hjdForm.HJDData7.jg1.ToString.Split(",").ElementAt(i)
                Dim strJK1 As String = hjdForm.HJDData7.jk1.ToString.Split(",").ElementAt(i)
                Dim strJK2 As String = hjdForm.HJDData7.jk2.ToString.Split(",").ElementAt(i)
                Dim strTXG As String = hjdForm.HJDData7.txg.ToString.Split(",").ElementAt(i)
                Dim strPD As String = hjdForm.HJDData7.pd.ToString.Split(",").ElementAt(i)
                hjdForm.ConvertValue(strJG1)
                If OtherClass.InspectNumValue(GJName & "-总截宽", strZJK) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截高1", strJG1) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截宽1", strJK1) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截宽2", strJK2) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-梯形高", strTXG) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-坡度", strPD) = False Then Return Nothing
                FamilyType = GeometryClass.NewHjdType7(m_activeDoc, strZJK, strJG1, strJK1, strJK2, strTXG, CInt(strPD), bLBQHJD, i)

            Case "外角下沉后浇带"
                Dim strZJK As String = hjdForm.HJDData8.zjk.ToString.Split(",").ElementAt(i)
                Dim strJG1 As String = hjdForm.HJDData8.jg1.ToString.Split(",").ElementAt(i)
                Dim strJK1 As String = hjdForm.HJDData8.jk1.ToString.Split(",").ElementAt(i)
                Dim strJK2 As String = hjdForm.HJDData8.jk2.ToString.Split(",").ElementAt(i)
                Dim strTXG As String = hjdForm.HJDData8.txg.ToString.Split(",").ElementAt(i)
                Dim strPD As String = hjdForm.HJDData8.pd.ToString.Split(",").ElementAt(i)
                hjdForm.ConvertValue(strJG1)
                If OtherClass.InspectNumValue(GJName & "-总截宽", strZJK) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截高1", strJG1) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截宽1", strJK1) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-截宽2", strJK2) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-梯形高", strTXG) = False Then Return Nothing
                If OtherClass.InspectNumValue(GJName & "-坡度", strPD) = False Then Return Nothing
                FamilyType = GeometryClass.NewHjdType8(m_activeDoc, strZJK, strJG1, strJK1, strJK2, strTXG, CInt(strPD), bLBQHJD, i)

        End Select
        ' Nothing when the shape matched no case, or when validation returned early.
        Return FamilyType
    End Function


    '选择所有后浇带类型
    Private Sub selectAllHJDType()
        ' Same work as selectHJDType, but for all five tabs in a fixed order inside one
        ' transaction. The tabs are independent: a failure on one sets that tab's field to "-1"
        ' and the remaining tabs are still processed.
        Dim tran As New Transaction(m_activeDoc, "New Type")
        Dim HjdLXData As HJDLXDataclass = hjdForm.HJDLXData
        Try
            tran.Start()
            Dim FamilyType As FamilySymbol = Nothing

            '梁后浇带
            FamilyType = NewHjdType("梁后浇带", hjdForm.m_ComboBoxSelect_1, True)
            If Not FamilyType Is Nothing Then
                hjdForm.TextBox_1.Text = hjdForm.m_ComboBoxSelect_1
                HjdLXData.Lhjd = FamilyType.Id.IntegerValue
            Else
                hjdForm.TextBox_1.Text = ""
                HjdLXData.Lhjd = "-1"
            End If

            '顶板后浇带
            FamilyType = NewHjdType("顶板后浇带", hjdForm.m_ComboBoxSelect_2, True)
            If Not FamilyType Is Nothing Then
                hjdForm.TextBox_2.Text = hjdForm.m_ComboBoxSelect_2
                HjdLXData.Dbhjd = FamilyType.Id.IntegerValue
            Else
                hjdForm.TextBox_2.Text = ""
                HjdLXData.Dbhjd = "-1"
            End If

            '墙后浇带
            FamilyType = NewHjdType("墙后浇带", hjdForm.m_ComboBoxSelect_3, True)
            If Not FamilyType Is Nothing Then
                hjdForm.TextBox_3.Text = hjdForm.m_ComboBoxSelect_3
                HjdLXData.Qhjd = FamilyType.Id.IntegerValue
            Else
                hjdForm.TextBox_3.Text = ""
                HjdLXData.Qhjd = "-1"
            End If

            '筏板后浇带
            FamilyType = NewHjdType("筏板后浇带", hjdForm.m_ComboBoxSelect_4, False)
            If Not FamilyType Is Nothing Then
                hjdForm.TextBox_4.Text = hjdForm.m_ComboBoxSelect_4
                HjdLXData.Fbhjd = FamilyType.Id.IntegerValue
            Else
                hjdForm.TextBox_4.Text = ""
                HjdLXData.Fbhjd = "-1"
            End If

            '基础梁后浇带
            FamilyType = NewHjdType("基础梁后浇带", hjdForm.m_ComboBoxSelect_5, False)
            If Not FamilyType Is Nothing Then
                hjdForm.TextBox_5.Text = hjdForm.m_ComboBoxSelect_5
                HjdLXData.Jclhjd = FamilyType.Id.IntegerValue
            Else
                hjdForm.TextBox_5.Text = ""
                HjdLXData.Jclhjd = "-1"
            End If
        Finally
            tran.Commit()
        End Try
        hjdForm.HJDLXData = HjdLXData
        SetData()
    End Sub
    '数据写入模型
    Private Sub SetData()
        ' Saves the five ids joined by "*" in the order Jclhjd, Qhjd, Lhjd, Fbhjd, Dbhjd, which is
        ' not the slot numbering. For example: "12*34*-1*56*78". Any reader of "hjd_sel" must
        ' split the string in this same order. The write runs in its own transaction on
        ' PubModule.doc.
        Dim _Temp_tran As New Transaction(PubModule.doc, "hjd_sel")
        _Temp_tran.Start()
        Dim hjdLxData = hjdForm.HJDLXData
        Dim value As String = hjdLxData.Jclhjd & "*" & hjdLxData.Qhjd & "*" & hjdLxData.Lhjd & "*" & hjdLxData.Fbhjd & "*" & hjdLxData.Dbhjd
        hjdForm.dataSaveStorage.SetPropertyValue("hjd_sel", value)
        _Temp_tran.Commit()
    End Sub
    ''' <summary>
    ''' Clears the line list and creates a new external event. It then looks up the postable
    ''' DetailLine command and returns False without posting if Revit refuses it. The BeforeExecuted
    ''' handler is added on every call. PostCommand only queues the command, which runs after
    ''' Execute returns, and DrawDetailLine fires just before it runs. Execute does not use the
    ''' returned value.
    ''' </summary>
    Private Function NewLines() As Boolean
        m_LineIds.Clear()
        m_externalEvent = ExternalEvent.Create(New CommandEventHJD())
        m_commandId = RevitCommandId.LookupPostableCommandId(Autodesk.Revit.UI.PostableCommand.DetailLine)

        If Not m_uiapp.CanPostCommand(m_commandId) Then
            Return False
        End If

        ' NewLinesEnded sets this field to Nothing after removing the binding, so a binding is
        ' created here at most once per sketching session.
        If m_commandBinding Is Nothing Then
            m_commandBinding = m_uiapp.CreateAddInCommandBinding(m_commandId)
        End If
        '添加事件
        AddHandler m_commandBinding.BeforeExecuted, AddressOf DrawDetailLine

        '启动drawdetailline命令
        m_uiapp.PostCommand(m_commandId)
        Return True
    End Function

    ''' <summary>
    ''' Runs as the native DetailLine command is about to start, and the command then proceeds. It
    ''' raises the CommandEventHJD event. It also registers a LineUpdater that shares m_LineIds,
    ''' with a trigger on element addition in the Lines category, so every detail line drawn while
    ''' the command runs is recorded. m_bCloseLines is reset to 0 on the new updater.
    ''' </summary>
    Private Shared Sub DrawDetailLine(sender As Object, args As BeforeExecutedEventArgs)
        If Not m_externalEvent Is Nothing Then
            m_externalEvent.Raise()
        End If
        Dim updater As New LineUpdater(m_activeDoc.Application.ActiveAddInId, m_LineIds)
        UpdaterRegistry.RegisterUpdater(updater)
        Dim filterdetailline = New ElementCategoryFilter(BuiltInCategory.OST_Lines)
        UpdaterRegistry.AddTrigger(updater.GetUpdaterId, filterdetailline, Element.GetChangeTypeElementAddition())
        updater.m_bCloseLines = 0
    End Sub

    ''' <summary>
    ''' Ends a sketch session. Order matters: the handler, binding, updater triggers and updater
    ''' registration are removed first, so that later edits add no more ids. Only then are strips
    ''' placed from m_LineIds and the sketch lines deleted. A new LineUpdater is built just to
    ''' obtain the updater id for unregistering. Relies on m_commandId and m_uiapp from an earlier
    ''' Execute.
    ''' </summary>
    Public Shared Sub NewLinesEnded()
        If Not m_commandBinding Is Nothing Then

            '取消事件注册
            RemoveHandler m_commandBinding.BeforeExecuted, AddressOf DrawDetailLine
        End If

        ' HasBinding is checked so that RemoveAddInCommandBinding is called only when a binding
        ' exists for the command.
        If m_commandId.HasBinding Then
            m_uiapp.RemoveAddInCommandBinding(m_commandId)
        End If
        Dim updater As New LineUpdater(m_activeDoc.Application.ActiveAddInId, m_LineIds)
        UpdaterRegistry.RemoveAllTriggers(updater.GetUpdaterId)
        UpdaterRegistry.UnregisterUpdater(updater.GetUpdaterId)
        m_commandBinding = Nothing
        m_externalEvent = Nothing

        Dim ids As List(Of ElementId) = Nothing
        ' The mode saved at "CreateHJD" decides whether strips go on walls, floors and beams, or
        ' on raft floors and foundation beams.
        If m_BZLX = 1 Then
            ids = NewLBQHJD()
        Else
            ids = NewDBHJD()
        End If


        '删除建筑草图
        Dim tranDel As New Transaction(m_activeDoc, "Delete")
        ' Each recorded sketch line that still exists is deleted. The GetElement check skips ids
        ' whose elements are already gone.
        tranDel.Start()
        For Each Id As ElementId In m_LineIds
            Dim delEle As Element = m_activeDoc.GetElement(Id)
            If Not delEle Is Nothing Then
                m_activeDoc.Delete(Id)
            End If
        Next
        tranDel.Commit()
        ' If any lines lacked an expected host, the problems are listed in a modeless
        ' MisplacementForm parented to the main window of the running process.
        If resultList.Count <> 0 Then
            Dim MisplacementFrm As New MisplacementForm
            MisplacementFrm.InitTreeView(m_uiapp.ActiveUIDocument, resultList)

            Dim hWnd As System.IntPtr = Process.GetCurrentProcess().MainWindowHandle
            MisplacementFrm.Show(System.Windows.Forms.Control.FromHandle(hWnd))
        End If

    End Sub
    '布置梁板墙后浇带
    Private Shared Function NewLBQHJD() As List(Of ElementId)
        ' Handles mode 1. Returns Nothing when no lines were recorded, when the view's level is
        ' not found, or when there is no level above it. For each straight sketch line it builds a
        ' probe solid and finds the intersecting walls, beams and floors. It then either queues
        ' placement data or cuts DirectShapes, per slot 3, 2 and 1. A final pass creates a family
        ' instance for each queued entry, each in its own transaction.
        If m_LineIds.Count = 0 Then
            Return Nothing
        End If

        Dim structype As [Structure].StructuralType = [Structure].StructuralType.UnknownFraming
        Dim hjdIds As List(Of ElementId) = New List(Of ElementId)

        Dim CurFloorLevel As Level = Nothing
        Dim NextFloorLevel As Level = Nothing
        ' The current level comes from the active view's GenLevel. The next level up supplies the
        ' reference elevation for wall offsets.
        CurFloorLevel = RevitFloorClass.GetFloorLevel(m_activeDoc, m_activeDoc.ActiveView.GenLevel)
        NextFloorLevel = RevitFloorClass.GetNextFloorLevel(m_activeDoc, CurFloorLevel)
        If CurFloorLevel Is Nothing Then
            MsgBox("未设置楼层标高", MsgBoxStyle.OkOnly, "提示：")
            Return Nothing
        End If
        If NextFloorLevel Is Nothing Then
            MsgBox("绘制后浇带出现异常， 所选平面属于最顶层。", MsgBoxStyle.OkOnly, "提示：")
            Return Nothing
        End If

        ' Only elements that cast to CurveElement contribute geometry. Ids of any other kind are
        ' skipped.
        Dim hjdCurveArray As New CurveArray
        For ii As Integer = 0 To m_LineIds.Count - 1
            Dim e As Element = m_activeDoc.GetElement(m_LineIds(ii))
            Dim detailLine As CurveElement = TryCast(e, CurveElement)
            If detailLine Is Nothing Then
                Continue For
            End If
            hjdCurveArray.Append(detailLine.GeometryCurve)
        Next

        Dim wallIds As New List(Of ElementId)
        Dim beamIds As New List(Of ElementId)
        Dim floorIds As New List(Of ElementId)


        ' Wall and framing candidates are narrowed to the current level using category codes
        ' passed to GetElementIdListByLevel. floorIds is passed on still empty.
        wallIds.AddRange(GetElementClass.GetElementIdListByLevel(2, CurFloorLevel.Id))
        beamIds.AddRange(GetElementClass.GetElementIdListByLevel(1, CurFloorLevel.Id))
        beamIds.AddRange(GetElementClass.GetElementIdListByLevel(4, CurFloorLevel.Id))

        '获取3d图
        Dim hjdCurveList As New List(Of HjdCurveData)
        Dim curve_Dir As Curve = Nothing
        ' The probe width is the largest 总截宽 among the valid types, so one probe covers the widest
        ' strip that might be placed.
        Dim hjdMaxWidth As Double = getMaxWidth()
        Dim index As Integer = 0
        For Each curveLine As Curve In hjdCurveArray
            Dim line As Line = TryCast(curveLine, Line)
            If line Is Nothing Then
                Continue For
            End If


            Dim trf As Transform
            ' The sketch line is moved down by a fixed amount and extruded upward with the widest
            ' strip width. That probe solid, and curveTemp itself, are used for all intersection
            ' and clipping below.
            trf = Transform.CreateTranslation(New XYZ(0, 0, -16.4))
            Dim curveTemp As Curve = line.CreateTransformed(trf)
            Dim solid As Solid = GeometryClass.CreateSolidFormCurve(m_activeDoc, curveTemp, hjdMaxWidth, 50.0, New XYZ(0, 0, 1))
            ' If any probe cannot be built, the whole method returns Nothing and nothing is
            ' placed. NewLinesEnded still deletes the sketch lines.
            If solid Is Nothing Then
                MsgBox("绘制后浇带异常", MsgBoxStyle.OkOnly, "提示：")
                Return Nothing
            End If

            Dim walls As IList(Of Element) = Nothing
            Dim beams As IList(Of Element) = Nothing
            Dim floors As IList(Of Element) = Nothing
            RevitIntersectClass.GetElementByInteserct(m_activeDoc, solid, walls, wallIds)
            RevitIntersectClass.GetElementByInteserct(m_activeDoc, solid, beams, beamIds)
            RevitIntersectClass.GetElementByInteserct(m_activeDoc, solid, floors, floorIds)

            ' These three checks only log a CheckResult. Processing of this line continues with
            ' whatever was found.
            If walls Is Nothing OrElse walls.Count = 0 Then
                Dim resultCheck As New CheckResult
                resultCheck.FunctionName = "布置后浇带"
                resultCheck.FailReason = "线未找到墙"
                resultCheck.ProcessingMode = "在绘制线位置上未找到砼墙，请核查梁板墙楼层归属后重新布置。"
                resultList.Add(resultCheck)
            End If
            If beams Is Nothing OrElse beams.Count = 0 Then
                Dim resultCheck As New CheckResult
                resultCheck.FunctionName = "布置后浇带"
                resultCheck.FailReason = "线未找到梁"
                resultCheck.ProcessingMode = "在绘制线位置上未找到框架结构，请核查梁板墙楼层归属后重新布置。"
                resultList.Add(resultCheck)
            End If
            If floors Is Nothing OrElse floors.Count = 0 Then
                Dim resultCheck As New CheckResult
                resultCheck.FunctionName = "布置后浇带"
                resultCheck.FailReason = "线未找到板"
                resultCheck.ProcessingMode = "在绘制线位置上未找到板，请核查梁板墙楼层归属后重新布置。"
                resultList.Add(resultCheck)
            End If

            ' Wall slot. A family whose name lacks "矩形", or contains "下沉", is placed as a family
            ' instance on each wall's side. A plain "矩形" family instead becomes cut DirectShapes
            ' through CreateHjdByInsertSolid.
            If Not m_TypeId3 Is Nothing AndAlso m_TypeId3.IntegerValue <> -1 Then

                '墙后浇带
                Dim hjdType As ElementType = TryCast(m_activeDoc.GetElement(m_TypeId3), ElementType)
                If hjdType.FamilyName.Contains("矩形") = False OrElse hjdType.FamilyName.Contains("下沉") = True Then
                    For Each ele As Element In walls
                        Dim wall As Wall = TryCast(ele, Wall)
                        If wall Is Nothing Then
                            Continue For
                        End If
                        Dim zOffsetParam As Parameter = Nothing
                        Dim baseOffset As Parameter = Nothing
                        Dim levelParam As Parameter = Nothing
                        zOffsetParam = wall.Parameter(BuiltInParameter.WALL_BASE_OFFSET)
                        baseOffset = wall.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM)
                        levelParam = wall.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT)
                        If zOffsetParam Is Nothing OrElse baseOffset Is Nothing OrElse levelParam Is Nothing Then
                            Continue For
                        End If
                        ' Top of the wall relative to the next level: base level elevation, plus
                        ' unconnected height, plus base offset, minus next level elevation.
                        ' Example in feet: 10 + 12 + 0 - 22 = 0, so a wall whose top reaches the
                        ' next level gets Zoffset 0.
                        Dim zOffsetValue As Double = zOffsetParam.AsDouble()
                        Dim levelFamilySymbol As Level = TryCast(m_activeDoc.GetElement(levelParam.AsElementId), Level)
                        Dim baseOffsetValue As Double = levelFamilySymbol.Elevation + baseOffset.AsDouble() + zOffsetValue - NextFloorLevel.Elevation

                        ' The probe line is clipped to the part that lies within this wall. A wall
                        ' with no clipped piece is skipped, and the first piece supplies the
                        ' reference end points used below.
                        Dim hjdeme As CurveArray = GetCurvesInElem_ForHJD(m_activeDoc, curveTemp, ele)
                        If hjdeme.Size = 0 Then
                            Continue For
                        End If
                        curve_Dir = hjdeme.Item(0)
                        ' For walls whose type function value is 0, the strip type is rebuilt as a
                        ' single-sided variant. Otherwise, the end of the wall piece nearer the
                        ' sketch line's centre selects which end GetCurveOnWallSideFace uses.
                        Dim facingOrientation As Integer = wall.WallType.Parameter(BuiltInParameter.FUNCTION_PARAM).AsInteger()
                        Dim directionFlag As Integer = 0
                        Dim wallTypeId As ElementId = m_TypeId3
                        If facingOrientation = 0 Then

                            '过滤条件
                            '1、截面类型，矩形、阶梯下沉等，只有1个面；单面定位
                            Dim hjdTypeTemp As FamilySymbol = TryCast(m_activeDoc.GetElement(m_TypeId3), FamilySymbol)
                            Dim ssType As String = ""
                            ' Reads the stored "截面类型" of the chosen wall type. Only the three "下沉"
                            ' section types get a regenerated counterpart, built with index 2 and
                            ' flag True. Any other value keeps the original type. Lengths are
                            ' converted from internal feet to millimetres by 304.8 and truncated
                            ' to Integer, for example 2.624672 × 304.8 ≈ 800.
                            ssType = RevitDBOClass.GetProperValue(hjdTypeTemp, m_activeDoc, "截面类型")
                            Using tran As New Transaction(m_activeDoc, "New HJD Type")
                                tran.Start()
                                Select Case ssType
                                    Case "矩形下沉"
                                        Dim hjdzjk As Integer = RevitVersionClass.GetElemParameter(hjdTypeTemp, "总截宽").AsDouble() * 304.8
                                        hjdTypeTemp = GeometryClass.NewHjdType1(m_activeDoc, hjdzjk, True, 2)
                                    Case "阶梯下沉"
                                        Dim hjdzjk As Integer = RevitVersionClass.GetElemParameter(hjdTypeTemp, "总截宽").AsDouble() * 304.8
                                        '截高1，截宽1
                                        Dim jg1 As String = RevitVersionClass.GetElemParameter(hjdTypeTemp, "截高1_描述").AsString()
                                        Dim jk1 As Integer = RevitVersionClass.GetElemParameter(hjdTypeTemp, "截宽1").AsDouble() * 304.8
                                        ' ConvertValue below turns a "a/b" description into "-b",
                                        ' for example "1/6" into "-6". Text without "/" is left
                                        ' unchanged.
                                        ConvertValue(jg1)
                                        hjdTypeTemp = GeometryClass.NewHjdType3(m_activeDoc, hjdzjk, jg1, jk1, True, 2)
                                    Case "十字形下沉"
                                        Dim hjdzjk As Integer = RevitVersionClass.GetElemParameter(hjdTypeTemp, "总截宽").AsDouble() * 304.8
                                        '截高1，截高2,截宽1
                                        Dim jg1 As String = RevitVersionClass.GetElemParameter(hjdTypeTemp, "截高1_描述").AsString()
                                        Dim jg2 As String = RevitVersionClass.GetElemParameter(hjdTypeTemp, "截高2_描述").AsString()
                                        Dim jk1 As Integer = RevitVersionClass.GetElemParameter(hjdTypeTemp, "截宽1").AsDouble() * 304.8
                                        ConvertValue(jg1)
                                        ConvertValue(jg2)
                                        hjdTypeTemp = GeometryClass.NewHjdType5(m_activeDoc, hjdzjk, jg1, jg2, jk1, True, 2)
                                End Select
                                tran.Commit()
                            End Using
                            ' The swapped type is used for this wall only; m_TypeId3 keeps the
                            ' chosen type for later walls and sketch lines.
                            wallTypeId = hjdTypeTemp.Id
                        Else
                            ' If end 1 of the wall piece is nearer the sketch line's centre than
                            ' end 0, the flag is set to 1. For example, d1 = 0.5 and d2 = 2.0
                            ' gives 1, so the vertical cut is taken at end 1.
                            Dim centerPt As XYZ = RevitGeometryLib.GeometryGraphy.GetCenterPtForCurve(curveTemp)
                            Dim d1 As Double = centerPt.DistanceTo(curve_Dir.GetEndPoint(1))
                            Dim d2 As Double = centerPt.DistanceTo(curve_Dir.GetEndPoint(0))

                            If d1 < d2 Then directionFlag = 1
                        End If

                        ' Returns the vertical extent of the wall solid at the chosen end. A wall
                        ' that yields no curve is skipped, so no entry is queued for it.
                        Dim curve As Curve = GetCurveOnWallSideFace(m_activeDoc, wall, curve_Dir, directionFlag)
                        If Not curve Is Nothing Then
                            '记录墙对象
                            Dim hjdCurve As New HjdCurveData
                            hjdCurve.index = index
                            hjdCurve.elemId = ele.Id
                            hjdCurve.elemClassName = "墙"
                            hjdCurve.curve = curve
                            ' For walls, the wall thickness is passed on as AutoH, which AutoWidth
                            ' later writes to the placed instance.
                            hjdCurve.AutoH = wall.Width
                            hjdCurve.Zoffset = baseOffsetValue
                            '墙、现浇板、梁
                            hjdCurve.HJDTypeId = wallTypeId
                            hjdCurveList.Add(hjdCurve)
                        End If

                    Next
                Else
                    Dim tran As New Transaction(m_activeDoc, "New HJD")
                    tran.Start()

                    Dim zjk As Double = RevitVersionClass.GetElemParameter(hjdType, "总截宽").AsDouble() * 304.8
                    ' Total width is converted to millimetres for CreateHjdByInsertSolid. The 1
                    ' selects the "Q-HJD*" name prefix there.
                    CreateHjdByInsertSolid(m_activeDoc, hjdType, curveTemp, zjk, walls, 1, hjdIds)

                    tran.Commit()
                End If

            End If

            ' Floor slot, using the same split between the family-instance path and the
            ' DirectShape path as walls. Floor parameters are read by these exact names, and a
            ' floor missing any of them is skipped. Every clipped piece of a floor is queued, not
            ' just the first, each with the floor thickness as AutoH and a Zoffset of 0.
            If Not m_TypeId2 Is Nothing AndAlso m_TypeId2.IntegerValue <> -1 Then
                '顶板后浇带
                Dim hjdType As ElementType = TryCast(m_activeDoc.GetElement(m_TypeId2), ElementType)
                If hjdType.FamilyName.Contains("矩形") = False OrElse hjdType.FamilyName.Contains("下沉") = True Then
                    For Each ele As Element In floors
                        Dim floor As Floor = TryCast(ele, Floor)
                        If floor Is Nothing Then
                            Continue For
                        End If
                        Dim zOffsetParam As Parameter = Nothing
                        Dim baseOffset As Parameter = Nothing
                        Dim levelParam As Parameter = Nothing
                        levelParam = RevitVersionClass.GetElemParameter(floor, "标高")
                        zOffsetParam = RevitVersionClass.GetElemParameter(floor, "自标高的高度偏移")
                        baseOffset = RevitVersionClass.GetElemParameter(floor, "厚度")
                        If zOffsetParam Is Nothing OrElse baseOffset Is Nothing OrElse levelParam Is Nothing Then
                            Continue For
                        End If
                        Dim zOffsetValue As Double = zOffsetParam.AsDouble()
                        Dim levelFamilySymbol As Level = TryCast(m_activeDoc.GetElement(levelParam.AsElementId), Level)
                        Dim baseOffsetValue As Double = baseOffset.AsDouble()
                        Dim floorHeight As Double = levelFamilySymbol.Elevation + zOffsetValue - NextFloorLevel.Elevation

                        Dim hjdeme As CurveArray = GetCurvesInElem_ForHJD(m_activeDoc, curveTemp, ele)
                        If hjdeme.Size = 0 Then
                            Continue For
                        End If

                        For Each curve As Curve In hjdeme
                            Dim hjdCurve As New HjdCurveData
                            hjdCurve.index = index
                            hjdCurve.elemId = ele.Id
                            hjdCurve.elemClassName = "现浇板"
                            hjdCurve.curve = curve

                            '墙、现浇板、梁
                            hjdCurve.AutoH = baseOffsetValue

                            hjdCurve.Zoffset = 0
                            hjdCurve.HJDTypeId = m_TypeId2

                            hjdCurveList.Add(hjdCurve)
                        Next
                    Next
                Else
                    Dim tran As New Transaction(m_activeDoc, "New HJD")
                    tran.Start()

                    Dim zjk As Double = RevitVersionClass.GetElemParameter(hjdType, "总截宽").AsDouble() * 304.8

                    ' The 3 selects the "B-HJD*" name prefix in CreateHjdByInsertSolid.
                    CreateHjdByInsertSolid(m_activeDoc, hjdType, curveTemp, zjk, floors, 3, hjdIds)

                    tran.Commit()
                End If
            End If

            ' Beam slot. A beam found by the probe qualifies only if it also intersects, or is
            ' joined to, one of the floors found under the line. Contains keeps each beam at most
            ' once. Beams that touch no found floor get no strip.
            If Not m_TypeId1 Is Nothing AndAlso m_TypeId1.IntegerValue <> -1 Then
                '梁后浇带
                Dim hjdType As ElementType = TryCast(m_activeDoc.GetElement(m_TypeId1), ElementType)
                If hjdType.FamilyName.Contains("矩形") = False OrElse hjdType.FamilyName.Contains("下沉") = True Then

                    Dim beamIdsOnCurve As New List(Of Element)
                    For Each ele As Element In floors
                        Dim beamsEle As IList(Of Element) = Nothing
                        RevitClass.GetElementByInteserct(m_activeDoc, GetType(FamilyInstance), BuiltInCategory.OST_StructuralFraming, ele, beamsEle)
                        Dim joinIds As ICollection(Of ElementId) = JoinGeometryUtils.GetJoinedElements(m_activeDoc, ele)
                        For Each beamEle1 As Element In beams
                            For Each beamEle As Element In beamsEle
                                If beamEle1.Id = beamEle.Id Then
                                    If beamIdsOnCurve.Contains(beamEle1) = False Then
                                        beamIdsOnCurve.Add(beamEle1)
                                    End If
                                End If
                            Next
                            For Each elementId As ElementId In joinIds
                                If beamEle1.Id = elementId Then
                                    If beamIdsOnCurve.Contains(beamEle1) = False Then
                                        beamIdsOnCurve.Add(beamEle1)
                                    End If
                                End If
                            Next
                        Next
                    Next

                    For Each beamEle As Element In beamIdsOnCurve
                        Dim ele As FamilyInstance = TryCast(beamEle, FamilyInstance)
                        Dim mjzyA As FamilySymbol = ele.Symbol
                        Dim cgbg As Parameter = Nothing
                        Dim qdbg As Parameter = Nothing
                        Dim zdbg As Parameter = Nothing
                        cgbg = RevitVersionClass.GetElemParameter(ele, "参照标高")
                        qdbg = RevitVersionClass.GetElemParameter(ele, "起点标高偏移")
                        zdbg = RevitVersionClass.GetElemParameter(ele, "终点标高偏移")

                        If cgbg Is Nothing OrElse qdbg Is Nothing OrElse zdbg Is Nothing Then
                            Continue For
                        End If
                        Dim beamLevelE1 As Level = TryCast(m_activeDoc.GetElement(cgbg.AsElementId), Level)
                        Dim qdbgValue As Double = qdbg.AsDouble
                        Dim zdbgValue As Double = zdbg.AsDouble
                        ' Beams whose start and end offsets differ, compared with double_equals,
                        ' are skipped, so only level beams receive strips.
                        If Not GeometryMath.double_equals(qdbgValue, zdbgValue) Then
                            Continue For
                        End If
                        ' Unlike walls, beam offsets are measured from the current level. Example:
                        ' reference level 10, start offset -0.5, current level 10, which gives
                        ' -0.5.
                        Dim zOffsetValue As Double = beamLevelE1.Elevation + qdbgValue - CurFloorLevel.Elevation

                        ' Both sizes start at 300 and are passed to GetBeamDimensionSize. The
                        ' second one becomes AutoH.
                        Dim width As Double = 300
                        Dim width1 As Double = 300
                        RevitGeometryLib.GeometryGraphy.GetBeamDimensionSize(m_activeDoc, ele, width, width1)
                        Dim hjdeme As CurveArray = GetCurvesInElem_ForHJD(m_activeDoc, curveTemp, beamEle)
                        If hjdeme.Size = 0 Then
                            Continue For
                        End If
                        curve_Dir = hjdeme.Item(0)
                        If Not curve_Dir Is Nothing Then
                            Dim hjdCurve As New HjdCurveData
                            hjdCurve.index = index
                            hjdCurve.elemId = beamEle.Id
                            hjdCurve.elemClassName = "梁"
                            hjdCurve.curve = curve_Dir


                            '墙、现浇板、梁
                            hjdCurve.AutoH = width1
                            hjdCurve.Zoffset = zOffsetValue
                            hjdCurve.HJDTypeId = m_TypeId1

                            hjdCurveList.Add(hjdCurve)
                        End If
                    Next
                Else
                    Dim tran As New Transaction(m_activeDoc, "New HJD")
                    tran.Start()

                    Dim zjk As Double = RevitVersionClass.GetElemParameter(hjdType, "总截宽").AsDouble() * 304.8
                    ' The 2 selects the "L-HJD*" name prefix in CreateHjdByInsertSolid.
                    CreateHjdByInsertSolid(m_activeDoc, hjdType, curveTemp, zjk, beams, 2, hjdIds)

                    tran.Commit()
                End If
            End If
            ' index counts the straight sketch lines, so every queued entry from one line shares
            ' the same index.
            index = index + 1
        Next

        '后浇带构建集中生成

        For Each hjdCurveData As HjdCurveData In hjdCurveList
            ' Second pass: one transaction per queued entry. The symbol is activated before
            ' NewFamilyInstance. Floors and beams host on the first planar face returned by
            ' GetUFaceFromInstance. Walls host on side face 0 if the line overlaps it, otherwise
            ' on side face 1. If neither overlaps, no instance is created.
            Dim tran As New Transaction(m_activeDoc, "New HJD")
            tran.Start()
            Dim line1 As Line = TryCast(hjdCurveData.curve, Line)
            If line1 Is Nothing Then
                Continue For
            End If
            Dim hjdType As FamilySymbol = CType(m_activeDoc.GetElement(hjdCurveData.HJDTypeId), FamilySymbol)
            If Not hjdType.IsActive Then hjdType.Activate()
            Dim hjd As FamilyInstance = Nothing
            If hjdCurveData.elemClassName = "现浇板" Then
                '创建后浇带
                Dim floor As Floor = CType(m_activeDoc.GetElement(hjdCurveData.elemId), Floor)
                Dim faceList As List(Of PlanarFace) = GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, floor)
                If faceList.Count > 0 Then
                    hjd = m_activeDoc.Create.NewFamilyInstance(faceList(0), line1, hjdType)
                End If
            ElseIf hjdCurveData.elemClassName = "墙" Then
                '创建后浇带
                Dim wall As Wall = CType(m_activeDoc.GetElement(hjdCurveData.elemId), Wall)
                Dim faceList_Dir As Face = GeometryClass.GetWallSideFace(m_activeDoc, wall, 0)
                Dim faceList_Inv As Face = GeometryClass.GetWallSideFace(m_activeDoc, wall, 1)
                If faceList_Dir.Intersect(line1) = SetComparisonResult.Overlap Then
                    hjd = m_activeDoc.Create.NewFamilyInstance(faceList_Dir, line1, hjdType)

                ElseIf faceList_Inv.Intersect(line1) = SetComparisonResult.Overlap Then
                    hjd = m_activeDoc.Create.NewFamilyInstance(faceList_Inv, line1, hjdType)
                End If

            ElseIf hjdCurveData.elemClassName = "梁" Then
                Dim beam As FamilyInstance = CType(m_activeDoc.GetElement(hjdCurveData.elemId), FamilyInstance)
                Dim faceList As List(Of PlanarFace) = GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, beam)
                If faceList.Count > 0 Then
                    hjd = m_activeDoc.Create.NewFamilyInstance(faceList(0), line1, hjdType)
                End If
            End If
            ' A placed instance gets its section sizes from AutoH, a copy of the type's stored
            ' property entity, and the host element id under "所属构件".
            If Not hjd Is Nothing Then
                AutoWidth(hjd, hjdType, hjdCurveData.AutoH)
                Dim entity As Entity = RevitDBOClass.GetPropertyEntity(hjdType)
                RevitDBOClass.AddProperty(hjd, entity)

                RevitDBOClass.SetPropertyValue(hjd, "所属构件", hjdCurveData.elemId.IntegerValue.ToString, m_activeDoc)
            Else
                tran.Commit()
                Continue For
            End If
            tran.Commit()
        Next
        ' In this method the list only receives DirectShape ids from CreateHjdByInsertSolid.
        ' Family instances placed above are not added to it.
        Return hjdIds
    End Function

    ''' <summary>
    ''' Handles the other mode: raft floors and foundation beams. Offsets are measured from
    ''' levelArray(0), which the code's own comment marks as the top level. Each straight sketch
    ''' line may be lifted to the cut plane and becomes a thin probe extruded downward. The raft and
    ''' foundation-beam slots then queue placement data, and a second pass creates the instances.
    ''' </summary>
    Private Shared Function NewDBHJD() As List(Of ElementId)
        If m_LineIds.Count = 0 Then
            Return Nothing
        End If

        '获取草图
        Dim curLevel As Level = Nothing
        Dim hjdCurveArray As New CurveArray
        For ii As Integer = 0 To m_LineIds.Count - 1
            Dim e As Element = m_activeDoc.GetElement(m_LineIds(ii))
            Dim detailLine As CurveElement = TryCast(e, CurveElement)
            If detailLine Is Nothing Then
                Continue For
            End If
            hjdCurveArray.Append(detailLine.GeometryCurve)
        Next
        Dim index As Integer = 0
        Dim levelArray As IList(Of Level) = RevitFloorClass.GetFloorLevels(m_activeDoc)

        curLevel = levelArray(0) '最上面标高

        '获取3d图
        Dim hjdCurveList As New List(Of HjdCurveData)
        For Each curveLine As Curve In hjdCurveArray
            Dim line As Line = TryCast(curveLine, Line)
            If line Is Nothing Then
                Continue For
            End If


            Dim curve1 As Line = CType(line, Line)

            Dim viewPlan As ViewPlan = TryCast(m_activeDoc.ActiveView, ViewPlan)
            If Not viewPlan Is Nothing Then
                Dim planViewRange As PlanViewRange = viewPlan.GetViewRange()
                Dim levelOffset As Double = planViewRange.GetOffset(PlanViewPlane.CutPlane)
                ' Only a positive cut-plane offset lifts the line. For example, an offset of 4
                ' moves the line up by 4 in Z, so the downward probe starts at cut height.
                If levelOffset > 0 Then
                    curve1 = CType(line.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, levelOffset))), Line)
                End If
            End If

            ' Unlike NewLBQHJD, the probe is narrow and extruded downward from the possibly lifted
            ' line.
            Dim solid As Solid = GeometryClass.CreateSolidFormCurve(m_activeDoc, curve1, 0.08 / 1.0, 60, New XYZ(0, 0, -1))
            If solid Is Nothing Then
                MsgBox("绘制后浇带异常", MsgBoxStyle.OkOnly, "提示：")
                Return Nothing
            End If

            Dim beams As IList(Of Element) = Nothing
            Dim floors As IList(Of Element) = Nothing
            RevitIntersectClass.GetElementByInteserct(m_activeDoc, GetType(FamilyInstance), BuiltInCategory.OST_StructuralFraming, solid, beams, Nothing)
            RevitIntersectClass.GetElementByInteserct(m_activeDoc, GetType(Floor), solid, floors)
            ' The number of queued entries is captured before this line is processed. If neither
            ' slot adds an entry, a "线未找到筏板基础" record is logged.
            Dim floorId As Integer = hjdCurveList.Count
            If Not m_TypeId4 Is Nothing AndAlso m_TypeId4.IntegerValue <> -1 Then
                '筏板
                For Each ele As Element In floors
                    Dim floor As Floor = TryCast(ele, Floor)
                    Dim zOffsetParam As Parameter = Nothing
                    Dim baseOffset As Parameter = Nothing
                    Dim levelParam As Parameter = Nothing
                    levelParam = RevitVersionClass.GetElemParameter(floor, "标高")
                    zOffsetParam = RevitVersionClass.GetElemParameter(floor, "自标高的高度偏移")
                    baseOffset = RevitVersionClass.GetElemParameter(floor, "厚度")

                    If zOffsetParam Is Nothing OrElse baseOffset Is Nothing OrElse levelParam Is Nothing Then
                        Continue For
                    End If

                    Dim levelFamilySymbol As Level = TryCast(m_activeDoc.GetElement(levelParam.AsElementId), Level)
                    Dim baseOffsetValue As Double = baseOffset.AsDouble

                    ' Raft offset relative to the top level: level elevation plus height offset,
                    ' minus the top level's elevation. Example: 0 + (-1.5) - 30 = -31.5.
                    Dim zOffsetValue As Double = levelFamilySymbol.Elevation + zOffsetParam.AsDouble()
                    zOffsetValue = zOffsetValue - curLevel.Elevation

                    ' Clipping here uses the unlifted sketch line, not the lifted one used for the
                    ' probe.
                    Dim hjdeme As CurveArray = GetCurvesInElem_ForHJD(m_activeDoc, curveLine, ele)
                    If hjdeme.Size = 0 Then
                        Continue For
                    End If

                    For Each curve As Curve In hjdeme
                        Dim hjdCurve As New HjdCurveData
                        hjdCurve.index = index
                        hjdCurve.elemId = ele.Id
                        hjdCurve.elemClassName = "筏板基础"
                        hjdCurve.curve = curve

                        '筏板、基础梁
                        hjdCurve.AutoH = baseOffsetValue
                        hjdCurve.Zoffset = zOffsetValue
                        hjdCurve.HJDTypeId = m_TypeId4

                        hjdCurveList.Add(hjdCurve)
                    Next
                Next
            End If

            If Not m_TypeId5 Is Nothing AndAlso m_TypeId5.IntegerValue <> -1 Then

                ' Foundation beams follow the beam rules from NewLBQHJD. Sloped beams are skipped,
                ' the offset is measured from the top level, the second size is used as AutoH, and
                ' only the first clipped piece is queued.
                For Each ele As Element In beams
                    Dim beam As FamilyInstance = TryCast(ele, FamilyInstance)
                    Dim mjzyA As FamilySymbol = beam.Symbol
                    Dim cgbg As Parameter = Nothing
                    Dim qdbg As Parameter = Nothing
                    Dim zdbg As Parameter = Nothing
                    cgbg = RevitVersionClass.GetElemParameter(beam, "参照标高")
                    qdbg = RevitVersionClass.GetElemParameter(beam, "起点标高偏移")
                    zdbg = RevitVersionClass.GetElemParameter(beam, "终点标高偏移")

                    If cgbg Is Nothing OrElse qdbg Is Nothing OrElse zdbg Is Nothing Then
                        Continue For
                    End If
                    Dim beamLevelE1 As Level = TryCast(m_activeDoc.GetElement(cgbg.AsElementId), Level)
                    Dim qdbgValue As Double = qdbg.AsDouble
                    Dim zdbgValue As Double = zdbg.AsDouble
                    If Not GeometryMath.double_equals(qdbgValue, zdbgValue) Then
                        Continue For
                    End If
                    Dim zOffsetValue As Double = beamLevelE1.Elevation + qdbgValue
                    zOffsetValue = zOffsetValue - curLevel.Elevation

                    Dim width As Double = 300
                    Dim widthB As Double = 300
                    RevitGeometryLib.GeometryGraphy.GetBeamDimensionSize(m_activeDoc, beam, width, widthB)
                    Dim hjdeme As CurveArray = GetCurvesInElem_ForHJD(m_activeDoc, curveLine, ele)
                    If hjdeme.Size = 0 Then
                        Continue For
                    End If
                    Dim hjdCurve As New HjdCurveData
                    hjdCurve.index = index
                    hjdCurve.elemId = ele.Id
                    hjdCurve.elemClassName = "基础梁"
                    hjdCurve.curve = hjdeme.Item(0)
                    hjdCurve.AutoH = widthB
                    hjdCurve.Zoffset = zOffsetValue
                    hjdCurve.HJDTypeId = m_TypeId5

                    hjdCurveList.Add(hjdCurve)
                Next
            End If
            If floorId = hjdCurveList.Count Then
                Dim resultCheck As New CheckResult
                resultCheck.FunctionName = "布置后浇带"
                resultCheck.FailReason = "线未找到筏板基础"
                resultCheck.ProcessingMode = "在绘制线位置上未找到筏板基础。"
                resultList.Add(resultCheck)
            End If
            index = index + 1
        Next

        '后浇带构建集中生成
        Dim hjdIds As List(Of ElementId) = New List(Of ElementId)
        ' With nothing queued, the method returns Nothing rather than an empty list.
        If hjdCurveList.Count = 0 Then
            hjdIds = Nothing
        End If
        For Each hjdCurveData As HjdCurveData In hjdCurveList
            Dim tran As New Transaction(m_activeDoc, "New HJD")
            tran.Start()
            Dim line1 As Line = TryCast(hjdCurveData.curve, Line)
            If line1 Is Nothing Then
                Continue For
            End If
            Dim hjdType As FamilySymbol = CType(m_activeDoc.GetElement(hjdCurveData.HJDTypeId), FamilySymbol)
            If Not hjdType.IsActive Then hjdType.Activate()
            Dim hjd As FamilyInstance = Nothing
            ' Only the two element labels queued above are handled here. Both use the first planar
            ' face from GetUFaceFromInstance as the host.
            If hjdCurveData.elemClassName = "筏板基础" Then
                '创建后浇带
                Dim floor As Floor = CType(m_activeDoc.GetElement(hjdCurveData.elemId), Floor)
                Dim faceList As List(Of PlanarFace) = GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, floor)
                If faceList.Count > 0 Then
                    hjd = m_activeDoc.Create.NewFamilyInstance(faceList(0), line1, hjdType)
                End If
            ElseIf hjdCurveData.elemClassName = "基础梁" Then
                Dim beam As FamilyInstance = CType(m_activeDoc.GetElement(hjdCurveData.elemId), FamilyInstance)
                Dim faceList As List(Of PlanarFace) = GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, beam)
                If faceList.Count > 0 Then
                    hjd = m_activeDoc.Create.NewFamilyInstance(faceList(0), line1, hjdType)
                End If
            End If
            If Not hjd Is Nothing Then
                AutoWidth(hjd, hjdType, hjdCurveData.AutoH)
                Dim entity As Entity = RevitDBOClass.GetPropertyEntity(hjdType)
                RevitDBOClass.AddProperty(hjd, entity)
                RevitDBOClass.SetPropertyValue(hjd, "所属构件", hjdCurveData.elemId.IntegerValue.ToString, m_activeDoc)
                ' Unlike NewLBQHJD, this method returns the ids of the placed family instances.
                hjdIds.Add(hjd.Id)
            Else
                tran.Commit()
                Continue For
            End If
            tran.Commit()
        Next
        Return hjdIds
    End Function

    ''' <summary>
    ''' Starts at Double.MinValue so that the first valid type's width replaces it. Values stay in
    ''' internal feet, because AsDouble is used directly. With no valid slot, Double.MinValue is
    ''' returned.
    ''' </summary>
    Private Shared Function getMaxWidth() As Double
        Dim maxValue As Double = Double.MinValue
        If Not m_TypeId1 Is Nothing AndAlso m_TypeId1.IntegerValue <> -1 Then
            maxValue = Math.Max(maxValue, RevitVersionClass.GetElemParameter(m_activeDoc.GetElement(m_TypeId1), "总截宽").AsDouble)
        End If
        If Not m_TypeId2 Is Nothing AndAlso m_TypeId2.IntegerValue <> -1 Then
            maxValue = Math.Max(maxValue, RevitVersionClass.GetElemParameter(m_activeDoc.GetElement(m_TypeId2), "总截宽").AsDouble)
        End If

        If Not m_TypeId3 Is Nothing AndAlso m_TypeId3.IntegerValue <> -1 Then
            maxValue = Math.Max(maxValue, RevitVersionClass.GetElemParameter(m_activeDoc.GetElement(m_TypeId3), "总截宽").AsDouble)
        End If

        If Not m_TypeId4 Is Nothing AndAlso m_TypeId4.IntegerValue <> -1 Then
            maxValue = Math.Max(maxValue, RevitVersionClass.GetElemParameter(m_activeDoc.GetElement(m_TypeId4), "总截宽").AsDouble)
        End If

        If Not m_TypeId5 Is Nothing AndAlso m_TypeId5.IntegerValue <> -1 Then
            maxValue = Math.Max(maxValue, RevitVersionClass.GetElemParameter(m_activeDoc.GetElement(m_TypeId5), "总截宽").AsDouble)
        End If

        Return maxValue
    End Function

    ''' <summary>
    ''' 创建后浇带2
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="Type"></param>
    ''' <param name="curve"></param>
    ''' <param name="k"></param>
    ''' <param name="elems"></param>
    ''' <param name="elemIds"></param>
    Private Shared Sub CreateHjdByInsertSolid(doc As Document, type As Element, curve As Curve, ByVal k As Double, elems As IList(Of Element), hjdLx As Integer, ByRef elemIds As List(Of ElementId))
        '生成实体
        Dim Bkey_lineSolid As Solid = GeometryClass.CreateSolidFormCurve(doc, curve, k / 304.8, 50.0, New XYZ(0, 0, 1))
        ' The width k arrives in millimetres and is divided by 304.8 to build a probe solid along
        ' the curve, extruded upward. For each element, its first solid is intersected with the
        ' probe. A failed Boolean operation is caught and treated as no result. A result with
        ' positive volume becomes a DirectShape named from hjdLx and CInt(k). For example, 800
        ' with hjdLx 2 gives "L-HJD*800". The caller must already have a transaction open.
        For Each elem As Element In elems
            '相交构件
            Dim solid As Solid = Nothing
            Dim solidList As List(Of Solid) = GeometryClass.GetSolidFromInstance(doc, elem)
            If solidList.Count <> 0 Then
                solid = solidList(0)
            Else
                Continue For
            End If

            Dim createSolid As Solid = Nothing
            Try
                createSolid = BooleanOperationsUtils.ExecuteBooleanOperation(solid, Bkey_lineSolid, BooleanOperationsType.Intersect)
            Catch ex As Exception
            End Try
            ' Elements with no solid, a failed intersection, or a zero-volume result produce no
            ' DirectShape and add no id.
            If createSolid <> Nothing AndAlso createSolid.Volume > 0 Then
                Dim directShape As DirectShape = RevitVersionClass.CreateDirectShape(doc)
                Dim solidList1 As New List(Of GeometryObject)
                solidList1.Add(createSolid)
                directShape.AppendShape(solidList1)
                Select Case hjdLx
                    Case 1
                        directShape.SetName("Q-HJD*" & CInt(k).ToString)
                    Case 2
                        directShape.SetName("L-HJD*" & CInt(k).ToString)
                    Case 3
                        directShape.SetName("B-HJD*" & CInt(k).ToString)
                End Select

                ' The DirectShape gets the same stored property entity as the strip type, and
                ' records its host element id under "所属构件".
                Dim entity As Entity = RevitDBOClass.GetPropertyEntity(type)
                RevitDBOClass.AddProperty(directShape, entity)
                RevitDBOClass.SetPropertyValue(directShape, "所属构件", elem.Id.IntegerValue.ToString, doc)
                elemIds.Add(directShape.Id)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Projects the curve onto the plane of the element's first face, taking the normal at UV (0.5,
    ''' 0.5) and the face origin. It shifts the projected curve 0.03 down, asks GetCurvesInElem for
    ''' the pieces that fall within the element, and shifts each piece back up by 0.03. The returned
    ''' pieces therefore lie in the face plane: for a face at z = 10, the query runs at 9.97 and the
    ''' results come back at 10. An empty array is returned when the element has no such face.
    ''' </summary>
    Private Shared Function GetCurvesInElem_ForHJD(doc As Document, curve As Curve, elem As Element) As CurveArray
        Dim outArray As New CurveArray
        Dim offsetTool As Double = 0.03
        Dim planarFaceList As List(Of PlanarFace) = GeometryClass.GetUFaceFromInstance(doc, doc.Application, elem)
        If planarFaceList.Count = 0 Then
            Return outArray
        End If
        Dim facebak As PlanarFace = planarFaceList.First
        Dim planebak As Plane = RevitLibIxreVik.RevitVersionClass.NewPlane(facebak.ComputeNormal(New UV(0.5, 0.5)), facebak.Origin)
        Dim whtang As Curve = GeometryMath.CurveToPlane(curve, planebak)
        Dim curveUp As Curve = whtang.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, -offsetTool)))
        Dim _eleCurves As CurveArray = GeometryMath.GetCurvesInElem(doc, curveUp, elem)
        For Each _curve As Curve In _eleCurves
            Dim curve_down As Curve = _curve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, offsetTool)))
            outArray.Append(curve_down)
        Next
        Return outArray
    End Function

    '2020-06-1写入自动计算截宽
    Private Shared Function AutoWidth(hjd As Element, hjdType As FamilySymbol, ByVal width As Double) As Boolean
        ' Sets section parameters on the placed instance from the stored "截面类型" of its type. width
        ' is in internal feet. A negative description value -n means width / n, and a positive
        ' value is millimetres divided by 304.8. For example, width 1.0 with "1/4" becomes "-4",
        ' giving 0.25, while "50" gives about 0.164. An unknown section type sets nothing. The
        ' method always returns True.
        Dim ssType As String
        '获取截面类型
        ssType = RevitDBOClass.GetProperValue(hjdType, m_activeDoc, "截面类型")
        Select Case ssType
            Case "矩形", "矩形下沉"
                '将此时的族总截宽赋予为厚度

                RevitVersionClass.GetElemParameter(hjd, "厚度").Set(width)
            Case "阶梯形", "阶梯下沉"
                '2.获取截高1，截宽1
                '2.1.将截高1赋予为自动计算值
                '400/2

                Dim jg1 As String = RevitVersionClass.GetElemParameter(hjdType, "截高1_描述").AsString()

                ' CInt raises an exception if the description is not numeric once it has been
                ' converted.
                ConvertValue(jg1)
                Dim jg1Value As Integer = CInt(jg1)
                If jg1Value < 0 Then
                    RevitVersionClass.GetElemParameter(hjd, "截高1").Set(width / -jg1Value)
                Else
                    RevitVersionClass.GetElemParameter(hjd, "截高1").Set(jg1Value / 304.8)
                End If
                RevitVersionClass.GetElemParameter(hjd, "厚度").Set(width)
            Case "十字形", "十字形下沉"
                '1.截高1，截高2,截宽1,这里截高1，截高2由模型的特性关联
                '1.1.赋予截高1。为自动计算值，
                Dim jg1JB As Double = 50 / 1000 '默认坡度坡面高度
                ' The default of 50 / 1000 is overwritten in both branches below, so it never
                ' reaches the parameter.
                Dim jg1 As String = RevitVersionClass.GetElemParameter(hjdType, "截高1_描述").AsString()
                ConvertValue(jg1)
                Dim jg1IntValue As Integer = CInt(jg1)
                If jg1IntValue < 0 Then
                    jg1JB = width / -jg1IntValue
                    RevitVersionClass.GetElemParameter(hjd, "截高1").Set(jg1JB)
                Else
                    jg1JB = jg1IntValue / 304.8
                    RevitVersionClass.GetElemParameter(hjd, "截高1").Set(jg1JB)
                End If

                '1.2.赋予截高2。为自动计算值，
                Dim jg2JB As Double = 50 / 1000 '默认坡度坡面高度
                Dim jg2 As String = RevitVersionClass.GetElemParameter(hjdType, "截高2_描述").AsString()
                ConvertValue(jg2)
                Dim jg2IntValue As Integer = CInt(jg2)
                If jg2IntValue < 0 Then
                    jg2JB = width / -jg2IntValue
                    RevitVersionClass.GetElemParameter(hjd, "截高2").Set(jg2JB)
                Else
                    jg2JB = jg2IntValue / 304.8
                    RevitVersionClass.GetElemParameter(hjd, "截高2").Set(jg2JB)
                End If
                '1.2.2.总截宽-（截高1+截高2）*2是截高3
                Dim jg3JB As Double = width - jg1JB * 2 - jg2JB * 2
                ' The third height is whatever remains of the width after both side heights on
                ' each side. For example, 1.0 - 2 × 0.25 - 2 × 0.1 = 0.3. The result is negative
                ' when the side heights are too large.
                RevitVersionClass.GetElemParameter(hjd, "截高3").Set(jg3JB)
            ' Corner section types set only the first height and leave 厚度 unchanged.
            Case "外角下沉", "内角下沉"
                Dim jg1JB As Double = 50 / 1000 '坡度高度

                Dim jg1 As String = RevitVersionClass.GetElemParameter(hjdType, "截高1_描述").AsString()
                ConvertValue(jg1)
                Dim jg1IntValue As Integer = CInt(jg1)
                If jg1IntValue < 0 Then
                    jg1JB = width / -jg1IntValue
                    RevitVersionClass.GetElemParameter(hjd, "截高1").Set(jg1JB)
                Else
                    jg1JB = jg1IntValue / 304.8
                    RevitVersionClass.GetElemParameter(hjd, "截高1").Set(jg1JB)
                End If
        End Select
        Return True
    End Function


    ''' <summary>
    ''' Builds a vertical line through end 0 or end 1 of the curve, depending on Index, spanning 50
    ''' above and below that point, and intersects it with the wall's first solid. Returns Nothing
    ''' when no solid list is returned or nothing intersects. A single segment is returned as is.
    ''' Several segments are merged into one line from the first segment's start to the last
    ''' segment's end.
    ''' </summary>
    Private Shared Function GetCurveOnWallSideFace(doc As Document, wall As Wall, curve As Curve, Optional Index As Integer = 0) As Curve
        Dim abc As New XYZ(0, 0, 50.0)
        Dim line As Curve
        If Index = 0 Then
            line = GeometryClass.CreateLine(curve.GetEndPoint(0) - abc, curve.GetEndPoint(0) + abc)
        Else
            line = GeometryClass.CreateLine(curve.GetEndPoint(1) - abc, curve.GetEndPoint(1) + abc)
        End If

        Dim solid As Solid = Nothing
        Dim solidList As List(Of Solid) = GeometryClass.GetSolidFromInstance(doc, wall)
        If solidList Is Nothing Then
            Return Nothing
        Else
            solid = solidList(0)
        End If

        Dim line_CurveIntersection As SolidCurveIntersection = solid.IntersectWithCurve(line, Nothing)
        If line_CurveIntersection.SegmentCount = 0 Then
            Return Nothing
        End If
        Dim curveRes As Curve = Nothing
        If line_CurveIntersection.SegmentCount = 1 Then
            curveRes = line_CurveIntersection.ElementAt(0)
        Else
            Dim pt1 As XYZ = line_CurveIntersection.ElementAt(0).GetEndPoint(0)
            Dim pt2 As XYZ = line_CurveIntersection.ElementAt(line_CurveIntersection.SegmentCount - 1).GetEndPoint(1)
            Dim pt4 As XYZ = line_CurveIntersection.ElementAt(0).GetEndPoint(1)
            If TypeOf line Is Line Then
                curveRes = GeometryClass.CreateLine(pt1, pt2)
            ElseIf TypeOf line Is Arc Then
                curveRes = Arc.Create(pt1, pt2, pt4)
            End If
        End If
        Return curveRes
    End Function

    ''' <summary>
    ''' Keeps only the text after the last "/" and puts a minus sign in front. For example, "1/6"
    ''' becomes "-6" and "2/1/3" becomes "-3". Text without "/" is left unchanged. AutoWidth reads
    ''' the negative result as a divisor of the width.
    ''' </summary>
    Private Shared Sub ConvertValue(ByRef value As String)
        Dim Index As Integer = -1
        Index = value.LastIndexOf("/"c)
        If Index = -1 Then
            Return
        End If
        value = value.Substring(Index + 1)
        value = "-" & value
    End Sub

    ''' <summary>
    ''' Returns "hjd" as the name Revit uses for this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "hjd"
    End Function
    ''' <summary>
    ''' These three fields must be set on the handler instance before its event is raised, because
    ''' Execute reads FunStr to choose a branch and relies on hjdForm and HjdTs.
    ''' </summary>
    Public HjdTs As HjdTsClass
    Public hjdForm As HjdDrawForm
    Public FunStr As String = ""
End Class
