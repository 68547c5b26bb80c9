' Runs the single-pick variant of branch pipe support placement. It loads and activates the same
' two support types as BranchPipeSupportClass. It then shows or reactivates
' PickBranchPipeSupportForm near the Revit main window. The configuration starts from defaults and
' is replaced through BranchPipeSupportClass.GetConfigFromDs when one is stored. Each pass of the
' loop picks one element, checks that it has a 直径 parameter, and hands it with the document to the
' form's CreatePipe. The loop ends on a cancelled pick or when CreatePipe returns False.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitDevHelper
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
<Transaction(TransactionMode.Manual)> Public Class PickBranchPipeSupportClass : Implements IExternalCommand
    Dim doc As Document
    Dim uiDoc As UIDocument
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        doc = commandData.Application.ActiveUIDocument.Document
        uiDoc = commandData.Application.ActiveUIDocument
        RevitData.Revit.InitData(commandData)
        ExterEventHandler.Register()
        Dim FamilySymbol1 As FamilySymbol = GetFamilySymbol("侧抱支架")
        Dim FamilySymbol2 As FamilySymbol = GetFamilySymbol("防晃支架")

        Dim dialogy = New PickBranchPipeSupportForm()
        ' The UI document is set on the new form before any check; when an existing form is reused
        ' instead, that form keeps whatever uidoc it already had.
        dialogy.uidoc = uiDoc
        Dim forms = Application.OpenForms
        Dim checkform = forms(dialogy.Name)
        Dim screenPtr = Process.GetCurrentProcess.MainWindowHandle
        Dim windowRect As AnalogButton.RECT
        ' The main window bounds fill windowRect, which places a newly shown form 310 pixels right
        ' and 175 pixels down from the window's top-left corner.
        Dim boolv = AnalogButton.AnalogButton.GetWindowRect(screenPtr, windowRect)


        If (checkform IsNot Nothing AndAlso TypeOf checkform Is PickBranchPipeSupportForm) Then
            dialogy.Close()
            checkform.Activate()
            ' Later CreatePipe calls go to the form already on screen; the TypeOf test guarantees
            ' this cast.
            dialogy = checkform
        Else
            dialogy.StartPosition = FormStartPosition.Manual
            dialogy.Location = New System.Drawing.Point(windowRect.Left + 310, windowRect.Top + 175)

            dialogy.Show(New PeltaTia.WindowsHandler())
        End If
        ' Unlike the multi-pick command, LinkModel is not set here, so without a stored
        ' configuration it keeps the SupportConfig default.
        Dim StConfig As New SupportConfig
        StConfig.HorizontalDistance = 500
        StConfig.VerticalDistance = 3000

        BranchPipeSupportClass.GetConfigFromDs(doc, StConfig)
        While (True)
            Dim item = PickPointOnElement()
            ' A cancelled pick returns Nothing and drops to Exit While, ending the command.
            If (item IsNot Nothing) Then

                Dim pipe As Element = doc.GetElement(item.ElementId)
                ' An element without a parameter named 直径 (ducts and trays lacking it) is refused,
                ' and the user picks again; the supports already placed stay.
                Dim dia = pipe.LookupParameter("直径")

                If (dia Is Nothing) Then
                    MsgBox("请选择合适的管道")
                    Continue While
                End If
                ' After a placement, looping continues only while CreatePipe returns True.
                Dim mark As Boolean = dialogy.CreatePipe(item, FamilySymbol1, FamilySymbol2, StConfig, doc)

                If (mark) Then
                    Continue While
                End If
            End If

            Exit While
        End While

        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' Finds a FamilySymbol by exact, case-sensitive type name. If it is missing, the method loads
    ''' &lt;symbolName&gt;.rfa from App.RootPath\RFA\&lt;Revit version number&gt;\支吊架族 and searches
    ''' again. A symbol that is found is activated inside the transaction so that it can be placed.
    ''' When neither the model nor the file provides the type, the result is Nothing.
    ''' </summary>
    Function GetFamilySymbol(symbolName As String) As FamilySymbol
        Dim representS As Element = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).FirstOrDefault(Function(fs) fs.Name.Equals(symbolName))
        Dim StPath As String = Path.Combine(App.RootPath, "RFA\" & RevitData.Revit.App.VersionNumber & "\支吊架族\")
        Using t As New Transaction(doc, "load family")
            t.Start()
        If (representS Is Nothing) Then
            Dim strPath = Path.Combine(StPath, String.Format("{0}.rfa", symbolName))
            If File.Exists(strPath) Then
                Dim familySuccess = doc.LoadFamily(Path.Combine(StPath, String.Format("{0}.rfa", symbolName)))
                representS = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).FirstOrDefault(Function(fs) fs.Name.Equals(symbolName))
            End If
        End If
        If (representS IsNot Nothing) Then DirectCast(representS, FamilySymbol).Activate()
            t.Commit()
        End Using
        Return representS
    End Function
    ''' <summary>
    '''     选择点
    ''' </summary>
    Public Function PickPointOnElement() As Reference
        Dim selFilter As SelectFilter = New SelectFilter(New List(Of Type) From {GetType(Autodesk.Revit.DB.Plumbing.Pipe), GetType(Autodesk.Revit.DB.Mechanical.Duct), GetType(Autodesk.Revit.DB.Electrical.CableTray)})
        Dim pickPoints As Reference = Nothing
        Try
            pickPoints = uiDoc.Selection.PickObject(ObjectType.Element, selFilter)
            If (pickPoints IsNot Nothing) Then
                Dim list As New List(Of Reference) From {pickPoints}
                Dim ptsrv = New MEPCurveSupportBLL(doc, list, Nothing)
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
