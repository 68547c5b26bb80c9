' Builds and serves a lookup table from Revit BuiltInParameterGroup values to strings, for use
' when a parameter group needs a display text. The table is one shared dictionary that is filled
' on first use. The DicParameterGroup property calls Init while the backing field is still
' Nothing, and the lookup function reads only through that property, so callers never have to call
' Init themselves. Keys are made by casting integer constants to the enum. Any group missing from
' the table resolves to String.Empty instead of raising an error.
Imports Autodesk.Revit.DB

''' <summary>
''' Every member is Shared, so the table is used through the class name and no instance is ever
''' needed.
''' </summary>
Public Class ParameterGroupZH
    ''' <summary>
    ''' Stays Nothing until Init runs. After that, every caller reads the same dictionary object.
    ''' </summary>
    Private Shared _dicParameterGroup As Dictionary(Of BuiltInParameterGroup, String)


    ''' <summary>
    ''' The property hands out the live, mutable dictionary rather than a copy. An entry that a
    ''' caller adds or changes through it is seen by all later lookups, until Init replaces the
    ''' table.
    ''' </summary>
    Public Shared ReadOnly Property DicParameterGroup As Dictionary(Of BuiltInParameterGroup, String)
        Get
            ' The Nothing check runs on every read. Once the field is set, the property never
            ' calls Init again, so the table is built only once unless Init is called directly.
            If _dicParameterGroup Is Nothing Then Init()
            Return _dicParameterGroup
        End Get
    End Property

    ''' <summary>
    ''' Finds the string for one group. For example, CType(-5000100, BuiltInParameterGroup) is a key
    ''' in the table, so its mapped string is returned. CType(-5000102, BuiltInParameterGroup) is
    ''' not in the list, so the result is String.Empty.
    ''' </summary>
    Public Shared Function GetPamrameterGroupZH(bipg As BuiltInParameterGroup)
        ' The lookup goes through the property, so a first call here also triggers the lazy build.
        ' Checking ContainsKey first matters because the Dictionary indexer throws
        ' KeyNotFoundException for a missing key. This check is what turns an unknown group into
        ' an empty result.
        If DicParameterGroup.ContainsKey(bipg) Then
            Return DicParameterGroup(bipg)
        Else
            ' Unknown groups fall through to here, so callers can treat an empty result as "no
            ' entry".
            Return String.Empty

        End If
    End Function

    ''' <summary>
    ''' Init is public and can be called directly to rebuild the table. Each call assigns a
    ''' brand-new dictionary, which discards the previous one along with any entries that callers
    ''' added to it through the property.
    ''' </summary>
    Public Shared Sub Init()
        ' The collection initializer calls Add once per pair, so the same key appearing twice
        ' would throw ArgumentException. The throw happens before the assignment completes, which
        ' leaves the field at its previous value. If that value is still Nothing, the next
        ' property read would try Init again. CType from an integer does not check that the value
        ' is a defined enum member, so each constant is stored as its raw underlying value, and
        ' keys match by that value. Entry order has no effect on lookups.
        _dicParameterGroup = New Dictionary(Of BuiltInParameterGroup, String) From {
                                        {CType(-5000131, BuiltInParameterGroup), ""},
                                        {CType(-5000163, BuiltInParameterGroup), ""},
                                        {CType(-5000164, BuiltInParameterGroup), ""},
                                        {CType(-5000160, BuiltInParameterGroup), ""},
                                        {CType(-5000149, BuiltInParameterGroup), ""},
                                        {CType(-5000105, BuiltInParameterGroup), ""},
                                        {CType(-5000221, BuiltInParameterGroup), ""},
                                        {CType(-5000208, BuiltInParameterGroup), ""},
                                        {CType(-5000173, BuiltInParameterGroup), ""},
                                        {CType(-5000137, BuiltInParameterGroup), ""},
                                        {CType(-5000133, BuiltInParameterGroup), ""},
                                        {CType(-5000214, BuiltInParameterGroup), ""},
                                        {CType(-5000226, BuiltInParameterGroup), ""},
                                        {CType(-5000125, BuiltInParameterGroup), ""},
                                        {CType(-5000174, BuiltInParameterGroup), ""},
                                        {CType(-5000124, BuiltInParameterGroup), ""},
                                        {CType(-5000110, BuiltInParameterGroup), ""},
                                        {CType(-5000177, BuiltInParameterGroup), ""},
                                        {CType(-5000121, BuiltInParameterGroup), ""},
                                        {CType(-5000220, BuiltInParameterGroup), ""},
                                        {CType(-5000206, BuiltInParameterGroup), ""},
                                        {CType(-5000161, BuiltInParameterGroup), ""},
                                        {CType(-5000145, BuiltInParameterGroup), ""},
                                        {CType(-5000191, BuiltInParameterGroup), ""},
                                        {CType(-5000192, BuiltInParameterGroup), ""},
                                        {CType(-5000167, BuiltInParameterGroup), ""},
                                        {CType(-5000144, BuiltInParameterGroup), ""},
                                        {CType(-5000217, BuiltInParameterGroup), ""},
                                        {CType(-5000205, BuiltInParameterGroup), ""},
                                        {CType(-5000168, BuiltInParameterGroup), ""},
                                        {CType(-5000159, BuiltInParameterGroup), ""},
                                        {CType(-5000113, BuiltInParameterGroup), ""},
                                        {CType(-5000126, BuiltInParameterGroup), ""},
                                        {CType(-5000127, BuiltInParameterGroup), ""},
                                        {CType(-5000169, BuiltInParameterGroup), ""},
                                        {CType(-5000106, BuiltInParameterGroup), ""},
                                        {CType(-5000218, BuiltInParameterGroup), ""},
                                        {CType(-5000207, BuiltInParameterGroup), ""},
                                        {CType(-5000196, BuiltInParameterGroup), ""},
                                        {CType(-5000219, BuiltInParameterGroup), ""},
                                        {CType(-5000114, BuiltInParameterGroup), ""},
                                        {CType(-5000193, BuiltInParameterGroup), ""},
                                        {CType(-5000112, BuiltInParameterGroup), ""},
                                        {CType(-5000128, BuiltInParameterGroup), ""},
                                        {CType(-5000225, BuiltInParameterGroup), ""},
                                        {CType(-5000188, BuiltInParameterGroup), ""},
                                        {CType(-5000186, BuiltInParameterGroup), ""},
                                        {CType(-5000211, BuiltInParameterGroup), ""},
                                        {CType(-5000212, BuiltInParameterGroup), ""},
                                        {CType(-5000154, BuiltInParameterGroup), ""},
                                        {CType(-5000157, BuiltInParameterGroup), ""},
                                        {CType(-5000166, BuiltInParameterGroup), ""},
                                        {CType(-5000165, BuiltInParameterGroup), ""},
                                        {CType(-5000189, BuiltInParameterGroup), ""},
                                        {CType(-5000129, BuiltInParameterGroup), ""},
                                        {CType(-5000171, BuiltInParameterGroup), ""},
                                        {CType(-5000176, BuiltInParameterGroup), ""},
                                        {CType(-5000146, BuiltInParameterGroup), ""},
                                        {CType(-5000190, BuiltInParameterGroup), ""},
                                        {CType(-5000152, BuiltInParameterGroup), ""},
                                        {CType(-5000216, BuiltInParameterGroup), ""},
                                        {CType(-5000150, BuiltInParameterGroup), ""},
                                        {CType(-5000175, BuiltInParameterGroup), ""},
                                        {CType(-5000139, BuiltInParameterGroup), ""},
                                        {CType(-5000135, BuiltInParameterGroup), ""},
                                        {CType(-5000107, BuiltInParameterGroup), ""},
                                        {CType(-5000197, BuiltInParameterGroup), ""},
                                        {CType(-5000109, BuiltInParameterGroup), ""},
                                        {CType(-5000108, BuiltInParameterGroup), ""},
                                        {CType(-5000120, BuiltInParameterGroup), ""},
                                        {CType(-5000158, BuiltInParameterGroup), ""},
                                        {CType(-5000181, BuiltInParameterGroup), ""},
                                        {CType(-5000180, BuiltInParameterGroup), ""},
                                        {CType(-5000143, BuiltInParameterGroup), ""},
                                        {CType(-5000104, BuiltInParameterGroup), ""},
                                        {CType(-5000141, BuiltInParameterGroup), ""},
                                        {CType(-5000111, BuiltInParameterGroup), ""},
                                        {CType(-5000123, BuiltInParameterGroup), ""},
                                        {CType(-5000153, BuiltInParameterGroup), ""},
                                        {CType(-5000162, BuiltInParameterGroup), ""},
                                        {CType(-5000179, BuiltInParameterGroup), ""},
                                        {CType(-5000122, BuiltInParameterGroup), ""},
                                        {CType(-5000170, BuiltInParameterGroup), ""},
                                        {CType(-5000148, BuiltInParameterGroup), ""},
                                        {CType(-5000210, BuiltInParameterGroup), ""},
                                        {CType(-5000119, BuiltInParameterGroup), ""},
                                        {CType(-5000194, BuiltInParameterGroup), ""},
                                        {CType(-5000187, BuiltInParameterGroup), ""},
                                        {CType(-5000201, BuiltInParameterGroup), ""},
                                        {CType(-5000182, BuiltInParameterGroup), ""},
                                        {CType(-5000185, BuiltInParameterGroup), ""},
                                        {CType(-5000195, BuiltInParameterGroup), ""},
                                        {CType(-5000200, BuiltInParameterGroup), ""},
                                        {CType(-5000213, BuiltInParameterGroup), ""},
                                        {CType(-5000147, BuiltInParameterGroup), ""},
                                        {CType(-5000202, BuiltInParameterGroup), ""},
                                        {CType(-5000172, BuiltInParameterGroup), ""},
                                        {CType(-5000100, BuiltInParameterGroup), ""},
                                        {CType(-5000101, BuiltInParameterGroup), ""}
                                      }

    End Sub

End Class
