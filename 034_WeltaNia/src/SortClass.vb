' Sorts DataResluts records by a fixed chain of keys and provides a base for XML report output
' that holds a record list, with helpers for floor labels and floor counts. The comparer is meant
' for ArrayList.Sort-style callers, while derived output classes are expected to fill XML elements
' through AddNodes.
Imports ReportCommonLib
Imports RevitLib

Public Class FbCSQddeReverserClass
    Implements IComparer
    ''' <summary>
    ''' Keys are checked in a fixed order and the first key that differs decides, so 0 is returned
    ''' only when all eight keys are equal; both arguments must convert to DataResluts or CType
    ''' throws.
    ''' </summary>
    Function Compare(x As Object, y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim sx As DataResluts = CType(x, DataResluts)
        Dim sy As DataResluts = CType(y, DataResluts)
        '    返回 -1（x 位于排序顺序中 y 的前面）。
        '    返回 0（x 在排序顺序中等于 y）。
        '    返回 1（x 位于排序顺序中 y 的后面）。
        If sx.fb_orderid <> sy.fb_orderid Then
            If sx.fb_orderid < sy.fb_orderid Then
                Return -1
            Else
                Return 1
            End If
        End If
        If sx.is_cs <> sy.is_cs Then
            If sx.is_cs < sy.is_cs Then
                Return -1
            Else
                Return 1
            End If
        End If
        If sx.qdde_orderid <> sy.qdde_orderid Then
            If sx.qdde_orderid < sy.qdde_orderid Then
                Return -1
            Else
                Return 1
            End If
        End If
        If sx.qd_orderid <> sy.qd_orderid Then
            If sx.qd_orderid < sy.qd_orderid Then
                Return -1
            Else
                Return 1
            End If
        End If
        If sx.de_orderid <> sy.de_orderid Then
            If sx.de_orderid < sy.de_orderid Then
                Return -1
            Else
                Return 1
            End If
        End If
        ' Floor values are compared after CInt conversion, so numeric order applies.
        If CInt(sx.floorfrom) <> CInt(sy.floorfrom) Then
            If CInt(sx.floorfrom) < CInt(sy.floorfrom) Then
                Return -1
            Else
                Return 1
            End If
        End If
        ' VB string comparison is used here, so the order follows the project's Option Compare
        ' setting.
        If sx.Gj_name <> sy.Gj_name Then
            If sx.Gj_name < sy.Gj_name Then
                Return -1
            Else
                Return 1
            End If
        End If
        If sx.ps_orderid <> sy.ps_orderid Then
            If sx.ps_orderid < sy.ps_orderid Then
                Return -1
            Else
                Return 1
            End If
        Else
            Return 0
        End If
    End Function
End Class

Public Class XmlOutBaseClass
    Public list As New ArrayList
    ''' <summary>
    ''' Replaces the stored reference with the caller's list rather than copying its entries.
    ''' </summary>
    Sub init(ByVal list As ArrayList)
        Me.list = list
    End Sub
    ''' <summary>
    ''' The base version adds nothing; derived classes override it to append nodes to xmlelem.
    ''' </summary>
    Overridable Sub AddNodes(ByVal list As ArrayList, ByVal classtype As String, ByRef xmlelem As Xml.XmlElement, ByVal isbmcp As Boolean, ByVal isdwhs As Boolean)

    End Sub
    Public Function GetFloorStr(ByVal str As String) As String
        ' The floor value -100 is shown as the label 基础, and any other value is returned
        ' unchanged.
        If str = "-100" Then
            Return "基础"
        Else
            Return str
        End If
    End Function
    Public Function GetFloorStr(ByVal str As Integer) As String
        If str = "-100" Then
            Return "基础"
        Else
            Return str
        End If
    End Function
    Protected Function GetFloors(ByVal floorFrom As Integer, ByVal floorto As Integer) As Integer

        ' The count is inclusive: 3 to 5 gives |5-3+1| = 3, and equal ends give 1.
        If floorFrom <> floorto Then

            If floorFrom = -100 Or floorto = -100 Then
                Dim nums As Integer

                ' When either end is -100, counting starts from the lowest layer: floorto 5 with a
                ' minimum layer of -2 gives |5+2+2| = 9.
                nums = Math.Abs(floorto - RevitFloorClass.GetMinLay(m_doc) + 2)
                Return nums
            Else
                Return Math.Abs(floorto - floorFrom + 1)
            End If
        Else
            Return 1
        End If

    End Function
End Class
