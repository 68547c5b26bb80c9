' Drives the physical quantity tree list's editing side. It filters nodes by search text, sets
' which toolbar edit buttons are enabled and visible, shows or hides the wiring columns, and turns
' a double-click into a request to locate graphics. SetEditButtonVisible decides which buttons
' appear, from the current quantity item's custom-group flag and speciality category.
' SetEditButtonEnable decides which of them can be clicked, from the same item, the clipboard's
' custom data format and the focused row. Both methods read the shared _physicalQuantityItem field
' and treat Nothing as having no item loaded.
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.EventArg
Imports DevExpress.XtraBars
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Nodes.Operations
Imports RaldaZa.AzCommon3D.AzData

Namespace AzControl
Partial Public Class PhysicalQuantityReport
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Handler signature for requests to locate graphics; the arguments carry the array of graphic
    ''' id strings built in the double-click handler below.
    ''' </summary>
    Public Delegate Sub NeedLocateGraphicsEventHandler(ByVal sender As Object, ByVal e As EventArg.GraphicIdsEventArgs)

    Public Delegate Sub SummedSelectedNodeDataEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Tree-list operation whose Execute is called for each visited node; it collects the nodes
    ''' whose text fields match, and the caller reads Result once the walk is done.
    ''' </summary>
    Private Class PhysicalDataFilter
        Inherits TreeListOperation
        ''' <summary>
        ''' Kept exactly as passed in; no case change happens in this class, so matching relies on
        ''' the caller's texts already being in upper case to meet the upper-cased fields.
        ''' </summary>
        Private searchTexts As String()

        Public Sub New(ByVal searchTexts As String())
            Me.searchTexts = searchTexts
        End Sub

        ''' <summary>
        ''' Grows across every Execute call on the same instance and is never cleared here, so each
        ''' search needs a new filter.
        ''' </summary>
        Public ReadOnly Property Result As List(Of TreeListNode) = New List(Of TreeListNode)

        Public Overrides Sub Execute(ByVal node As TreeListNode)
            Dim name As String = UCase(node.GetValue("Name").ToString())
            Dim formula As String = UCase(node.GetValue("Formula").ToString())
            Dim remark As String = UCase(node.GetValue("Remark").ToString())
            Dim wiringModel As String = ""
            ' WiringModel may be Nothing; the value then stays an empty string, so the Contains
            ' checks below do not fail on a null reference.
            Dim wiringModelObject As Object = node.GetValue("WiringModel")
            If wiringModelObject IsNot Nothing Then
                wiringModel = UCase(wiringModelObject.ToString())
            End If
            For Each searchText As String In searchTexts
                ' A node is kept when any one search text occurs in any of the four fields, which
                ' are upper-cased like the texts. For example, texts {"YJV","DN50"} and a Name of
                ' "YJV-4x25" add the node once, on the first text.
                If (Not name.Contains(searchText)) AndAlso (Not formula.Contains(searchText)) AndAlso (Not wiringModel.Contains(searchText)) AndAlso (Not remark.Contains(searchText)) Then
                    Continue For
                End If
                Result.Add(node)
                Exit For

            Next
        End Sub
    End Class

    ''' <summary>
    ''' 设置编辑按钮的可用性
    ''' </summary>
    Private Sub SetEditButtonEnable()

        ' Enables the toolbar edit buttons from the current quantity item, the clipboard and the
        ' focused row. Without an item both paste-to buttons are off. With one, paste-to follows
        ' CanPaste, and paste-other-project-to follows whether the clipboard holds data in the
        ' custom RaldaZa.Azsl.PhysicalData format.
        If Me._physicalQuantityItem Is Nothing Then
            Me.barBtnPasteTo.Enabled = False
            Me.barBtnPasteOtherProjectDataTo.Enabled = False
        Else
            Me.barBtnPasteTo.Enabled = Me._physicalQuantityItem.CanPaste()
            Me.barBtnPasteOtherProjectDataTo.Enabled = Clipboard.ContainsData("RaldaZa.Azsl.PhysicalData")
        End If
        If Me._physicalQuantityItem Is Nothing Then
            Me.barBtnPaste.Enabled = False
        End If
        ' Only a focused row that is component data turns the row buttons on. No focused row, or a
        ' row that is not component data, falls to the Else branch, which turns off every
        ' row-level button, including paste.
        Dim focusedQuantity As PhysicalQuantity = Me.tlPhysicalQuantity.GetFocusedRow()
        If focusedQuantity IsNot Nothing AndAlso focusedQuantity.IsComponentData Then
            Me.barBtnPaste.Enabled = Me._physicalQuantityItem.CanPaste() AndAlso focusedQuantity.IsComponentData
            ' isTrue is False only when the parent is itself a PhysicalQuantity marked as
            ' component data. Example: a component row whose parent is of another type, or has no
            ' parent, enables delete and all inserts. A component row nested under another
            ' component row disables them, though paste may still be on.
            Dim isTrue As Boolean = focusedQuantity.Parent Is Nothing OrElse Not TypeOf focusedQuantity.Parent Is PhysicalQuantity OrElse Not CType(focusedQuantity.Parent, PhysicalQuantity).IsComponentData
            Me.barBtnDelete.Enabled = isTrue
            Me.barBtnInsert.Enabled = isTrue
            Me.barBtnInsertTerminal.Enabled = isTrue
            Me.barBtnInsertCableHeader.Enabled = isTrue
            Me.barBtnInsertWiringPipe.Enabled = isTrue
            Me.barBtnInsertGeneralWiring.Enabled = isTrue
            Me.barBtnInsertGeneralPipe.Enabled = isTrue
            Me.barBtnInsertPipeValve.Enabled = isTrue
            Me.barBtnInsertAirDuct.Enabled = isTrue
            Me.barBtnInsertAirPipe.Enabled = isTrue
            Me.barBtnInsertAirValve.Enabled = isTrue
            Me.barBtnInsertAirVent.Enabled = isTrue
            Me.barBtnInsertVentilationFan.Enabled = isTrue
            ' Same clipboard format check as the paste-to button, applied here to pasting onto the
            ' focused row.
            Me.barBtnPasteOtherProjectData.Enabled = Clipboard.ContainsData("RaldaZa.Azsl.PhysicalData")
        Else
            Me.barBtnPaste.Enabled = False
            Me.barBtnDelete.Enabled = False
            Me.barBtnInsert.Enabled = False
            Me.barBtnInsertTerminal.Enabled = False
            Me.barBtnInsertCableHeader.Enabled = False
            Me.barBtnInsertWiringPipe.Enabled = False
            Me.barBtnInsertGeneralWiring.Enabled = False
            Me.barBtnInsertGeneralPipe.Enabled = False
            Me.barBtnInsertPipeValve.Enabled = False
            Me.barBtnInsertAirDuct.Enabled = False
            Me.barBtnInsertAirPipe.Enabled = False
            Me.barBtnInsertAirValve.Enabled = False
            Me.barBtnInsertAirVent.Enabled = False
            Me.barBtnInsertVentilationFan.Enabled = False
            Me.barBtnPasteOtherProjectData.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' 设置编辑按钮的可见性
    ''' </summary>
    Private Sub SetEditButtonVisible()
        ' With no item loaded, the buttons keep whatever visibility they already had.
        If Me._physicalQuantityItem Is Nothing Then
            Return
        End If
        ' Custom-group summing hides cut, copy, paste, every fill button and every insert button.
        ' Delete is not touched here, and the early return skips the speciality category rules.
        If Me._physicalQuantityItem.SumByCustomGroup Then
            Me.barBtnInsert.Visibility = BarItemVisibility.Never
            Me.barBtnMultipleFill.Visibility = BarItemVisibility.Never
            Me.barBtnCut.Visibility = BarItemVisibility.Never
            Me.barBtnCopy.Visibility = BarItemVisibility.Never
            Me.barBtnPaste.Visibility = BarItemVisibility.Never
            Me.barBtnPasteTo.Visibility = BarItemVisibility.Never
            Me.barBtnPasteOtherProjectData.Visibility = BarItemVisibility.Never
            Me.barBtnPasteOtherProjectDataTo.Visibility = BarItemVisibility.Never
            Me.barBtnReserveFill.Visibility = BarItemVisibility.Never
            Me.barBtnCalcFill.Visibility = BarItemVisibility.Never
            Me.barBtnFactorFill.Visibility = BarItemVisibility.Never
            Me.barBtnInsertTerminal.Visibility = BarItemVisibility.Never
            Me.barBtnInsertCableHeader.Visibility = BarItemVisibility.Never
            Me.barBtnInsertWiringPipe.Visibility = BarItemVisibility.Never
            Me.barBtnInsertGeneralWiring.Visibility = BarItemVisibility.Never
            Me.barBtnInsertAirDuct.Visibility = BarItemVisibility.Never
            Me.barBtnInsertGeneralPipe.Visibility = BarItemVisibility.Never
            Me.barBtnInsertPipeValve.Visibility = BarItemVisibility.Never
            Me.barBtnInsertAirPipe.Visibility = BarItemVisibility.Never
            Me.barBtnInsertAirValve.Visibility = BarItemVisibility.Never
            Me.barBtnInsertAirVent.Visibility = BarItemVisibility.Never
            Me.barBtnInsertVentilationFan.Visibility = BarItemVisibility.Never
            Return
        Else
            ' Cut, copy, insert, multiple fill, calc fill and all paste buttons are shown for any
            ' category. Reserve fill, factor fill and the type-specific insert buttons then depend
            ' on the project's speciality category.
            Me.barBtnCut.Visibility = BarItemVisibility.Always
            Me.barBtnCopy.Visibility = BarItemVisibility.Always
            Me.barBtnInsert.Visibility = BarItemVisibility.Always
            Me.barBtnMultipleFill.Visibility = BarItemVisibility.Always
            Me.barBtnCalcFill.Visibility = BarItemVisibility.Always
            Me.barBtnPaste.Visibility = BarItemVisibility.Always
            Me.barBtnPasteTo.Visibility = BarItemVisibility.Always
            Me.barBtnPasteOtherProjectData.Visibility = BarItemVisibility.Always
            Me.barBtnPasteOtherProjectDataTo.Visibility = BarItemVisibility.Always
            ' For 电气工程, reserve fill, factor fill and the terminal, cable header, wiring pipe and
            ' general wiring inserts are shown, while the general pipe, pipe valve and air inserts
            ' are hidden.
            If Me._physicalQuantityItem.KindProject.SpecialityCategory = AzSpecialityCategory.电气工程 Then
                Me.barBtnReserveFill.Visibility = BarItemVisibility.Always
                Me.barBtnFactorFill.Visibility = BarItemVisibility.Always
                Me.barBtnInsertTerminal.Visibility = BarItemVisibility.Always
                Me.barBtnInsertCableHeader.Visibility = BarItemVisibility.Always
                Me.barBtnInsertWiringPipe.Visibility = BarItemVisibility.Always
                Me.barBtnInsertGeneralWiring.Visibility = BarItemVisibility.Always
                Me.barBtnInsertAirDuct.Visibility = BarItemVisibility.Never
                Me.barBtnInsertGeneralPipe.Visibility = BarItemVisibility.Never
                Me.barBtnInsertPipeValve.Visibility = BarItemVisibility.Never
                Me.barBtnInsertAirPipe.Visibility = BarItemVisibility.Never
                Me.barBtnInsertAirValve.Visibility = BarItemVisibility.Never
                Me.barBtnInsertAirVent.Visibility = BarItemVisibility.Never
                Me.barBtnInsertVentilationFan.Visibility = BarItemVisibility.Never
            Else
                ' For any other category the electrical-only fill and insert buttons are hidden,
                ' and the general pipe and pipe valve inserts are shown at the end of this branch.
                Me.barBtnReserveFill.Visibility = BarItemVisibility.Never
                Me.barBtnFactorFill.Visibility = BarItemVisibility.Never
                Me.barBtnInsertTerminal.Visibility = BarItemVisibility.Never
                Me.barBtnInsertCableHeader.Visibility = BarItemVisibility.Never
                Me.barBtnInsertWiringPipe.Visibility = BarItemVisibility.Never
                Me.barBtnInsertGeneralWiring.Visibility = BarItemVisibility.Never
                If Me._physicalQuantityItem.KindProject.SpecialityCategory = AzSpecialityCategory.电气工程 Then
                    Me.barBtnInsertAirDuct.Visibility = BarItemVisibility.Always
                    Me.barBtnInsertAirPipe.Visibility = BarItemVisibility.Always
                    Me.barBtnInsertAirValve.Visibility = BarItemVisibility.Always
                    Me.barBtnInsertAirVent.Visibility = BarItemVisibility.Always
                    Me.barBtnInsertVentilationFan.Visibility = BarItemVisibility.Always
                Else
                    Me.barBtnInsertAirDuct.Visibility = BarItemVisibility.Never
                    Me.barBtnInsertAirPipe.Visibility = BarItemVisibility.Never
                    Me.barBtnInsertAirValve.Visibility = BarItemVisibility.Never
                    Me.barBtnInsertAirVent.Visibility = BarItemVisibility.Never
                    Me.barBtnInsertVentilationFan.Visibility = BarItemVisibility.Never
                End If
                Me.barBtnInsertGeneralPipe.Visibility = BarItemVisibility.Always
                Me.barBtnInsertPipeValve.Visibility = BarItemVisibility.Always
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the three wiring columns together, so their visibility always matches.
    ''' </summary>
    Private Sub SetElecColumnVisible(ByVal isVisible As Boolean)
        Me.tlcWiringModel.Visible = isVisible
        Me.tlcWiringCount.Visible = isVisible
        Me.tlcWiringQuantity.Visible = isVisible
    End Sub

#Region "事件"
    ''' <summary>
    ''' Double-clicking a component-data row asks listeners to locate its graphics. Each
    ''' SingleQuantityItem contributes its GraphicId as a string, so a row with three items raises
    ''' one event carrying three ids. With no focused node, or on a row that is not component data,
    ''' nothing is raised.
    ''' </summary>
    Private Sub tlPhysicalQuantity_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles tlPhysicalQuantity.DoubleClick
        Dim node As TreeListNode = Me.tlPhysicalQuantity.FocusedNode
        If node Is Nothing Then
            Return
        End If
        Dim quantity As PhysicalQuantity = Me.tlPhysicalQuantity.GetDataRecordByNode(node)
        If Not quantity.IsComponentData Then
            Return
        End If
        Dim graphicIds As String() = quantity.SingleQuantityItem.Select(Function(x) x.GraphicId.ToString()).ToArray()
        RaiseEvent NeedLocateGraphics(Me, New EventArg.GraphicIdsEventArgs(graphicIds))
    End Sub
#End Region

End Class
End Namespace
