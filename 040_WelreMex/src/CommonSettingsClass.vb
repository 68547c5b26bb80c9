' Edits the project-wide MEP support configuration. Execute loads the configuration from
' DataStorage into the public SupportConfig field, whose defaults apply when nothing is stored. It
' then shows MEPCurveSupportConfigFrom modally with that object. Only when the dialog returns OK
' does SaveConfig write the field back to the same DataStorage entry. If a form with the same Name
' is already open, it is raised to the top and no dialog or save happens.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitDevHelper

<Transaction(TransactionMode.Manual)> Public Class CommonSettingsClass : Implements IExternalCommand
    Dim doc As Document
    Dim uiDoc As UIDocument
    ''' <summary>
    ''' Defaults used when the document holds no saved configuration: split distance 50, real height
    ''' 150 used instead of the 30 percent height, vertical spacing 3000, horizontal spacing 500.
    ''' </summary>
    Public SupportConfig As SupportConfig = New SupportConfig With {.SplitDistance = 50, .IsUseRealHeight = True, .RealHeight = 150, .PercentHeight = 30, .VerticalDistance = 3000, .HorizontalDistance = 500}
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        doc = commandData.Application.ActiveUIDocument.Document
        uiDoc = commandData.Application.ActiveUIDocument
        RevitData.Revit.InitData(commandData)
        ExterEventHandler.Register()
        Dim main As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle

        GetConfigFromDs()
        Dim dia As MEPCurveSupportConfigFrom = New MEPCurveSupportConfigFrom(SupportConfig)
        If Not MethodClass.IsFormOpen(dia) Then
            Dim mark As System.Windows.Forms.DialogResult = dia.ShowDialog(System.Windows.Forms.Control.FromHandle(main))
            ' Cancel or closing the dialog by any means other than OK leaves the stored
            ' configuration untouched.
            If (mark = System.Windows.Forms.DialogResult.OK) Then
                SaveConfig()
            End If
        End If

        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' Writes whatever object the SupportConfig field holds at call time into the DataStorage entry
    ''' named after DataStorageType.MEPCurveSupportConfig, within its own transaction.
    ''' </summary>
    Public Sub SaveConfig()
        Dim t As Transaction = New Transaction(doc, "saveconfig")
        t.Start()
        Dim bll = New DataStorageBLL(doc)
        Dim ds As DataStorage = bll.GetDataStorage([Enum].GetName(GetType(DataStorageType), DataStorageType.MEPCurveSupportConfig))
        ds.[Set](Of SupportConfig)(SupportConfig)
        t.Commit()
    End Sub
    ''' <summary>
    ''' Replaces the field only when the storage entry exists and yields a SupportConfig; otherwise
    ''' the field keeps its defaults.
    ''' </summary>
    Private Sub GetConfigFromDs()
        Dim t As Transaction = New Transaction(doc, "getconfig")
        t.Start("get config")
        Dim bll = New DataStorageBLL(doc)
        Dim ds As DataStorage = bll.GetDataStorage([Enum].GetName(GetType(DataStorageType), DataStorageType.MEPCurveSupportConfig))
        If (ds IsNot Nothing) Then
            Dim st As SupportConfig = ds.Get(Of SupportConfig)()
            If (st IsNot Nothing) Then SupportConfig = st
        End If
        t.Commit()
    End Sub
End Class
