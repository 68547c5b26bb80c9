' Lets the user pick a face, creates a sketch plane on it and makes that the active view's sketch
' plane in a committed transaction, then posts Revit's Model Line command and sets IsActive. When
' elementUpdater raises ModelLineCreated, the handler clears IsActive, shows a message and sends
' Esc to end the command. The handler is attached in the constructor and detached when the form
' closes.
Imports Autodesk.Revit.DB.Structure
Imports System.Windows.Forms
Imports RevitDevHelper
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik.ModelLineUpdater
Imports System.Windows.Forms.Integration
Imports DevExpress.XtraEditors
Imports BaseControlLib.Windows.WinFormControls
Imports BaseControlLib.Windows.WinFormControls.Extension
Public Class LayoutInstanceForm
    Private doc As Document
    Private uidoc As UIDocument

    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        doc = RevitData.Revit.Doc
        uidoc = RevitData.Revit.UIDoc
        ' Paired with the RemoveHandler in FormClosing, so a closed form stops receiving
        ' ModelLineCreated.
        AddHandler elementUpdater.ModelLineCreated, AddressOf OnModelLineCreated
    End Sub

    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        ExterEventHandler.Raise(AddressOf Execute)
    End Sub
    Private Sub Execute(uiapp As UIApplication)
        Dim face As Reference
        Try
            ' PickObject throws when the user cancels the pick, so the catch reports it and
            ' returns before any transaction opens.
            face = uiapp.ActiveUIDocument.Selection.PickObject(Selection.ObjectType.Face, "选择布置平面")
        Catch ex As Exception
            MsgBox("未选择需要布置的平面")
            Return
        End Try
        If face Is Nothing Then
            Return
        End If
        Using td As New Transaction(doc)
            td.Start("set skecth")
            Dim sketchPlane As SketchPlane = SketchPlane.Create(doc, face)
            doc.ActiveView.SketchPlane = sketchPlane
            td.Commit()
        End Using
        Dim postableCommandId As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.ModelLine)
        ' PostCommand runs only after Execute returns to Revit, so the sketch plane must already
        ' be committed.
        uiapp.PostCommand(postableCommandId)
        IsActive = True
    End Sub
    Private Sub OnModelLineCreated(modelLine As ModelLine)
        IsActive = False
        MsgBox("modelline created")
        '模拟去除model line命令
        RevitData.SendEscToRevit()
    End Sub
    Private Sub LayoutInstanceForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        RemoveHandler elementUpdater.ModelLineCreated, AddressOf OnModelLineCreated
    End Sub


    ''' <summary>
    ''' Char.IsNumber rejects the decimal point and minus sign, so "12.5" cannot be typed.
    ''' </summary>
    Private Sub number_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDistance.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso
            Not e.KeyChar = ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub

End Class
