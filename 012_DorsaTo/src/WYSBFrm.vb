Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

''' <summary>
''' 卫浴设备连接 (written from its callers, AZWYClass here and in 041): the window stays open while the command picks,
''' pass after pass, a sanitary fixture and the drain pipe it goes to, and joins them the way the window names:
''' straight down with elbows, or through a P-trap or an S-trap (WYClass). Cancelling a pick or closing the window
''' sets IsStop, which ends the command's loop.
''' </summary>
Public Class WYSBFrm
    ''' <summary>True once the user cancels a pick or closes the window.</summary>
    Public IsStop As Boolean = False
    Dim uiDoc As UIDocument
    Dim doc As Document

    Public Sub New(ByVal revit As UIApplication)
        InitializeComponent()
        uiDoc = revit.ActiveUIDocument
        doc = uiDoc.Document
    End Sub

    ''' <summary>
    ''' One pass: picks the fixture and the drain pipe and joins them; a cancelled pick stops the command.
    ''' </summary>
    Public Sub OperationElement()
        Dim fixture As FamilyInstance
        Dim drain As Pipe
        Try
            fixture = TryCast(doc.GetElement(uiDoc.Selection.PickObject(ObjectType.Element, New FixtureSelectionFilter(), "请选择卫浴设备")), FamilyInstance)
            drain = TryCast(doc.GetElement(uiDoc.Selection.PickObject(ObjectType.Element, New GDPipeSelectionFilter(), "请选择要连接的管道")), Pipe)
        Catch ex As Exception
            IsStop = True
            Me.Close()
            Exit Sub
        End Try
        If fixture Is Nothing OrElse drain Is Nothing Then Exit Sub
        Dim wy As New WYClass
        If rdoP.Checked Then
            wy.AddPFaInst(doc, drain, fixture)
        ElseIf rdoS.Checked Then
            wy.AddSFaInst(doc, drain, fixture)
        Else
            wy.AddElbowFaInst(doc, drain, fixture)
        End If
    End Sub

    Private Sub WYSBFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        IsStop = True
    End Sub

    ''' <summary>Lets only sanitary fixtures be picked.</summary>
    Private Class FixtureSelectionFilter
        Implements ISelectionFilter
        Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
            Return TypeOf elem Is FamilyInstance AndAlso elem.Category IsNot Nothing AndAlso
                elem.Category.Id.IntegerValue = BuiltInCategory.OST_PlumbingFixtures
        End Function

        Public Function AllowReference(ByVal refer As Reference, ByVal point As XYZ) As Boolean Implements ISelectionFilter.AllowReference
            Return False
        End Function
    End Class
End Class
