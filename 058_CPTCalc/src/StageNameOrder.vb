Imports Autodesk.Revit.DB
Imports RevitLib

Public Class StageNameOrder
    Implements IComparer(Of Element)

    Public Function Compare(x As Element, y As Element) As Integer Implements IComparer(Of Element).Compare

        Dim firstElement As Element = x
        Dim secondElement As Element = y
        Dim res As Integer
        Dim str1 As String = RevitDBOClass.GetProperValue(m_doc.GetElement(firstElement.GetTypeId), m_doc, "Type Comments")
        Dim str2 As String = RevitDBOClass.GetProperValue(m_doc.GetElement(secondElement.GetTypeId), m_doc, "Type Comments")
        ' Comments without a stage number tie with each other and sort before those that have one.
        Dim n1, n2 As Integer
        Dim has1 As Boolean = Integer.TryParse(str1, n1)
        Dim has2 As Boolean = Integer.TryParse(str2, n2)
        If has1 AndAlso has2 Then
            ' Both comments hold stage numbers, so compare them numerically.
            If n1 = n2 Then
                res = 0
            Else
                If n1 > n2 Then
                    res = 1
                Else
                    res = -1
                End If
            End If
        ElseIf has1 Then
            res = 1
        ElseIf has2 Then
            res = -1
        End If
        Return res
    End Function

End Class
