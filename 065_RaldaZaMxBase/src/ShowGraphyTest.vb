' Opens ShowGraphyForm modally with the given list in mIList, then disposes the form once the
' dialog closes.
Imports System.Collections.Generic
Imports MxDrawXLib
Imports AxMxDrawXLib
'============================================================
'* Name:     ShowGraphy
'* Remark:  用于测试显示
'*
'*
'============================================================
Public Class ShowGraphyTest

    Public Shared Sub ShowObjs(ByVal ilist As IList)
        Dim f As New ShowGraphyForm()
        f.mIList = ilist
        f.ShowDialog()
        f.Dispose()
    End Sub
End Class
