''' <summary>
''' Holds shared handles to the 2D CAD core, the database and the 3D core, plus two Boolean flags
''' that start as False.
''' </summary>
Module PubModule
    Public CadObj As CadLib.CadCore
    Public g_db As SqlDB.DbClass
    Public Cad3D As Cad3DLib.Core3D
    Public in3DState As Boolean = False
    Public isClear As Boolean = False
End Module
