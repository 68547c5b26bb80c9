' Exposes the report module's entry points to a host program. Deriving from MarshalByRefObject
' lets the host call them across application-domain boundaries. Each method stores the passed
' connection in ReportModule before opening its form.
Imports SqlDB
Imports CadLib
Imports Func
Imports System.Windows.Forms
Public Class DllAddClass
    Inherits System.MarshalByRefObject

    ''' <summary>
    ''' Opens a non-modal viewer only while ChaKanForm.isShow is True. It clears the flag, so later
    ''' calls do nothing until it is set again. Connections and cadobj are stored before init.
    ''' </summary>
    Public Sub LoadReport(ByVal g_db As DbClass, ByVal db As DbClass, ByVal cadobj As CadCore, ByRef combopaper As System.Windows.Forms.ToolStripComboBox, ByRef combofloor As System.Windows.Forms.ToolStripComboBox, ByVal form As System.Windows.Forms.Form)

        Dim frm As New ChaKanForm
        If ChaKanForm.isShow = True Then

            ReportModule.g_db = g_db
            ReportModule.db = db
            ReportModule.cadobj = cadobj
            ChaKanForm.isShow = False

            frm = New ChaKanForm
            frm.init(combopaper, combofloor)

            frm.Owner = form
            frm.Show()

        End If


    End Sub
    Public Sub LoadXmlOut(ByVal g_db As SqlDB.DbClass)
        ' Both export dialogs check MyCheck first and open nothing when it fails.
        If (Not WELSAVIOLockClass.MyCheck()) Then
            MsgBox("识别不到正式版狗！", MsgBoxStyle.Information, "提示信息")
            Return
        End If
        Dim frm As New XmlOutForm
        ReportModule.g_db = g_db
        frm.ShowDialog()
        frm.Dispose()

    End Sub

    Public Sub LoadShouGaoOut(ByVal g_db As SqlDB.DbClass)

        If (Not WELSAVIOLockClass.MyCheck()) Then
            MsgBox("识别不到正式版狗！", MsgBoxStyle.Information, "提示信息")
            Return
        End If
        Dim frm As New ShouGaoForm
        ReportModule.g_db = g_db
        frm.ShowDialog()
        frm.Dispose()

    End Sub


End Class
