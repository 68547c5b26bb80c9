''' <summary>
''' The jobs the cut-list window's row menu hands to rebartablejhandler (its enumDwg): 5 shows the chosen rebar of
''' the rows, 6 hides them. Written from its callers (ctrlishide); the other jobs are set by number.
''' </summary>
Public Enum enumDeleteDwg As Integer
    dwg5 = 5
    dwg6 = 6
End Enum
