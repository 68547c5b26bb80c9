' What LayoutElemSupportForm calls and the tree lacks: the check before a support is created or its type switched.
Partial Class LayoutElemSupportForm
    ''' <summary>
    ''' A support can be made only on runs that lie in one direction (parallel or opposite), which the support
    ''' spans across.
    ''' </summary>
    Private Function CheckIfCreate() As Boolean
        Return _supportBll IsNot Nothing AndAlso _supportBll.ListMEPCurve.Count > 0 AndAlso _supportBll.CheckMEPCurve()
    End Function
End Class
