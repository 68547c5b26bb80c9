' Moves the railings the user picks onto their boards, one at a time, and lists any that could not
' be moved. The same EHV check and open-form check used by the other commands gate the work.
' Picked references are resolved to elements in the active document. Each element is passed to
' MoveRailing.MoveRailingCmd together with its own CheckResult, and any result with a non-empty
' FailReason is collected. If there is at least one failure, a MisplacementForm tree view presents
' the failures.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports FuncIxreVik
Imports LockClass

''' <summary>
''' ๆ ๆ ๆถ็ฌ้ฌๆๆณจๆๆ ๆ็ๆ ๆ ๆพๆฌๆ นๆฎๆพๆฌๆฐๆฎๅถไฝไธๆฌพๆฐๆฑๆบ็ฌ้ฌๆๆพๆฌๆไปถใๆถๅๆฃๅฐ่ฟๆ ๆฌๆพๆฌๅ่กจ๏ผๆฑๆบๆฌๆถๆ้ฎ๏ผๆฅๆฌๆฑๆบๆๆ่กจ
''' </summary>

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class MoveRailingToBoardExecute
    Implements IExternalCommand

    ''' <summary>
    ''' The command data and the application and document taken from it are stored when Execute
    ''' runs, and are reused while collecting and reporting.
    ''' </summary>
    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Application
    Dim m_activeDoc As Document
#Region "ๅฎ็ฐๆฅๅฃๆนๆณ"
    ''' <summary>
    ''' ๅฎ็ฐๆฅๅฃๆนๆณ
    ''' </summary>
    ''' <param name="commandData">ๅฝไปค็ธๅ่ฎฟ้ฎๅบ็จ็จๅบ็้กถๅฑๅฏน่ฑก</param>
    ''' <param name="message">ๅฑ็คบๅๆถๆฅ้ไฟกๆฏ</param>
    ''' <param name="elements">ๅฑ็คบๅๆถๆฅ่ฏฏๅ็ด ็ฝฎไบฎ็ๅ็ด ็้ๅ</param>
    ''' <returns></returns>
    Public Function Execute(commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        If WELSAVIOLockClass.IsCheckMajor(SpecialtyProductEnum.EHV).Item1 = False Then
            Return Result.Failed
        End If

        If FuncIxreVik.PubModule.m_Handler.m_Form IsNot Nothing Then


            Return Result.Failed

        End If


        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim moveElements As New List(Of Autodesk.Revit.DB.Element)()
        Dim lst5 As IList(Of Reference)
        If moveElements.Count = 0 Then
            lst5 = Nothing

            Try
                ' The StairsRailingSelectFilter restricts which elements the user may pick.
                lst5 = m_revit.Application.ActiveUIDocument.Selection.PickObjects(Autodesk.Revit.UI.Selection.ObjectType.Element, New StairsRailingSelectFilter(), "่ฏท้ๆฉๆ ๆ ๆ")
            Catch ex As Exception

                ' PickObjects throws when the user cancels picking. Catching it ends the command
                ' with Succeeded and nothing moved, so a cancel is not reported as an error.
                Return Autodesk.Revit.UI.Result.Succeeded
            End Try

            Dim ed1 As Reference
            For Each ed1 In lst5
                Dim del As Autodesk.Revit.DB.Element = m_activeDoc.GetElement(ed1.ElementId)
                moveElements.Add(del)
            Next
        End If

        ' MoveRailing receives both the Application and the UIApplication before any
        ' MoveRailingCmd call is made.
        Dim move As New MoveRailing()
        move.m_app = commandData.Application.Application
        move.m_uiapp = commandData.Application

        Dim failedList = New List(Of ComponentFunctionLib.CheckResult)()
        For Each elem As Element In moveElements
            Dim check = New CheckResult()
            ' Each railing gets a fresh CheckResult, so one failure cannot leak its FailReason
            ' into the next element's check.
            move.MoveRailingCmd(elem, check)
            If check.FailReason <> "" Then
                failedList.Add(check)
            End If
        Next

        If failedList.Count <> 0 Then
            Dim MisWin As New ComponentFunctionLib.MisplacementForm()
            MisWin.InitTreeView(m_revit.Application.ActiveUIDocument, failedList)
            Dim parent As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle

            ' The failure list is parented to Revit's main window through the process handle. Show
            ' is modeless, so Execute still returns Succeeded when some railings failed.
            MisWin.Show(Control.FromHandle(parent))
        End If

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
#End Region
End Class
