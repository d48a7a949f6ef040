Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

''' <summary>
''' The state of one document being drawn: its PDF and page, where the next block goes, the
''' letterhead art, pen and brush of its style, and what the finished file is listed as.
''' </summary>
Public Class DokContainer
    Public yPos As Double
    Public imgLogo As System.Drawing.Image
    Public imgBalken As System.Drawing.Image
    Public gfxSeite As XGraphics
    Public intSeitenBreite As Integer
    Public objXPen As XPen
    Public objXBrushText As XSolidBrush
    ''' <summary>
    ''' The sheet column of the document's language, 2 to 9.
    ''' </summary>
    Public intSprache As Integer
    Public strFusstext As String
    Public objPDFSharp As New PdfDocument
    Public objDatenblatt As New PDF_Dokument
End Class
