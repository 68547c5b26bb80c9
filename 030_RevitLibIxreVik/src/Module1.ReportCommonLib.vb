' The member of Module1 that 048 ReportCommonLib reads (021 and 034 read it too).
Partial Public Module Module1
    ''' <summary>
    ''' The program's folder, with a closing "\": the files it ships (Data\, PropertyConfig\, Template\)
    ''' are read under it. Nothing in the tree sets it, so it starts at the folder of this library,
    ''' which the add-in's assemblies share.
    ''' </summary>
    Public SysPath As String = System.IO.Path.GetDirectoryName(GetType(Module1).Assembly.Location) & "\"
End Module
