' Builds a lookup from display text to Revit BuiltInParameterGroup values. The table is built on
' first demand and then reused. The read-only property checks the one shared field and calls Init
' while the field is empty. Init resolves every resource string and pairs each one with an enum
' value cast from a fixed integer. No call order is required: a first read builds the table, and a
' later Init swaps in a new one. CType from Integer to an enum performs no range check, so each
' stored value is exactly the integer written beside its key.
Imports Autodesk.Revit.DB

''' <summary>
''' Maps localized parameter group names to Revit built-in parameter groups. Each key is the text
''' ResourceStrings returns when the table is built.
''' </summary>
Public Class ParameterGroupZH
    ''' <summary>
    ''' This stays Nothing until DicParameterGroup is first read or Init is called.
    ''' </summary>
    Private Shared _dicParameterGroup As Dictionary(Of String, BuiltInParameterGroup)
    ''' <summary>
    ''' Returns the shared instance, not a copy. Entries one caller adds or removes are seen by
    ''' every later caller until Init replaces the table.
    ''' </summary>
    Public Shared ReadOnly Property DicParameterGroup As Dictionary(Of String, BuiltInParameterGroup)
        Get
            ' A rebuild happens only while the field is Nothing. Once the table is built, its keys
            ' stay fixed unless Init is called again.
            If _dicParameterGroup Is Nothing Then
                ' Init writes the shared field rather than returning a dictionary, which is why
                ' the next line reads the field again. The first reader pays the cost of resolving
                ' every resource string. If Init throws, the exception leaves this property read
                ' unhandled and reaches the caller, and no table is cached.
                Init()
            End If
            ' Keys use the default String comparer, which is ordinal and case-sensitive. A
            ' caller's text must therefore match the resource text exactly, including any
            ' surrounding spaces. The indexer throws KeyNotFoundException on a miss, while
            ' TryGetValue returns False. Text taken from a different resource culture than the one
            ' active when the table was built will miss in the same way. Two reads made on either
            ' side of a later Init call return different dictionary instances.
            Return _dicParameterGroup
        End Get
    End Property

    ''' <summary>
    ''' Always rebuilds and replaces any earlier table. Callers that still hold the old dictionary
    ''' keep its old contents. Every resource string is read again, so the keys match the text
    ''' ResourceStrings returns at that moment.
    ''' </summary>
    Public Shared Sub Init()
        ' The collection initializer calls Add for each pair. Two resource ids that resolve to the
        ' same text throw ArgumentException, and a Nothing key throws ArgumentNullException. The
        ' field is assigned only after every Add succeeds, so a failed build leaves the earlier
        ' table in place, or Nothing on first use. In that case the getter retries, and fails
        ' again, on every read.
        _dicParameterGroup = New Dictionary(Of String, BuiltInParameterGroup) From {
                {ResourceStrings.Strings.GetString(1580), CType(-5000131, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1596), CType(-5000163, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1608), CType(-5000164, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1620), CType(-5000160, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1634), CType(-5000149, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1646), CType(-5000105, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1660), CType(-5000221, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1674), CType(-5000208, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1682), CType(-5000173, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1690), CType(-5000137, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1702), CType(-5000133, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1714), CType(-5000214, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1724), CType(-5000226, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1736), CType(-5000125, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1754), CType(-5000174, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1772), CType(-5000124, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1790), CType(-5000130, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1802), CType(-5000177, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1814), CType(-5000121, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1822), CType(-5000220, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1840), CType(-5000206, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1856), CType(-5000161, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1868), CType(-5000145, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1880), CType(-5000191, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1892), CType(-5000192, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1904), CType(-5000167, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1920), CType(-5000144, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1930), CType(-5000217, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1938), CType(-5000205, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1952), CType(-5000168, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1960), CType(-5000159, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1968), CType(-5000113, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1976), CType(-5000126, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(1994), CType(-5000127, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2012), CType(-5000169, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2020), CType(-5000106, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2028), CType(-5000218, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2034), CType(-5000207, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2050), CType(-5000196, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2062), CType(-5000219, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2074), CType(-5000114, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2084), CType(-5000193, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2092), CType(-5000112, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2100), CType(-5000128, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2112), CType(-5000225, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2132), CType(-5000188, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2142), CType(-5000186, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2152), CType(-5000211, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2158), CType(-5000212, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2166), CType(-5000154, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2174), CType(-5000157, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2190), CType(-5000166, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2198), CType(-5000165, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2210), CType(-5000189, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2218), CType(-5000129, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2230), CType(-5000171, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2246), CType(-5000176, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2272), CType(-5000146, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2280), CType(-5000190, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2294), CType(-5000152, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2304), CType(-5000216, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2320), CType(-5000150, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2332), CType(-5000175, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2340), CType(-5000139, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2352), CType(-5000135, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2364), CType(-5000107, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2372), CType(-5000197, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2390), CType(-5000109, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2400), CType(-5000108, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2408), CType(-5000120, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2420), CType(-5000158, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2436), CType(-5000181, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2448), CType(-5000180, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2460), CType(-5000143, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2468), CType(-5000104, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2476), CType(-5000141, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2484), CType(-5000111, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2492), CType(-5000123, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2500), CType(-5000153, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2510), CType(-5000162, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2518), CType(-5000179, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2538), CType(-5000122, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2546), CType(-5000170, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2558), CType(-5000148, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2570), CType(-5000210, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2586), CType(-5000119, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(316), CType(-5000194, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2594), CType(-5000187, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2606), CType(-5000201, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2614), CType(-5000182, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2622), CType(-5000185, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2630), CType(-5000195, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2664), CType(-5000200, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2676), CType(-5000213, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2686), CType(-5000147, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2694), CType(-5000202, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2702), CType(-5000172, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2716), CType(-5000100, BuiltInParameterGroup)},
                {ResourceStrings.Strings.GetString(2728), CType(-5000101, BuiltInParameterGroup)}
        }
    End Sub
End Class
