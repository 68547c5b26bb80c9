' Declares the controls of a DevExpress-based Windows Forms form, plus the objects it keeps while
' open. The controls include a banded grid view with its bands, columns and shared cell editors,
' bar buttons, a panel, a tool strip and a button edit. Every control is a WithEvents field, so
' handler methods in this partial class that use Handles clauses stay attached even when a field
' is given a new instance. The designer-marked class also keeps the components container, which
' holds designer-created components so they can be disposed with the form.
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.AzCommon3D.AzControl.QuotaNavigateControl
Imports RaldaZa.NetExtension.CommonEx
Imports RaldaZa.NetExtension.ControlEx
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports RaldaZa.NetExtension.Document.DataSet
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MatchConditionEditForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The banded grid view places its columns inside GridBand headers, so both the bands and the
    ''' columns declared below are needed to set its layout.
    ''' </summary>
    Friend WithEvents bvwQuotaCondition As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView
    Friend WithEvents GridBand1 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gdcQuotaSerialNum As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents GridBand2 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gdcQuotaCode As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents GridBand3 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gdcQuotaName As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents GridBand4 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gdcQuotaKeyword As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents GridBand5 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents GridBand6 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gdcQuotaLeftOperand As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    ''' <summary>
    ''' A repository item is an editor template rather than a live control, and the grid creates the
    ''' actual editor from it when a cell is edited. Because of this, one instance can be assigned
    ''' to more than one column.
    ''' </summary>
    Friend WithEvents riTxtQuotaOperand As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents GridBand7 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gdcQuotaOperator As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    ''' <summary>
    ''' A RepositoryItemComboBox editor lets the cell take a typed value or one picked from its
    ''' Items list. Its value is not limited to the list unless its text editing is turned off.
    ''' </summary>
    Friend WithEvents riCboQuotaLogicOperator As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents GridBand8 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gdcQuotaRightOperand As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents GridBand9 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gdcQuotaComponentType As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents GridBand10 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gdcQuotaDelete As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    ''' <summary>
    ''' A RepositoryItemPictureEdit editor shows an image inside a grid cell, so a column can
    ''' display an icon instead of text.
    ''' </summary>
    Friend WithEvents riImageDelect As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Friend WithEvents riCboQuotaRightOperand As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    ''' <summary>
    ''' Bar button items report clicks through their ItemClick event. Because they are declared
    ''' WithEvents, handlers for barBtnDelect, barBtnMoveUp, barBtnMoveDown and barBtnQuickMove can
    ''' bind to that event.
    ''' </summary>
    Friend WithEvents barBtnDelect As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnMoveUp As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnMoveDown As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' This second group of bands, prefixed gbd, is a set of fields separate from GridBand1 to
    ''' GridBand10. A band only shows once it is added to a banded view's Bands collection.
    ''' </summary>
    Friend WithEvents gbdSerialNum As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gbdBillItemCode As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gbdBillItemName As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gbdKeyword As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gbdCondition As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gbdBillLeftOperand As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gbdBillOperator As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gbdBillRightOperand As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gbdBillComponentType As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents gbdBillRemove As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents barBtnQuickMove As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tspTreeMenu As ToolStrip
    Friend WithEvents tspBtnOpen As ToolStripButton
    Friend WithEvents tspBtnClose As ToolStripButton
    ''' <summary>
    ''' A ButtonEdit is a text box with embedded buttons, and clicks on those buttons are raised
    ''' through its ButtonClick event.
    ''' </summary>
    Friend WithEvents btnEditSearch As DevExpress.XtraEditors.ButtonEdit

    ''' <summary>
    ''' These four fields are ReadOnly, so only a field initializer or a constructor of this class
    ''' can assign them, and no other member can replace them afterwards.
    ''' </summary>
    Private ReadOnly _billQuotaManager As BillQuotaManager
    Private ReadOnly billQuotaManagerView As BillQuotaManagerView
    ''' <summary>
    ''' ReadOnly fixes only the reference, so columns can still be added to or removed from this set
    ''' at any time. A HashSet holds each GridColumn at most once. Adding a column that is already
    ''' present leaves the set unchanged and makes Add return False.
    ''' </summary>
    Private ReadOnly hashMergeColumn As HashSet(Of GridColumn)

End Class
