' A Revit external command first checks LockClass.WELSAVIOLockClass.AZCheckDog and runs the
' AZCommInit setup. It then stores the active UI document in m_uidoc and opens XmlOutForm as a
' modal dialog. XmlCsJJReverserClass is an IComparer for ArrayList.Sort over DataResluts rows, so
' rows with equal leading keys end up next to each other.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes


Imports Az3DBase
Imports System.Math

Imports ElteNex
Imports AZCommInit

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class OutPutLORVEVIACommand
    Implements IExternalCommand


    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' A failed check returns the integer -1 as the command result, before any setup or UI
        ' runs.
        If LockClass.WELSAVIOLockClass.AZCheckDog = False Then Return -1

        ' A failed setup still returns Succeeded, so Revit shows no error and the form is not
        ' opened.
        If Not AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, New Init) Then Return Result.Succeeded


        ' m_uidoc is assigned before the form is created, so it already holds the active document
        ' while the dialog runs.
        m_uidoc = commandData.Application.ActiveUIDocument


        Dim f As New XmlOutForm()

        ' ShowDialog blocks, so Execute returns only after the form closes, and its result does
        ' not change the command's return value.
        f.ShowDialog()
        Return Result.Succeeded
    End Function



End Class


''' <summary>
''' Sort keys in order: fb_orderid, is_cs, de_orderid, trimmed pro, volume items first, TQD for
''' volume items, trimmed remark, floorfrom, Gj_name, ps_orderid. Returns 0 only when every key used
''' is equal.
''' </summary>
Public Class XmlCsJJReverserClass
    Implements IComparer

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim a As ReportCommonLib.DataResluts = x
        Dim b As ReportCommonLib.DataResluts = y

        If a.fb_orderid <> b.fb_orderid Then
            If a.fb_orderid < b.fb_orderid Then
                Return -1
            Else
                Return 1
            End If
        End If

        If a.is_cs <> b.is_cs Then
            If a.is_cs < b.is_cs Then
                Return -1
            Else
                Return 1
            End If
        End If


        If a.de_orderid <> b.de_orderid Then
            If a.de_orderid < b.de_orderid Then
                Return -1
            Else
                Return 1
            End If

        End If


        ' The string keys compare with the VB < operator after Trim, so the file's Option Compare
        ' setting decides their order.
        If Trim(a.pro) <> Trim(b.pro) Then
            If Trim(a.pro) < Trim(b.pro) Then
                Return -1
            Else

                Return 1
            End If

        End If

        ' Items that count volume (体积) sort before those that do not. TQD is a key only when both
        ' items count volume. If neither does, the comparison moves on to remark.
        If a.countitem.Contains("体积") Then
            If b.countitem.Contains("体积") Then

                If Trim(a.TQD) <> Trim(b.TQD) Then
                    If Trim(a.TQD) < Trim(b.TQD) Then
                        Return -1
                    Else

                        Return 1
                    End If


                End If

            Else
                Return -1
            End If
        ElseIf b.countitem.Contains("体积") Then
            Return 1
        End If

        If Trim(a.remark) <> Trim(b.remark) Then
            If Trim(a.remark) < Trim(b.remark) Then
                Return -1
            Else

                Return 1
            End If

        End If

        ' floorfrom is compared as an integer after CInt, so 2 sorts before 10.
        If CInt(a.floorfrom) <> CInt(b.floorfrom) Then
            If CInt(a.floorfrom) < CInt(b.floorfrom) Then
                Return -1
            Else

                Return 1
            End If

        End If
        If a.Gj_name <> b.Gj_name Then
            If a.Gj_name < b.Gj_name Then
                Return -1
            Else

                Return 1
            End If
        End If

        If (a.ps_orderid <> b.ps_orderid) Then
            If (a.ps_orderid < b.ps_orderid) Then
                Return -1
            Else

                Return 1
            End If
        End If


        Return 0
    End Function
End Class
