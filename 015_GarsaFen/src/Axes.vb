' Places a set of grid lines at a point the user picks. After the lock check and a modal settings
' dialog, it snapshots the names of every existing Grid. It then hands the picked origin, those
' names and the dialog's AxesOrder to either an orthogonal or a radial-and-arc builder. The grids
' are created inside one transaction, and dimensions are added only after it commits.
' PubModule.m_Handler.m_Form acts as a busy flag shared with other commands: while it holds a
' form, commands that test it refuse to start.
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports GarsaFen.CreateGridsData
Imports FuncIxreVik

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class Axes
    Implements IExternalCommand

    ''' <summary>
    ''' Kept as fields rather than locals so the second IsLine branch, after Commit, reaches the
    ''' same builder that created the grids.
    ''' </summary>
    Private orthogonalData As CreateOrthogonalGridsData = Nothing
    Private radialAndArcData As CreateRadialAndArcGridsData = Nothing


    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' When Item1 of IsCheckMajor(21) is false, a notice dialog is shown and the command fails
        ' before any form or document access.
        If Not LockClass.WELSAVIOLockClass.IsCheckMajor(21).Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Autodesk.Revit.UI.Result.Failed
        End If
        Return CreateAxes(commandData)
    End Function

    ''' <summary>What the command runs once its licence check has passed.</summary>
    Private Function CreateAxes(commandData As ExternalCommandData) As Result
        ' Another command's form is still registered, so this one fails without showing its
        ' dialog.
        If PubModule.m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If
        Dim form = New CreateAxesForm
        ' Revit's main window is used as the dialog owner, so the modal form stays in front of
        ' Revit.
        Dim main_window_handle As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        If form.ShowDialog(Control.FromHandle(main_window_handle)) <> DialogResult.OK Then
            Return Result.Succeeded
        End If
        ' Registered only after OK, so cancelling the dialog leaves the handler free for other
        ' commands; let go once the grids are placed or the pick is cancelled.
        PubModule.m_Handler.m_Form = form
        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument
        ' Names are collected before any new grid exists and are passed to whichever builder is
        ' chosen below.
        Dim grids As ArrayList = GetAllLabelsOfGrids(doc)
        AddHandler app.ViewPrinting, AddressOf MouseMove

        Dim ptEleOrigin As XYZ = XYZ.Zero
        Try
            ' PickPoint throws when the user cancels the pick; the catch treats that as a normal
            ' end, not an error. Only X and Y of the picked point are used, so its Z is ignored.
            ptEleOrigin = uidoc.Selection.PickPoint()
        Catch ex As Exception
            PubModule.m_Handler.m_Form = Nothing
            Return Result.Succeeded
        End Try
        Dim trans = New Transaction(doc, "CreateGrids")
        trans.Start()
        ' Runs after the transaction has started and before AxesOrder is read by InitData.
        form.SetSqlData()
        If form.AxesOrder.IsLine Then '正交轴网
            ' The origin must be set before InitData, which receives the dialog's AxesOrder.
            orthogonalData = New CreateOrthogonalGridsData(commandData.Application, grids)
            orthogonalData.XOrigin = ptEleOrigin.X
            orthogonalData.YOrigin = ptEleOrigin.Y
            orthogonalData.InitData(form.AxesOrder)
            orthogonalData.CreateGrids()

        Else '弧形轴网
            radialAndArcData = New CreateRadialAndArcGridsData(commandData.Application, grids)
            radialAndArcData.XOrigin = ptEleOrigin.X
            radialAndArcData.YOrigin = ptEleOrigin.Y
            radialAndArcData.InitData(form.AxesOrder)
            radialAndArcData.CreateGrids()
        End If
        ' Dimensions are created after this commit, so they work on grids already in the document
        ' rather than inside the CreateGrids transaction.
        trans.Commit()

        If form.AxesOrder.IsLine Then '正交轴网
            orthogonalData.CreateGridsDimension()
        Else '弧形轴网
            radialAndArcData.CreateGridsDimension()
        End If
        PubModule.m_Handler.m_Form = Nothing
        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' Walks every element of class Grid and returns its Name. An empty model gives an empty list,
    ''' and duplicate names are kept as found.
    ''' </summary>
    Private Shared Function GetAllLabelsOfGrids(document As Document) As ArrayList
        Dim labels As ArrayList = New ArrayList()
        Dim gridCollector = New FilteredElementCollector(document)
        Dim gridIterator = gridCollector.OfClass(GetType(Grid)).GetElementIterator()
        gridIterator.Reset()

        While gridIterator.MoveNext()
            Dim grid As Grid = TryCast(gridIterator.Current, Grid)
            If grid IsNot Nothing Then
                labels.Add(grid.Name)
            End If
        End While

        Return labels
    End Function
    ''' <summary>
    ''' Attached to ViewPrinting in CreateAxes. Its body only changes a local counter, so it leaves
    ''' no state behind.
    ''' </summary>
    Public Sub MouseMove(sender As Object, args As Autodesk.Revit.DB.Events.ViewPrintingEventArgs)
        Dim x As Integer = 0
        x += 1
        x += 2
    End Sub
End Class
