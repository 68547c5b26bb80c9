' Collects hole-opening settings for pipes, conduits, ducts and cable trays in a Revit form, then
' lets the user pick those elements and cuts openings in the hosts they cross. The constructor
' registers the form with ExecuteEventOpenHole. The button hides the form and raises the external
' event, and OperationElement does the work once Revit services that event. OperationElement reads
' every size box as millimetres, converts it to Revit's internal feet, and passes each picked
' element's unbound centre line and sizes to OpenHoleClass.OpenFun inside one transaction.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection

Public Class OpenFrm
    Public isClose As Boolean = False 'true窗口关闭 false窗口出现
    Dim doc As Document
    Dim uiDocument As Autodesk.Revit.UI.UIDocument
    Dim uiApp As Autodesk.Revit.UI.UIApplication

    ''' <summary>
    ''' Must be assigned by whoever creates the form before button1 is clicked, because the click
    ''' calls Raise on it directly.
    ''' </summary>
    Public _exEvent As Autodesk.Revit.UI.ExternalEvent = Nothing

    ''' <summary>
    ''' Caches the active UI document and its Document, so the form works on the model that was
    ''' active when it was built. It sets IsStop to True, overriding the field's False initializer,
    ''' which runs before this body.
    ''' </summary>
    Public Sub New(ByVal revit As Autodesk.Revit.UI.UIApplication)
        InitializeComponent()
        uiApp = revit
        uiDocument = revit.ActiveUIDocument
        doc = uiDocument.Document
        ExecuteEventOpenHole.CurrentFrm = Me
        IsStop = True
    End Sub
    ''' <summary>
    ''' True from construction until the button is clicked, then set to False right after the event
    ''' is raised.
    ''' </summary>
    Public IsStop As Boolean = False
    ''' <summary>
    ''' Hides rather than closes, so the form and its control values survive until OperationElement
    ''' reads them. Raise only queues the request with Revit, so IsStop becomes False before the
    ''' event handler runs.
    ''' </summary>
    Private Sub button1_Click(sender As Object, e As EventArgs) Handles button1.Click
        Me.Hide()
        _exEvent.Raise()
        IsStop = False
    End Sub

    ''' <summary>
    ''' Starts with duct, pipe and wall ticked; the duct and pipe ticks drive their group boxes
    ''' through the CheckedChanged handlers below.
    ''' </summary>
    Private Sub OpenFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        chkFG.Checked = True
        chkGD.Checked = True
        chkWall.Checked = True
    End Sub

    ''' <summary>
    ''' A True argument makes the call do nothing and leaves the form open. Otherwise the pick is
    ''' limited to the ticked categories. A cancelled or failed pick is swallowed by the empty
    ''' Catch, leaves referenceList Nothing, and just closes the form.
    ''' </summary>
    Public Sub OperationElement(b As Boolean)
        If b Then Exit Sub
        Dim uiSelection As Selection = uiDocument.Selection

        Dim referenceList As IList(Of Reference) = Nothing


        Dim selFilter As OpenPipeSelectionFilter
        Try
            selFilter = New OpenPipeSelectionFilter()
            If chkGD.Checked = True Then
                selFilter.TypeList.Add(GetType(Plumbing.Pipe))
            End If
            If chkXG.Checked = True Then
                selFilter.TypeList.Add(GetType(Electrical.Conduit))
            End If

            If chkFG.Checked = True Then
                selFilter.TypeList.Add(GetType(Mechanical.Duct))
            End If

            If chkQJ.Checked = True Then
                selFilter.TypeList.Add(GetType(Electrical.CableTray))
            End If
            referenceList = Nothing
            referenceList = uiSelection.PickObjects(ObjectType.Element, selFilter, "请框要连接的管")
        Catch


        End Try
        If referenceList Is Nothing Then
            Me.Close()
            Exit Sub
        End If
        Dim holeOpener As New OpenHoleClass

        ' All openings for all picked elements go in one transaction. An exception on any element
        ' rolls back every opening made so far, shows its message, and still closes the form.
        Using trans As Transaction = New Transaction(doc, "开洞")

            Try
                '屏蔽警告窗口
                PeltaTia.RevitCommonClass.ProhibitShowErrorOrWarning(trans, doc, False)
                trans.Start()
                For Each re As Reference In referenceList
                    Dim elem As Element
                    elem = doc.GetElement(re)

                    Dim hostElementList As IList(Of Element)
                    ' Host search follows the wall, bridge and board ticks. When it finds no
                    ' hosts, the branch below still parses sizes but never calls OpenFun.
                    hostElementList = holeOpener.FindElemList(doc, elem, chkWall.Checked, chkBridge.Checked, chkBoard.Checked)

                    Dim elemCurve As Curve
                    elemCurve = PeltaTia.PipeElemCommonClass.GetLineModel(elem)
                    ' Unbounding the centre line lets it meet a host regardless of where the
                    ' element's own segment stops.
                    elemCurve.MakeUnbound()
                    Dim isDeep As Boolean = True
                    Dim isTG As Boolean = False   '是否添加套管 默认不添加
                    Dim OutRadius As Double = 0    '内部半径
                    Dim Oldradius As Double = 0   '外部半径        ''内 外半径 如果包含桥架 风管传入尺寸包围盒 即外加保护层
                    Dim Ow As Double = 0   '套管与洞口距离
                    Dim width As Double = 0     '宽 桥架与风管的尺寸大小
                    Dim height As Double = 0    '高  桥架与风管的尺寸大小
                    Dim LenghtoutBy As Double = 0  '套管向外拉伸长度

                    ' Text sizes are millimetres divided by 304.8 to give feet, and a box that
                    ' fails to parse gives 0. For example, a 100 mm pipe gives OutRadius 0.164 ft,
                    ' and a 50 mm clearance adds 0.164 ft to both radii, giving 0.328 ft.
                    If TypeOf elem Is Plumbing.Pipe Then
                        isTG = Me.chkGDTG.Checked
                        Dim result As Double
                        Double.TryParse(Me.txtGDTGLenght.Text, result)
                        LenghtoutBy = result / 304.8


                        isDeep = False
                        Double.TryParse(Me.txtGDTGInterval.Text, result)
                        Ow = result / 304.8
                        ' Pipes pass equal radii, isDeep False and zero width and height. Both
                        ' radio options add their box's value to both radii; they differ only in
                        ' which box is read.
                        OutRadius = elem.Parameter(BuiltInParameter.RBS_PIPE_DIAMETER_PARAM).AsDouble / 2
                        Oldradius = OutRadius

                        ''预留的保护层数量
                        If radBtnGDInterval.Checked = True Then
                            Double.TryParse(Me.txtGDInterval.Text, result)
                            Oldradius = Oldradius + (result / 304.8)
                            OutRadius = OutRadius + (result / 304.8)  '加上额外保护层厚度
                        Else
                            Double.TryParse(Me.txtGDDiameter.Text, result)
                            Oldradius = Oldradius + (result / 304.8)
                            OutRadius = OutRadius + (result / 304.8)  '加上额外保护层厚度
                        End If
                        If hostElementList.Count > 0 Then
                            holeOpener.OpenFun(doc, hostElementList, elemCurve, OutRadius, Oldradius, isDeep, 0, 0, Ow, isTG, LenghtoutBy, "Pipe")
                        End If
                    ElseIf TypeOf elem Is Electrical.Conduit Then
                        isTG = Me.chkXGTG.Checked
                        isDeep = False

                        Dim result As Double
                        Double.TryParse(Me.txtXGTGLenght.Text, result)
                        LenghtoutBy = result / 304.8
                        Double.TryParse(Me.txtXGTGInterval.Text, result)
                        Ow = result / 304.8
                        ' Same arithmetic as the pipe branch, using the conduit boxes and the
                        ' conduit diameter, tagged "Conduit".
                        OutRadius = elem.Parameter(BuiltInParameter.RBS_CONDUIT_DIAMETER_PARAM).AsDouble() / 2
                        Oldradius = OutRadius
                        If radBtnXGInterval.Checked = True Then
                            Double.TryParse(Me.txtXGInterval.Text, result)
                            Oldradius = Oldradius + (result / 304.8)
                            OutRadius = OutRadius + (result / 304.8)  '加上额外保护层厚度     
                        Else
                            Double.TryParse(Me.txtXGDiameter.Text, result)
                            Oldradius = Oldradius + (result / 304.8)
                            OutRadius = OutRadius + (result / 304.8)
                        End If
                        If hostElementList.Count > 0 Then
                            holeOpener.OpenFun(doc, hostElementList, elemCurve, OutRadius, Oldradius, isDeep, 0, 0, Ow, isTG, LenghtoutBy, "Conduit")
                        End If
                    ElseIf TypeOf elem Is Mechanical.Duct Then
                        isTG = Me.chkFGTG.Checked

                        Dim result As Double
                        Double.TryParse(Me.txtFGTGInterval.Text, result)
                        Ow = result / 304.8
                        Double.TryParse(Me.txtFGTGLenght.Text, result)
                        LenghtoutBy = result / 304.8
                        ' Only a duct reported as round is passed as a circle with isDeep False.
                        ' Any other shape keeps isDeep True, with Oldradius half the height and
                        ' OutRadius half the width; for example, 400 by 200 mm gives OutRadius
                        ' 0.656 ft and Oldradius 0.328 ft.
                        Dim s As String = PeltaTia.PipeElemCommonClass.DuctIsRectangularOrCircularOrOval(elem, doc)
                        If s = "圆形" Then
                            OutRadius = elem.Parameter(BuiltInParameter.RBS_CURVE_DIAMETER_PARAM).AsDouble / 2
                            Oldradius = OutRadius
                            isDeep = False
                        Else

                            Oldradius = elem.Parameter(BuiltInParameter.RBS_CURVE_HEIGHT_PARAM).AsDouble / 2
                            OutRadius = elem.Parameter(BuiltInParameter.RBS_CURVE_WIDTH_PARAM).AsDouble / 2
                        End If

                        ' Duct clearance goes into width and height, not the radii. The interval
                        ' option uses one value for both, while the other option reads height and
                        ' width separately.
                        If radBtnFGInterval.Checked = True Then
                            Double.TryParse(Me.txtFGInterval.Text, result)
                            height = result / 304.8
                            width = result / 304.8
                        Else
                            Double.TryParse(Me.txtFGHigh.Text, result)
                            height = result / 304.8
                            Double.TryParse(Me.txtFGWidth.Text, result)
                            width = result / 304.8
                        End If

                        If hostElementList.Count > 0 Then
                            holeOpener.OpenFun(doc, hostElementList, elemCurve, OutRadius, Oldradius, isDeep, width, height, Ow, isTG, LenghtoutBy, "")
                        End If
                    ElseIf TypeOf elem Is Electrical.CableTray Then
                        isTG = Me.chkQJTG.Checked

                        Dim result As Double
                        Double.TryParse(Me.txtQJTGLenght.Text, result)
                        LenghtoutBy = result / 304.8
                        ' Cable trays keep isDeep True and put half the height in OutRadius and
                        ' half the width in Oldradius.
                        OutRadius = elem.Parameter(BuiltInParameter.RBS_CABLETRAY_HEIGHT_PARAM).AsDouble / 2
                        Oldradius = elem.Parameter(BuiltInParameter.RBS_CABLETRAY_WIDTH_PARAM).AsDouble / 2
                        If radBtnQJInterval.Checked = True Then
                            Double.TryParse(Me.txtQJInterval.Text, result)
                            height = result / 304.8
                            width = result / 304.8
                        Else
                            Double.TryParse(Me.txtQJHigh.Text, result)
                            height = result / 304.8
                            Double.TryParse(Me.txtQJWidth.Text, result)
                            width = result / 304.8
                        End If
                        ' The sleeve gap is read after the clearance here. Elements of none of the
                        ' four types fall through every branch and get no opening.
                        Double.TryParse(Me.txtQJTGInterval.Text, result)
                        Ow = result / 304.8
                        If hostElementList.Count > 0 Then
                            holeOpener.OpenFun(doc, hostElementList, elemCurve, OutRadius, Oldradius, isDeep, width, height, Ow, isTG, LenghtoutBy, "")
                        End If
                    End If
                Next
                trans.Commit()
            Catch ec As Exception
                trans.RollBack()
                Autodesk.Revit.UI.TaskDialog.Show("开洞", ec.Message)

            End Try

        End Using
        Me.Close()
    End Sub
    Private Sub MergeBranchPipe()

    End Sub
    Private Sub txt_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtXGTGLenght.KeyPress, txtXGTGInterval.KeyPress, txtXGInterval.KeyPress, txtXGDiameter.KeyPress, txtQJWidth.KeyPress, txtQJTGLenght.KeyPress, txtQJTGInterval.KeyPress, txtQJInterval.KeyPress, txtQJHigh.KeyPress, txtGDTGLenght.KeyPress, txtGDTGInterval.KeyPress, txtGDInterval.KeyPress, txtGDDiameter.KeyPress, txtFGWidth.KeyPress, txtFGTGLenght.KeyPress, txtFGTGInterval.KeyPress, txtFGInterval.KeyPress, txtFGHigh.KeyPress

        ' Only digits and backspace are let through, so a decimal point or minus sign cannot be
        ' typed into these boxes.
        If Char.IsNumber(e.KeyChar) = False AndAlso e.KeyChar <> vbBack Then
            e.Handled = True
        End If
    End Sub

    Private Sub txt_Leave(sender As Object, e As EventArgs) Handles txtXGTGLenght.Leave, txtXGTGInterval.Leave, txtXGInterval.Leave, txtXGDiameter.Leave, txtQJWidth.Leave, txtQJTGLenght.Leave, txtQJTGInterval.Leave, txtQJInterval.Leave, txtQJHigh.Leave, txtGDTGLenght.Leave, txtGDTGInterval.Leave, txtGDInterval.Leave, txtGDDiameter.Leave, txtFGWidth.Leave, txtFGTGLenght.Leave, txtFGTGInterval.Leave, txtFGInterval.Leave, txtFGHigh.Leave
        Dim txtTemp As TextBox
        ' Every control wired to this handler is a TextBox. A blank box is reset to 0 so it still
        ' holds a number when read later.
        txtTemp = TryCast(sender, TextBox)
        If String.IsNullOrEmpty(txtTemp.Text.Trim) Then
            txtTemp.Text = "0"
        End If
    End Sub

    ''' <summary>
    ''' Each category tick enables or disables its own settings group, while OperationElement reads
    ''' the same ticks for the pick filter.
    ''' </summary>
    Private Sub chkGD_CheckedChanged(sender As Object, e As EventArgs) Handles chkGD.CheckedChanged
        gruBoxGD.Enabled = Me.chkGD.Checked
    End Sub

    Private Sub chkFG_CheckedChanged(sender As Object, e As EventArgs) Handles chkFG.CheckedChanged
        gruBoxFG.Enabled = Me.chkFG.Checked
    End Sub

    Private Sub chkQJ_CheckedChanged(sender As Object, e As EventArgs) Handles chkQJ.CheckedChanged
        gruBoxQJ.Enabled = Me.chkQJ.Checked
    End Sub

    Private Sub chkXG_CheckedChanged(sender As Object, e As EventArgs) Handles chkXG.CheckedChanged
        gruBoxXG.Enabled = Me.chkXG.Checked
    End Sub
End Class
