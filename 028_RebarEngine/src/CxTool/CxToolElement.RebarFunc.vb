' RebarEngine.CxTool.CxToolElement: what 019's CxToolClass.CreateCxToolElement sets on the member the rebar tool is
' set on (009's tool document and 027's CustomToolDocument read Elem back to cut its views).
Imports CadLib

Namespace CxTool

    Partial Public Class CxToolElement
        ''' <summary>The member's element (the host's object, as ICustomElementBase.Elem).</summary>
        Public Elem As Object
        ''' <summary>The closed outlines of the member's upper and lower faces, largest first.</summary>
        Public closeObjs As New List(Of UnionBlock)
    End Class

End Namespace
