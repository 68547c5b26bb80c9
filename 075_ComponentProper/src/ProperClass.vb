' Sets the device-library database and the project and system-parameter paths in shared variables,
' then shows a modal property dialog for one device with its CAD object, class and id.
Imports CadLib
Imports SqlDB
Imports System.Windows.Forms

Public Class ProperClass

    ''' 显示属性编辑对话框
    ''' <param name="path">项目路径</param>
    ''' <param name="defpath">系统参数数据库路径</param>
    ''' <param name="db">设备库数据库</param>
    ''' <param name="cadobj">cad操作对象</param>
    ''' <param name="classType">小类名</param>
    ''' <param name="className">小类名从表中获取的汉字名</param>
    ''' <param name="pubid">设备id</param>
    Public Sub ShowProperDlg(ByVal path As String, ByVal defpath As String, _
                              ByVal db As DbClass, ByVal cadobj As CadCore, ByVal classType As String, _
                              ByVal className As String, ByVal pubid As Integer)
        g_db = db
        Dim f As New ProperForm
        ProjectPath = path
        SysPath = defpath
        f.Cadobj = cadobj

        f.ClassType = classType
        f.ClassName = className

        f.PubId = pubid
        ' ShowDialog blocks until the dialog closes; Dispose is needed afterwards because a modal
        ' form is not disposed when closed.
        f.ShowDialog()
        f.Dispose()
    End Sub
   
End Class
