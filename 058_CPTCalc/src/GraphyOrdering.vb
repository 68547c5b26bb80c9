' Splits level area graphics into horizontal bands. It gathers every distinct top and bottom
' height, sorts them from highest to lowest, and treats each adjacent pair as one band. For each
' band it builds a collection of band-clamped copies of the graphics that BaseGraphy.IsCross
' accepts. The document m_doc must be set before the call, because it is used to drop items that
' have no component class name.
Imports Func
Imports ProjectXmlAndImge
Imports System.Windows.Forms
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports CadLib
Imports System.Collections.ObjectModel
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices

Imports System.Runtime.InteropServices.Marshal
Imports ElevationLib.MemoryProperDataClass

Public Class GraphyOrdering
    ''' <summary>
    ''' 按高度排序面域图元
    ''' </summary>
    Public Shared Function OrderAreaGraphyByElevation(colLevelGraphy As Collection) As Collection
        ' A Nothing input returns Nothing, not an empty collection.
        If colLevelGraphy Is Nothing Then Return Nothing

        Dim ret As New Collection
        Dim aryElev() As Double = Nothing
        For Each it As LevelAreaGraphy In colLevelGraphy
            If aryElev Is Nothing Then
                ReDim aryElev(1)
                aryElev(0) = it.upheight
                aryElev(1) = it.downheight
            Else
                Dim flag1 As Boolean = False
                Dim flag2 As Boolean = False
                ' Only an exact Double match counts as already present.
                For Each val As Double In aryElev
                    If val = it.upheight Then flag1 = True
                    If val = it.downheight Then flag2 = True
                Next
                If flag1 = False Then
                    ReDim Preserve aryElev(aryElev.Length)
                    aryElev(aryElev.Length - 1) = it.upheight
                End If
                ' If a later item has equal up and down heights that are both new, both checks
                ' pass and the value is added twice.
                If flag2 = False Then
                    ReDim Preserve aryElev(aryElev.Length)
                    aryElev(aryElev.Length - 1) = it.downheight
                End If
            End If
        Next

        ' The second pass removes those duplicates and the ones from a first item with equal
        ' heights. For example, [3, 3, 5] becomes [3, 5].
        Dim arraylist As New ArrayList
        Dim arynow() As Double = Nothing
        If aryElev IsNot Nothing Then
            For i As Integer = 0 To aryElev.Length - 1
                If Not arraylist.Contains(aryElev(i)) Then
                    arraylist.Add(aryElev(i))
                    If arynow Is Nothing Then
                        ReDim arynow(0)
                    Else
                        ReDim Preserve arynow(arynow.Length)
                    End If
                    arynow(arynow.Length - 1) = aryElev(i)
                End If
            Next
        End If
        aryElev = arynow

        '高度从大到小排序
        If aryElev IsNot Nothing Then
            ' This is an exchange sort into descending order. For example, [0, 6, 3] becomes [6,
            ' 3, 0].
            For i As Integer = 0 To aryElev.Length - 2
                For j As Integer = i + 1 To aryElev.Length - 1
                    Dim value As Double = 0
                    If aryElev(i) < aryElev(j) Then
                        value = aryElev(i)
                        aryElev(i) = aryElev(j)
                        aryElev(j) = value
                    End If
                Next
            Next
        End If

        If aryElev IsNot Nothing Then
            ' With n distinct heights there are n-1 bands. A single height gives an empty result.
            For i As Integer = 0 To aryElev.Length - 2
                Dim j As Integer = i + 1
                Dim upheight As Double = aryElev(i)
                Dim downheight As Double = aryElev(j)
                Dim newCol As New Collection
                For Each it As LevelAreaGraphy In colLevelGraphy
                    If BaseGraphy.IsCross(upheight, downheight, it.upheight, it.downheight, 0) Then
                        ' The copy takes the band's heights but shares the original areaGraphy and
                        ' elem.
                        Dim newit As New LevelAreaGraphy
                        newit.upheight = upheight
                        newit.downheight = downheight
                        newit.areaGraphy = it.areaGraphy
                        newit.elem = it.elem
                        If GetComponentClassName(it.elem, m_doc, "") = "" Then Continue For
                        newCol.Add(newit)
                    End If

                Next
                ' A band is added even when no graphic falls in it, so index i always matches the
                ' i-th band.
                ret.Add(newCol)
            Next
        End If
        Return ret
    End Function
End Class
