' Draws a yellow circle whose radius comes from parameter tables, builds small labelled text
' boxes, and sorts an integer array while carrying a parallel key array. DrawEllipse reads the
' parameter rows for graphyid and takes the id in the third column of row i. It then looks that id
' up in the graphy table or the item table, depending on IsMap. DrawDLCTText adds one text box per
' call to the caller's array and stores id in index under the new array length, which keeps array
' position and collection key in step.
Option Strict Off
Option Explicit On

Imports CadLib.Math2D
Imports CadLib.Lang

Partial Public Class FuncGraphyClass

    '绘制圆形
    Private Sub DrawEllipse(ByVal i As Integer, ByVal graphyid As Integer, ByVal pid As Integer)
        Dim pDataSets As System.Data.DataSet = Nothing
        Dim ssql As String
        ' The placeholder is bound to graphyid, not pid; a failed query or an empty result ends
        ' the method without drawing.
        ssql = "select * from pub_cpt_ZDYgraphy_param where pid=?"
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(graphyid)
        If PubModule.g_db.QueryInterfacePara(ssql, pDataSets) = False Then
            Exit Sub
        End If
        If pDataSets.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        Dim id As Integer
        ' i must be a valid row index, since only an empty table is checked.
        id = pDataSets.Tables(0).Rows(i)(2)
        Dim value As Integer = 0
        ' IsMap picks where the radius comes from: graphy-level values keyed by graphyid, or
        ' item-level values keyed by pid.
        If IsMap = True Then
            Dim pDataSets2 As System.Data.DataSet = Nothing
            ssql = "select value from pub_cpt_graphy_param where pid=? and id=?"
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.SqlParameters.Add(graphyid)
            PubModule.g_db.SqlParameters.Add(id)
            If PubModule.g_db.QueryInterfacePara(ssql, pDataSets2) = False Then
                Exit Sub
            End If
            value = pDataSets2.Tables(0).Rows(0)(0)
        Else
            Dim pDataSets2 As System.Data.DataSet = Nothing
            ssql = "select value from pub_cpt_item_param where pid=? and id=?"
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.SqlParameters.Add(pid)
            PubModule.g_db.SqlParameters.Add(id)
            If PubModule.g_db.QueryInterfacePara(ssql, pDataSets2) = False Then
                Exit Sub
            End If
            value = pDataSets2.Tables(0).Rows(0)(0)
        End If

        ' The value is scaled by Rate and stored back as an integer. A value of 40 with Rate 2
        ' gives radius 20, a box that starts 20 left of and 20 above the centre, and a size of 40
        ' by 40.
        value = value / Rate
        g.DrawEllipse(System.Drawing.Pens.Yellow, CInt(CenterPt.X - PictruePt.X / Rate - value), CInt(CenterPt.Y + PictruePt.Y / Rate - value), 2 * value, 2 * value)
    End Sub
    ''' <summary>
    ''' Sorts values ascending, swapping key at the same positions. Values {3,1,2} with key
    ''' {10,20,30} end as {1,2,3} with key {20,30,10}. Sorting happens in place, and revalues and
    ''' rekey refer to those same arrays.
    ''' </summary>
    Public Sub ArrangeValue(ByVal values As Integer(), ByVal key As Integer(), ByRef revalues As Integer(), ByRef rekey As Integer())
        Dim i As Integer, j As Integer
        For i = 1 To values.Length - 1
            For j = 0 To i - 1
                If values(i) < values(j) Then
                    Dim n As Integer
                    n = values(i)
                    values(i) = values(j)
                    values(j) = n
                    n = key(i)
                    key(i) = key(j)
                    key(j) = n
                End If
            Next j
        Next i
        revalues = values
        rekey = key
    End Sub
    Private Sub DrawDLCTText(ByVal graphyid As Integer, ByVal pid As Integer, ByVal plyValue As Integer, ByVal id As Integer, _
    ByVal pnlshow As System.Windows.Forms.Panel, ByRef index As Microsoft.VisualBasic.Collection, ByRef TextBox() As System.Windows.Forms.TextBox)
        Dim str As String = ""
        Dim i As Integer = 0
        If IsMap = True Then
            If TextBox Is Nothing Then
                ReDim TextBox(0)
            Else
                ReDim Preserve TextBox(TextBox.Length)
            End If
            TextBox(TextBox.Length - 1) = New System.Windows.Forms.TextBox
            TextBox(TextBox.Length - 1).Font = font
            TextBox(TextBox.Length - 1).BackColor = System.Drawing.Color.Black
            TextBox(TextBox.Length - 1).BorderStyle = System.Windows.Forms.BorderStyle.None
            TextBox(TextBox.Length - 1).ForeColor = System.Drawing.Color.LawnGreen
            TextBox(TextBox.Length - 1).Text = plyValue
            ' The name is the new array length, a 1-based position that matches the key used for
            ' index below.
            TextBox(TextBox.Length - 1).Name = TextBox.Length
            TextBox(TextBox.Length - 1).Location = New System.Drawing.Point(50, 0)
            ' Width is six pixels per character plus one spare; a value of 123 gives (3+1)*6 = 24
            ' pixels, at a fixed height of 14.
            i = (TextBox(TextBox.Length - 1).Text.Length + 1) * 6
            TextBox(TextBox.Length - 1).Size = New System.Drawing.Size(i, 14)
        Else
            If TextBox Is Nothing Then
                ReDim TextBox(0)
            Else
                ReDim Preserve TextBox(TextBox.Length)
            End If
            TextBox(TextBox.Length - 1) = New System.Windows.Forms.TextBox
            TextBox(TextBox.Length - 1).Font = font
            TextBox(TextBox.Length - 1).BackColor = System.Drawing.Color.Black
            TextBox(TextBox.Length - 1).BorderStyle = System.Windows.Forms.BorderStyle.None
            TextBox(TextBox.Length - 1).ForeColor = System.Drawing.Color.LawnGreen
            TextBox(TextBox.Length - 1).Text = plyValue
            TextBox(TextBox.Length - 1).Name = TextBox.Length
            TextBox(TextBox.Length - 1).Location = New System.Drawing.Point(50, 0)
            i = (TextBox(TextBox.Length - 1).Text.Length + 1) * 6
            TextBox(TextBox.Length - 1).Size = New System.Drawing.Size(i, 14)

        End If
        Dim value(0) As Integer
        value(0) = id
        ' The key is the array length converted to a string, and the item is a one-element array
        ' holding id. A key already in the collection raises an error, so index and TextBox must
        ' grow together.
        index.Add(value, TextBox.Length)
    End Sub

End Class
