' Holds a fixed set of identifier strings and answers whether a given string is one of them. The
' constructor fills a public list once per instance, and IsExist checks a candidate against that
' list. Because the list is a public field, any caller can add or remove entries after
' construction, and later IsExist calls see those changes. No other state is kept.
Namespace NewUserControlProjectGongJinag
Public Class AZCptType
    ''' <summary>
    ''' Public and mutable, and shared by reference with anyone holding the instance. IsExist reads
    ''' it directly, so any entry added here, for example "ABC", makes IsExist("ABC") true
    ''' afterwards.
    ''' </summary>
    Public guidList As List(Of String)
    ''' <summary>
    ''' Builds the list on every construction, so separate instances hold independent copies that
    ''' can diverge if callers change one of them.
    ''' </summary>
    Sub New()

        ' Must be created before the Add calls and before IsExist runs. Without it, both would
        ' fail on a null reference.
        guidList = New List(Of String)

        ' Entries are stored and compared as exact text, not parsed as Guid values. A lowercase or
        ' brace-wrapped form of the same identifier would therefore not match.
        guidList.Add("720125CB-DA26-40DC-0001-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0004-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0010-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0008-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0138-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0136-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0137-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0148-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0149-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0147-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0005-E53F280AA1F0")
        ' This repeats the previous entry, and the 0082 entry appears twice as well. Contains only
        ' asks whether a value is present, so repeats do not change any IsExist result; they only
        ' add to the list's Count.
        guidList.Add("720080CB-DA00-40DC-0005-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0006-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0049-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0011-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0061-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0062-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0060-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0018-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0014-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0082-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0077-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0044-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0037-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0039-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0022-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0038-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0040-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0142-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0074-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0052-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0051-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0053-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0056-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0072-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0073-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0070-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0069-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0068-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0144-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0058-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0055-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0145-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0059-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0090-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0083-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0082-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0091-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0093-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0048-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0065-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0066-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0067-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0063-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0064-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0047-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0046-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0088-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0089-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0094-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0100-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0101-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0102-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0103-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0001-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0031-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0032-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0034-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0035-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0043-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0050-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0084-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0113-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0119-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0012-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0120-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0121-E53F280AA1F0")
        guidList.Add("720080CB-DA00-40DC-0122-E53F280AA1F0")

    End Sub
    ''' <summary>
    ''' The parameter is compared as given, with no trimming or case folding. Because no return type
    ''' is declared, the result is an Object holding a Boolean.
    ''' </summary>
    Public Function IsExist(ByVal guid As String)
        ' List(Of String).Contains uses ordinal, case-sensitive string equality and stops at the
        ' first match. Nothing or an empty string returns False, since neither is in the list.
        Return guidList.Contains(guid)
    End Function
End Class
End Namespace
