' ComponentLockClass: the lock and unlock of members that ComponentLockCmd and ComponentUnLockCmd run on the
' selection, written from those callers (init, LockComponent, UnLockComponent, inside the command's transaction).
' A member's lock is its "锁定信息" property, the one 027 LockedComponentForm reads back for locked members:
' locking writes 锁定 into it, unlocking clears it. Members without the program's properties are left as they are.
Imports Autodesk.Revit.DB

Public Class ComponentLockClass
    Private Const LockPropertyName As String = "锁定信息"
    ' the text written is chosen here: 027 reads the property back, but no file shows its value
    Private Const LockedText As String = "锁定"

    Private m_doc As Document = Nothing
    Private m_elements As List(Of Element) = Nothing

    Public Sub init(ByVal doc As Document, ByVal elements As List(Of Element))
        m_doc = doc
        m_elements = elements
    End Sub

    ''' <summary>Marks every member of the selection as locked. Runs inside the caller's transaction.</summary>
    Public Sub LockComponent()
        SetLockText(LockedText)
    End Sub

    ''' <summary>Clears the lock of every member of the selection. Runs inside the caller's transaction.</summary>
    Public Sub UnLockComponent()
        SetLockText("")
    End Sub

    Private Sub SetLockText(ByVal text As String)
        If m_elements Is Nothing Then
            Return
        End If
        For Each elem As Element In m_elements
            RevitLib.RevitDBOClass.SetPropertyValue(elem, LockPropertyName, text, m_doc)
        Next
    End Sub
End Class
