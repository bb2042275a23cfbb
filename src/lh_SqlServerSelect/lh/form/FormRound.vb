Namespace lh_SqlServerSelect.lh.form
''' <summary>
''' Each AddArc draws a quarter circle inside an r-by-r box at one corner, so r = 30 gives corners
''' of radius 15 pixels; CloseAllFigures joins the four arcs with straight edges.
''' </summary>
Public Class FormRound
    Public Sub New(ByVal _from As System.Windows.Forms.Form)
        Dim fpath = New System.Drawing.Drawing2D.GraphicsPath()
        Dim x1 = 0
        Dim y1 = 0
        Dim x2 = _from.Size.Width
        Dim y2 = _from.Size.Height
        Dim r = 30
        Dim g = _from.CreateGraphics()
        fpath.AddArc(x1, y1, r, r, 180, 90)
        fpath.AddArc(x2 - r, y1, r, r, 270, 90)
        fpath.AddArc(x2 - r, y2 - r, r, r, 0, 90)
        fpath.AddArc(x1, y2 - r, r, r, 90, 90)
        fpath.CloseAllFigures()
        ' The Region clips the window to the rounded outline, using the form size at construction
        ' time.
        _from.Region = New Region(fpath)
        g.Dispose()
    End Sub
End Class
End Namespace
