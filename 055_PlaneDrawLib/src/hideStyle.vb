''' <summary>
''' Defines eleven consecutive integer codes, 0 through 10, one per named option, with no gaps or
''' repeats, so each code identifies exactly one option.
''' </summary>
Public Class hideStyle
    Public Const PicStyle As Integer = 0
    Public Const PlanCut As Integer = 1
    Public Const RoomName As Integer = 2
    Public Const DoorWin As Integer = 3
    Public Const ViewScale As Integer = 4
    Public Const ViewSelect As Integer = 5
    Public Const Node As Integer = 6
    Public Const DeleteView As Integer = 7
    Public Const ConfirmView As Integer = 8
    Public Const Elevation As Integer = 9
    Public Const StairsName As Integer = 10 '添加楼梯名称选项
End Class
