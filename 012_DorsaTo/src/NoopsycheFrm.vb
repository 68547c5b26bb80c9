Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

''' <summary>
''' 智能避让: the user frames runs; every run that crosses another of them where the avoidance rules allow
''' (PipeAvoid.IsConditionPipe) is bent around it, its detour starting the safety distance before the crossing and
''' ending the same distance after it. ZNConnect calls OperationElement again and again until the window is closed.
''' </summary>
Public Class NoopsycheFrm
    Dim doc As Document
    Dim uiDoc As UIDocument
    Public IsStop As Boolean = True

    Public Sub New()
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    Public Sub New(ByVal uiApp As UIApplication)
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        uiDoc = uiApp.ActiveUIDocument
        doc = uiDoc.Document
    End Sub

    Public Sub OperationElement()
        Dim picked As IList(Of Reference) = Nothing
        Try
            picked = uiDoc.Selection.PickObjects(ObjectType.Element, "请框选要避让的管线")
        Catch ex As Exception
            Return
        End Try
        Dim runs As New List(Of Element)
        For Each r As Reference In picked
            Dim e = doc.GetElement(r.ElementId)
            If TypeOf e Is MEPCurve Then runs.Add(e)
        Next
        If runs.Count < 2 Then Return

        Dim distance As Integer = Integer.Parse(txtExcursionDistance.Text)
        Dim safeDistance As Integer = Integer.Parse(txtSafeDistance.Text)
        Dim angle As Double = Integer.Parse(cmbAngle.Text) / 180 * Math.PI
        Dim direction = RaldaZa.AzRevitBase.Tools.AvoidDirectionEnum.Up
        If radioBtnDown.Checked Then
            direction = RaldaZa.AzRevitBase.Tools.AvoidDirectionEnum.Down
        ElseIf radioBtnLeft.Checked Then
            direction = RaldaZa.AzRevitBase.Tools.AvoidDirectionEnum.Left
        ElseIf radioBtnRight.Checked Then
            direction = RaldaZa.AzRevitBase.Tools.AvoidDirectionEnum.Right
        End If

        Using ts As New Transaction(doc, "智能避让")
            ts.Start()
            Dim pa As New RaldaZa.AzRevitBase.Tools.PipeAvoid(doc)
            Dim avoided As Integer = 0
            ' A run that has given way once is not bent again in this pass.
            Dim moved As New HashSet(Of Integer)
            For Each pair In pa.GetInterElementList(doc, runs)
                If moved.Contains(pair.Elem1.Id.IntegerValue) OrElse Not pair.Elem1.IsValidObject OrElse Not pair.Elem2.IsValidObject Then Continue For
                If Not pa.IsConditionPipe(pair.Elem1, pair.Elem2) Then Continue For
                Dim sPt As XYZ = Nothing
                Dim ePt As XYZ = Nothing
                If Not pa.InterElementLeveDistancePioint(pair.Elem1, pair.Elem2, safeDistance, sPt, ePt) Then Continue For
                If pa.DoubleAvoidPipe(CType(pair.Elem1, MEPCurve), sPt, ePt, distance, angle, direction).Count > 0 Then
                    moved.Add(pair.Elem1.Id.IntegerValue)
                    avoided += 1
                End If
            Next
            If avoided > 0 Then
                ts.Commit()
            Else
                ts.RollBack()
            End If
        End Using
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub NoopsycheFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        IsStop = True
        AnalogButton.AnalogButton.SetOk()
    End Sub

    Private Sub txtDistance_Leave(sender As Object, e As EventArgs) Handles txtExcursionDistance.Leave, txtSafeDistance.Leave
        Dim txt As System.Windows.Forms.TextBox = TryCast(sender, System.Windows.Forms.TextBox)
        Dim value As Integer
        If Not Integer.TryParse(txt.Text.Trim(), value) OrElse value <= 0 Then
            ' Restores the default so Integer.Parse is not given bad text.
            txt.Text = If(txt Is txtExcursionDistance, "1000", "300")
        End If
    End Sub
End Class
