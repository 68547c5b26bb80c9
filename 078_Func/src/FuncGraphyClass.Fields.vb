Partial Public Class FuncGraphyClass
    ' Fields of the staircase and slab sketch halves (FuncGraphyClass.Louti106 to .KongTiaoBan) that their files use and
    ' no half declares. Each sketch derives its dimension gap and tick size from the margin that compare
    ' leaves (the field a); these halves read that margin under other names.

    ''' <summary>FuncGraphyClass.KongTiaoBan: dimension line offset, gongziDistance / 10.</summary>
    Dim J As Single
    ''' <summary>FuncGraphyClass.Louti106: dimension gap and tick size, baseSize / 5 and slotWidth / 4.</summary>
    Dim slotWidth As Single
    Dim slotDepth As Single
    ''' <summary>FuncGraphyClass.Louti109: dimension gap and tick size, BaseSize / 5 and Size1 / 4.</summary>
    Dim Size1 As Single
    Dim Size2 As Single
    ''' <summary>FuncGraphyClass.Louti111: dimension gap and tick size, H / 5 and H2 / 4.</summary>
    Dim H2 As Single
    Dim b2 As Single
    ''' <summary>FuncGraphyClass.Louti114: dimension gap, picWidth / 4.</summary>
    Dim bili As Single
    ''' <summary>FuncGraphyClass.Louti119: length of the dimension marks, BZLengthBase / 4.</summary>
    Dim BZLength As Single

    ''' <summary>The margin that compare sets (a), as FuncGraphyClass.Louti106 and .Louti109 read it.</summary>
    Private ReadOnly Property BaseSize As Single
        Get
            Return a
        End Get
    End Property
    ''' <summary>The margin that compare sets (a), as FuncGraphyClass.Louti111 reads it.</summary>
    Private ReadOnly Property H As Single
        Get
            Return a
        End Get
    End Property
    ''' <summary>The margin that compare sets (a), as FuncGraphyClass.Louti114 reads it.</summary>
    Private ReadOnly Property picWidth As Single
        Get
            Return a
        End Get
    End Property
    ''' <summary>The margin that compare sets (a), as FuncGraphyClass.Louti116 reads it.</summary>
    Private ReadOnly Property Cell As Single
        Get
            Return a
        End Get
    End Property
    ''' <summary>The margin that compare sets (a), as FuncGraphyClass.Louti119 reads it.</summary>
    Private ReadOnly Property BZLengthBase As Single
        Get
            Return a
        End Get
    End Property
    ''' <summary>The margin that compare sets (a), as FuncGraphyClass.KongTiaoBan reads it.</summary>
    Private ReadOnly Property gongziDistance As Single
        Get
            Return a
        End Get
    End Property
End Class
