' Test form that shows a WaitingForm and hands ExterEventHandler.Raise a function taking a
' UIApplication. That function moves the form's progress to 30, then 40, then 50, sleeping 3000,
' 2000 and 2000 ms after each step, which makes about 7 seconds from 30 to closing. It then sets
' isExit and closes the form. Button2 does nothing.
Imports Autodesk.Revit.UI
Imports RevitDevHelper

Public Class TestForm

    Dim frm As WaitingForm
    Dim value As Double = 10
    Dim isExit As Boolean = False
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim ma1 = Threading.Thread.CurrentThread.ManagedThreadId
        frm = New WaitingForm
        frm.Show(Nothing)
        Threading.Thread.Sleep(100)
        ' The lambda captures this click's form, so a second click that replaces frm
        ' does not redirect these progress calls to the new form.
        Dim waitFrm = frm
        ExterEventHandler.Raise(Function(uiapp As UIApplication)
                                    waitFrm.SetProgress(30)
                                    Threading.Thread.Sleep(3000)
                                    waitFrm.SetProgress(40)
                                    Threading.Thread.Sleep(2000)
                                    waitFrm.SetProgress(50)
                                    Threading.Thread.Sleep(2000)
                                    isExit = True
                                    ' Invoke runs Close on the thread that created the form,
                                    ' whichever thread runs this function.
                                    waitFrm.Invoke(New Action(AddressOf waitFrm.Close))
                                End Function)

    End Sub
    Function aaa()
        Dim ma1 = Threading.Thread.CurrentThread.ManagedThreadId
        frm = New WaitingForm
        frm.Show(Nothing)
    End Function

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

    End Sub
End Class
