' Column tagging command with the same flow as the beam command, limited to structural columns and
' using the marker "柱". It runs the lock check, gets a selection and label text from
' logoViewClass.GetrebarSelectIdList, then calls CalcNewVt.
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
    Public Class ColumnslogoViewClass
        Implements IExternalCommand
        Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
            '程序加密锁
#Region "程序加密锁"
            ' A False lock check ends the command as Failed before the document is touched.
            If WELSAVIOLockClass.GJCheckDog = False Then
                Return Result.Failed
            End If
#End Region
            Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument     ' 当前文档
            Dim doc As Document = commandData.Application.ActiveUIDocument.Document    ' 项目文程
            '柱筋号
            Dim rebarCategoryList As List(Of Integer) = New List(Of Integer)
            ' The category id is the integer value of OST_StructuralColumns, taken through
            ' GetHashCode.
            rebarCategoryList.Add(BuiltInCategory.OST_StructuralColumns.GetHashCode())
            Dim text = ""
            Dim logoVi As New logoViewClass
            Dim ColumnsclecteionList As List(Of Reference) = logoViewClass.GetrebarSelectIdList(doc, uiDoc, "柱", rebarCategoryList, text)
            ' Unlike the beam command, an empty or missing selection returns Succeeded here rather
            ' than Cancelled.
            If ColumnsclecteionList Is Nothing OrElse ColumnsclecteionList.Count = 0 Then
                Return Autodesk.Revit.UI.Result.Succeeded
            End If
            ' An empty label text after selection also ends the command without calling CalcNewVt.
            If text = "" Then Return Result.Succeeded
            logoVi.CalcNewVt(doc, uiDoc, ColumnsclecteionList, text, "柱")
            Return Result.Succeeded
        End Function

    End Class
