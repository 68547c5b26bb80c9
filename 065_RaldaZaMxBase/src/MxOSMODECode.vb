''' <summary>
''' 点捕捉模式
''' </summary>
''' <remarks>O_S_M_O_D_E_Code</remarks>
Public Class MxOSMODECode
    ''' <summary>
    ''' 不采用任何对象捕捉模式
    ''' </summary>
    Public Const NON As Integer = 0
    ''' <summary>
    ''' Each value is a separate power of two, so modes combine with Or and are tested with And. For
    ''' example, END Or CEN gives 5.
    ''' </summary>
    Public Const [END] As Integer = 1
    Public Const MID As Integer = 2
    Public Const CEN As Integer = 4
    Public Const NOD As Integer = 8
    Public Const QUA As Integer = 16
    Public Const INT As Integer = 32
    Public Const INS As Integer = 64
    Public Const PER As Integer = 128
    Public Const TAN As Integer = 256
    Public Const NEA As Integer = 512
    Public Const QUI As Integer = 1024
    Public Const APP As Integer = 2048
    Public Const EXT As Integer = 4096
    Public Const PAR As Integer = 8192
    Public Const Close As Integer = 16384
End Class
