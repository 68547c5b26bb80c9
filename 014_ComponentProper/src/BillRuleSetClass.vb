' Collects the names of shared text parameters found on the model's non-type elements, joins them
' into one "*%"-prefixed string capped at 2000 characters, and hands it with the shared g_db
' database reference to a single modeless ApplyBillRuleFrm. Execute runs the CheckDog licence
' check first and calls ShowBillRuleForm only when it passes; a failed check returns Failed
' without reading the document.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CommonLib
Imports Func
Imports LockClass

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class BillRuleSetClass
    Implements Autodesk.Revit.UI.IExternalCommand


    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' The Then branch is empty, so only the Else path acts, ending the command with Failed
        ' when CheckDog returns False.
        If WELSAVIOLockClass.CheckDog() Then
        Else
            Return Result.Failed
        End If
        Return ShowBillRuleForm(commandData)
    End Function

    ''' <summary>
    ''' What the command does once its licence check has passed: 表格清单规则配置 on the names of the shared text
    ''' parameters of the model's elements.
    ''' </summary>
    Friend Function ShowBillRuleForm(commandData As ExternalCommandData) As Result
        LogTextClass.WriteLogText("===============================>施工图模板")
        Dim allTextProperty As String = ""
        Dim doc = commandData.Application.ActiveUIDocument.Document
        ' Passing True inverts the filter, so it keeps elements that are not element types, that
        ' is, placed instances.
        Dim fiter2 As ElementIsElementTypeFilter = New ElementIsElementTypeFilter(True)
        Dim allElements As IList(Of Element)

        allElements = New FilteredElementCollector(doc).WherePasses(fiter2).ToElements()
        ' A HashSet, so a parameter name found on many elements is listed once.
        Dim allFloorPropertys As HashSet(Of String) = New HashSet(Of String)
        For Each elem As Element In allElements
            Dim paraSet As ParameterSet = elem.Parameters
            For Each parameter As Parameter In elem.Parameters
                If parameter.IsShared AndAlso parameter.Definition.ParameterType = ParameterType.Text Then
                    allFloorPropertys.Add(parameter.Definition.Name)
                End If
            Next
        Next
        ' Each name is prefixed with "*%", so names A and B give "*%A*%B"; with no matching
        ' parameters the string stays empty.
        For Each name As String In allFloorPropertys
            allTextProperty = String.Concat(allTextProperty, "*%", name)
        Next
        Try
            ' Remove(1999, Length - 2000) leaves exactly 2000 characters: for a 2005-character
            ' string it drops indices 1999 to 2003, keeping the first 1999 characters and the
            ' final one.
            If allTextProperty.Length > 2000 Then
                allTextProperty = allTextProperty.Remove(1999, allTextProperty.Length - 2000)
            End If
        Catch ex As Exception

        End Try

        Dim DB1 As ApplyBillRuleFrm = New ApplyBillRuleFrm
        DB1.allTextProperty = allTextProperty
        Dim ptr As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        ' If an ApplyBillRuleFrm is already open, the command returns without creating a second
        ' one.
        If ApplyBillRuleFrm.IsOpen Then Return Result.Succeeded
        Dim propertyDB As New ApplyBillRuleFrm
        propertyDB.allTextProperty = allTextProperty
        propertyDB.g_db = SqlDbOperating.SqlPublicModule.g_db
        propertyDB.IsAz = False
        ' Show is modeless, so Execute returns Succeeded while the form stays open.
        propertyDB.Show(Control.FromHandle(ptr))
        Return Result.Succeeded
    End Function
End Class
