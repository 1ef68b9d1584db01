''' <summary>
''' Draws a horizontal progress bar whose filled chunk width and centered black percentage text both
''' follow where Value sits between Minimum and Maximum.
''' </summary>
Public Class PercentProgressBar
    Inherits ProgressBar

    Public Sub New()
        ' UserPaint routes drawing to OnPaint below; double buffering prevents flicker.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' The empty trough is drawn first so the chunks and text paint over it.
        ProgressBarRenderer.DrawHorizontalBar(e.Graphics, New Rectangle(0, 0, Width, Height))

        ' Scales Value to pixels: Width 200, range 0–100, Value 25 gives 50.
        Dim w As Integer = CInt(Width / (Maximum - Minimum) * (Value - Minimum))
        ProgressBarRenderer.DrawHorizontalChunks(e.Graphics, New Rectangle(0, 0, w, Height))

        ' Same scaling as the width, but against 100 instead of Width, so range 50–150 with Value
        ' 100 shows 50%.
        Dim percent As Integer = CInt((100 / (Maximum - Minimum)) * (Value - Minimum))
        TextRenderer.DrawText(e.Graphics, percent.ToString() + "%", SystemFonts.DefaultFont,
            New Rectangle(0, 2, Width, Height), Color.Black,
             TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)

        MyBase.OnPaint(e)
    End Sub
End Class
