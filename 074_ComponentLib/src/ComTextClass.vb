' Joins nearby text items into longer strings. Key texts are grouped by exact angle, sorted along
' their direction and chained into rows lying on one line, and each remaining text then joins the
' row of its angle whose nearest member shares its line. Every row is cut wherever successive
' points lie more than comlen apart, and each run is concatenated into one text in textComCol.
' init must run first, and ComText empties both collections unless there are no key texts.
Imports System.Collections.Generic

Imports CadLib
Imports Func
Public Class ComTextClass
    ''' <summary>
    ''' These are references to the caller's collections, so ComText's removals empty them.
    ''' </summary>
    Public textKeycol, textcol As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' This is the largest gap between successive text points that ComTextList still joins.
    ''' </summary>
    Private comlen As Double = 500
    Public Sub init(ByVal keycol As Microsoft.VisualBasic.Collection, ByVal textcol As Microsoft.VisualBasic.Collection)
        textKeycol = keycol
        Me.textcol = textcol
    End Sub
    Public Sub ComText(ByRef textComCol As Microsoft.VisualBasic.Collection)
        ' With no key texts, textcol is left untouched.
        If textKeycol.Count = 0 Then Exit Sub
        'am文字组合
        Dim angle As Integer
        Dim amcol As New Microsoft.VisualBasic.Collection
        Dim amlistcol As Microsoft.VisualBasic.Collection
        Dim amlist As ArrayList
        Dim amlistTem As ArrayList
        Dim amtext, temtext As ComText
        Dim amCom As ComTextComparper
        Dim flagAngle As Boolean
        Dim mincoulen As Double
        Dim elenum As Integer
        Dim minid As Integer
        Dim coulen As Double
        Dim i As Integer = 1
        ' Removing item i keeps i at 1, which drains textKeycol into one ArrayList per exact
        ' angle, keyed by CStr(angle).
        Do While i <= textKeycol.Count
            amtext = CType(textKeycol.Item(i), ComText)
            flagAngle = False
            If Not amcol.Contains(CStr(amtext.angle)) Then
                amlist = New ArrayList
                amlist.Add(amtext)
                amcol.Add(amlist, CStr(amtext.angle))
            Else
                amlist = CType(amcol.Item(CStr(amtext.angle)), ArrayList)
                amlist.Add(amtext)
            End If
            textKeycol.Remove(i)
        Loop
        amlistcol = New Microsoft.VisualBasic.Collection
        Dim amlistTemcol As Microsoft.VisualBasic.Collection
        Dim txt As ComText
        For i = 1 To amcol.Count
            amlist = CType(amcol.Item(i), ArrayList)
            amCom = New ComTextComparper
            amlist.Sort(amCom)
            amlistTemcol = New Microsoft.VisualBasic.Collection
            txt = CType(amlist.Item(0), ComText)
            angle = txt.angle
            For j As Integer = 0 To amlist.Count - 1
                amtext = CType(amlist.Item(j), ComText)
                flagAngle = False
                ' A text joins the first row whose last member lies on its line, and otherwise
                ' opens a new row.
                For m As Integer = 1 To amlistTemcol.Count
                    temtext = CType((CType(amlistTemcol.Item(m), ArrayList)).Item(CType(amlistTemcol.Item(m), ArrayList).Count - 1), ComText)
                    If IsSameTxtLine(temtext, amtext) = True Then
                        flagAngle = True
                        CType(amlistTemcol.Item(m), ArrayList).Add(amtext)
                        Exit For
                    End If
                Next
                If flagAngle = False Then
                    amlistTem = New ArrayList
                    amlistTem.Add(amtext)
                    amlistTemcol.Add(amlistTem)
                End If
            Next
            amlistcol.Add(amlistTemcol, CStr(angle))
        Next
        i = 1
        ' Each text joins, among the rows of its angle, the one whose nearest member lies on its
        ' line at the smallest distance; texts that match no row are removed and never reach the
        ' output.
        Do While i <= textcol.Count
            amtext = CType(textcol.Item(i), ComText)
            flagAngle = False
            If amlistcol.Contains(CStr(amtext.angle)) Then
                amlistTemcol = CType(amlistcol.Item(CStr(amtext.angle)), Microsoft.VisualBasic.Collection)
                For j As Integer = 1 To amlistTemcol.Count
                    coulen = GetMinLen(amtext, CType(amlistTemcol.Item(j), ArrayList), minid)
                    temtext = CType(CType(amlistTemcol.Item(j), ArrayList).Item(minid), ComText)
                    If IsSameTxtLine(temtext, amtext) = True Then
                        If Not flagAngle Then
                            flagAngle = True
                            mincoulen = coulen
                            elenum = j
                        Else
                            If coulen < mincoulen Then
                                mincoulen = coulen
                                elenum = j
                            End If
                        End If
                    End If
                Next
                If flagAngle = True Then
                    CType(amlistTemcol.Item(elenum), ArrayList).Add(amtext)
                End If
            End If
            textcol.Remove(i)
        Loop
        For i = 1 To amlistcol.Count
            amlistTemcol = CType(amlistcol.Item(i), Microsoft.VisualBasic.Collection)
            For j As Integer = 1 To amlistTemcol.Count
                amlist = CType(amlistTemcol.Item(j), ArrayList)
                ComTextList(amlist, textComCol)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Finds the nearest member by linear scan, and ties keep the earlier index. The list must be
    ''' non-empty, which holds since each row starts with one text.
    ''' </summary>
    Private Function GetMinLen(ByVal text As ComText, ByVal list As ArrayList, ByRef id As Integer) As Double
        Dim len0, len1 As Double
        len0 = ComponentMath.CalcDistance(text.pt, CType(list.Item(0), ComText).pt)
        id = 0
        For i As Integer = 1 To list.Count - 1
            len1 = ComponentMath.CalcDistance(text.pt, CType(list.Item(i), ComText).pt)
            If len1 < len0 Then
                len0 = len1
                id = i
            End If
        Next
        Return len0
    End Function
    ''' <summary>
    ''' Each angle is brought into 0 to 360 by one adjustment, and they match when equal or opposite
    ''' within 2 degrees, with &gt;358 covering wrap; for example, 10 and 189 match through |179 -
    ''' 180| = 1.
    ''' </summary>
    Public Function IsSameAngle(ByVal Angle1 As Double, ByVal Angle2 As Double) As Boolean
        If Angle1 < 0 Then Angle1 = 360 + Angle1
        If Angle2 < 0 Then Angle2 = 360 + Angle2
        If Angle1 > 360 Then Angle1 -= 360
        If Angle2 > 360 Then Angle2 -= 360
        If (System.Math.Abs(Angle1 - Angle2) < 2) Or (Math.Abs(Angle1 - Angle2) > 358) Or _
           (Math.Abs(Math.Abs(Angle1 - Angle2) - 180) < 2) Or (Math.Abs(Math.Abs(Angle1 - Angle2) - 180) > 358) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Needs exactly equal angles, then compares the direction from txt1 to txt2 with 360 -
    ''' txt1.angle either way; for angle 0, directions 0 and 180 both match.
    ''' </summary>
    Private Function IsSameTxtLine(ByVal txt1 As ComText, ByVal txt2 As ComText) As Boolean
        If txt1.angle <> txt2.angle Then Return False
        Dim ang As Double = ComponentMath.GetLineAngle(txt1.pt, txt2.pt)
        If IsSameAngle(ang, 360 - txt1.angle) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' i stays 0 because each run's head is removed after output, so the loop ends once the list is
    ''' empty.
    ''' </summary>
    Private Sub ComTextList(ByVal list As ArrayList, ByRef textcomcol As Microsoft.VisualBasic.Collection)
        Dim tem1 As ComText
        Dim amCom As ComTextComparper
        Dim slen As Double
        amCom = New ComTextComparper
        list.Sort(amCom)
        Dim i As Integer = 0
        Dim j As Integer = 1
        Dim tem0 As ComText
        Dim ptmax As PointDouble
        Do While (i <= list.Count - 1)
            tem0 = CType(list.Item(i), ComText)
            ptmax = tem0.pt
            j = i + 1
            ' Joining stops at the first gap over comlen, measured from the last joined point: x =
            ' 0, 300, 700 and 1300 with a, b, c and d yield "abc", then "d" (gap 600).
            Do While j <= list.Count - 1
                tem1 = CType(list.Item(j), ComText)
                slen = ComponentMath.CalcDistance(tem1.pt, ptmax)
                If slen <= comlen Then
                    ptmax = tem1.pt
                    ' The run's first text absorbs the later strings and is what goes to the
                    ' output.
                    tem0.str &= tem1.str
                    list.RemoveAt(j)
                Else
                    Exit Do
                End If
            Loop
            textcomcol.Add(tem0)
            list.RemoveAt(i)
        Loop
    End Sub
End Class
''' <summary> 按坐标由小到大排序 </summary>
Public Class ComTextComparper
    Implements System.Collections.IComparer
    ''' <summary>
    ''' Near-vertical texts (within 2 degrees of 90 or 270) sort by Y and all others by X. Only x's
    ''' angle is read, which suffices since each sorted list holds one angle.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim txt1, txt2 As ComText
        txt1 = CType(x, ComText)
        txt2 = CType(y, ComText)
        If Math.Abs(txt1.angle - 90) < 2 OrElse Math.Abs(txt1.angle - 270) < 2 Then
            If txt1.pt.Y < txt2.pt.Y Then
                Return -1
            ElseIf txt1.pt.Y > txt2.pt.Y Then
                Return 1
            Else : Return 0
            End If
        Else
            If txt1.pt.X < txt2.pt.X Then
                Return -1
            ElseIf txt1.pt.X > txt2.pt.X Then
                Return 1
            Else : Return 0
            End If
        End If
    End Function

End Class
