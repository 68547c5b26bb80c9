' Handles a Revit external event that places earthwork (TF) or foundation-pit excavation (JKKW)
' for a form that first sets TfForm and m_funName and then raises the event. Execute refreshes the
' document and application references and dispatches on m_funName. Both creation paths gather
' elements in one of two ways: the user picks them while the form is minimized, or they are
' matched by the tree node names checked on the form. Each element then goes to
' BaseDraw.NewTfForElem, and any CheckResult failures are shown in a modeless MisplacementForm
' owned by Revit's main window. Manual JKKW drawing instead checks and stores form input through
' GetJkkwData and then hands the form to BaseDraw for line drawing.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports System.Windows.Forms


Public Class AutoTF
    Implements Autodesk.Revit.UI.IExternalEventHandler
    Public TfForm As BaseTFForm
    Public m_activeDoc As Document
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public m_uiapp As UIApplication
    ''' <summary>
    ''' Must be set before the event is raised; any value other than "TF" or "JKKW" makes Execute
    ''' only refresh the stored references.
    ''' </summary>
    Public m_funName As String = ""
    ''' <summary>
    ''' Runs in Revit's API context when the event fires, so the active document is read again on
    ''' every call rather than kept from an earlier one.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        m_activeDoc = app.ActiveUIDocument.Document    '获取活动文档
        m_app = app.Application
        m_uiapp = app
        Select Case m_funName
            Case "TF"
                CreateTf()
            Case "JKKW"
                CreateJKKW()
        End Select

    End Sub

    Public Sub CreateTf()
        Dim tempList As New List(Of ComponentFunctionLib.CheckResult)
        Dim elist As List(Of Element)
        ' The form is minimized so the user can pick in the Revit view; pick-time problems are
        ' added to tempList.
        If TfForm.m_bPickObject Then
            TfForm.WindowState = FormWindowState.Minimized
            elist = BaseDraw.GetPickBases2(m_uiapp, m_activeDoc, TfForm.m_selectNodeNames, "土方", tempList)
            TfForm.WindowState = FormWindowState.Normal
        Else
            elist = BaseDraw.GetBases2(m_activeDoc, TfForm.m_selectNodeNames, "")

        End If

        ' With nothing to process, only pick-time failures are reported before returning.
        If elist Is Nothing OrElse elist.Count = 0 Then
            If tempList.Count <> 0 Then
                Dim errorForm = New ComponentFunctionLib.MisplacementForm()
                errorForm.InitTreeView(m_uiapp.ActiveUIDocument, tempList)
                ' The current process's main window is Revit's frame, used as owner so the
                ' modeless report stays above it.
                Dim hwnd As IntPtr = Process.GetCurrentProcess().MainWindowHandle
                errorForm.Show(Control.FromHandle(hwnd))
            End If
            Return
        End If
        For Each elem In elist
            Dim temp As New ComponentFunctionLib.CheckResult
            ' False selects earthwork mode here, where CreateJKKW passes True; an empty FailReason
            ' means the element succeeded.
            BaseDraw.NewTfForElem(m_activeDoc, m_app, TfForm, elem, False, temp)
            If temp.FailReason <> "" Then
                temp.FunctionName = "布置土方"
                tempList.Add(temp)
            End If
        Next

        If tempList.Count <> 0 Then
            Dim errorForm = New ComponentFunctionLib.MisplacementForm()
            errorForm.InitTreeView(m_uiapp.ActiveUIDocument, tempList)
            Dim hwnd As IntPtr = Process.GetCurrentProcess().MainWindowHandle
            errorForm.Show(Control.FromHandle(hwnd))
        End If
    End Sub


    Public Sub CreateJKKW()
        Dim tempList As New List(Of ComponentFunctionLib.CheckResult)
        If TfForm.m_bDraw Then
            '手动绘制检查当前视图是否为楼层平面视图
            If Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) = False Then
                Return
            End If
            ' GetJkkwData returns False after showing its own message, so no drawing starts on
            ' invalid input.
            If GetJkkwData() = True Then
                BaseDraw.TfForm = TfForm
                TfForm.WindowState = FormWindowState.Minimized
                BaseDraw.NewLines(False)
            End If

        Else
            Dim elist As List(Of Element)
            If TfForm.m_bPickObject Then
                TfForm.WindowState = FormWindowState.Minimized
                elist = BaseDraw.GetPickBasesJK(m_uiapp, m_activeDoc, TfForm.m_selectNodeNames, "基坑开挖", tempList)
                TfForm.WindowState = FormWindowState.Normal
            Else
                elist = BaseDraw.GetBases2(m_activeDoc, TfForm.m_selectNodeNames, "")

            End If

            If elist Is Nothing OrElse elist.Count = 0 Then
                If tempList.Count <> 0 Then
                    Dim errorForm = New ComponentFunctionLib.MisplacementForm()
                    errorForm.InitTreeView(m_uiapp.ActiveUIDocument, tempList)
                    Dim hwnd As IntPtr = Process.GetCurrentProcess().MainWindowHandle
                    errorForm.Show(Control.FromHandle(hwnd))
                End If
                Return
            End If


            For Each elem In elist
                Dim temp As New ComponentFunctionLib.CheckResult
                BaseDraw.NewTfForElem(m_activeDoc, m_app, TfForm, elem, True, temp)
                If temp.FailReason <> "" Then
                    temp.FunctionName = "布置基坑开挖"
                    tempList.Add(temp)
                End If
            Next
        End If


        ' In the manual-draw branch tempList stays empty, so this report only appears for the pick
        ' or node-name paths.
        If tempList.Count <> 0 Then
            Dim errorForm = New ComponentFunctionLib.MisplacementForm()
            errorForm.InitTreeView(m_uiapp.ActiveUIDocument, tempList)
            Dim hwnd As IntPtr = Process.GetCurrentProcess().MainWindowHandle
            errorForm.Show(Control.FromHandle(hwnd))
        End If
    End Sub

    ''' <summary>
    ''' Reads the form's combo boxes into instance and shared form fields, in metres or millimetres
    ''' as noted. ComboBox5, ComboBox4 and ComboBox3 must hold numbers, because CInt and CDbl throw
    ''' on other text.
    ''' </summary>
    Public Function GetJkkwData() As Boolean

        ' The excavation face is entered in metres and stored in mm, so -0.5 becomes -500.
        TfForm.m_DPBG = CInt(CDbl(TfForm.ComboBox5.Text) * 1000)
        BaseTFForm.m_GZMK = CInt(TfForm.ComboBox4.Text)

        Dim tf_BG As Double
        ' The special text means no offset, so the bottom sits at the level elevation. A numeric
        ' entry is an offset in mm, so -1500 becomes -1.5 m.
        If TfForm.ComboBox8.Text = "随楼层底标高" Then
            tf_BG = 0
        ElseIf IsNumeric(TfForm.ComboBox8.Text) Then
            tf_BG = CDbl(TfForm.ComboBox8.Text) / 1000
        Else
            MsgBox("手动绘制时开挖底标高需低于开挖面标高，即开挖面标高为-0.5m，开挖底标高必须小于-0.5m，请正确定义开挖底标高和开挖面标高后重新点击手动绘制功能。", , "提示")
            Return False
        End If
        ' Elevation is in feet: *304.8 gives mm and /1000 gives metres. At level 0 with offset
        ' -1500, the bottom is -1.5 m, which is below a -0.5 m face. An equal bottom and face
        ' is rejected.
        If (m_activeDoc.ActiveView.GenLevel.Elevation * 304.8) / 1000 + tf_BG >= CDbl(TfForm.ComboBox5.Text) Then
            MsgBox("手动绘制时开挖底标高需低于开挖面标高，即开挖面标高为-0.5m，开挖底标高必须小于-0.5m，请正确定义开挖底标高和开挖面标高后重新点击手动绘制功能。", , "提示")
            Return False
        End If


        ' Stored as a metre string; level 0 with offset -1500 gives "-1.5".
        TfForm.m_DBG = ((m_activeDoc.ActiveView.GenLevel.Elevation * 304.8) / 1000 + tf_BG).ToString

        ' m_bJKKW chooses which of the two shared width slots receives the value, so the other
        ' mode's width is kept.
        If BaseTFForm.m_bJKKW Then
            BaseTFForm.m_GZMK_2 = BaseTFForm.m_GZMK
        Else
            BaseTFForm.m_GZMK_1 = BaseTFForm.m_GZMK
        End If

        TfForm.m_QDSD = TfForm.ComboBox6.Text
        BaseTFForm.m_TRLB = TfForm.ComboBox1.Text
        ' The returned text is comma-separated, and indices 2 and 3 are read below, so it needs at
        ' least four fields.
        Dim strValue As String = SqlDbOperating.DBOperationClass.GetPrj_Information(BaseTFForm.m_TRLB)
        Dim strList() As String = strValue.Split(","c)

        BaseTFForm.m_FPXS = TfForm.ComboBox2.Text
        TfForm.m_QPGD = CInt(TfForm.ComboBox3.Text)
        ' Slope height in mm converted to metres, so 500 becomes 0.5.
        Dim m_drect As Double = TfForm.m_QPGD / 1000
        strValue = m_drect & "," & BaseTFForm.m_FPXS & "," & strList(2) & "," & strList(3)
        TfForm.GetSelectNode()
        ' Depth in mm is face minus bottom: -0.5 - (-1.5) = 1.0 m, giving 1000.
        BaseTFForm.m_JKKW_H = CInt((CDbl(TfForm.ComboBox5.Text) - CDbl(TfForm.m_DBG)) * 1000)
        Return True
    End Function

    ''' <summary>
    ''' The name Revit reports for this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "tf"
    End Function
End Class
