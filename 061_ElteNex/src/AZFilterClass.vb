' Lets a user filter model elements by family type and size in a dialog, and applies show or hide
' requests to the active view. The command collects either the current selection or, when nothing
' is selected, the elements gathered by MateClassification. It groups them into FamilyTypeModel
' entries keyed by type id and size text, then opens filterFrm with that list. Hiding and unhiding
' run later in ExecuteShowHideHandler, which reads its request from shared fields that callers
' must fill before the external event fires, and which it resets after each run.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit

''' <summary>
''' Pairs a specialty name and a name with a visibility flag; the two-argument constructor leaves
''' IsShow at its default of True.
''' </summary>
Public Class CPTShowHideInfo
    Public Property SpecialtyName As String = String.Empty

    Public Property CPTName As String = String.Empty

    Public Property IsShow As Boolean = True

    Public Sub New(ByVal speName As String, ByVal name As String, ByVal b As Boolean)
        MyBase.New()
        SpecialtyName = speName
        CPTName = name
        IsShow = b
    End Sub

    Public Sub New(ByVal speName As String, ByVal name As String)
        MyBase.New()
        SpecialtyName = speName
        CPTName = name
    End Sub
End Class

Public Class CPTSpecialty
    Public Property SpecialtyName As String

    Public Property CPTName As List(Of String)

    Public Sub New()
        MyBase.New()
        SpecialtyName = ""
        CPTName = New List(Of String)()
    End Sub

    ''' <summary>
    ''' Starts the name list with the single given name, so an entry built this way always holds one
    ''' item.
    ''' </summary>
    Public Sub New(ByVal speName As String, ByVal cptName As String)
        MyBase.New()
        SpecialtyName = ""
        Me.CPTName = New List(Of String)()
        Me.CPTName.Add(cptName)
        SpecialtyName = speName
    End Sub

End Class


''' <summary>
''' Revit calls Execute through an external event, where model changes are allowed; all input
''' arrives through the shared fields below, which keep their values between runs.
''' </summary>
Public Class ExecuteShowHideHandler
    Implements IExternalEventHandler
    Public Shared CptNameList As New List(Of CPTSpecialty)
    ''' <summary>
    ''' Direction for both passes: True unhides, False hides.
    ''' </summary>
    Public Shared IsShow As Boolean = False
    ''' <summary>
    ''' Explicit ids to hide or unhide; emptied after every run, whether it succeeds or fails.
    ''' </summary>
    Public Shared ElemIdList As New List(Of ElementId)
    ''' <summary>
    ''' Requests an extra pass over elements whose identifying parameter is missing or empty; it is
    ''' reset to False after that pass or on failure.
    ''' </summary>
    Public Shared IsChangeUnClassifiedElelist As Boolean = False
    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute
        Dim m_doc As Document = app.ActiveUIDocument.Document
        Dim view As View = m_doc.ActiveView
        ' All hide and unhide calls share one transaction. Any exception rolls back both
        ' passes, clears the pending requests and shows the error message.
        Using tran As New Transaction(m_doc, "wang111")
            Try
                tran.Start()
                If IsChangeUnClassifiedElelist Then
                    Dim hideList As New List(Of ElementId)
                    If IsShow Then
                        Dim fil As New FilteredElementCollector(m_doc)
                        ' The inverted type filter yields every non-type element of the whole
                        ' document, not just those of the active view.
                        fil.WherePasses(New ElementIsElementTypeFilter(True))
                        Dim listObj As IList(Of Element) = fil.ToElements()
                        For Each i In listObj
                            ' The exact-type comparison skips only plain View and View3D objects;
                            ' other view subclasses pass through to the parameter check.
                            If i.GetType() = GetType(View3D) OrElse i.GetType() = GetType(View) Then Continue For
                            Dim value As String = CommInit.PropertyOperate.GetPropertyValue(i, "属性构件标识")
                            ' Elements lacking the parameter are unhidden whether or not they are
                            ' hidden; those with an empty value are unhidden only if they are
                            ' hidden in the active view.
                            If value Is Nothing OrElse (value = "" AndAlso i.IsHidden(m_doc.ActiveView)) Then
                                ' Each element is unhidden in its own call and any exception is
                                ' discarded, so one element that cannot be unhidden does not stop
                                ' the loop or roll back the transaction.
                                Try
                                    Dim ids As New List(Of ElementId)
                                    ids.Add(i.Id)
                                    view.UnhideElements(ids)
                                Catch ex As Exception
                                End Try
                            End If


                        Next
                    Else
                        ' This collector is limited to the active view's elements, unlike the
                        ' document-wide one used for unhiding.
                        Dim cell As New FilteredElementCollector(m_doc, m_doc.ActiveView.Id)
                        For Each i As Element In cell
                            ' Annotation elements, invalid categories and elements with no
                            ' category are left visible.
                            If i.Category Is Nothing OrElse i.Category.CategoryType = CategoryType.Annotation OrElse i.Category.CategoryType = CategoryType.Invalid Then Continue For
                            If i.GetType() = GetType(View3D) OrElse i.GetType() = GetType(View) Then Continue For
                            Dim value As String = CommInit.PropertyOperate.GetPropertyValue(i, "属性构件标识")
                            If value Is Nothing OrElse value = "" Then
                                ' Only elements Revit allows to be hidden are collected, so the
                                ' single batch HideElements call below is not given an element it
                                ' rejects.
                                If i.CanBeHidden(m_doc.ActiveView) Then
                                    hideList.Add(i.Id)
                                End If
                            End If
                        Next
                        view.HideElements(hideList)
                    End If

                    IsChangeUnClassifiedElelist = False

                End If


                ' Uses the same IsShow flag as the pass above, so one run cannot hide unclassified
                ' elements while unhiding listed ones.
                If ElemIdList.Count <> 0 Then
                    If IsShow Then
                        view.UnhideElements(ElemIdList)
                    Else
                        view.HideElements(ElemIdList)
                    End If
                    ElemIdList.Clear()
                End If

                tran.Commit()
            Catch ex As Exception
                tran.RollBack()
                IsChangeUnClassifiedElelist = False
                ElemIdList.Clear()
                TaskDialog.Show(GetName(), ex.Message)
            End Try


        End Using


    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "hideEx"
    End Function
End Class


<Attributes.Transaction(Attributes.TransactionMode.Manual)>
<Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
<Attributes.Regeneration(Attributes.RegenerationOption.Manual)>
Public Class AZFilterClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute
        ' CommInit initialization must succeed first; if it fails, the command ends as Cancelled
        ' without opening the dialog.
        m_doc = commandData.Application.ActiveUIDocument.Document
        If Not CommInit.InitIncludeFuncAndProperty(commandData, "", m_SysPath, g_db, g_SysDb) Then
            Return Result.Cancelled
        End If
        Dim list As List(Of Element)
        ' If reading the selection throws, the exception is discarded and list stays Nothing,
        ' which the check below treats like an empty selection.
        Try
            list = RevitLib.RevitVersionClass.GetSelectElems(commandData.Application.ActiveUIDocument)
        Catch ex As Exception

        End Try

        Dim typeList As List(Of FamilyTypeModel) = Nothing
        If list Is Nothing OrElse list.Count = 0 Then
            ' With no selection, each bucket from GetAllElement is grouped on its own, so the same
            ' type and size can appear in more than one entry of typeList.
            Dim m_mate As New MateClassification(m_doc, Nothing)
            Dim allElement As Dictionary(Of ElementId, List(Of Element)) = m_mate.GetAllElement()
            typeList = New List(Of FamilyTypeModel)()
            For Each item In allElement.Values
                typeList.AddRange(GetListFamilyTypeModel(item, m_doc))
            Next
        Else
            typeList = GetListFamilyTypeModel(list, m_doc)
        End If
        Dim FilterForm As New filterFrm(m_doc, typeList)
        ' ShowDialog blocks until the form closes, and the command then reports Succeeded
        ' regardless of what the user did.
        FilterForm.ShowDialog()

        Return Result.Succeeded
    End Function

    Private Function GetListFamilyTypeModel(ByVal elemList As List(Of Element), ByVal typeId As ElementId, ByVal doc As Document) As List(Of FamilyTypeModel)
        Dim mListFamilyTypeM As New List(Of FamilyTypeModel)
        Dim FamilyM As FamilyTypeModel = Nothing
        Dim curElem As Element = Nothing
        Dim ParentStr As String = ""
        Dim FName = ""
        Dim sizeStr = ""
        Dim ElemId As ElementId
        For Each elem In elemList
            ParentStr = elem.LookupParameter("族与类型").AsValueString()
            FName = elem.LookupParameter("类型名称").AsValueString()
            If elem.LookupParameter("风管管件尺寸标注") IsNot Nothing Then
                sizeStr = elem.LookupParameter("风管管件尺寸标注").AsString().Replace("DN", "").Trim()
            End If
            ElemId = elem.GetTypeId()
            FamilyM = mListFamilyTypeM.FirstOrDefault(Function(x) x.ElemId.IntegerValue = curElem.Id.IntegerValue And x.SizeStr = sizeStr)
            If FamilyM Is Nothing Then
                FamilyM = New FamilyTypeModel()
                FamilyM.ElemId = ElemId
                FamilyM.ParentName = ParentStr
                FamilyM.TypeName = FName
                FamilyM.SizeStr = sizeStr
                ' Each new group records the type GUID taken from the element that created it.
                FamilyM.GuidId = CommInit.PropertyOperate.GetElementByTypeGuid(elem).ToString()
                mListFamilyTypeM.Add(FamilyM)
            End If
            If FamilyM.ChildrenList Is Nothing Then
                FamilyM.ChildrenList = New List(Of Element)()
            End If
            FamilyM.ChildrenList.Add(elem)
        Next
        Return mListFamilyTypeM
    End Function

    ''' <summary>
    ''' Builds one FamilyTypeModel per pair of type id and cleaned size text, in order of first
    ''' appearance, and appends every element to its group's ChildrenList.
    ''' </summary>
    Private Function GetListFamilyTypeModel(ByVal elemList As List(Of Element), ByVal doc As Document) As List(Of FamilyTypeModel)
        Dim mListFamilyTypeM As New List(Of FamilyTypeModel)
        Dim FamilyM As FamilyTypeModel = Nothing
        Dim ParentStr As String = ""
        Dim FName = ""
        Dim sizeStr = ""
        Dim ElemId As ElementId
        For Each elem In elemList
            ParentStr = elem.LookupParameter("族与类型").AsValueString()
            FName = elem.LookupParameter("类型名称").AsValueString()
            If elem.LookupParameter("风管管件尺寸标注") IsNot Nothing Then
                ' Removes every "DN" and trims, so "DN100 " and "100" both give "100".
                sizeStr = elem.LookupParameter("风管管件尺寸标注").AsString().Replace("DN", "").Trim()
            Else
                ' Resetting here keeps an element without the size parameter from inheriting the
                ' previous element's size.
                sizeStr = ""
            End If
            ElemId = elem.GetTypeId()
            ' Example: two elements of type id 501 with sizes "DN50" and "50" fall into one group,
            ' while a third of type 501 without the parameter gets "" and starts its own group.
            FamilyM = mListFamilyTypeM.FirstOrDefault(Function(x) x.ElemId.IntegerValue = ElemId.IntegerValue And x.SizeStr = sizeStr)
            If FamilyM Is Nothing Then
                FamilyM = New FamilyTypeModel()
                FamilyM.ElemId = ElemId
                FamilyM.ParentName = ParentStr
                FamilyM.TypeName = FName
                FamilyM.SizeStr = sizeStr
                FamilyM.GuidId = CommInit.PropertyOperate.GetElementByTypeGuid(elem).ToString()
                mListFamilyTypeM.Add(FamilyM)
            End If
            ' ChildrenList is created on first use, so every returned group holds at least one
            ' element.
            If FamilyM.ChildrenList Is Nothing Then
                FamilyM.ChildrenList = New List(Of Element)()
            End If
            FamilyM.ChildrenList.Add(elem)
        Next
        Return mListFamilyTypeM
    End Function
End Class
