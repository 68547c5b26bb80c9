' Picks which GZZ calculation runs for the current pole. A positive MYC judgement wins outright;
' otherwise the area type selects the rectangular, circular or polygon routine.
Imports System.Runtime.CompilerServices

Partial Public Class PoleClass
    Inherits BaseGraphy

    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Sub CalcGZZ()

        If New Judgement().IsGZZMYC(PubModule.m_doc, curEle, CurGraphy) Then
            CalcGZZMYC()
            Return
        End If
        ' An area type matching none of these cases returns without calculating anything.
        Select Case strAreaType
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13368)
                Dim KuanDu As Double = 0
                Dim GaoDu As Double = 0
                Dim ChangDu As Double = 0
                If Me.Slanted Then
                    KuanDu = Me.SlantedPoleWidth
                    GaoDu = Me.SlantedPoleHeight
                Else
                    Call BaseGraphy.CalcArea(CurGraphy, KuanDu, GaoDu, ChangDu)
                End If
                ' CInt rounds half to even, so a width of 2.5 becomes 2 and 3.5 becomes 4.
                CalcGZZRect(CInt(KuanDu), CInt(GaoDu))
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13376)
                CalcGZZCircle()
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13384)
                CalcGZZPoly()
        End Select
    End Sub
End Class
