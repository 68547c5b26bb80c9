' Shows the stair landing editor either as a modal dialog (Excute) or embedded in Panel1
' (GetControl). Both paths parse the property Tag, look up the element in the shared document,
' then call Init on a new form before showing or loading it.
Imports Autodesk.Revit.DB
Imports RebarEngine

Public Class StairLandingControl
    Implements RebarEngine.IFExcutePro
    Implements RebarEngine.IBExcutePro
    Public Sub New()
        InitializeComponent()
    End Sub
    Public Function Excute(ExProInfo As ExcuteProInfo) As Boolean Implements IFExcutePro.Excute
        ' Tag must read "elementId&number"; "1234&1.5" gives ID 1234 and 1.5, while a Tag without
        ' "&" makes tagSplit(1) out of range.
        Dim tagSplit As String() = ExProInfo.Pro.Tag.ToString().Split("&"c)
        Dim StairsID As Integer = CInt(tagSplit(0))
        Dim el As Element = RebarFunc.PubModule.m_doc.GetElement(New ElementId(StairsID))
        Dim HalfStairHY As Double = CDbl(tagSplit(1))
        ' Using disposes the form when either branch returns.
        Using StairLandingControlform As New MxDrawFunction.StairLandingEditForm()
        StairLandingControlform.Init(RebarFunc.PubModule.m_doc, el, HalfStairHY)
        BaseControlLib.ControlHelper.FormTool.SetFormCurrentScreen(StairLandingControlform)
        ' Only an OK result from the dialog counts as success.
        If StairLandingControlform.ShowDialog(System.Windows.Forms.Control.FromHandle(Func.PubModule.pub_handle)) = DialogResult.OK Then
            Return True
        Else
            Return False
        End If
        End Using
    End Function

    Public Function GetControl(ExProInfo As ExcuteProInfo) As System.Windows.Forms.Control Implements IFExcutePro.GetControl
        Dim tagSplit As String() = ExProInfo.Pro.Tag.ToString().Split("&"c)
        Dim StairsID As Integer = CInt(tagSplit(0))
        Dim el As Element = RebarFunc.PubModule.m_doc.GetElement(New ElementId(StairsID))
        Dim HalfStairHY As Double = CDbl(tagSplit(1))
        Dim StairLandingControlform As New MxDrawFunction.StairLandingEditForm()
        StairLandingControlform.Init(RebarFunc.PubModule.m_doc, el, HalfStairHY)
        ' The form is not disposed here; LoadPnl fills Panel1, which is then returned.
        StairLandingControlform.LoadPnl(Me.Panel1)
        Return Me.Panel1
    End Function
End Class
