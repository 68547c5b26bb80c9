' Beam tagging command: once the lock check passes, the user picks structural framing through
' logoViewClass.GetrebarSelectIdList. When both a selection and a label text come back, they go to
' CalcNewVt with the beam marker "梁".
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports System.Collections.Generic
Imports System.Linq
Imports Autodesk.Revit.UI.Selection
Imports LockClass
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class BeamlogoViewClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        '程序加密锁
#Region "程序加密锁"
        ' A False lock check ends the command as Failed before the document is used.
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return Result.Failed
        End If
#End Region

        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument     ' 当前文档
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document    ' 项目文程
        '梁筋号
        Dim rebarCategoryList As List(Of Integer) = New List(Of Integer)
        ' The category is passed as the integer value of the BuiltInCategory enum, which is what
        ' GetHashCode returns for this enum.
        rebarCategoryList.Add(BuiltInCategory.OST_StructuralFraming.GetHashCode())
        Dim text = ""
        Dim logoVi As New logoViewClass
        Dim BeamSclecteionlist As List(Of Reference) = logoViewClass.GetrebarSelectIdList(doc, uiDoc, "梁", rebarCategoryList, text)
        ' An empty or missing selection ends the command as Cancelled before any tagging.
        If BeamSclecteionlist Is Nothing OrElse BeamSclecteionlist.Count = 0 Then
            Return Result.Cancelled
        End If
        ' text is tested after the selection call; if it is still empty, the command ends as
        ' Succeeded without calling CalcNewVt.
        If text = "" Then Return Result.Succeeded
        logoVi.CalcNewVt(doc, uiDoc, BeamSclecteionlist, text, "梁")

        Return Result.Succeeded
    End Function

End Class
