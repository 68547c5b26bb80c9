' DoorWinTagClass (门窗标记), moved whole and verbatim out of CommentlinesClass.vb: its window DoorWinTag waits on CreateStairsFrm (PlaneDrawLib.vbproj).
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms
Imports System.Windows
Imports RevitLibIxreVik
Imports FuncIxreVik
''' <summary>
''' 门窗标记
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DoorWinTagClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ''' <summary>
        ''' 门窗标记
        ''' </summary>
        ''' <param name="commandData"></param>
        ''' <param name="message"></param>
        ''' <param name="elements"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim frm As New DoorWinTag
        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim hwnd As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        frm.doc = doc
        ' The form is shown only when IsFromOpen returns False.
        If PlanDrawPublicClass.IsFromOpen(frm) = False Then
            ' Modeless and owned by the Revit main window, so Execute returns at once while
            ' the form stays open.
            frm.Show(Control.FromHandle(hwnd))
        End If
        Return Result.Succeeded
    End Function
End Class
