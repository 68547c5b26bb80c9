Namespace Global.RebarFunc
    ''' <summary>
    ''' The rebar library's project-data class (namespace RebarFunc), which the tree lacks; only the member that 068's
    ''' NewImgSet calls, written from it: the project's rebar kinds (钢筋种类, GjConfig\钢筋种类.xml), each caption
    ''' keyed by its name. 019 RebarFunc stands on this part, so it reaches the class here.
    ''' </summary>
    Public Class RebarDbClass
        Public Shared Function LoadPrjNewGetGJTypeCol() As Collection
            Dim kinds As New Dictionary(Of String, String)
            Global.LogoInfomation.PublicClass.LoadGJTypeCol(kinds)
            Dim col As New Collection
            For Each kv In kinds
                col.Add(kv.Value, kv.Key)
            Next
            Return col
        End Function
    End Class
End Namespace
