''' <summary>
''' з”ЁдәҺйҖүжӢ©HVACжЎҘжһ¶зҡ„иҝҮж»Өеҷ?
''' </summary>
Public Class HvacConduitSelectionFilter
    Implements Autodesk.Revit.UI.Selection.ISelectionFilter

    ''' <summary>
    ''' Accepts both pipes and ducts, unlike the other filters, which accept only one kind of MEP
    ''' element. Revit calls this for each element under the cursor while a selection prompt is
    ''' open, and the element can be picked only when it returns True.
    ''' </summary>
    Public Function AllowElement(elem As Autodesk.Revit.DB.Element) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowElement
        If TypeOf elem Is Autodesk.Revit.DB.Plumbing.Pipe Or TypeOf elem Is Autodesk.Revit.DB.Mechanical.Duct Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Rejects every reference, so picks of faces, edges or points through this filter find
    ''' nothing. Only whole-element picks, decided by AllowElement, can succeed.
    ''' </summary>
    Public Function AllowReference(refer As Autodesk.Revit.DB.Reference, point As Autodesk.Revit.DB.XYZ) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowReference
        Return False
    End Function
End Class

''' <summary>
''' йЈҺз®Ўзҡ„зӯӣйҖ?
''' </summary>
Public Class DuctConduitSelectionFilter
    Implements Autodesk.Revit.UI.Selection.ISelectionFilter

    ''' <summary>
    ''' Narrower than HvacConduitSelectionFilter: a pipe is rejected here, and only a Duct passes.
    ''' </summary>
    Public Function AllowElement(elem As Autodesk.Revit.DB.Element) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowElement
        If TypeOf elem Is Autodesk.Revit.DB.Mechanical.Duct Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Rejects all references, so this filter admits only whole-element picks.
    ''' </summary>
    Public Function AllowReference(refer As Autodesk.Revit.DB.Reference, point As Autodesk.Revit.DB.XYZ) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowReference
        Return False
    End Function
End Class

''' <summary>
''' з”өж°”жЎҘжһ¶зӯӣйҖүеҷЁ
''' </summary>
Public Class PGConduitSelectionFilter
    Implements Autodesk.Revit.UI.Selection.ISelectionFilter
    ''' <summary>
    ''' Matches only the Conduit class, so cable trays, which are a separate CableTray class, are
    ''' rejected here.
    ''' </summary>
    Public Function AllowElement(elem As Autodesk.Revit.DB.Element) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowElement
        If TypeOf elem Is Autodesk.Revit.DB.Electrical.Conduit Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function AllowReference(refer As Autodesk.Revit.DB.Reference, point As Autodesk.Revit.DB.XYZ) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowReference
        Return False
    End Function
End Class


''' <summary>
''' жЎҘжһ¶жһ„д»¶зӯӣйҖүеҷЁ
''' </summary>
Public Class QJPipeSelectionFilter
    Implements Autodesk.Revit.UI.Selection.ISelectionFilter

    ''' <summary>
    ''' Despite the Pipe in the class name, only CableTray elements pass.
    ''' </summary>
    Public Function AllowElement(elem As Autodesk.Revit.DB.Element) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowElement
        If TypeOf elem Is Autodesk.Revit.DB.Electrical.CableTray Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function AllowReference(refer As Autodesk.Revit.DB.Reference, point As Autodesk.Revit.DB.XYZ) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowReference
        Return False
    End Function
End Class

''' <summary>
''' еҚ«з”ҹй—ҙз®Ўең?е–·еӨҙзӯүжһ„д»¶зӯӣйҖүеҷЁд»Јз Ғ
''' </summary>
Public Class BathroomPipeSelectionFilter

    Implements Autodesk.Revit.UI.Selection.ISelectionFilter

    ''' <summary>
    ''' Passes pipes, plus any element whose category is plumbing fixtures. OrElse means a pipe
    ''' never has its category read, and the IsNot Nothing test guards elements that have no
    ''' category, which would otherwise throw on Category.Id.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Autodesk.Revit.DB.Element) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowElement
        If TypeOf elem Is Autodesk.Revit.DB.Plumbing.Pipe OrElse (elem.Category IsNot Nothing AndAlso elem.Category.Id.IntegerValue = Autodesk.Revit.DB.BuiltInCategory.OST_PlumbingFixtures) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' References are always refused, so only elements accepted above can be picked.
    ''' </summary>
    Public Function AllowReference(ByVal refer As Autodesk.Revit.DB.Reference, ByVal point As Autodesk.Revit.DB.XYZ) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowReference
        Return False
    End Function
End Class

''' <summary>
''' ж №жҚ®ErrorEle.ElementTypeзӯӣйҖ?
''' </summary>
Public Class OpenPipeSelectionFilter
    Implements Autodesk.Revit.UI.Selection.ISelectionFilter
    '''<summary>
    '''ж ҮиҜҶElementType
    '''</summary>
    Public TypeList As New List(Of Type)

    ''' <summary>
    ''' Compares exact runtime types, so a subclass of a listed type is not accepted. With an empty
    ''' TypeList every element is rejected, which means callers must fill the public list before
    ''' starting the selection.
    ''' </summary>
    Public Function AllowElement(elem As Autodesk.Revit.DB.Element) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowElement
        For Each tp As Type In TypeList
            If elem.GetType() = tp Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Refuses every reference regardless of TypeList.
    ''' </summary>
    Public Function AllowReference(refer As Autodesk.Revit.DB.Reference, point As Autodesk.Revit.DB.XYZ) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowReference
        Return False
    End Function
End Class

''' <summary>
''' жЎҘжһ¶дёҠзҡ„йЈҺз®ЎйҖқжҙһйў„еӨ„зҗҶзӯӣйҖүеҷЁ
''' </summary>
Public Class TJSelectFilter
    Implements Autodesk.Revit.UI.Selection.ISelectionFilter


    ''' <summary>
    ''' Inverted compared with the other filters: everything passes except Rebar. A prompt using
    ''' this filter therefore lets the user pick any non-rebar element.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Autodesk.Revit.DB.Element) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowElement
        If TypeOf elem Is Autodesk.Revit.DB.Structure.Rebar Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The only filter here that accepts every reference, so face, edge and point picks are also
    ''' allowed through it.
    ''' </summary>
    Public Function AllowReference(ByVal reference As Autodesk.Revit.DB.Reference, ByVal position As Autodesk.Revit.DB.XYZ) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowReference
        Return True
    End Function

End Class
