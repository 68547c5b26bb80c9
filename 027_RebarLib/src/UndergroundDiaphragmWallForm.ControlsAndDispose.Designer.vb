Partial Class UndergroundDiaphragmWallForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents ComboBoxEdit1 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents TextBox_GJLX As TextBox
    Friend WithEvents TextBox_ZLXMC As TextBox
    Friend WithEvents TextBox_GJMC As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label_SPJDS As Label
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents GridControl_SPFBJ As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView_SPFBJ As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents 段数 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 布置范围_SPFBJ As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 配筋信息_SPFBJ As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridControl_CZFBJ As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView_CZFBJ As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents 类型 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 计算长度 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 起步距离 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 配筋信息_CZFBJ As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Label_CZJLX As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents ComboBoxEdit_TQDDJ As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ComboBoxEdit_HJLB As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ComboBoxEdit_KZDJ As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ComboBoxEdit_BTMBHC As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ComboBoxEdit_YTMBHC As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ComboBoxEdit_SPJDS As DevExpress.XtraEditors.ComboBoxEdit
End Class
