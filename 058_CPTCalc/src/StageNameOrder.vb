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
        ' If either comment is blank, res stays 0, so the pair ties even when only one side has a
        ' stage number.
        If Not String.IsNullOrWhiteSpace(str1) AndAlso Not String.IsNullOrWhiteSpace(str2) Then
            ' CInt throws on comments that are not numeric.
            If CInt(str1) = CInt(str2) Then
                res = 0
            Else
                If CInt(str1) > CInt(str2) Then
                    res = 1
                Else
                    res = -1
                End If
            End If
        End If
        Return res
    End Function

End Class
