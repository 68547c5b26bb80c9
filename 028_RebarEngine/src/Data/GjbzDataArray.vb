' RebarEngine.Data.GjbzData and GjbzDataArray: the rebar standard (钢筋比重, the weight of a metre of bar by its
' diameter, in the groups of bar kinds) that RebarDbUtility.GetGjbzDataArray reads; absent from the tree, written from
' its callers (068's cut list and its settings page, 019), with only the members they use.
Namespace Data

    ''' <summary>
    ''' A value of the standard: its group (ClassiFy: "1" ordinary bars, "2" L, "3" N, "4" YJ, "5" YS, as the project
    ''' database stores it), the diameter (Name), the value in use (NewValue), the settings file's default
    ''' (DefultValue) and its row id in ins_cpt_item_rebar_proportion (Id; 0 while the project has no row for it).
    ''' </summary>
    Public Class GjbzData
        Public Property ClassiFy As String = ""
        Public Property Name As String = ""
        Public Property NewValue As String = ""
        Public Property Id As Integer
        Public Property DefultValue As String = ""
    End Class

    ''' <summary>The values of the standard in the settings file's order.</summary>
    Public Class GjbzDataArray
        Private ReadOnly _items As New List(Of GjbzData)

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public ReadOnly Property Item(ByVal index As Integer) As GjbzData
            Get
                Return _items(index)
            End Get
        End Property

        Friend Sub Add(ByVal data As GjbzData)
            _items.Add(data)
        End Sub

        ''' <summary>
        ''' Writes the values that the project has no row for yet to ins_cpt_item_rebar_proportion, each under the
        ''' table's next id, so that every value has its row and id.
        ''' </summary>
        Public Sub Save()
            For Each data As GjbzData In _items
                If data.Id <> 0 Then Continue For
                data.Id = SqlRebarData.InsertProportion(data.Name, data.NewValue, data.ClassiFy)
            Next
        End Sub

        ''' <summary>
        ''' The values by group, in the order the groups first come: for each group (keyed by its ClassiFy) a
        ''' Collection of the values in use keyed by diameter; a diameter repeated in a group keeps its first value.
        ''' </summary>
        Public Function ToCollection() As Collection
            Dim col As New Collection
            For Each data As GjbzData In _items
                If Not col.Contains(data.ClassiFy) Then col.Add(New Collection, data.ClassiFy)
                Dim group As Collection = col(data.ClassiFy)
                If Not group.Contains(data.Name) Then group.Add(data.NewValue, data.Name)
            Next
            Return col
        End Function
    End Class

End Namespace
