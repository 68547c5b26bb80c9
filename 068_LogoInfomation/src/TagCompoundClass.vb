' Tags picked structural elements: after the lock check, PublicClass.GetSelectIdList returns the
' ids the user chose. GetViewConfigure supplies the tag type name and edit flag for the "其它"
' marker. The chosen elements are passed to GetRebarData together with PublicClass.ThreeDViewData,
' and only then does CreateIntag receive the ids, type name and edit flag.
Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports LockClass
Imports Microsoft.VisualBasic
Imports RevitDevHelper
Imports RevitExtension
<TransactionAttribute(TransactionMode.Manual), RegenerationAttribute(RegenerationOption.Manual), JournalingAttribute(JournalingMode.NoCommandData)>
Public Class TagCompoundClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
#Region "程序加密锁"
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return Result.Failed
        End If
#End Region
        Dim rebarCategoryList As List(Of Integer) = New List(Of Integer)
        ' The three entries are the integer values of the framing, column and foundation
        ' categories handed to the selection helper.
        rebarCategoryList.Add(BuiltInCategory.OST_StructuralFraming.GetHashCode())
        rebarCategoryList.Add(BuiltInCategory.OST_StructuralColumns.GetHashCode())
        rebarCategoryList.Add(BuiltInCategory.OST_StructuralFoundation.GetHashCode())

        Dim isEditTag As Boolean = False
        Dim BeamSclecteionlist As List(Of ElementId) = PublicClass.GetSelectIdList(commandData.Application.ActiveUIDocument.Document, commandData.Application.ActiveUIDocument, rebarCategoryList)
        ' An empty selection shows a prompt and ends as Failed before any tag configuration is
        ' read.
        If BeamSclecteionlist Is Nothing OrElse BeamSclecteionlist.Count = 0 Then
            If BeamSclecteionlist.Count = 0 OrElse BeamSclecteionlist Is Nothing Then
                MsgBox("请需要选择标注的构件", MsgBoxStyle.OkOnly, "提示")
                Return Autodesk.Revit.UI.Result.Failed
            Else
                Return Result.Succeeded
            End If
        End If
        Dim typeName As String = ""
        ' typeName and isEditTag are filled by this call; an empty typeName ends the command as
        ' Succeeded without tagging.
        PublicClass.GetViewConfigure(commandData.Application.ActiveUIDocument.Document, "其它", typeName, isEditTag)
        If typeName = "" Then Return Result.Succeeded


        Dim eleList As List(Of Element) = New List(Of Element)
        For Each eleid As ElementId In BeamSclecteionlist
            ' Elements are fetched through FuncIxreVik.PubModule.doc, not the active document above, so
            ' that field must already hold this document.
            eleList.Add(FuncIxreVik.PubModule.doc.GetElement(eleid))
        Next
        ' GetRebarData runs on the fetched elements before CreateIntag, which gets the ids, type
        ' name, edit flag, an empty string and 0.
        PublicClass.GetRebarData(eleList, PublicClass.ThreeDViewData)
        PublicClass.CreateIntag(commandData.Application.ActiveUIDocument.Document, commandData.Application.ActiveUIDocument, BeamSclecteionlist, typeName, isEditTag, "", 0)

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
