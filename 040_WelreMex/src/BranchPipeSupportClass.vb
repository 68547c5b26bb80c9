' Runs the branch pipe support placement command. It first makes sure two support family types,
' 侧抱支架 and 防晃支架, are loaded and active, loading each from a Revit-version-specific RFA folder when
' it is missing. It then shows or reactivates BranchPipeSupportForm next to the Revit main window.
' Next it builds a support configuration: built-in defaults are replaced by the configuration
' saved in the document's DataStorage when one exists. Finally it loops: the user picks pipes,
' ducts or cable trays, and the form's CreatePipe places supports with that configuration. The
' loop stops on a cancelled pick or when CreatePipe returns False.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitDevHelper
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms

<Transaction(TransactionMode.Manual)> Public Class BranchPipeSupportClass : Implements IExternalCommand
    Dim doc As Document
    Dim uiDoc As UIDocument
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        doc = commandData.Application.ActiveUIDocument.Document
        uiDoc = commandData.Application.ActiveUIDocument
        RevitData.Revit.InitData(commandData)
        ExterEventHandler.Register()
        ' Each lookup runs in its own transaction before the form appears; a type that is neither
        ' in the model nor found as a file comes back as Nothing and is passed on to CreatePipe
        ' unchanged.
        Dim FamilySymbol1 As FamilySymbol = GetFamilySymbol("侧抱支架")
        Dim FamilySymbol2 As FamilySymbol = GetFamilySymbol("防晃支架")

        Dim dialogy = New BranchPipeSupportForm()
        Dim forms = Application.OpenForms
        Dim checkform = forms(dialogy.Name)
        Dim screenPtr = Process.GetCurrentProcess.MainWindowHandle
        Dim windowRect As AnalogButton.RECT
        ' GetWindowRect fills windowRect with the screen bounds of the Revit main window, which is
        ' used to place a newly shown form.
        Dim boolv = AnalogButton.AnalogButton.GetWindowRect(screenPtr, windowRect)


        If (checkform IsNot Nothing AndAlso TypeOf checkform Is BranchPipeSupportForm) Then
            dialogy.Close()
            checkform.Activate()
            ' The variable is repointed to the form that is already open, so every later
            ' CreatePipe call goes to the form the user sees; the TypeOf check above guarantees
            ' the cast.
            dialogy = checkform
        Else
            dialogy.StartPosition = FormStartPosition.Manual
            ' For example, a main window with its top-left corner at (100, 50) puts the form at
            ' (410, 225).
            dialogy.Location = New System.Drawing.Point(windowRect.Left + 310, windowRect.Top + 175)
            dialogy.Show(New PeltaTia.WindowsHandler())
        End If
        ' These defaults survive only when the document holds no stored configuration, because
        ' GetConfigFromDs then replaces the whole object.
        Dim StConfig As New SupportConfig
        StConfig.HorizontalDistance = 500
        StConfig.VerticalDistance = 3000
        StConfig.LinkModel = "当前工程"
        GetConfigFromDs(doc, StConfig)
        While (True)
            Dim list = PickPointOnElement()
            If (list IsNot Nothing AndAlso list.Count > 0) Then
                ' Each pass places supports for one picked set; a True result asks for another
                ' pick, while a False result or a cancelled pick (Nothing) falls through to Exit
                ' While.
                Dim mark As Boolean = dialogy.CreatePipe(list, FamilySymbol1, FamilySymbol2, StConfig)
                If (mark) Then
                    Continue While
                End If
            End If

            Exit While
        End While

        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' StConfig is passed ByRef so the stored object can replace the caller's instance; the
    ''' transaction is opened and committed around the DataStorage lookup, which is keyed by the
    ''' enum member's name.
    ''' </summary>
    Public Shared Sub GetConfigFromDs(ByVal doc As Document, ByRef StConfig As SupportConfig)
        Using t As Transaction = New Transaction(doc)
            t.Start("get config")
            Dim bll = New DataStorageBLL(doc)
            Dim ds As DataStorage = bll.GetDataStorage([Enum].GetName(GetType(DataStorageType), DataStorageType.MEPCurveSupportConfig))
            If (ds IsNot Nothing) Then
                Dim st As SupportConfig = ds.Get(Of SupportConfig)()
                ' A storage entry that holds no SupportConfig leaves the caller's defaults in
                ' place.
                If (st IsNot Nothing) Then StConfig = st
            End If
            t.Commit()
        End Using
    End Sub
    Function GetFamilySymbol(symbolName As String) As FamilySymbol
        ' Matches the first FamilySymbol whose type name equals symbolName exactly, with a
        ' case-sensitive comparison.
        Dim representS As Element = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).FirstOrDefault(Function(fs) fs.Name.Equals(symbolName))
        ' Family files are looked up under App.RootPath\RFA\<Revit version
        ' number>\支吊架族\<symbolName>.rfa.
        Dim StPath As String = Path.Combine(App.RootPath, "RFA\" & RevitDevHelper.RevitData.Revit.App.VersionNumber & "\支吊架族\")
        Using t As New Transaction(doc, "load family")
            t.Start()
        If (representS Is Nothing) Then
            Dim strPath = Path.Combine(StPath, String.Format("{0}.rfa", symbolName))
            If File.Exists(strPath) Then
                ' The load result is not checked; the model is searched again instead, so a file
                ' that contains no type named symbolName still leaves representS as Nothing.
                Dim familySuccess = doc.LoadFamily(Path.Combine(StPath, String.Format("{0}.rfa", symbolName)))
                representS = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).FirstOrDefault(Function(fs) fs.Name.Equals(symbolName))
            End If
        End If
        ' Revit requires a family symbol to be active before instances of it can be placed, so the
        ' symbol is activated here, inside the transaction.
        If (representS IsNot Nothing) Then DirectCast(representS, FamilySymbol).Activate()
            t.Commit()
        End Using
        Return representS
    End Function
    ''' <summary>
    '''     选择点
    ''' </summary>
    Public Function PickPointOnElement() As List(Of Reference)
        Dim selFilter As SelectFilter = New SelectFilter(New List(Of Type) From {GetType(Autodesk.Revit.DB.Plumbing.Pipe), GetType(Autodesk.Revit.DB.Mechanical.Duct), GetType(Autodesk.Revit.DB.Electrical.CableTray)})
        Dim pickPoints As IList(Of Reference) = Nothing
        Try
            pickPoints = uiDoc.Selection.PickObjects(ObjectType.Element, selFilter)
            If (pickPoints IsNot Nothing AndAlso pickPoints.Count > 0) Then
                Dim ptsrv = New MEPCurveSupportBLL(doc, pickPoints, Nothing)
                Return pickPoints
            Else
                MessageBox.Show("未选择管线")
                pickPoints = PickPointOnElement()
            End If
            Return pickPoints
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
