Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Namespace Global.ComponentFunctionLib
    ''' <summary>
    ''' The shared checks that this part's construction-stage handler (SectionPro) calls as ComponentFunctionClass,
    ''' which the tree lacks: they are 015's Decorate.CheckViewPlan and Decorate.CopyZsType, which 015's older copy of
    ''' the handler calls, so they hand on to those.
    ''' </summary>
    Public NotInheritable Class ComponentFunctionClass
        Public Shared Function CheckViewPlan(uiapp As UIApplication, doc As Document) As Boolean
            Return GarsaFen.Decorate.CheckViewPlan(uiapp, doc)
        End Function

        Public Shared Function CopyZsType(doc As Document, type As Element) As ElementId
            Return GarsaFen.Decorate.CopyZsType(doc, type)
        End Function
    End Class
End Namespace
