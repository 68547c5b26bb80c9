' Sets up the 后浇带 drawing form. Init wires an external event handler, reads the saved type choices
' and size parameters from dataSaveStorage, fills the text boxes and picks the starting combo
' item. Saved values are star-separated strings: GetSelHjdType and SetData read and write the
' five-part hjd_sel value, and GetAllHjdData parses one key per shape into HJDData1 to HJDData8,
' falling back to built-in comma lists. Init relies on GetSelHjdType running before its defaulting
' step, and on GetAllHjdData running before the text boxes are filled. TabControl_Selected
' rebuilds the combo items for each tab, and GetElementForClassName finds element types by a GUID
' chosen per name.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Microsoft.Win32
Imports CADLib
Imports CADLib.CADSvc
Imports CADLib.CADSvc.CADService
Imports DevExpress
Imports DevExpress.Utils
Imports NetExtension
Imports System.Windows.Interop

Partial Public Class HjdDrawForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Entry point for the form, and it must be called before the form is used. The order matters:
    ''' the stored type choices are read first, then the empty ones are defaulted, and the parameter
    ''' data is loaded before any text box reads HJDData fields.
    ''' </summary>
    Public Overloads Sub Init(doc As Document)
        ' The handler is created and wrapped in an ExternalEvent so the form can ask Revit to run
        ' API work through it later. The handler keeps a reference back to this form through
        ' hjdForm.
        m_Handler = New HjdEx()
        m_ExEvent = ExternalEvent.Create(m_Handler)
        m_Handler.hjdForm = Me
        '获取图片路径
        m_ResPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\Resources\"
        Me.doc = doc
        GetSelHjdType()
        ' The text boxes get the type names as stored, before the defaults below are applied, so a
        ' missing choice shows as an empty box.
        TextBox_1.Text = m_ComboBoxSelect_1
        TextBox_2.Text = m_ComboBoxSelect_2
        TextBox_3.Text = m_ComboBoxSelect_3
        TextBox_4.Text = m_ComboBoxSelect_4
        TextBox_5.Text = m_ComboBoxSelect_5

        ' Every slot left empty by GetSelHjdType falls back to 矩形后浇带, which appears in every list
        ' TabControl_Selected builds, so restoring the selection later can always find it.
        If m_ComboBoxSelect_1 = "" Then
            m_ComboBoxSelect_1 = "矩形后浇带"
        End If
        If m_ComboBoxSelect_2 = "" Then
            m_ComboBoxSelect_2 = "矩形后浇带"
        End If
        If m_ComboBoxSelect_3 = "" Then
            m_ComboBoxSelect_3 = "矩形后浇带"
        End If
        If m_ComboBoxSelect_4 = "" Then
            m_ComboBoxSelect_4 = "矩形后浇带"
        End If
        If m_ComboBoxSelect_5 = "" Then
            m_ComboBoxSelect_5 = "矩形后浇带"
        End If
        ' This fills HJDData1 to HJDData8, which the assignments below read. Calling it later
        ' would leave those fields unset.
        GetAllHjdData()
        TextBox_T1_1.Text = HJDData1.zjk.ToString()
        TextBox_T2_1.Text = HJDData2.zjk.ToString()
        TextBox_T2_3.Text = HJDData2.jk1.ToString()
        TextBox_T2_4.Text = HJDData2.jk2.ToString()
        TextBox_T2_5.Text = HJDData2.txg.ToString()
        TextBox_T2_6.Text = HJDData2.pd.ToString()
        TextBox_T3_1.Text = HJDData3.zjk.ToString()
        TextBox_T3_3.Text = HJDData3.jg1.ToString()
        TextBox_T3_4.Text = HJDData3.jk1.ToString()
        TextBox_T4_1.Text = HJDData4.zjk.ToString()
        TextBox_T4_3.Text = HJDData4.jg1.ToString()
        TextBox_T4_4.Text = HJDData4.jk1.ToString()
        TextBox_T4_5.Text = HJDData4.jk2.ToString()
        TextBox_T4_6.Text = HJDData4.jk3.ToString()
        TextBox_T4_7.Text = HJDData4.txg.ToString()
        TextBox_T4_8.Text = HJDData4.pd.ToString()
        TextBox_T5_1.Text = HJDData5.zjk.ToString()
        TextBox_T5_3.Text = HJDData5.jg1.ToString()
        TextBox_T5_4.Text = HJDData5.jg2.ToString()
        TextBox_T5_5.Text = HJDData5.jk1.ToString()
        TextBox_T6_1.Text = HJDData6.zjk.ToString()
        TextBox_T6_3.Text = HJDData6.jg1.ToString()
        TextBox_T6_4.Text = HJDData6.jg2.ToString()
        TextBox_T6_5.Text = HJDData6.jk1.ToString()
        TextBox_T6_6.Text = HJDData6.jk2.ToString()
        TextBox_T6_7.Text = HJDData6.jk3.ToString()
        TextBox_T6_8.Text = HJDData6.txg.ToString()
        TextBox_T6_9.Text = HJDData6.pd.ToString()
        TextBox_T7_1.Text = HJDData7.zjk.ToString()
        TextBox_T7_3.Text = HJDData7.jg1.ToString()
        TextBox_T7_4.Text = HJDData7.jk1.ToString()
        TextBox_T7_5.Text = HJDData7.jk2.ToString()
        TextBox_T7_6.Text = HJDData7.txg.ToString()
        TextBox_T7_7.Text = HJDData7.pd.ToString()
        TextBox_T8_1.Text = HJDData8.zjk.ToString()
        TextBox_T8_3.Text = HJDData8.jg1.ToString()
        TextBox_T8_4.Text = HJDData8.jk1.ToString()
        TextBox_T8_5.Text = HJDData8.jk2.ToString()
        TextBox_T8_6.Text = HJDData8.txg.ToString()
        TextBox_T8_7.Text = HJDData8.pd.ToString()
        ' The flag is set only after all the boxes above are filled.
        m_bInit = True

        ' The three items added here match the list that TabControl_Selected builds for its
        ' three-item tabs.
        TabControl.SelectTab(0)
        ComboBox.Items.Add("矩形后浇带")
        ComboBox.Items.Add("阶梯形后浇带")
        ComboBox.Items.Add("十字形后浇带")
        If m_ComboBoxSelect_1 <> "" Then
            Dim i As Integer = 0
            ' Looks for the position of the stored choice in the list. If the name is not in the
            ' list, the loop ends without a match and SelectedIndex keeps its current value.
            For Each it As String In ComboBox.Items
                If m_ComboBoxSelect_1 = it Then
                    ComboBox.SelectedIndex = i
                    Exit For
                End If
                i += 1
            Next
        Else
            ComboBox.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' For each shape key, a stored value is split on "*" and its parts go into the matching
    ''' HJDData fields in a fixed order. An empty value loads the defaults instead. Each part is
    ''' itself a comma list, and every default has five entries.
    ''' </summary>
    Private Sub GetAllHjdData()
        ' These shared defaults are reused across several shapes.
        Dim zhenjiaokong As String = "1000,1000,1000,1000,1000"
        Dim jiakuan_changkuan As String = "300,300,300,300,300"
        Dim jiakuanpiandi As String = "45,45,45,45,45"
        ' Only the first star-separated part is used here, so any extra parts are ignored.
        Dim hjd_JXHJD As String = dataSaveStorage.GetProperValue("hjd_JXHJD")
        If hjd_JXHJD <> "" Then
            HJDData1.zjk = hjd_JXHJD.Split("*"c)(0)
        Else
            HJDData1.zjk = zhenjiaokong
        End If

        Dim hjd_JXXCHJD As String = dataSaveStorage.GetProperValue("hjd_JXXCHJD")
        If hjd_JXXCHJD <> "" Then
            ' The stored value must have at least five parts, or tmp(4) throws. For example,
            ' "800*250*250*300*45" gives zjk "800", jk1 "250", jk2 "250", txg "300" and pd "45".
            Dim tmp As String() = hjd_JXXCHJD.Split("*"c)
            HJDData2.zjk = tmp(0)
            HJDData2.jk1 = tmp(1)
            HJDData2.jk2 = tmp(2)
            HJDData2.txg = tmp(3)
            HJDData2.pd = tmp(4)
        Else
            HJDData2.zjk = zhenjiaokong
            HJDData2.jk1 = jiakuan_changkuan
            HJDData2.jk2 = jiakuan_changkuan
            HJDData2.txg = jiakuan_changkuan
            HJDData2.pd = jiakuanpiandi
        End If

        Dim hjd_JTXHJD As String = dataSaveStorage.GetProperValue("hjd_JTXHJD")
        If hjd_JTXHJD <> "" Then
            ' The order here is zjk, jg1, jk1. The default block below sets jk1 before jg1, but
            ' only the indexes used here decide the mapping.
            Dim tmp2 As String() = hjd_JTXHJD.Split("*"c)
            HJDData3.zjk = tmp2(0)
            HJDData3.jg1 = tmp2(1)
            HJDData3.jk1 = tmp2(2)
        Else
            HJDData3.zjk = zhenjiaokong
            HJDData3.jk1 = "100,100,100,100,100"
            HJDData3.jg1 = "h/2,h/2,h/2,h/2,h/2"
        End If

        Dim hjd_JTXXCHJD As String = dataSaveStorage.GetProperValue("hjd_JTXXCHJD")
        If hjd_JTXXCHJD <> "" Then
            ' This shape needs seven parts, with tmp(0) to tmp(6) mapped to zjk, jg1, jk1, jk2,
            ' jk3, txg and pd.
            Dim tmp As String() = hjd_JTXXCHJD.Split("*"c)
            HJDData4.zjk = tmp(0)
            HJDData4.jg1 = tmp(1)
            HJDData4.jk1 = tmp(2)
            HJDData4.jk2 = tmp(3)
            HJDData4.jk3 = tmp(4)
            HJDData4.txg = tmp(5)
            HJDData4.pd = tmp(6)
        Else
            HJDData4.zjk = zhenjiaokong
            HJDData4.jg1 = "h/2,h/2,h/2,h/2,h/2"
            HJDData4.jk1 = "100,100,100,100,100"
            HJDData4.jk2 = jiakuan_changkuan
            HJDData4.jk3 = jiakuan_changkuan
            HJDData4.txg = jiakuan_changkuan
            HJDData4.pd = jiakuanpiandi
        End If

        Dim hjd_SZXHJD As String = dataSaveStorage.GetProperValue("hjd_SZXHJD")
        If hjd_SZXHJD <> "" Then
            ' This shape needs four parts: zjk, jg1, jg2 and jk1.
            Dim tmp As String() = hjd_SZXHJD.Split("*"c)
            HJDData5.zjk = tmp(0)
            HJDData5.jg1 = tmp(1)
            HJDData5.jg2 = tmp(2)
            HJDData5.jk1 = tmp(3)
        Else
            HJDData5.zjk = zhenjiaokong
            HJDData5.jg1 = "h/4,h/4,h/4,h/4,h/4"
            HJDData5.jg2 = "h/12,h/12,h/12,h/12,h/12"
            HJDData5.jk1 = jiakuanpiandi
        End If

        Dim hjd_SZXXCHJD As String = dataSaveStorage.GetProperValue("hjd_SZXXCHJD")
        If hjd_SZXXCHJD <> "" Then
            ' This is the largest layout, needing eight parts: zjk, jg1, jg2, jk1, jk2, jk3, txg
            ' and pd.
            Dim tmp As String() = hjd_SZXXCHJD.Split("*"c)
            HJDData6.zjk = tmp(0)
            HJDData6.jg1 = tmp(1)
            HJDData6.jg2 = tmp(2)
            HJDData6.jk1 = tmp(3)
            HJDData6.jk2 = tmp(4)
            HJDData6.jk3 = tmp(5)
            HJDData6.txg = tmp(6)
            HJDData6.pd = tmp(7)
        Else
            HJDData6.zjk = zhenjiaokong
            HJDData6.jg1 = "h/4,h/4,h/4,h/4,h/4"
            HJDData6.jg2 = "h/12,h/12,h/12,h/12,h/12"
            HJDData6.jk1 = "50,50,50,50,50"
            HJDData6.jk2 = jiakuan_changkuan
            HJDData6.jk3 = jiakuan_changkuan
            HJDData6.txg = jiakuan_changkuan
            HJDData6.pd = jiakuanpiandi
        End If

        Dim hjd_XCNJHJD As String = dataSaveStorage.GetProperValue("hjd_XCNJHJD")
        If hjd_XCNJHJD <> "" Then
            ' This key and hjd_XCWJHJD below share the same six-part layout and the same defaults,
            ' but they fill separate objects, HJDData7 and HJDData8.
            Dim tmp As String() = hjd_XCNJHJD.Split("*"c)
            HJDData7.zjk = tmp(0)
            HJDData7.jg1 = tmp(1)
            HJDData7.jk1 = tmp(2)
            HJDData7.jk2 = tmp(3)
            HJDData7.txg = tmp(4)
            HJDData7.pd = tmp(5)
        Else
            HJDData7.zjk = zhenjiaokong
            HJDData7.jg1 = "h/2,h/2,h/2,h/2,h/2"
            HJDData7.jk1 = "50,50,50,50,50"
            HJDData7.jk2 = jiakuan_changkuan
            HJDData7.txg = "400,400,400,400,400"
            HJDData7.pd = jiakuanpiandi
        End If

        Dim hjd_XCWJHJD As String = dataSaveStorage.GetProperValue("hjd_XCWJHJD")
        If hjd_XCWJHJD <> "" Then
            Dim tmp As String() = hjd_XCWJHJD.Split("*"c)
            HJDData8.zjk = tmp(0)
            HJDData8.jg1 = tmp(1)
            HJDData8.jk1 = tmp(2)
            HJDData8.jk2 = tmp(3)
            HJDData8.txg = tmp(4)
            HJDData8.pd = tmp(5)
        Else
            HJDData8.zjk = zhenjiaokong
            HJDData8.jg1 = "h/2,h/2,h/2,h/2,h/2"
            HJDData8.jk1 = "50,50,50,50,50"
            HJDData8.jk2 = jiakuan_changkuan
            HJDData8.txg = "400,400,400,400,400"
            HJDData8.pd = jiakuanpiandi
        End If


    End Sub
    ''' <summary>
    ''' Reads hjd_sel as five star-separated parts, in the order Jclhjd, Qhjd, Lhjd, Fbhjd, Dbhjd.
    ''' This is the same order SetData writes. Any five-part value, such as "a*b*c*d*e", maps part
    ''' by part. A value with fewer than five parts makes the Split index throw.
    ''' </summary>
    Private Sub GetSelHjdType()
        Dim str As String = dataSaveStorage.GetProperValue("hjd_sel")
        ' A Nothing or empty value gives a fresh HJDLXDataclass instead of being split.
        If str IsNot Nothing AndAlso str <> "" Then
            Dim ff As New HJDLXDataclass
            ff.Jclhjd = str.Split("*"c)(0)
            ff.Qhjd = str.Split("*"c)(1)
            ff.Lhjd = str.Split("*"c)(2)
            ff.Fbhjd = str.Split("*"c)(3)
            ff.Dbhjd = str.Split("*"c)(4)
            HJDLXData = ff
        Else
            HJDLXData = New HJDLXDataclass
        End If
        ' When Getisnull reports True, all five combo selections are cleared. Init then replaces
        ' each empty one with 矩形后浇带.
        If HJDLXData.Getisnull() = False Then
            m_ComboBoxSelect_1 = GetHJDLX(HJDLXData.Jclhjd)
            m_ComboBoxSelect_2 = GetHJDLX(HJDLXData.Qhjd)
            m_ComboBoxSelect_3 = GetHJDLX(HJDLXData.Lhjd)
            m_ComboBoxSelect_4 = GetHJDLX(HJDLXData.Fbhjd)
            m_ComboBoxSelect_5 = GetHJDLX(HJDLXData.Dbhjd)
        Else
            m_ComboBoxSelect_1 = ""
            m_ComboBoxSelect_2 = ""
            m_ComboBoxSelect_3 = ""
            m_ComboBoxSelect_4 = ""
            m_ComboBoxSelect_5 = ""
        End If

    End Sub
    ''' <summary>
    ''' Writes the five HJDLXData fields back as one star-joined string, in the order GetSelHjdType
    ''' reads them. The write runs inside a Revit transaction, which Revit requires for changes to a
    ''' document.
    ''' </summary>
    Private Sub SetData()
        Dim t As New Transaction(doc, "hjd_sel")
        t.Start()
        Dim sstr As String = HJDLXData.Jclhjd & "*" & HJDLXData.Qhjd & "*" & HJDLXData.Lhjd & "*" & HJDLXData.Fbhjd & "*" & HJDLXData.Dbhjd
        dataSaveStorage.SetPropertyValue("hjd_sel", sstr)
        t.Commit()
    End Sub
    ''' <summary>
    ''' Maps a type name to a fixed schema GUID and collects the element types in doc that pass the
    ''' storage filter built from that GUID. Names not listed, such as 内角下沉后浇带, return an empty list
    ''' without querying the document.
    ''' </summary>
    Private Shared Function GetElementForClassName(ByVal doc As Document, ByVal ClassName As String) As IList(Of Element)
        Dim classGuid As New System.Guid
        Select Case ClassName
            Case "后浇带类型选择"
                classGuid = New System.Guid("720080CB-DA19-40DC-9001-E53F280AA1F0")
            Case "矩形后浇带"
                classGuid = New System.Guid("720080CB-DA19-40DC-9002-E53F280AA1F0")
            Case "矩形下沉后浇带"
                classGuid = New System.Guid("720080CB-DA19-40DC-9003-E53F280AA1F0")
            Case "阶梯形后浇带"
                classGuid = New System.Guid("720080CB-DA19-40DC-9004-E53F280AA1F0")
            Case "阶梯下沉后浇带"
                classGuid = New System.Guid("720080CB-DA19-40DC-9005-E53F280AA1F0")
            Case "十字形后浇带"
                classGuid = New System.Guid("720080CB-DA19-40DC-9006-E53F280AA1F0")
            Case "十字形下沉后浇带"
                classGuid = New System.Guid("720080CB-DA19-40DC-9007-E53F280AA1F0")
            Case Else
                Return New List(Of Element)
        End Select

        ' The collector below applies this filter on top of OfClass(ElementType). As a result,
        ' only types are returned, never placed instances.
        Dim pFilter As ElementQuickFilter = RevitLibIxreVik.RevitVersionClass.NewExtensibleStorageFilter(classGuid)

        '从项目中过滤出特定的元素:
        Dim beams As IList(Of Element) = (
            New FilteredElementCollector(doc) _
            ).OfClass(GetType(ElementType)) _
            .WherePasses(pFilter) _
            .ToElements()
        Return beams
    End Function
#Region "按钮选择类型事件"
    ''' <summary>
    ''' Clears and rebuilds the combo list each time a tab is selected, matching on the tab's
    ''' caption text. It records the tab position in m_TabIndex and restores that tab's stored
    ''' choice. Tabs for walls and rafts get the six-item list, and the others get the three-item
    ''' list. A caption not listed leaves the combo empty and m_TabIndex unchanged.
    ''' </summary>
    Private Sub TabControl_Selected(sender As Object, e As TabControlEventArgs) Handles TabControl.Selected
        ComboBox.Items.Clear()
        Select Case TabControl.SelectedTab.Text
            Case "梁后浇带"
                m_TabIndex = 0
                ComboBox.Items.Add("矩形后浇带")
                ComboBox.Items.Add("阶梯形后浇带")
                ComboBox.Items.Add("十字形后浇带")
                ' The selection is matched by string, so the stored name must equal an item text
                ' exactly.
                ComboBox.SelectedItem = m_ComboBoxSelect_1
            Case "顶板后浇带"
                m_TabIndex = 1
                ComboBox.Items.Add("矩形后浇带")
                ComboBox.Items.Add("阶梯形后浇带")
                ComboBox.Items.Add("十字形后浇带")
                ComboBox.SelectedItem = m_ComboBoxSelect_2
            Case "墙后浇带"
                m_TabIndex = 2
                ComboBox.Items.Add("矩形后浇带")
                ComboBox.Items.Add("矩形下沉后浇带")
                ComboBox.Items.Add("阶梯下沉后浇带")
                ComboBox.Items.Add("十字形下沉后浇带")
                ComboBox.Items.Add("内角下沉后浇带")
                ComboBox.Items.Add("外角下沉后浇带")
                ComboBox.SelectedItem = m_ComboBoxSelect_3
            Case "筏板后浇带"
                m_TabIndex = 3
                ComboBox.Items.Add("矩形后浇带")
                ComboBox.Items.Add("矩形下沉后浇带")
                ComboBox.Items.Add("阶梯下沉后浇带")
                ComboBox.Items.Add("十字形下沉后浇带")
                ComboBox.Items.Add("内角下沉后浇带")
                ComboBox.Items.Add("外角下沉后浇带")
                ComboBox.SelectedItem = m_ComboBoxSelect_4
            Case "基础梁后浇带"
                m_TabIndex = 4
                ComboBox.Items.Add("矩形后浇带")
                ComboBox.Items.Add("阶梯形后浇带")
                ComboBox.Items.Add("十字形后浇带")
                ComboBox.SelectedItem = m_ComboBoxSelect_5
            Case Else
        End Select
    End Sub
#End Region

End Class
