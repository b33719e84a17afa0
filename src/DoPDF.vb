''' <summary>
''' Interface to PDFsharp. Positions and lengths are in centimetres on an A4 page with y growing
''' downwards; font sizes are in points. Font handles: "F1" the sheet font fontlist(optFontname),
''' "F2" its bold face, "F3" its italic face and "F4" the Symbol font of the box corners.
''' </summary>
Public Class DoPDF

    ''' <summary>Where x lies on the text drawn by DrawText.</summary>
    Public Enum pdfTextAlign
        pdfAlignLeft
        pdfAlignCenter
        pdfAlignRight
    End Enum

    Private Const PtPerCm As Double = 72 / 2.54
    Private doc As PdfSharp.Pdf.PdfDocument
    Private gfx As PdfSharp.Drawing.XGraphics
    Private measure As PdfSharp.Drawing.XGraphics
    Private pen As New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColors.Black, 0.01 * PtPerCm)
    Private brush As New PdfSharp.Drawing.XSolidBrush(PdfSharp.Drawing.XColors.Black)
    Private penX, penY As Double ' current point of MoveTo/LineTo, in points

    ''' <summary>Starts an empty document. Text can be measured before any page is added.</summary>
    Public Sub New()
        If PdfSharp.Fonts.GlobalFontSettings.FontResolver Is Nothing Then PdfSharp.Fonts.GlobalFontSettings.FontResolver = New FontFiles
        doc = New PdfSharp.Pdf.PdfDocument
        measure = PdfSharp.Drawing.XGraphics.CreateMeasureContext(New PdfSharp.Drawing.XSize(595, 842), PdfSharp.Drawing.XGraphicsUnit.Point, PdfSharp.Drawing.XPageDirection.Downwards)
    End Sub

    ''' <summary>Adds an A4 page; all drawing goes onto the newest page.</summary>
    Public Sub NewPage()
        If gfx IsNot Nothing Then gfx.Dispose()
        Dim page As PdfSharp.Pdf.PdfPage = doc.AddPage()
        page.Size = PdfSharp.PageSize.A4
        gfx = PdfSharp.Drawing.XGraphics.FromPdfPage(page)
    End Sub

    ''' <summary>Writes the document to the file.</summary>
    Public Sub Save(ByVal filename As String)
        If gfx IsNot Nothing Then gfx.Dispose()
        gfx = Nothing
        doc.Save(filename)
    End Sub

    ''' <summary>Converts a length in points to centimetres.</summary>
    Public Function ToUser(ByVal points As Double) As Single
        Return points / PtPerCm
    End Function

    ''' <summary>The width of the text in centimetres.</summary>
    Public Function QLen(ByVal text As String, ByVal font As String, ByVal size As Double) As Single
        Return measure.MeasureString(FontText(text, font), GetFont(font, size)).Width / PtPerCm
    End Function

    ''' <summary>Sets the width of lines in centimetres.</summary>
    Public Sub SetLineWidth(ByVal w As Double)
        pen.Width = w * PtPerCm
    End Sub

    ''' <summary>Sets the colour of lines, as given by RGB().</summary>
    Public Sub SetColorStroke(ByVal rgb As Integer)
        pen.Color = ToColor(rgb)
    End Sub

    ''' <summary>Sets the colour of fills and text, as given by RGB().</summary>
    Public Sub SetColorFill(ByVal rgb As Integer)
        brush.Color = ToColor(rgb)
    End Sub

    ''' <summary>Moves the current point without drawing.</summary>
    Public Sub MoveTo(ByVal x As Double, ByVal y As Double)
        penX = x * PtPerCm
        penY = y * PtPerCm
    End Sub

    ''' <summary>Draws a line from the current point, which then moves to its end.</summary>
    Public Sub LineTo(ByVal x As Double, ByVal y As Double)
        gfx.DrawLine(pen, penX, penY, x * PtPerCm, y * PtPerCm)
        MoveTo(x, y)
    End Sub

    ''' <summary>
    ''' Draws a rectangle with its top left corner at (x, y) and corners rounded by radius. Style
    ''' "S" strokes its outline, "F" fills it and "B" does both.
    ''' </summary>
    Public Sub Rectangle(ByVal x As Double, ByVal y As Double, ByVal w As Double, ByVal h As Double, Optional ByVal style As String = "S", Optional ByVal radius As Double = 0)
        Dim p As PdfSharp.Drawing.XPen = If(style = "F", Nothing, pen)
        Dim b As PdfSharp.Drawing.XBrush = If(style = "S", Nothing, brush)
        Dim r As Double = 2 * radius * PtPerCm
        gfx.DrawRoundedRectangle(p, b, x * PtPerCm, y * PtPerCm, w * PtPerCm, h * PtPerCm, r, r)
    End Sub

    ''' <summary>Draws the text in the fill colour with the top of its line at y.</summary>
    Public Sub DrawText(ByVal x As Double, ByVal y As Double, ByVal text As String, ByVal font As String, ByVal size As Double, Optional ByVal align As pdfTextAlign = pdfTextAlign.pdfAlignLeft)
        Dim formats() As PdfSharp.Drawing.XStringFormat = {PdfSharp.Drawing.XStringFormats.TopLeft, PdfSharp.Drawing.XStringFormats.TopCenter, PdfSharp.Drawing.XStringFormats.TopRight}
        gfx.DrawString(FontText(text, font), GetFont(font, size), brush, x * PtPerCm, y * PtPerCm, formats(align))
    End Sub

    ''' <summary>VB's RGB() packs red in the low byte and blue in the third.</summary>
    Private Shared Function ToColor(ByVal rgb As Integer) As PdfSharp.Drawing.XColor
        Return PdfSharp.Drawing.XColor.FromArgb(rgb And 255, (rgb \ 256) And 255, (rgb \ 65536) And 255)
    End Function

    Private Shared Function GetFont(ByVal font As String, ByVal size As Double) As PdfSharp.Drawing.XFont
        Select Case font
            Case "F2" : Return New PdfSharp.Drawing.XFont(fontlist(optFontname), size, PdfSharp.Drawing.XFontStyleEx.Bold)
            Case "F3" : Return New PdfSharp.Drawing.XFont(fontlist(optFontname), size, PdfSharp.Drawing.XFontStyleEx.Italic)
            Case "F4" : Return New PdfSharp.Drawing.XFont("Symbol", size)
        End Select
        Return New PdfSharp.Drawing.XFont(fontlist(optFontname), size)
    End Function

    ''' <summary>The Symbol font's diamond and heart are taken from a Unicode font.</summary>
    Private Shared Function FontText(ByVal text As String, ByVal font As String) As String
        If font <> "F4" Then Return text
        Return text.Replace(Chr(168), ChrW(&H2666)).Replace(Chr(169), ChrW(&H2665))
    End Function

    ''' <summary>
    ''' Finds font files for PDFsharp: Times, Arial and Courier in Liberation's faces, every other
    ''' family in DejaVu Sans. Where /usr/share/fonts is missing (Windows) the system fonts are used.
    ''' </summary>
    Private Class FontFiles
        Implements PdfSharp.Fonts.IFontResolver

        Private Const FontDir As String = "/usr/share/fonts"

        Public Function ResolveTypeface(ByVal familyName As String, ByVal bold As Boolean, ByVal italic As Boolean) As PdfSharp.Fonts.FontResolverInfo Implements PdfSharp.Fonts.IFontResolver.ResolveTypeface
            If Not IO.Directory.Exists(FontDir) Then Return PdfSharp.Fonts.PlatformFontResolver.ResolveTypeface(familyName, bold, italic)
            Dim face As String
            Select Case familyName.ToLower()
                Case "times", "times new roman" : face = "LiberationSerif"
                Case "arial" : face = "LiberationSans"
                Case "courier", "courier new" : face = "LiberationMono"
                Case Else
                    face = "DejaVuSans" & If(bold, "-Bold", "") & If(italic, If(bold, "Oblique", "-Oblique"), "")
                    Return New PdfSharp.Fonts.FontResolverInfo(face)
            End Select
            Return New PdfSharp.Fonts.FontResolverInfo(face & "-" & If(bold, "Bold", "") & If(italic, "Italic", If(bold, "", "Regular")))
        End Function

        Public Function GetFont(ByVal faceName As String) As Byte() Implements PdfSharp.Fonts.IFontResolver.GetFont
            Return IO.File.ReadAllBytes(IO.Directory.GetFiles(FontDir, faceName & ".ttf", IO.SearchOption.AllDirectories)(0))
        End Function
    End Class

    ''' <summary>
    ''' The figures built up until PathPaint, one path each: PDFsharp joins the open figures of one
    ''' path into a single line.
    ''' </summary>
    Private figures As New List(Of PdfSharp.Drawing.XGraphicsPath)
    Private ReadOnly Property path As PdfSharp.Drawing.XGraphicsPath
        Get
            Return figures(figures.Count - 1)
        End Get
    End Property

    ''' <summary>Starts a new figure of the path at (x, y).</summary>
    Public Sub PathMoveTo(ByVal x As Double, ByVal y As Double)
        figures.Add(New PdfSharp.Drawing.XGraphicsPath)
        MoveTo(x, y)
    End Sub

    ''' <summary>Adds a line from the current point to (x, y).</summary>
    Public Sub PathLineTo(ByVal x As Double, ByVal y As Double)
        path.AddLine(penX, penY, x * PtPerCm, y * PtPerCm)
        MoveTo(x, y)
    End Sub

    ''' <summary>
    ''' Adds an arc of the ellipse centred at (x, y) with radii rx and ry, from angle start through
    ''' sweep (degrees, clockwise on the page), joined to the current point by a line.
    ''' </summary>
    Public Sub PathArc(ByVal x As Double, ByVal y As Double, ByVal rx As Double, ByVal ry As Double, ByVal start As Double, ByVal sweep As Double)
        path.AddArc((x - rx) * PtPerCm, (y - ry) * PtPerCm, 2 * rx * PtPerCm, 2 * ry * PtPerCm, start, sweep)
        MoveTo(x + rx * Math.Cos((start + sweep) * Math.PI / 180), y + ry * Math.Sin((start + sweep) * Math.PI / 180))
    End Sub

    ''' <summary>Closes the current figure with a line to its start.</summary>
    Public Sub PathClose()
        path.CloseFigure()
    End Sub

    ''' <summary>Draws the path and empties it: style "S" strokes, "F" fills and "B" does both, as in Rectangle.</summary>
    Public Sub PathPaint(Optional ByVal style As String = "S")
        For Each p In figures
            gfx.DrawPath(If(style = "F", Nothing, pen), If(style = "S", Nothing, brush), p)
        Next
        figures.Clear()
    End Sub

    ''' <summary>Dashes lines with dashes and gaps of the given lengths in centimetres; 0, 0 draws solid lines.</summary>
    Public Sub SetDash(ByVal dash As Double, ByVal gap As Double)
        If dash + gap = 0 Then pen.DashStyle = PdfSharp.Drawing.XDashStyle.Solid Else pen.DashPattern = {dash * PtPerCm / pen.Width, gap * PtPerCm / pen.Width}
    End Sub

End Class
