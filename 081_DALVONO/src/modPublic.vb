' Declares the bill-versus-quota mode flag and holds the program-wide project database connection.
Imports SqlDB
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports WELSAVIO
Imports System.Drawing.Imaging
Imports CPT3D

Public Enum ModeFlag
    QDMode = 0       '清单模式
    DEMode = 1       '定额模式
End Enum
Module PubModule
    '----全局数据库连接-----
    Public g_Projectdb As DbClass

End Module
