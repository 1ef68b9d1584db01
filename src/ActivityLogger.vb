Imports System.Drawing.Printing
Imports System.IO

Public Class ActivityLogger

    ''' <summary>
    ''' Holds the text still to be printed: btnPrint_Click fills it from the log box, and each
    ''' PrintPage call cuts off what it drew, so it must be set before PrintDocument1.Print runs.
    ''' </summary>
    Dim StringToPrint As String

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        StringToPrint = rtcLogger.Text

        PrintDocument1.Print()
    End Sub

    Private Sub prnDoc_PrintPage(sender As Object, e As PrintPageEventArgs) Handles PrintDocument1.PrintPage

        Dim prnFont As Font
        Dim LayoutSize As SizeF
        Dim Format As StringFormat
        Dim LayoutRectangle As RectangleF
        Dim CharFitted, linesFilled As Integer
        Dim strPrint As String

        Format = New StringFormat()

        prnFont = rtcLogger.Font
        LayoutRectangle = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Top, e.MarginBounds.Width, e.MarginBounds.Height)

        ' The measuring area is one line shorter than the margins, so the text that fits still has
        ' a line of slack when drawn into the full rectangle.
        LayoutSize = New SizeF(e.MarginBounds.Width, e.MarginBounds.Height - prnFont.GetHeight(e.Graphics))

        Format.Trimming = StringTrimming.Word

        ' Sets CharFitted to how many characters fit within LayoutSize, trimmed at word
        ' boundaries.
        e.Graphics.MeasureString(StringToPrint, prnFont, LayoutSize, Format, CharFitted, linesFilled)

        strPrint = StringToPrint.Substring(0, CharFitted)

        e.Graphics.DrawString(strPrint, prnFont, Brushes.Black, LayoutRectangle, Format)

        ' Keeps the leftover text for the next page; PrintPage is raised again while HasMorePages
        ' is True.
        If CharFitted < StringToPrint.Length Then
            StringToPrint = StringToPrint.Substring(CharFitted)

            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If


    End Sub

    Private Sub ActivityLogger_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        btnPrint.BackColor = QuavaVan.CommonStuff.GarmeLixBlue
        btnPrint.ForeColor = Color.White
        btnSave.BackColor = QuavaVan.CommonStuff.GarmeLixBlue
        btnSave.ForeColor = Color.White

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Writes the log as RTF to the CommonStuff.LogOutput folder, overwriting any earlier file
        ' of that name.
        IO.File.WriteAllText(CommonStuff.LogOutput + "\ActivityLogger.rtf", rtcLogger.Rtf)
    End Sub
End Class
