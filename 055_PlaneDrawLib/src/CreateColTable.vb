' Revit command that opens the CreateTable form with the command data, active document and
' application, and shows it modelessly over the process main window when IsFromOpen returns False.
' The class also holds a helper that walks the floors from RevitDBOClass.GetRevitFloor and groups
' them by the value of a named property, so that a run of neighbouring floors with the same value
' becomes one DrawNameClass entry.
Imports System.Collections.Generic
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik
Imports RevitLibIxreVik
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class CreateColTable
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim frm As New CreateTable
        Dim app As Application = commandData.Application.Application
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim ts As New Transaction(doc, "everything")
        frm.commandData = commandData
        frm.doc = doc
        frm.app = app
        Dim mwHanle As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        If (IsFromOpen(frm)) = False Then


            frm.Show(System.Windows.Forms.Control.FromHandle(mwHanle))
        End If

        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' drawNameStteingDic must already hold a list under key, or the indexer throws
    ''' KeyNotFoundException. Only the last entry is compared, so just neighbouring floors merge:
    ''' values A, A, B, A on floors 1 to 4 give three entries, with FloorStr "1,2", "3" and "4".
    ''' </summary>
    Private Sub GetDrawStteing(ByVal key As String, ByRef drawNameStteingDic As System.Collections.Generic.Dictionary(Of String, List(Of DrawNameClass)))

        Dim floorLst As List(Of RevitLibIxreVik.FloorDefinition) = RevitDBOClass.GetRevitFloor(doc)
        For i As Integer = 0 To floorLst.Count - 1
            Dim ele As Autodesk.Revit.DB.Element = doc.GetElement(floorLst(i).mElementId)
            Dim drawName As String = RevitDBOClass.GetPropertyValue(ele, key, doc)
            ' Floors with an empty value are skipped without ending a run: A, empty, A on floors 1
            ' to 3 give one entry with FloorStr "1,3".
            If drawName <> "" Then
                Dim lst As List(Of DrawNameClass) = drawNameStteingDic(key)
                If lst.Count > 0 AndAlso lst(lst.Count - 1).DrawName = drawName Then
                    lst(lst.Count - 1).FloorStr += "," + floorLst(i).Number
                    lst(lst.Count - 1).ListId.Add(floorLst(i).mElementId)
                Else
                    '第一次建立，先新建一个类，赋值后再添加到明细
                    Dim DrawNameClass1 As New DrawNameClass
                    DrawNameClass1.ListId.Add(floorLst(i).mElementId)
                    DrawNameClass1.DrawName = drawName
                    DrawNameClass1.FloorStr = floorLst(i).Number
                    drawNameStteingDic(key).Add(DrawNameClass1)
                End If
            End If

        Next



    End Sub


End Class
