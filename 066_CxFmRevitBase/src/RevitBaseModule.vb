Imports Autodesk.Revit.DB

''' <summary>
''' The model the modelling module works on, which its windows share.
''' </summary>
Public Module RevitBaseModule
    ''' <summary>The project opened or created last (Init follows the host's documents).</summary>
    Public m_doc As Document
End Module
