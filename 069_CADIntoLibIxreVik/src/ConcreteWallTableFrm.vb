Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports FuncIxreVik

''' <summary>
''' The concrete-wall table window that ConcreteWallTableCmd opens, which the tree lacks. Written from its
''' caller with only what it uses: PickBox lets the user frame the table in the drawing, chooseAlow tells the
''' caller whether a box was framed (the window is shown only then), and the window keeps the framed box.
''' </summary>
Public Class ConcreteWallTableFrm
    Inherits System.Windows.Forms.Form
    Implements BaseFormInterFace

    ''' <summary>True once the last PickBox call framed a box.</summary>
    Public Shared chooseAlow As Boolean = False

    ''' <summary>The box framed last, or Nothing.</summary>
    Public TableBox As PickedBox

    Public Sub New()
        Me.Text = "砼墙表钢筋转化"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    End Sub

    ReadOnly Property ClassName() As String Implements BaseFormInterFace.ClassName
        Get
            Return "砼墙表钢筋转化"
        End Get
    End Property

    ''' <summary>
    ''' Asks for the table's box in the active view; a cancelled pick leaves chooseAlow False.
    ''' isRepeat: the window is already open (the box replaces the one kept).
    ''' </summary>
    Public Sub PickBox(isRepeat As Boolean)
        chooseAlow = False
        Dim b As PickedBox = Nothing
        Try
            b = RevitDwgClass.PickBox("请框选砼墙表")
        Catch ex As Exception
            b = Nothing
        End Try
        If b Is Nothing Then Exit Sub
        PickBoxChange(b)
        chooseAlow = True
    End Sub

    Public Sub PickBoxChange(pickBox As PickedBox) Implements BaseFormInterFace.PickBoxChange
        TableBox = pickBox
    End Sub

    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
    End Sub

    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
    End Function

    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
    End Sub

    ''' <summary>The command registers the window while it is open: closing it frees the commands.</summary>
    Private Sub ConcreteWallTableFrm_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If FuncIxreVik.PubModule.m_Handler.m_Form Is Me Then FuncIxreVik.PubModule.m_Handler.m_Form = Nothing
    End Sub
End Class
