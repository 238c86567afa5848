''' <summary>
''' Busy window with a marquee bar and label, no control box, kept topmost.
''' </summary>
Public Class frmProgress

End Class
