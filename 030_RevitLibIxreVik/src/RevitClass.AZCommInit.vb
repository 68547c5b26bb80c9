Imports Autodesk.Revit.DB

' The member of RevitClass that 067 AZCommInit (and 038's start-up) calls; the first commit lacks it.
Partial Public Class RevitClass
    ''' <summary>
    ''' Makes the document the one the library works on: the version layer follows the Revit that opened it.
    ''' </summary>
    Public Shared Sub InitDoc(ByVal doc As Document)
        RevitVersion.Init(doc.Application)
    End Sub
End Class
