Imports System.Diagnostics
Imports System.IO
Imports OfficeOpenXml

<Collection("UI")>
Public Class OutputTests

    Public Sub New()
        Reset()
    End Sub

    <Fact>
    Public Sub ExportWritesTheGridsHeaderAndRowsWithoutTheNewRow()
        ' A fixed name in the temp folder, overwritten on each run.
        Dim file As String = Path.Combine(Path.GetTempPath(), "ADQueryExport.xlsx")
        Run(Sub()
                Dim grid As DataGridView = Forms.Main.DataGridView1
                ' The grid's new-row is still there after these adds, which is what the export
                ' must leave out.
                grid.Columns.Add("Role", "Role")
                grid.Columns.Add("Full Name", "Full Name")
                grid.Rows.Add("UL2", "Carol Young")
                CommonStuff.ExportToExcel(file, grid)
            End Sub)
        Using package As New ExcelPackage(New FileInfo(file))
            Dim sheet As ExcelWorksheet = package.Workbook.Worksheets(1)
            Assert.Equal("Full Name", sheet.Cells(1, 2).Text)
            Assert.Equal("Carol Young", sheet.Cells(2, 2).Text)
            ' The header in row 1 and Carol in row 2; a written new-row would push the last row to
            ' 3.
            Assert.Equal(2, sheet.Dimension.End.Row)
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesTheColouredLogAsRtfIntoTheLogFolder()
        Dim file As String = Path.Combine(CommonStuff.LogOutput, "ActivityLogger.rtf")
        ' Removes a file left by an earlier run so that it cannot pass this test; File.Delete does
        ' not throw when the file is missing.
        IO.File.Delete(file)
        ' Written before the logger is first shown, as Main_Load does.
        Run(Sub()
                CommonStuff.WriteToLogger("A red line", Color.Red)
                CommonStuff.WriteToLogger("A green line", Color.Green)
                Forms.ActivityLogger.Show()
                Forms.ActivityLogger.btnSave.PerformClick()
            End Sub)
        Dim rtf As String = IO.File.ReadAllText(file)
        Assert.StartsWith("{\rtf", rtf)
        ' The colours appear in the order first used, red (255,0,0) then Color.Green (0,128,0), so
        ' red is index 0 and green index 1.
        Assert.Contains("{\colortbl \red255\green0\blue0;\red0\green128\blue0;}", rtf)
        ' The green line refers to index 1 of that table.
        Assert.Contains("\cf1 A green line", rtf)
    End Sub

    <Fact>
    Public Sub PrintGivesAPdfOfSeveralPagesWithTheLog()
        ' The PDF is looked for in the PDF folder under HOME.
        Dim pdfs As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Dim started As Date = Date.Now
        Run(Sub()
                Forms.ActivityLogger.Show()
                ' 150 lines are enough to need more than one page.
                For line As Integer = 1 To 150
                    CommonStuff.WriteToLogger("Log line " & line, Color.Black)
                Next
                Forms.ActivityLogger.btnPrint.PerformClick()
            End Sub)
        Dim pdf As String = Nothing
        Dim deadline As Date = Date.Now.AddSeconds(60)
        Do While pdf Is Nothing
            Assert.True(Date.Now < deadline, "no PDF in " & pdfs)
            Threading.Thread.Sleep(500)
            ' Takes a PDF written since the start, with a second of slack for timestamp rounding.
            If Directory.Exists(pdfs) Then pdf = New DirectoryInfo(pdfs).GetFiles("*.pdf").Where(Function(f) f.LastWriteTime >= started.AddSeconds(-1)).Select(Function(f) f.FullName).FirstOrDefault()
        Loop
        ' Gives the PDF a second to be finished before the tools read it.
        Threading.Thread.Sleep(1000)
        ' Pages from 2 to 99: a single digit from 2 to 9, or any two digits.
        Assert.Matches("Pages:\s+([2-9]|\d\d)", Shell("pdfinfo", pdf))
        Assert.Contains("Log line 1" & vbLf, Shell("pdftotext", "-f 1 -l 1 " & pdf & " -"))
        ' The second page goes on from where the first ended. Mono's libgdiplus draws printed lines
        ' taller than MeasureString counts them, so the lines that do not fit are not on it (README).
        Dim second As String = Shell("pdftotext", "-f 2 -l 2 " & pdf & " -")
        Assert.DoesNotContain("Log line 1" & vbLf, second)
        ' Some line numbered 10 or higher must be on the second page.
        Assert.Matches("Log line \d\d+", second)
    End Sub

    <Fact>
    Public Sub PercentProgressBarDrawsItsBarAndPercentage()
        Dim bitmap As New Bitmap(200, 20)
        Run(Sub()
                ' A value of 25 on a 200-pixel bar fills 50 pixels.
                Dim bar As New PercentProgressBar With {.Width = 200, .Height = 20, .Value = 25}
                bar.DrawToBitmap(bitmap, New Rectangle(0, 0, 200, 20))
            End Sub)
        ' The chunks fill the first quarter, 50 pixels; "25%" is drawn in black in the middle.
        Assert.NotEqual(bitmap.GetPixel(25, 5), bitmap.GetPixel(150, 5))
        ' Both points lie past the filled part, so they show the same background.
        Assert.Equal(bitmap.GetPixel(150, 5), bitmap.GetPixel(190, 5))
        ' Looks in a 30 by 14 pixel box around the centre, x 85 to 114 and y 3 to 16, for a pixel
        ' dark in all three channels, i.e. the black text.
        Assert.Contains(Enumerable.Range(85, 30).SelectMany(Function(x) Enumerable.Range(3, 14).Select(Function(y) bitmap.GetPixel(x, y))),
                        Function(c) c.R < 60 AndAlso c.G < 60 AndAlso c.B < 60)
    End Sub

    ''' <summary>
    ''' Runs the tool and returns its whole standard output; ReadToEnd returns only once the tool
    ''' has closed that output.
    ''' </summary>
    Private Function Shell(program As String, arguments As String) As String
        Dim process As Process = Process.Start(New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Return process.StandardOutput.ReadToEnd()
    End Function

End Class
