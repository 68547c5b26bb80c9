' Written from their callers: three small enumerations that the 3D classes of this part name and the first commit
' does not hold.

''' <summary>
''' Record types with a meaning of their own. PT_客户定制 marks a wall line that has no type of its own (a
''' centre or custom line), the value that ComponentLib's wall searches test as -1 (CKCPTProperClass,
''' DecorateClass.RoomPopertyAndIntWall) where BaseGraphy.GetDecoWalll tests this name.
''' </summary>
Public Enum PFType
    PT_客户定制 = -1
End Enum

''' <summary>
''' The graphy (shape) numbers, pub_cpt_item.graphytype, that the 3D classes tell apart: a line-type wall
''' (decorateClass), a flat raft (MTJClass) and the two kinds of sump pit, with and without sloped sides
''' (JSJClass). The shape table of the program's system database is not in the tree, nor is another statement
''' of these numbers; they are set here, clear of the shape numbers that the code names elsewhere, and a
''' project database must give its shapes these numbers.
''' </summary>
Public Enum GraphyType
    pline = 101
    SLAB = 102
    FPJSJ = 103
    NoFPJSJ = 104
End Enum

''' <summary>
''' Pen codes of the band lines on the decoration layer (roof slope and band lines), which draw no plate. They are
''' the two pen codes that ComponentLib's DecorateClass.Delete keeps on that layer as not being finishes (15, 16).
''' </summary>
Public Enum PenType
    zgBand = 15
    BandPen = 16
End Enum
