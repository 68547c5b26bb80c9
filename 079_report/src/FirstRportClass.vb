' Prints the first report page through a PreviewForm. Init attaches four handlers to a
' PrintDocument, BeginPrint sets up the A4 layout, and PrintPage draws through FirstPrint. Clear
' must later detach the same handlers from print.docPrint.
Imports SqlDB
Imports CadLib
Imports System.Windows.Forms
Imports System.Drawing
Imports System
Imports System.Drawing.Printing
Partial Public Class FirstRportClass
    Inherits ReportBaseClass


    ''' <summary>
    ''' Links the preview form and this report both ways, then attaches the handlers. It always
    ''' returns True.
    ''' </summary>
    Public Overloads Function Init(ByRef docPrint As System.Drawing.Printing.PrintDocument) As Boolean
        print = New PreviewForm
        print.basePrint = Me
        print.docPrint = docPrint
        print.ctlPrint.Document = docPrint

        AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        AddHandler print.docPrint.EndPrint, AddressOf EndPrint
        AddHandler print.docPrint.PrintPage, AddressOf PrintPage
        AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings


        Return True
    End Function
    Public Shadows Sub Clear()
        RemoveHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        RemoveHandler print.docPrint.EndPrint, AddressOf EndPrint
        RemoveHandler print.docPrint.PrintPage, AddressOf PrintPage
        RemoveHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
    End Sub

    Protected Shadows Sub BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        boldPen = New Pen(Color.Black, 1)

        ' PrintDocument measures in hundredths of an inch. The margins are 0.8 in at the sides and
        ' 1 in at top and bottom, and 827 x 1169 is A4's 8.27 x 11.69 in.
        print.docPrint.DefaultPageSettings.Margins.Right = 80
        print.docPrint.DefaultPageSettings.Margins.Left = 80
        print.docPrint.DefaultPageSettings.Margins.Top = 100
        print.docPrint.DefaultPageSettings.Margins.Bottom = 100
        print.docPrint.DefaultPageSettings.PaperSize = New PaperSize("A4", 827, 1169)

        ' Sets needCalcHeight at the start of each print run.
        Me.needCalcHeight = True
    End Sub
    Protected Shadows Sub EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)

    End Sub

    ''' <summary>
    ''' HasMorePages is never set, so it stays False and each print run produces one page. pages is
    ''' set to 1 to match.
    ''' </summary>
    Protected Shadows Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        Me.margin = e.MarginBounds

        print.pages = 1
        FirstPrint(g)
    End Sub
    Protected Shadows Sub QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)

    End Sub


End Class
