' Wall tagging command: after the lock check, the user picks walls through
' logoViewClass.GetrebarSelectIdList and the first picked wall's "结构" parameter is tested. When
' that value is non-zero and a label text came back, the whole selection goes to CalcNewVt with
' the marker "墙".
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports System.Collections.Generic
Imports System.Linq
Imports LockClass


<Transaction(TransactionMode.Manual)> _
    <Regeneration(RegenerationOption.Manual)> _
    <Journaling(JournalingMode.NoCommandData)> _
    Public Class WalllogoViewClass
        Implements IExternalCommand
        Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
            '程序加密锁
#Region "程序加密锁"
            If WELSAVIOLockClass.GJCheckDog = False Then
                Return Result.Failed
            End If
#End Region
            Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument     ' 当前文档
            Dim doc As Document = commandData.Application.ActiveUIDocument.Document    ' 项目文程

            '墙筋号
            Dim rebarCategoryList As List(Of Integer) = New List(Of Integer)
            rebarCategoryList.Add(BuiltInCategory.OST_Walls.GetHashCode())
            Dim text As String = ""
            Dim logoVi As New logoViewClass
            Dim WallSclecteionlist As List(Of Reference) = logoViewClass.GetrebarSelectIdList(doc, uiDoc, "墙", rebarCategoryList, text)
            ' An empty or missing selection ends the command as Cancelled.
            If WallSclecteionlist Is Nothing OrElse WallSclecteionlist.Count = 0 Then
                Return Result.Cancelled
            End If
            Dim ele As Element = doc.GetElement(WallSclecteionlist(0).ElementId)
            ' Only the first selected element is tested: if its first parameter named "结构" holds
            ' 0, the command ends as Succeeded with nothing tagged. If no such parameter exists,
            ' the check is passed.
            Dim pares As IList(Of Parameter) = ele.GetParameters("结构")
            If pares IsNot Nothing AndAlso pares.Count > 0 Then
                If pares(0).AsInteger() = 0 Then
                    Return Result.Succeeded
                End If
            End If
            If WallSclecteionlist Is Nothing OrElse WallSclecteionlist.Count = 0 Then Return Result.Succeeded
            ' An empty label text also ends the command without tagging.
            If text = "" Then Return Result.Succeeded
            logoVi.CalcNewVt(doc, uiDoc, WallSclecteionlist, text, "墙")

            Return Result.Succeeded
        End Function

    End Class
