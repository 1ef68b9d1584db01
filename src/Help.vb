''' <summary>
''' The Help window, which the Help menu opens; it declares nothing here.
''' </summary>
Public Class Help

End Class
