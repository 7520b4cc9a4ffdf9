''' <summary>
''' Draws boxes, lines and single-line text onto a print page's Graphics, in black, white or light
''' gray, at coordinates that rectangles round to whole units. Each text routine builds a font from
''' the shared family in mFont with the requested point size and style flags, centres the text
''' vertically in a row of height RowH, draws it and disposes of the font. The three text routines
''' differ only in horizontal anchor: X1 is the left edge, the centre or the right edge of the text.
''' </summary>
Module Print_General
    ''' <summary>
    ''' Font family shared by all three text routines, so changing it changes every printed text.
    ''' </summary>
    Private mFont As String = "Arial"

    Public Sub PrintRectangle(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal X1 As Single, ByVal Y1 As Single, ByVal Width As Single, ByVal Height As Single)
        ' CInt rounds halves to even, so 10.5 becomes 10 while 11.5 becomes 12; adjacent boxes may
        ' shift by one unit.
        Dim Rectangle_ As New Rectangle(CInt(X1), CInt(Y1), CInt(Width), CInt(Height))
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, Rectangle_)
    End Sub
    Public Sub PrintHighlightLine(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal X1 As Single, ByVal Y1 As Single, ByVal Width As Single, ByVal Height As Single)
        Dim Rectangle_ As New Rectangle(CInt(X1), CInt(Y1), CInt(Width), CInt(Height))
        e.Graphics.FillRectangle(System.Drawing.Brushes.LightGray, Rectangle_)
        ' Outlining in the fill colour covers the extra right and bottom edge that DrawRectangle
        ' reaches but FillRectangle leaves out.
        e.Graphics.DrawRectangle(System.Drawing.Pens.LightGray, Rectangle_)
    End Sub
    Public Sub PrintRectangleFill(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal X1 As Single, ByVal Y1 As Single, ByVal Width As Single, ByVal Height As Single)
        Dim Rectangle_ As New Rectangle(CInt(X1), CInt(Y1), CInt(Width), CInt(Height))
        ' The white fill blanks anything already drawn inside the box before the black border goes
        ' on.
        e.Graphics.FillRectangle(System.Drawing.Brushes.White, Rectangle_)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, Rectangle_)
    End Sub
    Public Sub PPLine(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal X1 As Single, ByVal Y1 As Single, ByVal Width As Single, ByVal Height As Single)
        ' Width and Height are offsets to the end point, not a size: Height 0 gives a horizontal
        ' line and Width 0 a vertical one.
        e.Graphics.DrawLine(System.Drawing.Pens.Black, X1, Y1, X1 + Width, Y1 + Height)
    End Sub
    Public Sub PrintText(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal Text As String, ByVal X1 As Single, ByVal Y1 As Single, ByVal bBold As Boolean, ByVal bItalic As Boolean, ByVal bUnderline As Boolean, ByVal FS As Integer, ByVal RowH As Single)
        Dim oFont As Font
        Dim fontStyleBold As FontStyle = FontStyle.Regular
        Dim fontStyleItalic As FontStyle = FontStyle.Regular
        Dim fontStyleUnderline As FontStyle = FontStyle.Regular

        ' A flag left false keeps Regular, which is zero, so the Or below combines only the chosen
        ' styles.
        If bBold = True Then fontStyleBold = FontStyle.Bold
        If bItalic = True Then fontStyleItalic = FontStyle.Italic
        If bUnderline = True Then fontStyleUnderline = FontStyle.Underline

        oFont = New Font(mFont, FS, fontStyleBold Or fontStyleItalic Or fontStyleUnderline)

        ' Centres within the row: RowH 20 and a measured height of 14 move Y1 down by 3; text
        ' taller than the row gets a negative shift and starts above Y1.
        Y1 += (RowH - e.Graphics.MeasureString(Text, oFont).Height) / 2
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        ' These settings remain on the page's Graphics after the call and apply to later drawing
        ' on it.
        e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

        e.Graphics.DrawString(Text, oFont, System.Drawing.Brushes.Black, X1, Y1)
        ' A new font is made on every call, so disposing of it here frees it at once.
        oFont.Dispose()
    End Sub
    Public Sub PrintTextC(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal Text As String, ByVal X1 As Single, ByVal Y1 As Single, ByVal bBold As Boolean, ByVal bItalic As Boolean, ByVal bUnderline As Boolean, ByVal FS As Integer, ByVal RowH As Single)
        Dim oFont As Font
        Dim fontStyleBold As FontStyle = FontStyle.Regular
        Dim fontStyleItalic As FontStyle = FontStyle.Regular
        Dim fontStyleUnderline As FontStyle = FontStyle.Regular

        If bBold = True Then fontStyleBold = FontStyle.Bold
        If bItalic = True Then fontStyleItalic = FontStyle.Italic
        If bUnderline = True Then fontStyleUnderline = FontStyle.Underline

        oFont = New Font(mFont, FS, fontStyleBold Or fontStyleItalic Or fontStyleUnderline)

        ' Centred on X1: text 60 wide at X1 300 starts at 270.
        X1 -= e.Graphics.MeasureString(Text, oFont).Width / 2
        Y1 += (RowH - e.Graphics.MeasureString(Text, oFont).Height) / 2
        e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        e.Graphics.DrawString(Text, oFont, System.Drawing.Brushes.Black, X1, Y1)
        oFont.Dispose()
    End Sub
    Public Sub PrintTextR(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal Text As String, ByVal X1 As Single, ByVal Y1 As Single, ByVal bBold As Boolean, ByVal bItalic As Boolean, ByVal bUnderline As Boolean, ByVal FS As Integer, ByVal RowH As Single)
        Dim oFont As Font
        Dim fontStyleBold As FontStyle = FontStyle.Regular
        Dim fontStyleItalic As FontStyle = FontStyle.Regular
        Dim fontStyleUnderline As FontStyle = FontStyle.Regular

        If bBold = True Then fontStyleBold = FontStyle.Bold
        If bItalic = True Then fontStyleItalic = FontStyle.Italic
        If bUnderline = True Then fontStyleUnderline = FontStyle.Underline

        oFont = New Font(mFont, FS, fontStyleBold Or fontStyleItalic Or fontStyleUnderline)

        ' Right-aligned, so the measured text ends at X1.
        X1 -= e.Graphics.MeasureString(Text, oFont).Width
        Y1 += (RowH - e.Graphics.MeasureString(Text, oFont).Height) / 2
        e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        e.Graphics.DrawString(Text, oFont, System.Drawing.Brushes.Black, X1, Y1)
        oFont.Dispose()
    End Sub

End Module
