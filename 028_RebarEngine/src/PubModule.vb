' Keeps the shared calculation document and, on initialization, passes RebarDbUtility's
' collections to SqlRebarData and the category conversion rule loader.
Imports RXClass
Imports RXClass.BaseObject
Imports RXClass.BaseObject.PubModule
Imports RXClass.BaseObject.DllEntry
Imports CadLib
Imports RebarEngine.BaseObject

Public Module PubModule

    Public ReadOnly Property CalDoc As CalculateDocumentBase
    Public Sub InitRebarEngine(pCalDoc As CalculateDocumentBase)
        ' Sets the backing field directly, because CalDoc is read-only to callers.
        _CalDoc = pCalDoc
        SqlRebarData.GirderSupportCol(RebarDbUtility.SupportCol, RebarDbUtility.CanNameCol)
        CategoryConverRuleClass.LoadCategoryConverTypeRules(RebarDbUtility.m_TypeRuleCol)
    End Sub

End Module
