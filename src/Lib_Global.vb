' Draws the fixed parts of PDF pages and writes text blocks with PdfSharp, and also has two small
' string helpers. PDF_Head and Überschrift place their output from the DokContainer's yPos and
' page graphics, and each returns the Y where later content may start. Both hand their text to
' PDF_SchreibeText, which either draws one box or uses GetZeilen to split the text into lines and
' wraps words to the box width. Fonts, the left indent and the mm-to-point conversion come from
' the shared module. GetTyp maps an article number to a device-type code, and FixFileName turns a
' string into a usable file name.
Imports System.Text.RegularExpressions
Imports System.XML
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Drawing.Layout

Public Class Lib_Global


    'Debugging
    Const Debug As Boolean = False

    ''' <summary>
    ''' Sets yPos to 12 mm and draws the logo 57 mm wide at the left indent, then writes the sender
    ''' line right-aligned next to it and draws a full-width rule. Finally it draws a footer bar 194
    ''' mm wide at x 0, y 284 mm. The return value is the Y just below the rule, and yPos ends at
    ''' that same value.
    ''' </summary>
    Public Function PDF_Head(objDokContainer As DokContainer) As Double

        objDokContainer.yPos = mmTopnt(12)

        Dim startYPos As Double

        Dim strFirma As String = "PelleFen GmbH"
        Dim strStrasseNr As String = "Musterstr. 1"
        Dim strPLZort As String = "12345 Musterstadt"
        Dim strTel As String = "+49 1234 567- 890"
        Dim strFax As String = "+49 1234 567-00"
        Dim strInternet As String = "hotline@PelleFen.example"
        Dim strWWW As String = "www.PelleFen.example"
        Dim strTelLang As String = "T"
        Dim strFaxLang As String = "F"
        Dim strWebLang As String = ""
        Dim strEmailLang As String = ""
        Dim strAbsender As String = strFirma & " · " & strStrasseNr & " · " & strPLZort & " · Germany"
        Dim rect As New XRect
        Dim ratio As Double
        Dim img As XImage

        ' A logo of 400×100 pixels gives a ratio of 0.25, so the 57 mm (about 161.6 pt) width
        ' becomes a height of about 40.4 pt.
        ratio = objDokContainer.imgLogo.Height / objDokContainer.imgLogo.Width

        Dim mem As New IO.MemoryStream
        ' XImage.FromStream reads encoded image data, so the bitmap is re-encoded as JPEG into
        ' memory and the stream is rewound to 0 first; without the Seek, reading would start at
        ' the end of the stream.
        objDokContainer.imgLogo.Save(mem, System.Drawing.Imaging.ImageFormat.Jpeg)
        mem.Seek(0, IO.SeekOrigin.Begin)


        Dim rectBild As New XRect
        img = XImage.FromStream(mem)
        rectBild.Width = mmTopnt(57)
        rectBild.Height = rectBild.Width * ratio
        rectBild.X = cEinzugLinks
        rectBild.Y = objDokContainer.yPos
        objDokContainer.gfxSeite.DrawImage(img, rectBild)

        objDokContainer.yPos += rectBild.Height
        Dim fmttxt As New TextFormat
        fmttxt.objFont = fntMyKopfZeile
        fmttxt.rectPosition.X = cEinzugLinks + rectBild.Width
        ' The sender box ends 18 mm from the top, whatever yPos is, so this line keeps a fixed
        ' height however tall the logo is.
        fmttxt.rectPosition.Y = mmTopnt(18) - fntMyKopfZeile.Height
        fmttxt.rectPosition.Width = objDokContainer.intSeitenBreite - rectBild.Width
        fmttxt.rectPosition.Height = fntMyKopfZeile.Height
        fmttxt.Alignment = XParagraphAlignment.Right
        fmttxt.brushText = objDokContainer.objXBrushText
        ' Custom is the value that PDF_SchreibeText reads as "no underline".
        fmttxt.Unterstreichen = XDashStyle.Custom
        PDF_SchreibeText(strAbsender, fmttxt, objDokContainer.gfxSeite)
        ' The rule lands one header-font line below the logo's bottom edge, not below the sender
        ' text.
        objDokContainer.yPos += fntMyKopfZeile.GetHeight

        ' *** Zeichne eine Linie ***
        objDokContainer.gfxSeite.DrawLine(objDokContainer.objXPen, cEinzugLinks, objDokContainer.yPos, cEinzugLinks + objDokContainer.intSeitenBreite, objDokContainer.yPos)
        objDokContainer.yPos += fntMyÜberschrift.Height / 4
        Dim ergebnis As Double

        ergebnis = objDokContainer.yPos

        ratio = objDokContainer.imgBalken.Height / objDokContainer.imgBalken.Width

        ' The logo image and its stream are released before the variable is reused for the footer
        ' bar.
        img.Dispose()
        mem.Dispose()
        mem = New IO.MemoryStream
        objDokContainer.imgBalken.Save(mem, System.Drawing.Imaging.ImageFormat.Jpeg)
        mem.Seek(0, IO.SeekOrigin.Begin)

        img = XImage.FromStream(mem)
        rectBild.Width = mmTopnt(194)
        rectBild.Height = rectBild.Width * ratio

        rectBild.X = 0
        ' The footer bar sits at a fixed page position and leaves yPos alone, so the value
        ' returned is still the one taken after the rule.
        rectBild.Y = mmTopnt(284)

        objDokContainer.gfxSeite.DrawImage(img, rectBild)


        img.Dispose()
        img = Nothing
        mem.Close()
        mem.Dispose()

        Return ergebnis
    End Function

    ''' <summary>
    ''' The groups are tested in order and the first match wins, so a number containing both "FLH"
    ''' and "HPS" gives "HKDB". InStr returns a 1-based position or 0, hence the "&gt; 0" tests. Any
    ''' other input gives an empty string.
    ''' </summary>
    Public Function GetTyp(strArtikelnummer As String) As String

        ' Ermittelt aus einer Artiekl (Serien) nummer den Gerätetyp
        If InStr(strArtikelnummer, "FLH") > 0 Or
                InStr(strArtikelnummer, "FLP") > 0 Or
                InStr(strArtikelnummer, "SLH") > 0 Or
                InStr(strArtikelnummer, "MSH") > 0 Then
            Return "HKDB"
        ElseIf InStr(strArtikelnummer, "FLE") > 0 Or
                    InStr(strArtikelnummer, "MSE") > 0 Or
                    InStr(strArtikelnummer, "SLE") > 0 Then
            Return "ELDB"
        ElseIf InStr(strArtikelnummer, "HPS") > 0 Or
                    InStr(strArtikelnummer, "LPS") > 0 Then
            Return "XPS"
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Draws a centred heading at the container's yPos, then a rule a quarter of the font height
    ''' below the text. It returns the Y one full font height below that rule, but yPos itself is
    ''' not changed, so the caller must store the result.
    ''' </summary>
    Public Function Überschrift(strText As String, objDokContainer As DokContainer) As Double
        Dim ergebnis As Double

        ergebnis = objDokContainer.yPos

        ' Kapitel
        If IsNothing(strText) Then strText = "*********"
        Dim frmtÜberschrift As New TextFormat
        frmtÜberschrift.objFont = fntMyÜberschrift
        frmtÜberschrift.Alignment = XParagraphAlignment.Center
        frmtÜberschrift.brushText = objDokContainer.objXBrushText
        frmtÜberschrift.bZeilenumbruch = False
        frmtÜberschrift.Unterstreichen = XDashStyle.Custom
        frmtÜberschrift.rectPosition.Width = objDokContainer.intSeitenBreite
        frmtÜberschrift.rectPosition.Height = objDokContainer.gfxSeite.MeasureString(strText, fntMyÜberschrift).Height
        frmtÜberschrift.rectPosition.X = cEinzugLinks
        frmtÜberschrift.rectPosition.Y = ergebnis
        PDF_SchreibeText(strText, frmtÜberschrift, objDokContainer.gfxSeite)
        ergebnis += frmtÜberschrift.rectPosition.Height
        ergebnis += fntMyÜberschrift.Height / 4

        objDokContainer.gfxSeite.DrawLine(objDokContainer.objXPen, cEinzugLinks, ergebnis, cEinzugLinks + objDokContainer.intSeitenBreite, ergebnis)
        ergebnis += fntMyÜberschrift.Height
        Return ergebnis

    End Function

    ''' <summary>
    ''' Fills the optional background, draws the optional underline, then writes the text into
    ''' rectPosition and returns the height used. With wrapping off, the text is drawn once and the
    ''' box height is returned. Otherwise each line break and each over-wide line starts a new row,
    ''' and rectPosition.Y moves down by each row's height.
    ''' </summary>
    Friend Function PDF_SchreibeText(strText As String, stcTextFormat As TextFormat, gfx As XGraphics) As Double
        Dim gfxLayout As New XTextFormatter(gfx)
        Dim ergebnis As Double

        ergebnis = 0

        With stcTextFormat
            If IsNothing(.brushBack) = False Then
                gfx.DrawRectangle(.brushBack, .rectPosition)
            End If

            ' Custom means no underline. A Nothing text compares equal to "" in Visual Basic, so
            ' it also skips this block.
            If Not .Unterstreichen = XDashStyle.Custom And Not strText = "" Then
                Dim pen As New XPen(XColors.Black, 1)
                pen.DashStyle = .Unterstreichen
                ' The default underline starts one point right of the box and runs left by the
                ' text width plus one, which matches right-aligned text. Centred text instead gets
                ' a line centred on the box midpoint.
                Dim punktL As New XPoint(.rectPosition.Right + 1, _
                                         .rectPosition.Bottom)
                Dim punktR As New XPoint(.rectPosition.Right - (gfx.MeasureString(strText, .objFont).Width + 1), _
                                         .rectPosition.Bottom)


                If .Alignment = XParagraphAlignment.Center Then
                    punktL.X = .rectPosition.Left + .rectPosition.Width / 2 - gfx.MeasureString(strText, .objFont).Width / 2
                    punktR.X = .rectPosition.Left + .rectPosition.Width / 2 + gfx.MeasureString(strText, .objFont).Width / 2
                End If

                gfx.DrawLine(pen, punktL, punktR)
            End If

            ' A Nothing text goes to the line branch, where GetZeilen turns it into one empty row.
            If .bZeilenumbruch = False And IsNothing(strText) = False Then
                ergebnis = .rectPosition.Height
                gfxLayout.Alignment = .Alignment
                gfxLayout.DrawString(strText, .objFont, .brushText, .rectPosition, XStringFormats.TopLeft)
            Else
                Dim Zeilen() As String
                Zeilen = GetZeilen(strText)
                For Zeile = 0 To UBound(Zeilen)
                    ' hier werden gaaanz viele Fälle abgedeckt, die alle bearbeitet werden müssen
                    If gfx.MeasureString(Zeilen(Zeile) & " ", .objFont).Width < .rectPosition.Width Then
                        ergebnis = ergebnis + gfx.MeasureString(Zeilen(Zeile), .objFont).Height
                        .rectPosition.Height = gfx.MeasureString(Zeilen(Zeile), .objFont).Height
                        gfxLayout.Alignment = .Alignment
                        gfxLayout.DrawString(Zeilen(Zeile), .objFont, .brushText, .rectPosition, XStringFormats.TopLeft)
                        .rectPosition.Y += .rectPosition.Height
                    Else
                        Dim strWörter() As String
                        strWörter = Split(Zeilen(Zeile), " ")
                        Dim strZeile As String = ""
                        For Wort = 0 To UBound(strWörter)
                            ' In a 100 pt box, with each word plus its space measuring 40 pt, two
                            ' words fit (80 pt). The third would make 120 pt, so the row is
                            ' written and the third word starts the next row.
                            If gfx.MeasureString(strZeile & strWörter(Wort) & " ", .objFont).Width < .rectPosition.Width Then
                                strZeile = strZeile & strWörter(Wort) & " "
                            Else
                                ergebnis = ergebnis + gfx.MeasureString(Zeilen(Zeile), .objFont).Height
                                .rectPosition.Height = gfx.MeasureString(strZeile, .objFont).Height
                                gfxLayout.Alignment = .Alignment
                                gfxLayout.DrawString(strZeile, .objFont, .brushText, .rectPosition, XStringFormats.TopLeft)
                                .rectPosition.Y += .rectPosition.Height
                                strZeile = strWörter(Wort) & " "
                            End If
                            ' After the last word the rest of the row is drawn, so each source
                            ' line ends with a written row.
                            If Wort = UBound(strWörter) Then
                                ergebnis = ergebnis + gfx.MeasureString(Zeilen(Zeile), .objFont).Height
                                .rectPosition.Height = gfx.MeasureString(strZeile, .objFont).Height
                                gfxLayout.Alignment = .Alignment
                                gfxLayout.DrawString(strZeile, .objFont, .brushText, .rectPosition, XStringFormats.TopLeft)
                                .rectPosition.Y += .rectPosition.Height
                            End If
                        Next
                    End If
                Next
            End If
        End With
        Return ergebnis
    End Function


    ''' <summary>
    ''' CrLf is replaced before a lone Lf, so a Windows line end gives one break, not two. For
    ''' example, "a\r\nb\nc" becomes {"a","b","c"} and an empty text gives one empty element. A "~"
    ''' already in the text also splits there.
    ''' </summary>
    Private Function GetZeilen(strText As String) As String()
        ' Wandelt einen Block in Zeilen um
        If IsNothing(strText) Then strText = ""
        Dim strHilf As String = strText.Replace(ControlChars.CrLf, "~")
        strHilf = strHilf.Replace(vbLf, "~")
        Return strHilf.Split("~"c)

    End Function


    ''' <summary>
    ''' Replaces each character that Windows forbids in file names with "_" in the caller's own
    ''' variable, so "A/B:C" becomes "A_B_C".
    ''' </summary>
    Public Sub FixFileName(ByRef strInput As String)
        strInput = Regex.Replace(strInput, "[\\/:*?""<>|]", "_")

    End Sub

End Class
