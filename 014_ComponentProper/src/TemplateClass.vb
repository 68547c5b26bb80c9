' Gathers the names of shared parameters that RevitVersionClass.IsParameterType reports as
' "Double" from every categorised non-type element. It joins them into one "*%"-prefixed string
' capped at 2000 characters and passes it, with g_db, to a single modeless ZdytemplateFrm. Execute
' runs the CheckDog licence check and calls ShowTemplateForm only on success.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CommonLib
Imports Func
Imports LockClass
Imports RevitLib

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class TemplateClass
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.CheckDog() Then
        Else
            Return Result.Failed
        End If
        Return ShowTemplateForm(commandData)
    End Function

    ''' <summary>
    ''' What the command does once its licence check has passed: 自定义特征规则套用 on the names of the shared number
    ''' parameters of the model's elements.
    ''' </summary>
    Friend Function ShowTemplateForm(commandData As ExternalCommandData) As Result
        LogTextClass.WriteLogText("===============================>施工图模板")
        Dim allTextProperty As String = ""
        Dim doc = commandData.Application.ActiveUIDocument.Document
        Dim allElements As IList(Of Element)

        ' WhereElementIsNotElementType keeps placed elements and drops element types.
        allElements = New FilteredElementCollector(doc).WhereElementIsNotElementType.ToElements()
        Dim allFloorPropertys As HashSet(Of String) = New HashSet(Of String)()
        Dim allcate As HashSet(Of Integer) = New HashSet(Of Integer)
        For Each elem As Element In allElements
            ' Elements with no category are skipped entirely, so their parameters never reach the
            ' name list.
            If elem.Category Is Nothing Then
                Continue For
            End If
            If Not allcate.Contains(elem.Category.GetHashCode) Then
                allcate.Add(elem.Category.GetHashCode)
            End If
            Dim paraSet As ParameterSet = elem.Parameters
            For Each parameter As Parameter In elem.Parameters
                ' The type test goes through RevitVersionClass with the string "Double", rather
                ' than reading Definition.ParameterType as BillRuleSetClass does.
                If parameter.IsShared AndAlso RevitVersionClass.IsParameterType(parameter, "Double") Then
                    allFloorPropertys.Add(parameter.Definition.Name)
                End If
            Next
        Next
        ' Names are prefixed with "*%", so two names Width and Depth give "*%Width*%Depth"; with
        ' none, the string stays empty.
        For Each name As String In allFloorPropertys
            allTextProperty = String.Concat(allTextProperty, "*%", name)
        Next
        Try
            ' Remove(1999, Length - 2000) leaves exactly 2000 characters: a 2003-character string
            ' loses indices 1999 to 2001 and keeps its first 1999 characters plus the last one.
            If allTextProperty.Length > 2000 Then
                allTextProperty = allTextProperty.Remove(1999, allTextProperty.Length - 2000)
            End If
        Catch ex As Exception

        End Try

        Dim ptr As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        ' Only one ZdytemplateFrm at a time: if one is open, the command returns at once and the
        ' collected names are discarded.
        If ZdytemplateFrm.IsOpen Then Return Result.Succeeded
        Dim propertyDB As New ZdytemplateFrm
        propertyDB.allTextProperty = allTextProperty
        propertyDB.g_db = SqlDbOperating.SqlPublicModule.g_db
        propertyDB.IsAz = False
        ' Show is modeless, so Execute returns Succeeded while the form remains open.
        propertyDB.Show(Control.FromHandle(ptr))
        Return Result.Succeeded
    End Function
End Class
