' Collects a far-clip length and top and bottom heights from a form, checks them, and passes them
' to Revit through an external event. The form stores the inputs on its handler and raises the
' event. Revit later calls the handler's Execute, which copies the values into shared fields of
' ViewSectionUpdater and posts the built-in section-creation command. The form's Load must run
' before the OK button, because it creates the handler and event that the button uses.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class CreateSectionFrm
    Public m_handler As CreateSectionHandler '定义一个事件处理对象;
    Public m_event As Autodesk.Revit.UI.ExternalEvent
    ''' <summary>
    ''' Being Shared, this flag is one value for all instances, true from Load until FormClosed.
    ''' </summary>
    Public Shared IsOpen As Boolean = False
    Private Sub CreateSectionFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ''初始化自定义事件处理的两个对象;
        IsOpen = True
        Me.m_handler = New CreateSectionHandler()
        ' The handler is not called directly; raising this event makes Revit run its Execute at a
        ' point where the API can be used.
        Me.m_event = Autodesk.Revit.UI.ExternalEvent.Create(Me.m_handler)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        If TextBox1.Text.ToString = "" Then
            MsgBox("请输入远裁剪长度", 0 + 0 + 0, "提示")
            Exit Sub
        End If
        If IsNumeric(TextBox1.Text.ToString) = False Then
            MsgBox("远裁剪长度输入不符合，请输入数字", 0 + 0 + 0, "提示")
            Exit Sub
        End If
        If CmbUp.Text.ToString = "" Then
            MsgBox("请输入顶高度", 0 + 0 + 0, "提示")
            Exit Sub
        End If
        ' The top and bottom boxes each accept either a number or the automatic option, which is
        ' passed on unchanged as text.
        If CmbUp.Text.ToString <> "自动判断" Then
            If IsNumeric(CmbUp.Text.ToString) = False Then
                MsgBox("顶高度输入不符合，请输入数字或自动判断", 0 + 0 + 0, "提示")
                Exit Sub
            End If
        End If

        If cmbDown.Text.ToString = "" Then
            MsgBox("请输入底高度", 0 + 0 + 0, "提示")
            Exit Sub
        End If
        If cmbDown.Text.ToString <> "自动判断" Then
            If IsNumeric(cmbDown.Text.ToString) = False Then
                MsgBox("底高度输入不符合，请输入数字或自动判断", 0 + 0 + 0, "提示")
                Exit Sub
            End If
        End If

        ' For example, a top of 3000 and a bottom of 3000.0 both convert to 3000, so the pair is
        ' rejected.
        If IsNumeric(cmbDown.Text.ToString) = True Then
            If IsNumeric(CmbUp.Text.ToString) = True Then
                ' This compares the numeric values, and only when both sides are numbers, so an
                ' automatic entry on either side skips it.
                If CDbl(cmbDown.Text.ToString) = CDbl(CmbUp.Text.ToString) Then
                    MsgBox("顶高度和底高度的值不能一样", 0 + 0 + 0, "提示")
                    Exit Sub
                End If
            End If
        End If

        ' The text, already checked as numeric, is converted to Double when it is assigned to the
        ' length field.
        Me.m_handler.length = TextBox1.Text.ToString
        Me.m_handler.upValue = CmbUp.Text.ToString
        Me.m_handler.downValue = cmbDown.Text.ToString
        Me.m_event.Raise()

    End Sub

    Private Sub CreateSectionFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        IsOpen = False
    End Sub
End Class


Public Class CreateSectionHandler
    Implements Autodesk.Revit.UI.IExternalEventHandler
    ''' <summary>
    ''' The default of 500 holds only until the form assigns its own value before raising the event.
    ''' </summary>
    Public length As Double = 500
    Public upValue As String = ""
    Public downValue As String = ""


    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim doc = app.ActiveUIDocument.Document
        Dim trans As New Transaction(doc, "Create Section")
        Dim sectionElementList As List(Of ElementId) = (New FilteredElementCollector(doc)).OfClass(GetType(ViewSection)).ToElementIds().ToList
        ' Setting these shared fields before posting the command keeps this request's values
        ' available after Execute has returned.
        ViewSectionUpdater.IsOpen = True
        ViewSectionUpdater.length = length
        ViewSectionUpdater.upValue = upValue.ToString
        ViewSectionUpdater.downValue = downValue.ToString
        Try
            trans.Start()
            Dim createDetailCommand As Autodesk.Revit.UI.RevitCommandId = Autodesk.Revit.UI.RevitCommandId.LookupPostableCommandId(Autodesk.Revit.UI.PostableCommand.CreateSectionType)
            ' The posted command runs only after Execute returns, so the transaction around it
            ' commits without making changes of its own.
            app.PostCommand(createDetailCommand)
            trans.Commit()
        Catch ex As Exception
            ' The error's message and source are shown, and then the transaction is rolled back.
            MsgBox(ex.Message & vbCrLf & ex.Source, 0 + 0 + 0, "提示")
            trans.RollBack()
        End Try

    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "CreateSectionHandler"
    End Function

End Class
