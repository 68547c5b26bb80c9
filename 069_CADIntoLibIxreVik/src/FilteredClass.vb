' The type filter that 069's expansion-joint (分隔缝) conversion calls (ExpansionJointChange, ExpansionJointChangeFrm,
' SupplementRecogniFrm), which the tree lacks; written from those callers. The joints are drawn as beams of a
' structural-framing family (CreateDetailElement.NewBeam), so their types are the framing family types of the model
' whose family or type name holds one of the key words the window gives (by default "缝").
Imports Autodesk.Revit.DB

Partial Public Class FilteredClass(Of T)

    ''' <summary>The structural-framing types of the active model whose family name or type name contains one of the
    ''' key words.</summary>
    Public Shared Function GetGirderTypes(ByVal keyNames As List(Of String)) As List(Of Element)
        Dim result As New List(Of Element)
        If keyNames Is Nothing Then Return result
        For Each sym As FamilySymbol In New FilteredElementCollector(m_doc).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_StructuralFraming)
            Dim familyName As String = sym.FamilyName
            If keyNames.Any(Function(k) Not String.IsNullOrEmpty(k) AndAlso (sym.Name.Contains(k) OrElse familyName.Contains(k))) Then
                result.Add(sym)
            End If
        Next
        Return result
    End Function

    ''' <summary>The names of those types.</summary>
    Public Shared Function GetGirderTypeNames(ByVal keyNames As List(Of String)) As List(Of String)
        Return GetGirderTypes(keyNames).Select(Function(e) e.Name).ToList()
    End Function
End Class
