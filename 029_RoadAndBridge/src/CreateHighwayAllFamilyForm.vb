Imports Autodesk.Revit.DB

''' <summary>
''' The window that places the highway families, opened by CreateHighwayAllFamilyClass (布置公路族) and by
''' GentleLinesClass (选线布置族, the same window in 选线 mode). The window is not in the tree; it is written from
''' those callers with what they use: Init hands it the active document, a key (empty from both callers) and the
''' mode, before the command shows it modeless; the document and key are kept as CreateMetroForm keeps them. How it
''' places the families is not in the tree either.
''' </summary>
Public Class CreateHighwayAllFamilyForm
    Inherits CreateMetroForm

    ''' <summary>选线 when the families are placed along picked route lines (GentleLinesClass), else empty.</summary>
    Public ReadOnly Property Mode As String

    ''' <summary>The document, the key (both callers pass an empty one) and the mode.</summary>
    Public Overloads Sub Init(ByVal doc As Document, ByVal key As String, ByVal mode As String)
        Init(doc, key)
        _Mode = mode
    End Sub
End Class
