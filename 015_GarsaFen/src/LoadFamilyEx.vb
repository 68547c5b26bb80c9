' Handles Revit external-event requests whose kind is chosen by funName, with familyName and
' GroupName set beforehand. "LoadFamily" makes sure the named family is in the active document,
' loading it from an .rfa file beside the assembly when absent. "CreateElem" does the same, takes
' the family's first type and posts a request for the user to place it. Document changes in both
' cases happen inside one transaction.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Automation
Imports System.IO
Imports System.Reflection
Imports RevitLibIxreVik.AdjustElevationElem.ElemToMoveFactory
Imports RevitLibIxreVik.AdjustElevationElem
Imports RevitLibIxreVik.Com
Imports RevitLibIxreVik.CreateELEM
Imports RevitLibIxreVik.CreateFloorDemo
Imports RevitLibIxreVik.ElemAdjust
Imports RevitLibIxreVik.ElemOpenTheDoors
Imports RevitLibIxreVik.ElemRb
Imports RevitLibIxreVik.ElemThroughFloor
Imports RevitLibIxreVik.Environment
Imports RevitLibIxreVik.Family
Imports RevitLibIxreVik.GenerationConstructionPlan
Imports RevitLibIxreVik.ImportPara
Imports RevitLibIxreVik.ParaName
Imports RevitLibIxreVik.ParaValue
Imports RevitLibIxreVik.ParaVo
Imports RevitLibIxreVik.Tag
Imports RevitLibIxreVik.Environment.RevitFinished

Public Class LoadFamilyEx
    Implements IExternalEventHandler
    Public familyName As String = ""
    Public funName As String = ""
    Public GroupName As String = ""
    Private doc As Document
    Private uiapp As UIApplication

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        doc = app.ActiveUIDocument.Document
        uiapp = app
        ' The transaction starts only for the two known names; any other funName returns without
        ' touching the document.
        Using tran As New Transaction(doc, "LoadFamily")
        Select Case funName
            Case "LoadFamily"
                tran.Start()
                GetFamily()
                tran.Commit()
            Case "CreateElem"
                tran.Start()
                Dim ElemType As Element = GetElemType()
                ' Commit comes before the placement request so the loaded family is saved first;
                ' with no type found there is nothing to place.
                tran.Commit()
                If ElemType Is Nothing Then Return
                Try
                    ' Throws when the active view cannot host this type; the user is told instead.
                    uiapp.ActiveUIDocument.PostRequestForElementTypePlacement(ElemType)
                Catch ex As Exception
                    MsgBox("该构件类型无法在当前视图进行布置。", , "提示")
                End Try
            Case Else
                Return
        End Select
        End Using
    End Sub

    ''' <summary>
    ''' Returns the family's first type, or Nothing when the family cannot be found or loaded or has
    ''' no types.
    ''' </summary>
    Private Function GetElemType() As Element
        Dim ET As Element = Nothing
        Dim fam As Family = GetFamily()
        If fam IsNot Nothing Then
            Dim FamSymList As List(Of Element) = GetFamilySymbols(fam)
            If FamSymList IsNot Nothing AndAlso FamSymList.Count <> 0 Then
                ET = FamSymList.Item(0)
            End If
        End If
        Return ET
    End Function

    Public Function GetFamilySymbols(fm As Family) As List(Of Element)
        Dim elemList As New List(Of Element)
        For Each fsyId As ElementId In fm.GetFamilySymbolIds
            Dim elem As Element = fm.Document.GetElement(fsyId)
            elemList.Add(elem)
        Next
        Return elemList
    End Function

    ''' <summary>
    ''' Finds a Family whose Name equals familyName. If none exists, it loads &lt;assembly
    ''' folder&gt;\场布族\&lt;GroupName&gt;\&lt;familyName&gt;.rfa; for example, GroupName A and
    ''' familyName B give ...\场布族\A\B.rfa. It needs an open transaction, which Execute provides.
    ''' </summary>
    Private Function GetFamily() As Family
        Dim Fam As Family = Nothing
        Dim FC As FilteredElementCollector = New FilteredElementCollector(doc)
        FC.OfClass(GetType(Family))
        Dim AllFams As IList(Of Element) = FC.ToElements
        If AllFams IsNot Nothing AndAlso AllFams.Count <> 0 Then
            For Each elem As Element In AllFams
                Dim famItem As Family = elem
                If elem.Name = familyName Then
                    Fam = famItem
                    Exit For
                End If
            Next
        End If

        If Fam Is Nothing Then
            Dim Path As String = IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) & "\场布族\" & GroupName & "\" & familyName & ".rfa"
            ' Dir returns an empty string for a missing file, so the user is told and Nothing is
            ' returned.
            If Dir(Path) = "" Then
                TaskDialog.Show("提示", "无法找到 " & familyName & ".rfa")
                Return Nothing
            End If
            ' LoadFamily fills Fam through its ByRef argument; if loading fails, Fam stays
            ' Nothing.
            doc.LoadFamily(Path, Fam)
        End If
        Return Fam
    End Function

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return ""
    End Function
End Class
