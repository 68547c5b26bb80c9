' Dialog whose OK button copies every row of pub_cpt_countrule_Proper from one SQL Server Compact
' database file into the same table of another, replacing what the target held. Cancel just closes
' the dialog.
Imports System.Data.SqlServerCe
Public Class countruleProperDlg

#Region ":: ===============< CLASSES DECLARATION >=============="
#End Region
#Region ":: ===============< MEMBERS DECLARATION >=============="

#End Region
#Region ":: ===============< FORM LOAD/UNLOAD ROUTINES >=============="

#End Region
#Region ":: ===============< CONTROLS EVENT ROUTINES >=============="

    ''' <summary>
    ''' One DbClass serves both files. The dataset filled by QueryInterfacePara is read after the
    ''' second DbLogin, so the loop copies rows from memory, not from the first file.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim DbCadClass As SqlDB.DbClass
        Dim ds As DataSet
        Dim sql As String

        Dim DbCadStr As String = ""
        Dim strdbCad As String
        DbCadStr = "C:\Documents and Settings\Administrator\Application Data\SampleSoft\Data\Default\2.4\maindb.sdf"
        strdbCad = "C:\Documents and Settings\Administrator\Application Data\SampleSoft\Data\Default\maindb.sdf"

        DbCadClass = New SqlDB.DbClass()
        DbCadClass.DbLogin(DbCadStr, "YOUR_DB_PASSWORD")
        sql = "select * from pub_cpt_countrule_Proper"

        ds = Nothing
        DbCadClass.SqlParameters.Clear()
        DbCadClass.QueryInterfacePara(sql, ds, "")

        DbCadClass.DbLogin(strdbCad, "YOUR_DB_PASSWORD")
        ' The target table is emptied first, so an empty source leaves the target empty.
        sql = "delete from pub_cpt_countrule_Proper "
        DbCadClass.SqlParameters.Clear()
        DbCadClass.ExecSQLPara(sql, True, "", CommandType.Text)

        sql = "insert into pub_cpt_countrule_Proper values(?,?,?,?)"

        Dim index As Integer
        ' Only the first four columns of each row are bound, by position, to match the four
        ' placeholders. A source row with fewer columns throws on the index.
        For index = 0 To ds.Tables(0).Rows.Count - 1
            DbCadClass.SqlParameters.Clear()
            DbCadClass.SqlParameters.Add(ds.Tables(0).Rows(index)(0), Nothing, Nothing, Nothing)
            DbCadClass.SqlParameters.Add(ds.Tables(0).Rows(index)(1), Nothing, Nothing, Nothing)
            DbCadClass.SqlParameters.Add(ds.Tables(0).Rows(index)(2), Nothing, Nothing, Nothing)
            DbCadClass.SqlParameters.Add(ds.Tables(0).Rows(index)(3), Nothing, Nothing, Nothing)
            DbCadClass.ExecSQLPara(sql, True, "", CommandType.Text)
        Next

        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

#End Region



    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
End Class
