' Warns that a component's bill list from the imported project already exists in this project,
' showing the component's class and name, and writes the user's choice back into the caller's
' DataCopyFrom. Call init before showing the dialog, because the load handler queries by the
' component id set there.
Imports sqldb

Public Class CopyQdCl

    Private g_dbOut As New DbClass
    Private g_dbCur As DbClass = g_db

    Private outcptid As Integer
    Private curcptid As Integer

    Private fm As DataCopyFrom


    ''' <summary>
    ''' Only the out connection and out id are read in this class.
    ''' </summary>
    Sub init(ByVal out As DbClass, ByVal cur As DbClass, ByVal outid As Integer, ByVal curid As Integer, ByVal fm As DataCopyFrom)
        g_dbOut = out
        g_dbCur = cur
        outcptid = outid
        curcptid = curid
        Me.fm = fm
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim name As String = "", typename As String = ""
        GetName(name, typename)

        Me.Label2.Text = "导入工程的""" & typename & "+" & name & """构件所套的清单本工程已存在"
    End Sub

    Private Sub GetName(ByRef name As String, ByRef typename As String)
        Dim sql As String = "select a.name,b.typename from pub_cpt_item  a, pub_cpt_class b where a.id=? "
        g_dbOut.SqlParameters.Clear()
        g_dbOut.SqlParameters.Add(outcptid, Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing
        ' On query failure or no matching row, both names stay empty, so the label shows just "+"
        ' between the quotes.
        If Not g_dbOut.QueryInterfacePara(sql, ds, "导出文件出错！") Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        name = ds.Tables(0).Rows(0)(0)
        typename = ds.Tables(0).Rows(0)(1)

    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        ' The radio names map to fm.index 0, 1 and 2; if none is checked, index is left unchanged.
        For Each c In GroupBoxCheck.Controls
            If TypeOf c Is RadioButton Then
                If CType(c, RadioButton).Checked Then
                    If CType(c, RadioButton).Name = "RadioBtnCype" Then
                        fm.index = 0
                    ElseIf CType(c, RadioButton).Name = "RadioBtnNO" Then
                        fm.index = 1
                    ElseIf CType(c, RadioButton).Name = "RadioBtnAdd" Then
                        fm.index = 2
                    End If
                End If
            End If
        Next
        ' This only ever sets isonly to True, so an earlier True survives an unchecked box.
        If Me.CheckBox1.Checked Then
            fm.isonly = True
        End If
        Me.Close()
    End Sub


End Class
