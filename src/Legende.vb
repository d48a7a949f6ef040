' Draws the bilingual legend blocks of a schematic page onto a PdfSharp XGraphics surface.
' Schreibe_Legende is the only public entry. It sets the two shared translators and two matching
' CultureInfo objects from a country code, keeps the Schaltplan in a field and builds the
' customer-connection header once. It then hands off to one private drawing routine chosen by the
' Art value. Each routine lays out its own box at offsets from the given y position, chooses rows,
' images and frames from the article number and other schematic fields, and moves one shared
' TextFormat down the page line by line.
Imports PdfSharp
Imports PdfSharp.Drawing
Imports Lib_Module
Public Class Legende
    Inherits Lib_Global
    ''' <summary>
    ''' Single text layout record shared by every drawing routine. Each routine sets its font,
    ''' position rectangle and alignment before it draws, and whatever it leaves behind carries into
    ''' the next call. Every routine that sets brushBack to LightGray sets it back to Nothing once
    ''' its header is drawn, so later lines start with no background brush. PlatineAdi_L never sets
    ''' Alignment, so it draws with the last alignment stored here.
    ''' </summary>
    Private sctTextFormat As New TextFormat
    ''' <summary>
    ''' Supplies the HyGrün colour that Legende_Rahmen splits into its red, green and blue parts to
    ''' build the frame pen.
    ''' </summary>
    Private objMyFarben As New HyFarben
    ''' <summary>
    ''' Customer-connection header with both languages joined by " / ". It is rebuilt on every
    ''' non-empty Schreibe_Legende call before dispatch and drawn on a gray bar by PlatineIso_U,
    ''' LeistungIso_U, PlatineAdi_O and LeistungAdi_O.
    ''' </summary>
    Private strMyAnschlussKunde As String = ""
    ''' <summary>
    ''' Schematic of the current call. Every private routine reads the article number, fuse ratings,
    ''' voltages and types from it. Schreibe_Legende stores it before its dispatch, so the private
    ''' routines, which are reachable only from there, always see the schematic of the current call.
    ''' </summary>
    Private objMySchaltplan As Schaltplan

    ''' <summary>
    ''' Culture of the first language. It formats every number printed in that language and, in
    ''' Get_HK, both lines of the heater text. With de-DE a value of 2.5 prints as 2,5, and with
    ''' en-GB as 2.5.
    ''' </summary>
    Private colMyCulture1 As Globalization.CultureInfo
    ''' <summary>
    ''' Culture of the second language. It formats that language's numbers and supplies the decimal
    ''' separator that LeistungAdi_O swaps into its fixed amperage string.
    ''' </summary>
    Private colMyCulture2 As Globalization.CultureInfo

    ''' <summary>
    ''' Chooses which legend Schreibe_Legende draws. Each member except Nicht_Gebraucht has a
    ''' private routine of the same name. Nicht_Gebraucht makes the call return before anything else
    ''' happens.
    ''' </summary>
    Enum Art
        Nicht_Gebraucht
        PlatineIso_L
        PlatineIso_U
        LeistungIso_U
        LeistungIso_O
        WasserIso_O_DBL
        WasserIso_U_DBL

        PlatineAdi_L
        PlatineAdi_O
        LeistungAdi_O
        WasserAdi_O

    End Enum
    ''' <summary>
    ''' Legende auf die Ausgabeseite schreiben
    ''' </summary>
    ''' <param name="gfxSeite">Die Seite</param>
    ''' <param name="strPath">Basispfad der Bilder</param>
    ''' <param name="enWelche">Welche Legende</param>
    ''' <param name="objSchaltplan">Der Schaltplan</param>
    ''' <param name="yPos">Die Y-Position</param>
    ''' <param name="strSprache">Das Länderkürzel</param>
    Sub Schreibe_Legende(ByVal gfxSeite As XGraphics, ByVal strPath As String, ByVal enWelche As Art, objSchaltplan As Schaltplan, ByVal yPos As Integer, ByVal strSprache As String)

        ' Returns before the languages are set, so translators, cultures, schematic and header
        ' text keep the values of the previous call.
        If enWelche = Art.Nicht_Gebraucht Then Exit Sub

        ' The country code picks a first and a second language. IT, RU, SE and ES pair the local
        ' language with English, EN pairs English with French, and everything else falls to the
        ' defaults. The culture names stored alongside each language are the ones turned into
        ' CultureInfo objects right after this block.
        Select Case strSprache
            Case "EN" ' wenn England
                ' For EN the second language is French, not English, so no language appears twice
                ' on the page.
                modÜbersetzer1.Sprache = Übersetzer.Sprachen.englisch
                modÜbersetzer1.strCulture = "en-GB"

                modÜbersetzer2.Sprache = Übersetzer.Sprachen.französisch ' Sprache einstellen
                modÜbersetzer2.strCulture = "fr-FR"

            Case "IT" ' wenn Italien
                modÜbersetzer1.Sprache = Übersetzer.Sprachen.italienisch
                modÜbersetzer1.strCulture = "it-IT"

                modÜbersetzer2.Sprache = Übersetzer.Sprachen.englisch ' Sprache einstellen
                modÜbersetzer2.strCulture = "en-GB"
            Case "RU" ' wenn Russland
                modÜbersetzer1.Sprache = Übersetzer.Sprachen.russisch
                modÜbersetzer1.strCulture = "ru-RU"

                modÜbersetzer2.Sprache = Übersetzer.Sprachen.englisch ' Sprache einstellen
                modÜbersetzer2.strCulture = "en-GB"
            Case "SE" ' wenn Schweden
                modÜbersetzer1.Sprache = Übersetzer.Sprachen.schwedisch
                modÜbersetzer1.strCulture = "se-SE"

                modÜbersetzer2.Sprache = Übersetzer.Sprachen.englisch ' Sprache einstellen
                modÜbersetzer2.strCulture = "en-GB"
            Case "ES" ' wenn Spanien
                modÜbersetzer1.Sprache = Übersetzer.Sprachen.spanisch
                modÜbersetzer1.strCulture = "es-ES"

                modÜbersetzer2.Sprache = Übersetzer.Sprachen.englisch ' Sprache einstellen
                modÜbersetzer2.strCulture = "en-GB"
            Case Else
                ' wenn Deutschland (standard) 
                modÜbersetzer1.Sprache = Übersetzer.Sprachen.deutsch ' Sprache einstellen
                ' German first and English second are the defaults. Any country code not listed
                ' above, including an empty one, gets them. The schematic workers share the
                ' translators, so each call sets its languages once and never passes through the
                ' defaults. The translators keep whatever language is set here until the next call
                ' changes it.
                modÜbersetzer1.strCulture = "de-DE"

                modÜbersetzer2.Sprache = Übersetzer.Sprachen.englisch ' Sprache einstellen
                modÜbersetzer2.strCulture = "en-GB"
        End Select
        ' Both cultures are built from the names just set. A name the framework does not recognise
        ' makes the CultureInfo constructor throw here, before anything is drawn on the page.
        colMyCulture1 = New System.Globalization.CultureInfo(modÜbersetzer1.strCulture)
        colMyCulture2 = New System.Globalization.CultureInfo(modÜbersetzer2.strCulture)

        ' Schaltplan brauche ich an mehrern Stellen
        objMySchaltplan = objSchaltplan

        ' Built after the languages are set, so both halves come from this call's translators.
        ' With the defaults it reads as the German phrase, then " / ", then the English one.
        strMyAnschlussKunde = modÜbersetzer1.Uebersetze("Anschluss Kundenseite") & " / " & modÜbersetzer2.Uebersetze("Anschluss Kundenseite")

        ' Each Art value runs its own routine with the page, the base y position and the image
        ' base path. An integer cast to Art that matches no member falls through every case and
        ' draws nothing.
        Select Case enWelche
            Case Art.PlatineIso_L
                PlatineIso_L(gfxSeite, yPos, strPath)
            Case Art.PlatineIso_U
                PlatineIso_U(gfxSeite, yPos, strPath)
            Case Art.LeistungIso_U
                LeistungIso_U(gfxSeite, yPos, strPath)
            Case Art.WasserIso_U_DBL
                WasserIso_U_DBL(gfxSeite, yPos, strPath)
            Case Art.LeistungIso_O
                LeistungIso_O(gfxSeite, yPos, strPath)
            Case Art.WasserIso_O_DBL
                WasserIso_O_DBL(gfxSeite, yPos, strPath)

            Case Art.PlatineAdi_O
                PlatineAdi_O(gfxSeite, yPos, strPath)
            Case Art.PlatineAdi_L
                PlatineAdi_L(gfxSeite, yPos, strPath)
            Case Art.LeistungAdi_O
                LeistungAdi_O(gfxSeite, yPos, strPath)
            Case Art.WasserAdi_O
                WasserAdi_O(gfxSeite, yPos, strPath)
        End Select

    End Sub
    ''' <summary>
    ''' Die Legende
    ''' </summary>
    ''' <param name="gfxSeite">Die Seite</param>
    ''' <param name="ypos">Die Y-Position</param>
    ''' <param name="strPath">Basispath</param>
    Private Sub PlatineIso_L(ByVal gfxSeite As XGraphics, ByVal ypos As Integer, ByVal strPath As String)

        ' Left-hand white box for the isolated-board legend, mmTopnt(41) wide and mmTopnt(152)
        ' tall, starting mmTopnt(19) below ypos. It is painted first so the entries written
        ' afterwards sit on a blank background.
        Dim rectAssembly As New XRect

        rectAssembly.X = cEinzugLinks + 0
        rectAssembly.Y = ypos + mmTopnt(19)
        rectAssembly.Width = mmTopnt(41)
        rectAssembly.Height = mmTopnt(152)
        gfxSeite.DrawRectangle(New XSolidBrush(XColors.White), rectAssembly)

        Dim strText As String = ""
        ' Every entry follows one pattern: a bold label one line high, then a regular text with
        ' the first language, a line break and the second language in a rectangle two lines high,
        ' then one more regular line height as a gap. With a bold height b and a regular height r,
        ' each entry moves Y down by b + 3r.
        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition = rectAssembly
        ' XRect is a value type, so this is a copy of the box. Moving it 5 down and narrowing it
        ' to 100 leaves rectAssembly unchanged.
        sctTextFormat.rectPosition.Y = sctTextFormat.rectPosition.Y + 5
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        sctTextFormat.rectPosition.Width = 100
        strText = "MB:"
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        ' The Y advance after each draw is what stacks the entries. Removing one makes the next
        ' entry overwrite this one.
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
        strText = modÜbersetzer1.Uebersetze("Hauptplatine") & vbCrLf & modÜbersetzer2.Uebersetze("Hauptplatine")
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        ' The extra regular line height is the gap between entries. It uses fntMyFußZeile
        ' directly, so it does not change with the bold label font.
        sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight

        ' The double-cylinder board entry appears for articles containing -TPRO and for
        ' Istoherm_DBL or Adiabat schematics. InStr returns the 1-based position or 0, so > 0
        ' means the text occurs anywhere in the article number.
        If InStr(objMySchaltplan.strArtikelnummer, "-TPRO") > 0 Or objMySchaltplan.enArt = Schaltplan.Art.Istoherm_DBL Or objMySchaltplan.enArt = Schaltplan.Art.Adiabat Then
            sctTextFormat.objFont = fntMyFußZeileFett
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
            strText = "DB:"
            sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

            sctTextFormat.objFont = fntMyFußZeile
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
            strText = modÜbersetzer1.Uebersetze("Doppelzylinderplatine") & vbCrLf & modÜbersetzer2.Uebersetze("Doppelzylinderplatine")
            sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
            sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight
        End If


        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = "Y1:"
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
        ' The ordinal and the valve word are translated separately and joined with a space, once
        ' per language.
        strText = modÜbersetzer1.Uebersetze("1.") & " " & modÜbersetzer1.Uebersetze("Magnetventil") & vbCrLf & modÜbersetzer2.Uebersetze("1.") & " " & modÜbersetzer2.Uebersetze("Magnetventil")
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight

        ' The number of valves follows the article number: Y1 always, Y2 for FLH or -TPRO, and Y3
        ' and Y4 only for -TPRO. An article with FLH and no -TPRO lists Y1 and Y2. One with -TPRO
        ' lists Y1 to Y4.
        If InStr(objMySchaltplan.strArtikelnummer, "FLH") > 0 Or InStr(objMySchaltplan.strArtikelnummer, "-TPRO") > 0 Then
            sctTextFormat.objFont = fntMyFußZeileFett
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
            strText = "Y2:"
            sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

            sctTextFormat.objFont = fntMyFußZeile
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
            strText = modÜbersetzer1.Uebersetze("2.") & " " & modÜbersetzer1.Uebersetze("Magnetventil") & vbCrLf & modÜbersetzer2.Uebersetze("2.") & " " & modÜbersetzer2.Uebersetze("Magnetventil")
            sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
            sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight
        End If

        ' Y3 uses the same -TPRO test as the DB entry, so a -TPRO article always shows DB together
        ' with all four valves.
        If InStr(objMySchaltplan.strArtikelnummer, "-TPRO") > 0 Then
            sctTextFormat.objFont = fntMyFußZeileFett
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
            strText = "Y3:"
            sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

            sctTextFormat.objFont = fntMyFußZeile
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
            strText = modÜbersetzer1.Uebersetze("3.") & " " & modÜbersetzer1.Uebersetze("Magnetventil") & vbCrLf & modÜbersetzer2.Uebersetze("3.") & " " & modÜbersetzer2.Uebersetze("Magnetventil")
            sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
            sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight
        End If

        ' Y4 repeats the Y3 test, so the two valves are always listed together or not at all.
        If InStr(objMySchaltplan.strArtikelnummer, "-TPRO") > 0 Then
            sctTextFormat.objFont = fntMyFußZeileFett
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
            strText = "Y4:"
            sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

            sctTextFormat.objFont = fntMyFußZeile
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
            strText = modÜbersetzer1.Uebersetze("4.") & " " & modÜbersetzer1.Uebersetze("Magnetventil") & vbCrLf & modÜbersetzer2.Uebersetze("4.") & " " & modÜbersetzer2.Uebersetze("Magnetventil")
            sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
            sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight
        End If
        '        M1: Abschlämmpumpe Mainboard
        sctTextFormat.objFont = fntMyFußZeileFett
        ' The pump and both fuses follow in every case, so their position depends on how many
        ' optional entries were drawn above.
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = "M1:"
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
        strText = modÜbersetzer1.Uebersetze("Abschlämmpumpe") & vbCrLf & modÜbersetzer2.Uebersetze("Abschlämmpumpe")
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight

        'F1: 1. Sicherung mainboard
        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = "F1:"
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
        ' F1 prints dblF1F2 with one decimal, each language line in its own culture. A rating of 3
        ' gives 3,0A in the German line and 3.0A in the English one.
        strText = modÜbersetzer1.Uebersetze("1.") & " " & modÜbersetzer1.Uebersetze("Sicherung") & " " & objMySchaltplan.dblF1F2.ToString("F1", colMyCulture1) _
                  & "A" & vbCrLf & modÜbersetzer2.Uebersetze("1.") & " " & modÜbersetzer2.Uebersetze("Sicherung") & " " & objMySchaltplan.dblF1F2.ToString("F1", colMyCulture2) & "A"
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight

        'F2: 2. Sicherung mainboard
        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = "F2:"
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
        ' F2 prints the same dblF1F2 value as F1, because the schematic holds one rating for both
        ' fuses.
        strText = modÜbersetzer1.Uebersetze("2.") & " " & modÜbersetzer1.Uebersetze("Sicherung") & " " & objMySchaltplan.dblF1F2.ToString("F1", colMyCulture1) _
                  & "A" & vbCrLf & modÜbersetzer2.Uebersetze("2.") & " " & modÜbersetzer2.Uebersetze("Sicherung") & " " & objMySchaltplan.dblF1F2.ToString("F1", colMyCulture2) & "A"
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight

    End Sub


    ''' <summary>
    ''' Die Legende
    ''' </summary>
    ''' <param name="gfxSeite">Die Seite</param>
    ''' <param name="ypos">Die Y-Position</param>
    ''' <param name="strPath">Basispath</param>
    Private Sub PlatineIso_U(ByVal gfxSeite As XGraphics, ByVal ypos As Integer, ByVal strPath As String)
        ' Die Legende
        Dim strText As String = ""
        Dim rectAssembly As New XRect

        ' Bottom legend for the isolated board, mmTopnt(180) wide and mmTopnt(179) below ypos. It
        ' is first mmTopnt(55) high for the image.
        rectAssembly.X = cEinzugLinks + 0
        rectAssembly.Y = ypos + mmTopnt(179)
        rectAssembly.Width = mmTopnt(180)
        rectAssembly.Height = mmTopnt(55)
        ' InStr = 1 means the article number starts with SL rather than merely containing it.
        ' Those articles get their own image.
        If InStr(objMySchaltplan.strArtikelnummer, "SL") = 1 Then
            ' Using disposes the XImage once it has been drawn onto the page.
            Using imgLegende As XImage = XImage.FromFile(strPath & "\Platine\Legende\Legende_SL_U.png")
                gfxSeite.DrawImage(imgLegende, rectAssembly)
            End Using
        Else
            Using imgLegende As XImage = XImage.FromFile(strPath & "\Platine\Legende\Legende_U.png")
                gfxSeite.DrawImage(imgLegende, rectAssembly)
            End Using
        End If
        ' The height is raised to mmTopnt(60) after the image is drawn, so the header bar and the
        ' frame reach mmTopnt(5) below the image.
        rectAssembly.Height = mmTopnt(60)

        ' Überschrift grau hinterlegt
        sctTextFormat.objFont = fntMyTextFett
        sctTextFormat.rectPosition = rectAssembly
        sctTextFormat.rectPosition.X = cEinzugLinks
        ' The header bar sits at the bottom of the 60-high area: its top is the bottom edge minus
        ' one bold line and 2 more.
        sctTextFormat.rectPosition.Y = sctTextFormat.rectPosition.Bottom - (sctTextFormat.objFont.GetHeight + 2)
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        sctTextFormat.rectPosition.Width = mmTopnt(180)
        sctTextFormat.brushBack = XBrushes.LightGray
        strText = strMyAnschlussKunde

        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Center
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight
        ' Resets the background so the connector labels and rows below are drawn without the gray
        ' fill.
        sctTextFormat.brushBack = Nothing

        ' The 07 input is a resistance input by default and an NTC temperature sensor when the
        ' article contains TSPA. Both languages switch together.
        Dim strDigin1 As String = modÜbersetzer1.Uebersetze("Eingang") & " Ω"
        If InStr(objMySchaltplan.strArtikelnummer, "TSPA") > 0 Then strDigin1 = modÜbersetzer1.Uebersetze("Temperatursensor") & " NTC"
        Dim strDigin2 As String = modÜbersetzer2.Uebersetze("Eingang") & " Ω"
        If InStr(objMySchaltplan.strArtikelnummer, "TSPA") > 0 Then strDigin2 = modÜbersetzer2.Uebersetze("Temperatursensor") & " NTC"
        Dim te1 As New TextFormat
        Dim te2 As New TextFormat
        Dim blnZweiSpaltig As Boolean = True
        ' Articles starting with SL or MS use a single-column layout. The first-column 08 line is
        ' skipped and the ST08 label moves 10 lower.
        If InStr(objMySchaltplan.strArtikelnummer, "SL") = 1 Or InStr(objMySchaltplan.strArtikelnummer, "MS") = 1 Then
            blnZweiSpaltig = False
        End If

        sctTextFormat.objFont = fntMyFußZeileFett
        ' Reassigning the rectangle from rectAssembly discards the header position, so the
        ' connector labels are measured from the box top again.
        sctTextFormat.rectPosition = rectAssembly
        sctTextFormat.rectPosition.X += 12
        sctTextFormat.rectPosition.Y += 4
        sctTextFormat.rectPosition.Width = mmTopnt(45)
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        Dim strSch As String = "ST08"
        ' Double schematics label the connector ST08/ST05 instead of ST08 alone.
        If objMySchaltplan.enArt = Schaltplan.Art.Istoherm_DBL Then strSch &= "/ST05"
        ' The 10 shift is undone right after drawing, so ST03, drawn 91 further down, lands at the
        ' same place in both layouts.
        If blnZweiSpaltig = False Then sctTextFormat.rectPosition.Y += 10
        PDF_SchreibeText(strSch, sctTextFormat, gfxSeite)
        If blnZweiSpaltig = False Then sctTextFormat.rectPosition.Y -= 10
        sctTextFormat.rectPosition.Y += 91
        PDF_SchreibeText("ST03", sctTextFormat, gfxSeite)


        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition = rectAssembly
        sctTextFormat.rectPosition.X += 40
        sctTextFormat.rectPosition.Width = mmTopnt(45)
        ' te1 and te2 start from the same regular font, an x offset of 40 and a width of
        ' mmTopnt(45). te2 is then moved right by te1's width, so the second language forms a
        ' column directly beside the first.
        te1 = sctTextFormat.Clone
        te2 = sctTextFormat.Clone

        ' Extra space between input rows. At 0 each row moves down by exactly one font height.
        Dim dblZwischenraum As Double = 0


        ' Digitaleingang
        te1.rectPosition.Y = rectAssembly.Y + mmTopnt(6)
        te1.rectPosition.Height = te1.objFont.GetHeight
        strText = "08: " & modÜbersetzer1.Uebersetze("Digitaleingang")
        te1.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        ' Only the first-language 08 line depends on the column flag.
        If blnZweiSpaltig Then PDF_SchreibeText(strText, te1, gfxSeite)

        te2.rectPosition.X += te1.rectPosition.Width
        te2.rectPosition.Y = te1.rectPosition.Y
        te2.rectPosition.Height = te2.objFont.GetHeight
        strText = modÜbersetzer2.Uebersetze("Digitaleingang")
        te2.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left

        ' Only an SL prefix suppresses the second-language 08 text. With an MS prefix the
        ' first-column 08 line is hidden but this one is still drawn.
        If InStr(objMySchaltplan.strArtikelnummer, "SL") = 1 Then ' bei Styroboxl nicht ausgeben
        Else
            PDF_SchreibeText(strText, te2, gfxSeite)
        End If

        ' Rows 07 to 03 step down from the 08 row even when 08 was not drawn, so their positions
        ' are the same in both layouts.
        te1.rectPosition.Y += te1.objFont.GetHeight() + dblZwischenraum
        te2.rectPosition.Y += te2.objFont.GetHeight() + dblZwischenraum
        ' Widerstands- bzw. Temperatursensor-Eingang
        strText = "07: " & strDigin1
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = strDigin2
        PDF_SchreibeText(strText, te2, gfxSeite)
        te1.rectPosition.Y += te1.objFont.GetHeight() + dblZwischenraum
        te2.rectPosition.Y += te2.objFont.GetHeight() + dblZwischenraum
        ' Milliampere-Eingang
        strText = "06: " & modÜbersetzer1.Uebersetze("Eingang") & " " & modÜbersetzer1.Uebersetze("mA")
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = modÜbersetzer2.Uebersetze("Eingang") & " " & modÜbersetzer2.Uebersetze("mA")
        PDF_SchreibeText(strText, te2, gfxSeite)
        te1.rectPosition.Y += te1.objFont.GetHeight() + dblZwischenraum
        te2.rectPosition.Y += te2.objFont.GetHeight() + dblZwischenraum
        ' Volteingang
        strText = "05: " & modÜbersetzer1.Uebersetze("Eingang") & " " & modÜbersetzer1.Uebersetze("V")
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = modÜbersetzer2.Uebersetze("Eingang") & " " & modÜbersetzer2.Uebersetze("V")
        PDF_SchreibeText(strText, te2, gfxSeite)
        te1.rectPosition.Y += te1.objFont.GetHeight() + dblZwischenraum
        te2.rectPosition.Y += te2.objFont.GetHeight() + dblZwischenraum
        ' Masse
        strText = "04: " & modÜbersetzer1.Uebersetze("Masse")
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = modÜbersetzer2.Uebersetze("Masse")
        PDF_SchreibeText(strText, te2, gfxSeite)
        te1.rectPosition.Y += te1.objFont.GetHeight() + dblZwischenraum
        te2.rectPosition.Y += te2.objFont.GetHeight() + dblZwischenraum
        ' Ausgang 
        strText = "03: " & modÜbersetzer1.Uebersetze("Ausgang") & " " & modÜbersetzer1.Uebersetze("20VDC 30mA")
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = modÜbersetzer2.Uebersetze("Ausgang") & " " & modÜbersetzer2.Uebersetze("20VDC 30mA")
        PDF_SchreibeText(strText, te2, gfxSeite)

        '****************************************************
        '*** Relais
        '****************************************************
        ' Relaiskontakt Schliesser
        te1.rectPosition.Y = rectAssembly.Y + mmTopnt(39)
        te1.rectPosition.Height = te1.objFont.GetHeight
        strText = "30: " & modÜbersetzer1.Uebersetze("Schließer")
        te1.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, te1, gfxSeite)
        ' te2 takes te1's Y for each relay row, so both language columns stay on the same line.
        te2.rectPosition.Y = te1.rectPosition.Y
        te2.rectPosition.Height = te2.objFont.GetHeight
        strText = modÜbersetzer2.Uebersetze("Schließer")
        te2.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, te2, gfxSeite)
        te1.rectPosition.Y += mmTopnt(4)
        te2.rectPosition.Y += mmTopnt(4)

        ' Relaiskontakt Öffner
        te1.rectPosition.Height = te1.objFont.GetHeight
        strText = "29: " & modÜbersetzer1.Uebersetze("Öffner")
        te1.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, te1, gfxSeite)
        te2.rectPosition.Y = te1.rectPosition.Y
        te2.rectPosition.Height = te2.objFont.GetHeight
        strText = modÜbersetzer2.Uebersetze("Öffner")
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, te2, gfxSeite)
        te1.rectPosition.Y += mmTopnt(4)
        te2.rectPosition.Y += mmTopnt(4)

        ' Relaiskontakt Bockpol
        te1.rectPosition.Height = te1.objFont.GetHeight
        strText = "28: " & modÜbersetzer1.Uebersetze("Bockpol")
        te1.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, te1, gfxSeite)
        te2.rectPosition.Y = te1.rectPosition.Y
        te2.rectPosition.Height = te2.objFont.GetHeight
        strText = modÜbersetzer2.Uebersetze("Bockpol")
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, te2, gfxSeite)


        ' The right-hand block starts mmTopnt(116) from the left edge and is mmTopnt(65) wide. Its
        ' upper part depends on how the control voltage is supplied.
        sctTextFormat.rectPosition.Y = rectAssembly.Y + 5
        sctTextFormat.rectPosition.X = rectAssembly.X + mmTopnt(116)
        sctTextFormat.rectPosition.Width = mmTopnt(65)
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 4
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        ' With a separate control voltage, the ST01_L/N supply is listed in both languages with
        ' strSteuerSpannung and the dblF1F2 rating. Otherwise no supply text is written and a
        ' white square of mmTopnt(12) is painted at offset mmTopnt(105) over the image.
        If objMySchaltplan.enSteuerspannung = Schaltplan.Steuerspannung.separat Then
            ' Spannungsversorgung 
            sctTextFormat.objFont = fntMyFußZeileFett
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
            sctTextFormat.rectPosition.Width = mmTopnt(65)
            strText = "ST01_L/N " & modÜbersetzer1.Uebersetze("Spannungsversorgung")
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

            sctTextFormat.objFont = fntMyFußZeile
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
            strText = objMySchaltplan.strSteuerSpannung & "  " & objMySchaltplan.dblF1F2.ToString("F1", colMyCulture1) & "A"
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
            ' A third of a line height separates the first-language block from the second-language
            ' block.
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height / 3

            sctTextFormat.objFont = fntMyFußZeileFett
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
            strText = "ST01_L/N " & modÜbersetzer2.Uebersetze("Spannungsversorgung")
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

            sctTextFormat.objFont = fntMyFußZeile
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
            strText = objMySchaltplan.strSteuerSpannung & "  " & objMySchaltplan.dblF1F2.ToString("F1", colMyCulture2) & "A"
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        Else

            gfxSeite.DrawRectangle(XBrushes.White, New XRect(rectAssembly.X + mmTopnt(105), rectAssembly.Y, mmTopnt(12), mmTopnt(12)))

        End If

        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        ' The safety-chain block is placed at a fixed mmTopnt(22) below the box top. It starts at
        ' the same spot whichever branch ran above, so the supply text must stay short enough to
        ' end above it.
        sctTextFormat.rectPosition.Y = rectAssembly.Y + mmTopnt(22)
        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        ' The block is written twice, first language then second, each as a bold heading followed
        ' by three regular lines.
        strText = "ST01_1/2 " & modÜbersetzer1.Uebersetze("Sicherheitskette")
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = modÜbersetzer1.Uebersetze("Siehe Bedienungsanleitung")
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = modÜbersetzer1.Uebersetze("Klemmen 1 und 2 potentialfrei schalten")
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        ' The terminal 1 line combines the fixed text 230V with the fuse rating. For a rating of
        ' 2.5 it ends in 230V 2,5A in German.
        strText = modÜbersetzer1.Uebersetze("Klemme 1") & " 230V " & objMySchaltplan.dblF1F2.ToString("F1", colMyCulture1) & "A"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)

        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height / 3

        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = "ST01_1/2 " & modÜbersetzer2.Uebersetze("Sicherheitskette")
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = modÜbersetzer2.Uebersetze("Siehe Bedienungsanleitung")
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height


        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = modÜbersetzer2.Uebersetze("Klemmen 1 und 2 potentialfrei schalten")
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = modÜbersetzer2.Uebersetze("Klemme 1") & " 230V " & objMySchaltplan.dblF1F2.ToString("F1", colMyCulture2) & "A"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        ' The frame is drawn last, on top of the image and the text, around the full 60-high area.
        Legende_Rahmen(gfxSeite, rectAssembly)
    End Sub
    ''' <summary>
    ''' Legende grüner Rahmeneingefärbt
    ''' </summary>
    ''' <param name="gfxSeite">Die Seite</param>
    ''' <param name="objRect">Das zu erfassende Rechteck</param>
    Private Sub Legende_Rahmen(ByVal gfxSeite As XGraphics, ByVal objRect As XRect)
        ' The pen is 2 wide and built from HyGrün's R, G and B parts only. FromArgb with three
        ' values gives an opaque colour. The rectangle is stroked, not filled, so whatever is
        ' inside stays visible.
        gfxSeite.DrawRectangle(New XPen(XColor.FromArgb(objMyFarben.HyGrün.R, objMyFarben.HyGrün.G, objMyFarben.HyGrün.B), 2), objRect)
    End Sub
    ''' <summary>
    ''' Anschlussleistung ermitteln
    ''' </summary>
    ''' <returns>Die Anschlussleistung als String </returns>
    Private Function fncAnschlussleistung(colCulture As Globalization.CultureInfo) As String
        ' Rated current and rated power must both be non-empty, even though only the power is
        ' printed. Otherwise the placeholder ?kW is returned.
        If objMySchaltplan.strNennstrom <> "" And objMySchaltplan.strNennleistung <> "" Then

            ' CDbl parses with the thread's current culture and throws InvalidCastException on
            ' text that is not numeric. The result is written with one decimal in the given
            ' culture, so a parsed 7.5 gives 7.5kW in en-GB and 7,5kW in de-DE.
            Return CDbl(objMySchaltplan.strNennleistung).ToString("F1", colCulture) & "kW"
        Else
            Return "?kW"
        End If
    End Function
    ''' <summary>
    ''' Die Legende
    ''' </summary>
    ''' <param name="gfxSeite">Die Seite</param>
    ''' <param name="ypos">Die Y-Position</param>
    ''' <param name="strPath">Basispath</param>
    Private Sub LeistungIso_U(ByVal gfxSeite As XGraphics, ByVal ypos As Integer, ByVal strPath As String)
        ' Die Legende
        Dim strText As String = ""
        Dim rectAssembly As New XRect

        ' Power-part legend: a white area mmTopnt(180) by mmTopnt(60) at ypos + mmTopnt(180),
        ' painted to blank whatever lies there before the text is written.
        rectAssembly.Height = mmTopnt(60)
        rectAssembly.Width = mmTopnt(180)
        rectAssembly.Y = ypos + mmTopnt(180)
        rectAssembly.X = cEinzugLinks

        Dim brushweiss As New XSolidBrush(XColors.White)
        gfxSeite.DrawRectangle(brushweiss, rectAssembly)
        sctTextFormat.objFont = fntMyTextFett
        sctTextFormat.rectPosition.X = cEinzugLinks
        sctTextFormat.rectPosition.Y = ypos + mmTopnt(180)
        ' Two bold lines, centred: supply voltage and maximum connected power, first language then
        ' second.
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
        sctTextFormat.rectPosition.Width = mmTopnt(180)
        ' fncAnschlussleistung is called once per culture, so the power figure uses each
        ' language's decimal separator while the voltage string is printed as stored.
        strText = modÜbersetzer1.Uebersetze("Spannungsversorgung") & ": " & objMySchaltplan.strBetriebsSpannung_1 & " " & modÜbersetzer1.Uebersetze("max.") & " " & fncAnschlussleistung(colMyCulture1) & vbCrLf &
            modÜbersetzer2.Uebersetze("Spannungsversorgung") & ": " & objMySchaltplan.strBetriebsSpannung_1 & " " & modÜbersetzer2.Uebersetze("max.") & " " & fncAnschlussleistung(colMyCulture2)
        ' A second operating voltage replaces the whole text with the "first oder second" form in
        ' both languages. The single-voltage text built above is then discarded.
        If objMySchaltplan.strBetriebsSpannung_2 <> "" Then
            strText = modÜbersetzer1.Uebersetze("Spannungsversorgung") & ": " & objMySchaltplan.strBetriebsSpannung_1 & " " & modÜbersetzer1.Uebersetze("oder") & " " & objMySchaltplan.strBetriebsSpannung_2 & " " & modÜbersetzer1.Uebersetze("max.") & " " & fncAnschlussleistung(colMyCulture1) & vbCrLf &
                      modÜbersetzer2.Uebersetze("Spannungsversorgung") & ": " & objMySchaltplan.strBetriebsSpannung_1 & " " & modÜbersetzer2.Uebersetze("oder") & " " & objMySchaltplan.strBetriebsSpannung_2 & " " & modÜbersetzer2.Uebersetze("max.") & " " & fncAnschlussleistung(colMyCulture2)

        End If
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Center
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight

        ' Überschrift grau hinterlegt
        sctTextFormat.objFont = fntMyTextFett
        sctTextFormat.rectPosition = rectAssembly
        sctTextFormat.rectPosition.X = cEinzugLinks
        ' The gray header goes three bold lines below the top, directly after the two supply lines
        ' and one line of space.
        sctTextFormat.rectPosition.Y = sctTextFormat.rectPosition.Top + sctTextFormat.objFont.GetHeight * 3
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        sctTextFormat.rectPosition.Width = mmTopnt(180)
        sctTextFormat.brushBack = XBrushes.LightGray
        strText = strMyAnschlussKunde

        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Center
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        sctTextFormat.brushBack = Nothing

        '**************************************************************+
        '*** Rahmen machen
        '**************************************************************+
        sctTextFormat.rectPosition.Y = rectAssembly.Y
        ' The frame spans four bold lines from the top, enclosing the supply text and the gray
        ' header.
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 4
        Legende_Rahmen(gfxSeite, sctTextFormat.rectPosition)
        ' Raising the height to six bold lines makes Bottom two lines below the frame. That is
        ' where the component rows begin.
        sctTextFormat.rectPosition.Height += sctTextFormat.objFont.GetHeight * 2

        '**************************************************************+
        '*** verwendete Komponenten einzeichnen
        '**************************************************************+
        Dim te1 As New TextFormat
        Dim te2 As New TextFormat
        Dim te3 As New TextFormat

        ' Three columns: te1 holds the bold code label, mmTopnt(20) wide, at the left margin plus
        ' 2. te2 holds the first language and te3 the second, each mmTopnt(60) wide, and each
        ' starts at the right edge of the previous one.
        te1 = sctTextFormat.Clone
        te2 = sctTextFormat.Clone
        te3 = sctTextFormat.Clone
        te1.objFont = fntMyTextFett
        te1.rectPosition.X = cEinzugLinks + 2
        te1.rectPosition.Width = mmTopnt(20)
        te1.rectPosition.Height = te1.objFont.GetHeight

        ' The first row starts at the Bottom computed above, two lines below the framed header.
        te1.rectPosition.Y = sctTextFormat.rectPosition.Bottom
        strText = "K:"
        te1.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, te1, gfxSeite)

        te2.objFont = fntMyText
        te2.rectPosition.X = te1.rectPosition.Right
        te2.rectPosition.Width = mmTopnt(60)
        te2.rectPosition.Height = te2.objFont.GetHeight

        te2.rectPosition.Y = te1.rectPosition.Y
        strText = modÜbersetzer1.Uebersetze("Hauptschütz oder Relais")
        te2.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, te2, gfxSeite)

        te3.objFont = fntMyText
        te3.rectPosition.X = te2.rectPosition.Right
        te3.rectPosition.Width = mmTopnt(60)
        te3.rectPosition.Height = te3.objFont.GetHeight

        te3.rectPosition.Y = te2.rectPosition.Y
        strText = modÜbersetzer2.Uebersetze("Hauptschütz oder Relais")
        te3.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, te3, gfxSeite)

        ' After every row te1 moves down by one bold line and te2 and te3 copy its Y. The three
        ' columns stay on one line even though te2 and te3 use the regular font.
        te1.rectPosition.Y += te1.objFont.GetHeight
        te2.rectPosition.Y = te1.rectPosition.Y
        te3.rectPosition.Y = te1.rectPosition.Y

        ' GetTyp of the article number chooses type-specific rows. ELDB adds the ring current
        ' transformer. HKDB adds heater, safety limiter, thermostat, solid-state relay and water
        ' level sensor, in that order.
        If GetTyp(objMySchaltplan.strArtikelnummer) = "ELDB" Then
            strText = "CT:"
            PDF_SchreibeText(strText, te1, gfxSeite)
            strText = modÜbersetzer1.Uebersetze("Ringmesswandler") ' CT: Ringmesswandler
            PDF_SchreibeText(strText, te2, gfxSeite)
            strText = modÜbersetzer2.Uebersetze("Ringmesswandler")
            PDF_SchreibeText(strText, te3, gfxSeite)
            te1.rectPosition.Y += te1.objFont.GetHeight
            te2.rectPosition.Y = te1.rectPosition.Y
            te3.rectPosition.Y = te1.rectPosition.Y
        End If

        ' The five HKDB rows are drawn together, each moving all three columns down one bold line.
        If GetTyp(objMySchaltplan.strArtikelnummer) = "HKDB" Then
            strText = "HK:"
            PDF_SchreibeText(strText, te1, gfxSeite)
            strText = modÜbersetzer1.Uebersetze("Heizkörper") ' Heizkörper
            PDF_SchreibeText(strText, te2, gfxSeite)
            strText = modÜbersetzer2.Uebersetze("Heizkörper") ' Heizkörper
            PDF_SchreibeText(strText, te3, gfxSeite)
            te1.rectPosition.Y += te1.objFont.GetHeight
            te2.rectPosition.Y = te1.rectPosition.Y
            te3.rectPosition.Y = te1.rectPosition.Y
            strText = "STB:"
            PDF_SchreibeText(strText, te1, gfxSeite)
            strText = modÜbersetzer1.Uebersetze("Sicherheitstemperaturbegrenzer")
            PDF_SchreibeText(strText, te2, gfxSeite)
            strText = modÜbersetzer2.Uebersetze("Sicherheitstemperaturbegrenzer")
            PDF_SchreibeText(strText, te3, gfxSeite)
            te1.rectPosition.Y += te1.objFont.GetHeight
            te2.rectPosition.Y = te1.rectPosition.Y
            te3.rectPosition.Y = te1.rectPosition.Y
            strText = "TW:"
            PDF_SchreibeText(strText, te1, gfxSeite)
            strText = modÜbersetzer1.Uebersetze("Thermowächter") ' Thermowächter
            PDF_SchreibeText(strText, te2, gfxSeite)
            strText = modÜbersetzer2.Uebersetze("Thermowächter") ' Thermowächter
            PDF_SchreibeText(strText, te3, gfxSeite)
            te1.rectPosition.Y += te1.objFont.GetHeight
            te2.rectPosition.Y = te1.rectPosition.Y
            te3.rectPosition.Y = te1.rectPosition.Y

            ' SSR:  
            strText = "SSR:"
            PDF_SchreibeText(strText, te1, gfxSeite)
            strText = modÜbersetzer1.Uebersetze("Halbleiterrelais")
            PDF_SchreibeText(strText, te2, gfxSeite)
            strText = modÜbersetzer2.Uebersetze("Halbleiterrelais")
            PDF_SchreibeText(strText, te3, gfxSeite)
            te1.rectPosition.Y += te1.objFont.GetHeight
            te2.rectPosition.Y = te1.rectPosition.Y
            te3.rectPosition.Y = te1.rectPosition.Y

            ' WS 
            strText = "WS:"
            PDF_SchreibeText(strText, te1, gfxSeite)
            strText = modÜbersetzer1.Uebersetze("Sensor Wasserstand")
            PDF_SchreibeText(strText, te2, gfxSeite)
            strText = modÜbersetzer2.Uebersetze("Sensor Wasserstand")
            PDF_SchreibeText(strText, te3, gfxSeite)
            te1.rectPosition.Y += te1.objFont.GetHeight
            te2.rectPosition.Y = te1.rectPosition.Y
            te3.rectPosition.Y = te1.rectPosition.Y
        End If
        ' Trafo
        If objMySchaltplan.enSteuerspannung = Schaltplan.Steuerspannung.trafo Or InStr(objMySchaltplan.strSchpl_LeistungsTeil, "MSR") Then
            strText = "T:"
            PDF_SchreibeText(strText, te1, gfxSeite)
            strText = modÜbersetzer1.Uebersetze("Trafo")
            PDF_SchreibeText(strText, te2, gfxSeite)
            strText = modÜbersetzer2.Uebersetze("Trafo")
            PDF_SchreibeText(strText, te3, gfxSeite)
            te1.rectPosition.Y += te1.objFont.GetHeight
            te2.rectPosition.Y = te1.rectPosition.Y
            te3.rectPosition.Y = te1.rectPosition.Y
        End If
        ' F3
        If objMySchaltplan.dblF3 > 0 Then
            strText = "F3:"
            PDF_SchreibeText(strText, te1, gfxSeite)
            strText = modÜbersetzer1.Uebersetze("Sicherung") & " " & objMySchaltplan.dblF3.ToString("F1", colMyCulture1) & "A"
            PDF_SchreibeText(strText, te2, gfxSeite)
            strText = modÜbersetzer2.Uebersetze("Sicherung") & " " & objMySchaltplan.dblF3.ToString("F1", colMyCulture2) & "A"
            PDF_SchreibeText(strText, te3, gfxSeite)
            te1.rectPosition.Y += te1.objFont.GetHeight
            te2.rectPosition.Y = te1.rectPosition.Y
            te3.rectPosition.Y = te1.rectPosition.Y
        End If

        ' F3F4
        If objMySchaltplan.dblF3F4 > 0 Then
            ' The F3 F4 row shows one shared rating for both fuses, formatted per culture like the
            ' others.
            strText = "F3 F4:"
            PDF_SchreibeText(strText, te1, gfxSeite)
            strText = modÜbersetzer1.Uebersetze("Sicherung") & " " & objMySchaltplan.dblF3F4.ToString("F1", colMyCulture1) & "A"
            PDF_SchreibeText(strText, te2, gfxSeite)
            strText = modÜbersetzer2.Uebersetze("Sicherung") & " " & objMySchaltplan.dblF3F4.ToString("F1", colMyCulture2) & "A"
            PDF_SchreibeText(strText, te3, gfxSeite)
            te1.rectPosition.Y += te1.objFont.GetHeight
            te2.rectPosition.Y = te1.rectPosition.Y
            te3.rectPosition.Y = te1.rectPosition.Y
        End If
        ' LS1
        If objMySchaltplan.dblLS1 <> 0 Then
            strText = "LS1:"
            PDF_SchreibeText(strText, te1, gfxSeite)
            ' Circuit-breaker rows put a B before the rating. A value of 16 gives B16.0A in en-GB
            ' and B16,0A in de-DE.
            strText = modÜbersetzer1.Uebersetze("Leitungsschutzschalter") & " B" & objMySchaltplan.dblLS1.ToString("F1", colMyCulture1) & "A" ' bzw. FIB, oder BIB
            PDF_SchreibeText(strText, te2, gfxSeite)
            strText = modÜbersetzer2.Uebersetze("Leitungsschutzschalter") & " B" & objMySchaltplan.dblLS1.ToString("F1", colMyCulture2) & "A" ' bzw. FIB, oder BIB
            PDF_SchreibeText(strText, te3, gfxSeite)
            te1.rectPosition.Y += te1.objFont.GetHeight
            te2.rectPosition.Y = te1.rectPosition.Y
            te3.rectPosition.Y = te1.rectPosition.Y
        End If

        ' LS1 LS2 follows the same pattern as LS1, with one shared rating for the pair.
        If objMySchaltplan.dblLS1LS2 > 0 Then
            strText = "LS1 LS2:"
            PDF_SchreibeText(strText, te1, gfxSeite)
            strText = modÜbersetzer1.Uebersetze("Leitungsschutzschalter") & " B" & objMySchaltplan.dblLS1LS2.ToString("F1", colMyCulture1) & "A" ' bzw. FIB, oder BIB
            PDF_SchreibeText(strText, te2, gfxSeite)
            strText = modÜbersetzer2.Uebersetze("Leitungsschutzschalter") & " B" & objMySchaltplan.dblLS1LS2.ToString("F1", colMyCulture2) & "A" ' bzw. FIB, oder BIB
            PDF_SchreibeText(strText, te3, gfxSeite)
            te1.rectPosition.Y += te1.objFont.GetHeight
            te2.rectPosition.Y = te1.rectPosition.Y
            te3.rectPosition.Y = te1.rectPosition.Y
        End If


        ' LS3
        If objMySchaltplan.dblLS3 > 0 Then
            strText = "LS3:"
            PDF_SchreibeText(strText, te1, gfxSeite)
            strText = modÜbersetzer1.Uebersetze("Leitungsschutzschalter") & " B" & objMySchaltplan.dblLS3.ToString("F1", colMyCulture1) & "A" ' bzw. FIB, oder BIB
            PDF_SchreibeText(strText, te2, gfxSeite)
            strText = modÜbersetzer2.Uebersetze("Leitungsschutzschalter") & " B" & objMySchaltplan.dblLS3.ToString("F1", colMyCulture2) & "A" ' bzw. FIB, oder BIB
            PDF_SchreibeText(strText, te3, gfxSeite)
            te1.rectPosition.Y += te1.objFont.GetHeight
            te2.rectPosition.Y = te1.rectPosition.Y
            te3.rectPosition.Y = te1.rectPosition.Y
        End If
        ' MS1
        If objMySchaltplan.dblMS1 <> 0 Then
            strText = "MS1:"
            PDF_SchreibeText(strText, te1, gfxSeite)
            strText = modÜbersetzer1.Uebersetze("Motorschutzschalter") & " " & objMySchaltplan.dblMS1.ToString("F1", colMyCulture1) & "A"
            PDF_SchreibeText(strText, te2, gfxSeite)
            strText = modÜbersetzer2.Uebersetze("Motorschutzschalter") & " " & objMySchaltplan.dblMS1.ToString("F1", colMyCulture2) & "A"
            PDF_SchreibeText(strText, te3, gfxSeite)
            te1.rectPosition.Y += te1.objFont.GetHeight
            te2.rectPosition.Y = te1.rectPosition.Y
            te3.rectPosition.Y = te1.rectPosition.Y
        End If

        ' MS1 MS2
        If objMySchaltplan.dblMS1MS2 <> 0 Then
            strText = "MS1 MS2:"
            PDF_SchreibeText(strText, te1, gfxSeite)
            strText = modÜbersetzer1.Uebersetze("Motorschutzschalter") & " " & objMySchaltplan.dblMS1MS2.ToString("F1", colMyCulture1) & "A"
            PDF_SchreibeText(strText, te2, gfxSeite)
            strText = modÜbersetzer2.Uebersetze("Motorschutzschalter") & " " & objMySchaltplan.dblMS1MS2.ToString("F1", colMyCulture2) & "A"
            PDF_SchreibeText(strText, te3, gfxSeite)
            te1.rectPosition.Y += te1.objFont.GetHeight
            te2.rectPosition.Y = te1.rectPosition.Y
            te3.rectPosition.Y = te1.rectPosition.Y
        End If

        ' MS3
        If objMySchaltplan.dblMS3 <> 0 Then
            strText = "MS3:"
            PDF_SchreibeText(strText, te1, gfxSeite)
            strText = modÜbersetzer1.Uebersetze("Motorschutzschalter") & " " & objMySchaltplan.dblMS3.ToString("F1", colMyCulture1) & "A"
            PDF_SchreibeText(strText, te2, gfxSeite)
            strText = modÜbersetzer2.Uebersetze("Motorschutzschalter") & " " & objMySchaltplan.dblMS3.ToString("F1", colMyCulture2) & "A"
            PDF_SchreibeText(strText, te3, gfxSeite)
            te1.rectPosition.Y += te1.objFont.GetHeight
            te2.rectPosition.Y = te1.rectPosition.Y
            te3.rectPosition.Y = te1.rectPosition.Y
        End If

        ' M2  Gebläse
        If InStr(objMySchaltplan.strArtikelnummer, "MSE") Or InStr(objMySchaltplan.strArtikelnummer, "MSH") Then
            strText = "M2:"
            PDF_SchreibeText(strText, te1, gfxSeite)
            strText = modÜbersetzer1.Uebersetze("Gebläse")
            PDF_SchreibeText(strText, te2, gfxSeite)
            strText = modÜbersetzer2.Uebersetze("Gebläse")
            PDF_SchreibeText(strText, te3, gfxSeite)
            te1.rectPosition.Y += te1.objFont.GetHeight
            te2.rectPosition.Y = te1.rectPosition.Y
            te3.rectPosition.Y = te1.rectPosition.Y
        End If

    End Sub


    ''' <summary>
    ''' Die Legende
    ''' </summary>
    ''' <param name="gfxSeite">Die Seite</param>
    ''' <param name="ypos">Die Y-Position</param>
    ''' <param name="strPath">Basispath</param>
    Private Sub WasserIso_U_DBL(ByVal gfxSeite As XGraphics, ByVal ypos As Integer, ByVal strPath As String)
        ' Die Legende
        Dim strText As String = ""
        Dim rectAssembly As New XRect

        ' Right-hand white box mmTopnt(61) by mmTopnt(104), at mmTopnt(119) from the margin and
        ' mmTopnt(134) below ypos. It is always painted, but text appears in it only for HKDB
        ' types, so for other types the area stays blank.
        rectAssembly.X = cEinzugLinks + mmTopnt(119)
        rectAssembly.Y = ypos + mmTopnt(134)
        rectAssembly.Width = mmTopnt(61)
        rectAssembly.Height = mmTopnt(104)
        Dim brushweiss As New XSolidBrush(XColors.White)
        gfxSeite.DrawRectangle(brushweiss, rectAssembly)

        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition = rectAssembly
        sctTextFormat.rectPosition.Y = sctTextFormat.rectPosition.Y + 5
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        sctTextFormat.rectPosition.Width = 100
        strText = "HK:"
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        ' The label HK: is prepared before the test but drawn only inside it.
        If GetTyp(objMySchaltplan.strArtikelnummer) = "HKDB" Then

            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

            sctTextFormat.objFont = fntMyFußZeile
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
            ' Same entry pattern as PlatineIso_L: bold label, bilingual text two lines high, one
            ' blank line. Four entries move Y by 4 times (b + 3r).
            strText = modÜbersetzer1.Uebersetze("Heizkörper") & vbCrLf & modÜbersetzer2.Uebersetze("Heizkörper")
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
            sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight


            sctTextFormat.objFont = fntMyFußZeileFett
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
            strText = "TW:"
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

            sctTextFormat.objFont = fntMyFußZeile
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
            strText = modÜbersetzer1.Uebersetze("Thermowächter") & vbCrLf & modÜbersetzer2.Uebersetze("Thermowächter")
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
            sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight

            sctTextFormat.objFont = fntMyFußZeileFett
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
            strText = "WS:"
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

            sctTextFormat.objFont = fntMyFußZeile
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
            strText = modÜbersetzer1.Uebersetze("Wasserstandssensor") & vbCrLf & modÜbersetzer2.Uebersetze("Wasserstandssensor")
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
            sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight


            sctTextFormat.objFont = fntMyFußZeileFett
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
            strText = "Zyl:"
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height


            sctTextFormat.objFont = fntMyFußZeile
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
            ' The cylinder entry closes the list. Its two language lines are joined with a line
            ' break like the entries above.
            strText = modÜbersetzer1.Uebersetze("Zylinder") & vbCrLf &
                        modÜbersetzer2.Uebersetze("Zylinder")
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
            sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight
        End If


    End Sub
    ''' <summary>
    ''' Small white box mmTopnt(68) by mmTopnt(17) at ypos, mmTopnt(112) from the margin. For HKDB
    ''' types it holds the heater text from Get_HK, starting 20 in from the box edge in a rectangle
    ''' four regular lines high.
    ''' </summary>
    Private Sub WasserIso_O_DBL(ByVal gfxSeite As XGraphics, ByVal ypos As Integer, ByVal strPath As String)
        Dim strText As String = ""

        sctTextFormat.objFont = fntMyTextFett
        Dim rectAssembly As New XRect
        rectAssembly.X = cEinzugLinks + mmTopnt(112)
        rectAssembly.Y = ypos + 0
        rectAssembly.Width = mmTopnt(68)
        rectAssembly.Height = mmTopnt(17)
        Dim brushweiss As New XSolidBrush(XColors.White)
        gfxSeite.DrawRectangle(brushweiss, rectAssembly)

        sctTextFormat.objFont = fntMyText
        sctTextFormat.rectPosition = rectAssembly
        sctTextFormat.rectPosition.X = rectAssembly.X + 20
        ' Four lines leave room for the two-group heater text from Get_HK, which ends with a line
        ' break after each group.
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 4
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left


        ' Hzk
        If GetTyp(objMySchaltplan.strArtikelnummer) = "HKDB" Then
            ' Get_HK reads only the article number and formats with the first culture, so the same
            ' text appears whatever the second language is.
            strText = Get_HK()
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)

        End If
        sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight

    End Sub
    ''' <summary>
    ''' Same heater text as WasserIso_O_DBL, but placed mmTopnt(115) from the margin, mmTopnt(5)
    ''' above ypos and with no white background. The text is drawn over whatever is already on the
    ''' page.
    ''' </summary>
    Private Sub LeistungIso_O(ByVal gfxSeite As XGraphics, ByVal ypos As Integer, ByVal strPath As String)
        Dim strText As String = ""

        sctTextFormat.objFont = fntMyTextFett
        Dim rectAssembly As New XRect
        rectAssembly.X = cEinzugLinks + mmTopnt(115)
        rectAssembly.Y = ypos - mmTopnt(5)
        rectAssembly.Width = mmTopnt(68)
        rectAssembly.Height = mmTopnt(17)

        sctTextFormat.objFont = fntMyText
        sctTextFormat.rectPosition = rectAssembly
        sctTextFormat.rectPosition.X = rectAssembly.X + 20
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 4
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left

        ' Hzk
        If GetTyp(objMySchaltplan.strArtikelnummer) = "HKDB" Then
            ' Only HKDB types get text. For any other type this routine draws nothing.
            strText = Get_HK()
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)

        End If
        sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight

    End Sub


    ''' <summary>
    ''' Builds the heater resistance text from the article number alone. It takes a voltage from a
    ''' suffix code and one or two heater powers from a model code, then looks up a resistance for
    ''' each power through Get_Widerstand.
    ''' </summary>
    Private Function Get_HK() As String
        Dim intSpannung As Integer = 0
        Dim dblKW1 As Double = 0
        Dim dblKW2 As Double = 0
        Dim strHK As String = ""

        With objMySchaltplan
            ' wie ist die Spannung der HK ?
            If InStr(.strArtikelnummer, "-A") > 0 Then intSpannung = 400
            If InStr(.strArtikelnummer, "-B") > 0 Then intSpannung = 230
            If InStr(.strArtikelnummer, "-C") > 0 Then intSpannung = 230
            If InStr(.strArtikelnummer, "-G") > 0 Then intSpannung = 460
            If InStr(.strArtikelnummer, "-H") > 0 Then intSpannung = 660
            If InStr(.strArtikelnummer, "-J") > 0 Then intSpannung = 200
            If InStr(.strArtikelnummer, "-K") > 0 Then intSpannung = 460
            If InStr(.strArtikelnummer, "-M") > 0 Then intSpannung = 230
            If InStr(.strArtikelnummer, "-N") > 0 Then intSpannung = 120
            If InStr(.strArtikelnummer, "-O") > 0 Then intSpannung = 230
            If InStr(.strArtikelnummer, "-Q") > 0 Then intSpannung = 230
            If InStr(.strArtikelnummer, "-R") > 0 Then intSpannung = 400
            If InStr(.strArtikelnummer, "-Y") > 0 Then intSpannung = 660

            ' wie viele HK sind verbaut (KW)
            If InStr(.strArtikelnummer, "LP05") > 0 Then dblKW1 = 3.8
            If InStr(.strArtikelnummer, "LP08") > 0 Then dblKW1 = 6.3
            If InStr(.strArtikelnummer, "LP15") > 0 Then dblKW1 = 3.8
            If InStr(.strArtikelnummer, "LP25") > 0 Then dblKW1 = 6.3
            If InStr(.strArtikelnummer, "LP30") > 0 Then dblKW1 = 3.8
            If InStr(.strArtikelnummer, "LP40") > 0 Then
                dblKW1 = 6.3
                dblKW2 = 3.8
            End If
            ' With -G, LP50 changes both power and voltage to 6.75 at 480, overriding the 460 set
            ' by the -G suffix. Without -G, LP50 gives 6.3 at the suffix voltage.
            If InStr(.strArtikelnummer, "-G") > 0 Then
                If InStr(.strArtikelnummer, "LP50") > 0 Then
                    dblKW1 = 6.75
                    intSpannung = 480
                End If
            Else
                If InStr(.strArtikelnummer, "LP50") > 0 Then dblKW1 = 6.3
            End If

            If InStr(.strArtikelnummer, "LH03") > 0 Then dblKW1 = 2.25
            If InStr(.strArtikelnummer, "LH06") > 0 Then dblKW1 = 4.5
            If InStr(.strArtikelnummer, "LH09") > 0 Then dblKW1 = 6.75
            If InStr(.strArtikelnummer, "LH15") > 0 Then dblKW1 = 3.8
            If InStr(.strArtikelnummer, "LH25") > 0 Then dblKW1 = 6.3
            If InStr(.strArtikelnummer, "LH30") > 0 Then dblKW1 = 3.8

            If InStr(.strArtikelnummer, "LH40") > 0 Or InStr(.strArtikelnummer, "LH80") > 0 Then
                dblKW1 = 6.3
                dblKW2 = 3.8
            End If
            ' For LH50 and LH100, -G changes only the power to 6.75. The voltage stays at the 460
            ' from the suffix check.
            If InStr(.strArtikelnummer, "-G") > 0 Then
                If InStr(.strArtikelnummer, "LH50") > 0 Or InStr(.strArtikelnummer, "LH100") > 0 Then
                    dblKW1 = 6.75
                End If
            Else
                If InStr(.strArtikelnummer, "LH50") > 0 Or InStr(.strArtikelnummer, "LH100") > 0 Then
                    dblKW1 = 6.3
                End If
            End If

            ' SH06 is checked last, so it overrides any LP or LH match found earlier in the same
            ' article number.
            If InStr(.strArtikelnummer, "SH06") > 0 Then dblKW1 = 4.5


        End With

        Dim dblOhm1, dblOhm2 As Double
        ' CInt rounds to the nearest integer, with halves going to the even number: 3.8 to 4, 6.3
        ' to 6, 6.75 to 7, 2.25 to 2 and 4.5 to 4. These rounded values are the power keys of
        ' Get_Widerstand's table.
        dblOhm1 = Get_Widerstand(CInt(dblKW1), intSpannung)
        dblOhm2 = Get_Widerstand(CInt(dblKW2), intSpannung)
        ' A second resistance above 0 means two groups. LP40 with -A gives 400 and the powers 6.3
        ' and 3.8, keys 6 and 4, and the lines HK1-3: 6.3kW <=> 25.4Ω and HK4-6: 3.8kW <=> 42.1Ω.
        ' With no second group dblKW2 is 0, its lookup gives 0, and the single HK: line is
        ' written.
        If dblOhm2 > 0 Then
            ' Both groups are formatted with the first culture only, and the text has no
            ' second-language line.
            strHK = "HK1-3: " & dblKW1.ToString("F1", colMyCulture1) & "kW <=> " & dblOhm1.ToString("F1", colMyCulture1) & "Ω" & vbCrLf
            strHK &= "HK4-6: " & dblKW2.ToString("F1", colMyCulture1) & "kW <=> " & dblOhm2.ToString("F1", colMyCulture1) & "Ω" & vbCrLf
        Else
            ' An unmatched voltage or power still prints a line, showing 0.0 before the Ω sign.
            strHK = "HK: " & dblKW1.ToString("F1", colMyCulture1) & "kW <=> " & dblOhm1.ToString("F1", colMyCulture1) & "Ω" & vbCrLf
        End If

        Return strHK
    End Function
    ''' <summary>
    ''' Fixed lookup, first by voltage, then by rounded power. Any combination without a case,
    ''' including a voltage of 0, returns 0, and Get_HK reads a 0 for the second group as one group
    ''' only.
    ''' </summary>
    Private Function Get_Widerstand(intKW As Integer, intSpannung As Integer) As Double
        Dim dblOhm As Double = 0

        Select Case intSpannung
            Case 400
                Select Case intKW
                    Case 4 : dblOhm = 42.11
                    Case 6 : dblOhm = 25.4
                    Case 7 : dblOhm = 23.7
                End Select
            Case 230
                Select Case intKW
                    Case 2 : dblOhm = 35.27
                    Case 4 : dblOhm = 13.92
                End Select
            Case 440
                Select Case intKW
                    Case 4 : dblOhm = 43.02
                    Case 7 : dblOhm = 28.68
                End Select

            Case 460
                Select Case intKW
                    Case 4 : dblOhm = 55.68
                    Case 6 : dblOhm = 33.59
                    Case 7 : dblOhm = 31.35
                End Select
            Case 480
                Select Case intKW
                    Case 4 : dblOhm = 51.2
                    Case 7 : dblOhm = 34.43
                End Select
            Case 660
                Select Case intKW
                    Case 4 : dblOhm = 114.63
                    Case 6 : dblOhm = 69.14
                    Case 7 : dblOhm = 64.53
                End Select
            Case 690
                Select Case intKW
                    Case 4 : dblOhm = 105.8
                    Case 7 : dblOhm = 70.53
                End Select

        End Select

        Return dblOhm
    End Function

    ''' <summary>
    ''' Top legend for the adiabatic board, mmTopnt(180) by mmTopnt(55) at ypos. Articles containing
    ''' -C get the Cool image and an extra right-hand block about cooling.
    ''' </summary>
    Private Sub PlatineAdi_O(ByVal gfxSeite As XGraphics, ByVal ypos As Integer, ByVal strPath As String)
        ' Die Legende
        Dim strText As String = ""
        Dim rectAssembly As New XRect

        rectAssembly.X = cEinzugLinks + mmTopnt(0)
        rectAssembly.Y = ypos + 0
        rectAssembly.Width = mmTopnt(180)
        rectAssembly.Height = mmTopnt(55)
        If InStr(objMySchaltplan.strArtikelnummer, "-C") > 0 Then
            Using imgLegende As XImage = XImage.FromFile(strPath & "\Platine\Legende\Legende_O_Cool.png")
                gfxSeite.DrawImage(imgLegende, rectAssembly)
            End Using
        Else
            Using imgLegende As XImage = XImage.FromFile(strPath & "\Platine\Legende\Legende_O.png")
                gfxSeite.DrawImage(imgLegende, rectAssembly)
            End Using
        End If
        ' Unlike PlatineIso_U, the frame is drawn right after the image, so the header and all
        ' text are painted over it.
        Legende_Rahmen(gfxSeite, rectAssembly)
        ' Überschrift grau hinterlegt
        sctTextFormat.objFont = fntMyTextFett
        sctTextFormat.rectPosition = rectAssembly
        ' The header is inset by 1 from the left and top edges and is mmTopnt(179) wide, so the
        ' gray bar stays within the framed image area.
        sctTextFormat.rectPosition.X = cEinzugLinks + 1
        sctTextFormat.rectPosition.Y += 1
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        sctTextFormat.rectPosition.Width = mmTopnt(179)
        sctTextFormat.brushBack = XBrushes.LightGray
        strText = strMyAnschlussKunde

        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Center
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight
        sctTextFormat.brushBack = Nothing

        ' ST08
        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition = rectAssembly
        sctTextFormat.rectPosition.X += 10
        sctTextFormat.rectPosition.Y += 14
        sctTextFormat.rectPosition.Width = mmTopnt(45)
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        ' Connector labels are fixed: ST08/ST05 at 14 below the top and ST03 83 further down, at
        ' 97. There is no single-column variant here.
        strText = "ST08/ST05"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += 83
        PDF_SchreibeText("ST03", sctTextFormat, gfxSeite)


        ' Eingang Ohm bzw. Temperatursensor
        Dim strDigin1 As String = modÜbersetzer1.Uebersetze("Eingang") & " Ω"
        If InStr(objMySchaltplan.strArtikelnummer, "TSPA") > 0 Then strDigin1 = modÜbersetzer1.Uebersetze("Temperatursensor") & " NTC"
        Dim strDigin2 As String = modÜbersetzer2.Uebersetze("Eingang") & " Ω"
        If InStr(objMySchaltplan.strArtikelnummer, "TSPA") > 0 Then strDigin2 = modÜbersetzer2.Uebersetze("Temperatursensor") & " NTC"
        Dim te1 As New TextFormat
        Dim te2 As New TextFormat

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition = rectAssembly
        sctTextFormat.rectPosition.X += 40
        sctTextFormat.rectPosition.Y += 25
        sctTextFormat.rectPosition.Width = mmTopnt(45)
        te1 = sctTextFormat.Clone
        te2 = sctTextFormat.Clone

        Dim dblZwischenraum As Double = 0
        Dim intHoehe2 As Integer


        ' Digitaleingang
        te1.rectPosition.Y = rectAssembly.Y + mmTopnt(9)
        te1.rectPosition.Height = te1.objFont.GetHeight
        strText = "08: " & modÜbersetzer1.Uebersetze("Digitaleingang")
        te1.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, te1, gfxSeite)

        ' te2 starts where te1's mmTopnt(45) width ends, giving two side-by-side language columns.
        te2.rectPosition.X += te1.rectPosition.Width
        te2.rectPosition.Y = te1.rectPosition.Y
        te2.rectPosition.Height = te2.objFont.GetHeight
        strText = modÜbersetzer2.Uebersetze("Digitaleingang")
        te2.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, te2, gfxSeite)

        intHoehe2 = sctTextFormat.rectPosition.Y ' wegen Versatz in text2

        ' With dblZwischenraum at 0, each of rows 07 to 03 sits exactly one regular line below the
        ' previous one.
        te1.rectPosition.Y += te1.objFont.GetHeight() + dblZwischenraum
        te2.rectPosition.Y += te2.objFont.GetHeight() + dblZwischenraum
        ' Widerstands- bzw. Temperatursensor-Eingang
        strText = "07: " & strDigin1
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = strDigin2
        PDF_SchreibeText(strText, te2, gfxSeite)
        te1.rectPosition.Y += te1.objFont.GetHeight() + dblZwischenraum
        te2.rectPosition.Y += te2.objFont.GetHeight() + dblZwischenraum
        ' Milliampere-Eingang
        strText = "06: " & modÜbersetzer1.Uebersetze("Eingang") & " " & modÜbersetzer1.Uebersetze("mA")
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = modÜbersetzer2.Uebersetze("Eingang") & " " & modÜbersetzer2.Uebersetze("mA")
        PDF_SchreibeText(strText, te2, gfxSeite)
        te1.rectPosition.Y += te1.objFont.GetHeight() + dblZwischenraum
        te2.rectPosition.Y += te2.objFont.GetHeight() + dblZwischenraum
        ' Volteingang
        strText = "05: " & modÜbersetzer1.Uebersetze("Eingang") & " " & modÜbersetzer1.Uebersetze("V")
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = modÜbersetzer2.Uebersetze("Eingang") & " " & modÜbersetzer2.Uebersetze("V")
        PDF_SchreibeText(strText, te2, gfxSeite)
        te1.rectPosition.Y += te1.objFont.GetHeight() + dblZwischenraum
        te2.rectPosition.Y += te2.objFont.GetHeight() + dblZwischenraum
        ' Masse
        strText = "04: " & modÜbersetzer1.Uebersetze("Masse")
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = modÜbersetzer2.Uebersetze("Masse")
        PDF_SchreibeText(strText, te2, gfxSeite)
        te1.rectPosition.Y += te1.objFont.GetHeight() + dblZwischenraum
        te2.rectPosition.Y += te2.objFont.GetHeight() + dblZwischenraum
        ' Ausgang 
        strText = "03: " & modÜbersetzer1.Uebersetze("Ausgang") & " " & modÜbersetzer1.Uebersetze("20VDC 30mA")
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = modÜbersetzer2.Uebersetze("Ausgang") & " " & modÜbersetzer2.Uebersetze("20VDC 30mA")
        PDF_SchreibeText(strText, te2, gfxSeite)

        '****************************************************
        '*** Relais
        '****************************************************
        ' Relaiskontakt Schliesser
        te1.rectPosition.Y = rectAssembly.Y + mmTopnt(39)
        te1.rectPosition.Height = te1.objFont.GetHeight
        strText = "30: " & modÜbersetzer1.Uebersetze("Schließer")
        te1.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, te1, gfxSeite)
        te2.rectPosition.Y = te1.rectPosition.Y
        te2.rectPosition.Height = te2.objFont.GetHeight
        strText = modÜbersetzer2.Uebersetze("Schließer")
        te2.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, te2, gfxSeite)
        te1.rectPosition.Y += mmTopnt(4)
        te2.rectPosition.Y += mmTopnt(4)

        ' Relaiskontakt Öffner
        te1.rectPosition.Height = te1.objFont.GetHeight
        strText = "29: " & modÜbersetzer1.Uebersetze("Öffner")
        te1.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, te1, gfxSeite)
        te2.rectPosition.Y = te1.rectPosition.Y
        te2.rectPosition.Height = te2.objFont.GetHeight
        strText = modÜbersetzer2.Uebersetze("Öffner")
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, te2, gfxSeite)
        te1.rectPosition.Y += mmTopnt(4)
        te2.rectPosition.Y += mmTopnt(4)

        ' Relaiskontakt Bockpol
        te1.rectPosition.Height = te1.objFont.GetHeight
        strText = "28: " & modÜbersetzer1.Uebersetze("Bockpol")
        te1.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, te1, gfxSeite)
        te2.rectPosition.Y = te1.rectPosition.Y
        te2.rectPosition.Height = te2.objFont.GetHeight
        strText = modÜbersetzer2.Uebersetze("Bockpol")
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, te2, gfxSeite)


        ' Cooling block for -C articles. A heading with both languages joined by " / " sits at
        ' mmTopnt(110) and 15 down. The ST08 and ST05 descriptions follow at mmTopnt(130), placed
        ' at fixed offsets of mmTopnt(10) and mmTopnt(28) below the top.
        If InStr(objMySchaltplan.strArtikelnummer, "-C") > 0 Then
            ' Cool
            sctTextFormat.objFont = fntMyFußZeileFett
            sctTextFormat.rectPosition = rectAssembly
            sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
            sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
            sctTextFormat.rectPosition.X = rectAssembly.X + mmTopnt(110)
            sctTextFormat.rectPosition.Y = rectAssembly.Y + 15
            sctTextFormat.rectPosition.Width = mmTopnt(70)
            strText = modÜbersetzer1.Uebersetze("Ablüftkühlung") & " / " & modÜbersetzer2.Uebersetze("Ablüftkühlung")
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            ' Only the heading sits at mmTopnt(110). Everything after it starts at mmTopnt(130).
            sctTextFormat.rectPosition.X = rectAssembly.X + mmTopnt(130)

            sctTextFormat.objFont = fntMyFußZeile
            sctTextFormat.rectPosition.Width = mmTopnt(70)
            sctTextFormat.objFont = fntMyFußZeileFett
            sctTextFormat.rectPosition.Y = rectAssembly.Y + mmTopnt(10)
            PDF_SchreibeText("ST08", sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.objFont.GetHeight

            sctTextFormat.objFont = fntMyFußZeile
            ' Each description is two single lines, first language then second, one regular line
            ' apart below its bold connector label.
            strText = modÜbersetzer1.Uebersetze("Kühlen starten")
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.objFont.GetHeight
            strText = modÜbersetzer2.Uebersetze("Kühlen starten")
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)

            sctTextFormat.objFont = fntMyFußZeileFett
            sctTextFormat.rectPosition.Y = rectAssembly.Y + mmTopnt(28)
            PDF_SchreibeText("ST05", sctTextFormat, gfxSeite)

            sctTextFormat.rectPosition.Y += sctTextFormat.objFont.GetHeight

            sctTextFormat.objFont = fntMyFußZeile
            strText = modÜbersetzer1.Uebersetze("Befeuchten Kühlen umschalten")
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
            sctTextFormat.rectPosition.Y += sctTextFormat.objFont.GetHeight
            strText = modÜbersetzer2.Uebersetze("Befeuchten Kühlen umschalten")
            PDF_SchreibeText(strText, sctTextFormat, gfxSeite)

        End If


    End Sub

    ''' <summary>
    ''' Left white box mmTopnt(41) by mmTopnt(186) at ypos + mmTopnt(49). It lists MB, DB, F1, F2
    ''' and C1, all drawn unconditionally, unlike PlatineIso_L whose entries depend on the article.
    ''' </summary>
    Private Sub PlatineAdi_L(ByVal gfxSeite As XGraphics, ByVal ypos As Integer, ByVal strPath As String)
        ' Die Legende
        Dim strText As String = ""
        Dim rectAssembly As New XRect

        rectAssembly.X = cEinzugLinks + mmTopnt(0)
        rectAssembly.Y = ypos + mmTopnt(49)
        rectAssembly.Width = mmTopnt(41)
        rectAssembly.Height = mmTopnt(186)
        gfxSeite.DrawRectangle(New XSolidBrush(XColors.White), rectAssembly)

        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition = rectAssembly
        ' The first entry starts 50 below the box top. Alignment is not set in this routine, so it
        ' keeps the last value left in the shared TextFormat.
        sctTextFormat.rectPosition.Y = rectAssembly.Y + 50
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        sctTextFormat.rectPosition.Width = 100
        strText = "MB:"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)

        ' Same entry pattern as PlatineIso_L: a bold label, a bilingual text two lines high, then
        ' one regular line of gap. The five entries move Y by 5 times (b + 3r).
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
        strText = modÜbersetzer1.Uebersetze("Hauptplatine") & vbCrLf & modÜbersetzer2.Uebersetze("Hauptplatine")
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight


        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = "DB:"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
        strText = modÜbersetzer1.Uebersetze("Doppelzylinderplatine") & vbCrLf &
                    modÜbersetzer2.Uebersetze("Doppelzylinderplatine")
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight

        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = "F1:"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
        ' F1 and F2 again both show dblF1F2, each language formatted in its own culture.
        strText = modÜbersetzer1.Uebersetze("1.") & " " & modÜbersetzer1.Uebersetze("Sicherung") & " " & objMySchaltplan.dblF1F2.ToString("F1", colMyCulture1) _
                  & "A" & vbCrLf & modÜbersetzer2.Uebersetze("1.") & " " & modÜbersetzer2.Uebersetze("Sicherung") & " " & objMySchaltplan.dblF1F2.ToString("F1", colMyCulture2) & "A"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight

        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = "F2:"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
        strText = modÜbersetzer1.Uebersetze("2.") & " " & modÜbersetzer1.Uebersetze("Sicherung") & " " & objMySchaltplan.dblF1F2.ToString("F1", colMyCulture1) _
                  & "A" & vbCrLf & modÜbersetzer2.Uebersetze("2.") & " " & modÜbersetzer2.Uebersetze("Sicherung") & " " & objMySchaltplan.dblF1F2.ToString("F1", colMyCulture2) & "A"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight


        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        ' The suppression capacitor entry closes the list and has no condition, like the four
        ' entries above it.
        strText = "C1:"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 2
        strText = modÜbersetzer1.Uebersetze("Entstörkondensator") & vbCrLf &
                  modÜbersetzer2.Uebersetze("Entstörkondensator")
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        sctTextFormat.rectPosition.Y += fntMyFußZeile.GetHeight

    End Sub

    ''' <summary>
    ''' Power-part legend for adiabatic units. It draws an image at ypos with a header bar above it,
    ''' relay notes in two columns on the left, supply and safety-chain text on the right, and a
    ''' component list at fixed page coordinates.
    ''' </summary>
    Private Sub LeistungAdi_O(ByVal gfxSeite As XGraphics, ByVal ypos As Integer, ByVal strPath As String)
        Dim strText As String = ""
        Dim rectAssembly As New XRect

        rectAssembly.X = cEinzugLinks + mmTopnt(0)
        rectAssembly.Y = ypos + 0
        rectAssembly.Width = mmTopnt(180)
        rectAssembly.Height = mmTopnt(55)

        ' The image comes from the Leistungsteil folder rather than Platine and is drawn without a
        ' white background first.
        Using imgLegende As XImage = XImage.FromFile(strPath & "\Leistungsteil\Legende\Legende_O.png")
            gfxSeite.DrawImage(imgLegende, rectAssembly)
        End Using

        sctTextFormat.objFont = fntMyTextFett
        sctTextFormat.rectPosition = rectAssembly
        ' The header bar sits one bold line above the image top, not inside the image.
        sctTextFormat.rectPosition.Y = sctTextFormat.rectPosition.Top - sctTextFormat.objFont.GetHeight
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        sctTextFormat.rectPosition.Width = mmTopnt(180)
        sctTextFormat.brushBack = XBrushes.LightGray
        strText = strMyAnschlussKunde

        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Center
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.brushBack = Nothing

        ' Rahmen um Überschrift und Bild
        Dim rectRahmen As New XRect
        ' The frame extends upward by the header height, so it encloses the header bar and the
        ' image together.
        rectRahmen = rectAssembly
        rectRahmen.Y = sctTextFormat.rectPosition.Top
        rectRahmen.Height = rectAssembly.Height + sctTextFormat.objFont.GetHeight

        Legende_Rahmen(gfxSeite, rectRahmen)

        Dim te1 As New TextFormat
        Dim te2 As New TextFormat


        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition = rectAssembly
        sctTextFormat.rectPosition.X = rectAssembly.X + mmTopnt(2)
        sctTextFormat.rectPosition.Y = rectAssembly.Y + mmTopnt(2)
        sctTextFormat.rectPosition.Width = mmTopnt(45)
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left


        ' te1 starts at mmTopnt(2) from the edge and 2 below the top, mmTopnt(45) wide, in bold
        ' for the heading row. te2 starts at te1's right edge.
        te1 = sctTextFormat.Clone
        te2 = sctTextFormat.Clone

        te2.rectPosition.X = te1.rectPosition.Right

        te1.rectPosition.Height = te1.objFont.GetHeight
        te2.rectPosition.Height = te2.objFont.GetHeight

        strText = modÜbersetzer1.Uebersetze("Optionale Relais") ' Optionale Relais
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = modÜbersetzer2.Uebersetze("Optionale Relais") ' Optionale Relais
        PDF_SchreibeText(strText, te2, gfxSeite)


        ' Both columns advance by te1's height. With the same font on both sides this keeps them
        ' level.
        te1.rectPosition.Y += te1.rectPosition.Height
        te2.rectPosition.Y += te1.rectPosition.Height

        te1.objFont = fntMyFußZeile
        te2.objFont = fntMyFußZeile

        te1.rectPosition.Height = te1.objFont.GetHeight
        te2.rectPosition.Height = te2.objFont.GetHeight

        ' The X1 label is written in both columns, since it is not translated.
        strText = "X1: "
        PDF_SchreibeText(strText, te1, gfxSeite)
        PDF_SchreibeText(strText, te2, gfxSeite)

        te1.rectPosition.Y += te1.rectPosition.Height
        te2.rectPosition.Y += te2.rectPosition.Height

        ' Indent of 5 for the relay rows under each X heading. Each indent is undone right after
        ' its row, so the next heading returns to the column edge.
        Dim bytEinzug As Byte = 5
        te1.rectPosition.X += bytEinzug
        te2.rectPosition.X += bytEinzug

        te1.objFont = fntMyFußZeile
        te2.objFont = fntMyFußZeile

        te1.rectPosition.Height = te1.objFont.GetHeight
        te2.rectPosition.Height = te2.objFont.GetHeight

        '        X1:	K20-K23:	Programmierbar
        strText = "K20-K23: " & modÜbersetzer1.Uebersetze("Programmierbar") ' Programmierbar
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = "K20-K23: " & modÜbersetzer2.Uebersetze("Programmierbar") ' Programmierbar
        PDF_SchreibeText(strText, te2, gfxSeite)

        te1.rectPosition.Y += te1.rectPosition.Height
        te2.rectPosition.Y += te1.rectPosition.Height

        te1.rectPosition.X -= bytEinzug
        te2.rectPosition.X -= bytEinzug

        ' One extra blank line separates the programmable-relay group from the cooling group.
        te1.rectPosition.Y += fntMyFußZeile.GetHeight
        te2.rectPosition.Y += fntMyFußZeile.GetHeight

        te1.objFont = fntMyFußZeile
        te2.objFont = fntMyFußZeile

        te1.rectPosition.Height = te1.objFont.GetHeight
        te2.rectPosition.Height = te2.objFont.GetHeight

        strText = modÜbersetzer1.Uebersetze("Anlage mit Ablufkühlung") ' Anlage mit Ablufkühlung
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = modÜbersetzer2.Uebersetze("Anlage mit Ablufkühlung")
        PDF_SchreibeText(strText, te2, gfxSeite)
        te1.rectPosition.Y += te1.rectPosition.Height
        te2.rectPosition.Y += te1.rectPosition.Height

        te1.objFont = fntMyFußZeile
        te2.objFont = fntMyFußZeile

        te1.rectPosition.Height = te1.objFont.GetHeight
        te2.rectPosition.Height = te2.objFont.GetHeight

        strText = "X1: "
        PDF_SchreibeText(strText, te1, gfxSeite)
        PDF_SchreibeText(strText, te2, gfxSeite)

        te1.rectPosition.Y += te1.rectPosition.Height
        te2.rectPosition.Y += te1.rectPosition.Height

        te1.rectPosition.X += bytEinzug
        te2.rectPosition.X += bytEinzug

        te1.objFont = fntMyFußZeile
        te2.objFont = fntMyFußZeile

        te1.rectPosition.Height = te1.objFont.GetHeight
        te2.rectPosition.Height = te2.objFont.GetHeight


        ' In the cooling group only K21-K23 are programmable, and K20 is listed separately under
        ' X2 as cooling.
        strText = "K21-K23: " & modÜbersetzer1.Uebersetze("Programmierbar") ' Programmierbar
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = "K21-K23: " & modÜbersetzer2.Uebersetze("Programmierbar") ' Programmierbar
        PDF_SchreibeText(strText, te2, gfxSeite)

        te1.rectPosition.Y += te1.rectPosition.Height
        te2.rectPosition.Y += te1.rectPosition.Height

        te1.rectPosition.X -= bytEinzug
        te2.rectPosition.X -= bytEinzug


        te1.objFont = fntMyFußZeile
        te2.objFont = fntMyFußZeile

        te1.rectPosition.Height = te1.objFont.GetHeight
        te2.rectPosition.Height = te2.objFont.GetHeight

        ' X2 
        strText = "X2:"
        PDF_SchreibeText(strText, te1, gfxSeite)
        PDF_SchreibeText(strText, te2, gfxSeite)

        te1.rectPosition.Y += te1.rectPosition.Height
        te2.rectPosition.Y += te1.rectPosition.Height

        te1.rectPosition.X += bytEinzug
        te2.rectPosition.X += bytEinzug

        te1.objFont = fntMyFußZeile
        te2.objFont = fntMyFußZeile

        te1.rectPosition.Height = te1.objFont.GetHeight
        te2.rectPosition.Height = te2.objFont.GetHeight

        strText = "K20: " & modÜbersetzer1.Uebersetze("Kühlen")
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = "K20: " & modÜbersetzer2.Uebersetze("Kühlen")
        PDF_SchreibeText(strText, te2, gfxSeite)

        te1.rectPosition.Y += te1.rectPosition.Height
        te2.rectPosition.Y += te1.rectPosition.Height

        te1.rectPosition.X -= bytEinzug
        te2.rectPosition.X -= bytEinzug


        'K20:	Kühlen

        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition = rectAssembly
        ' The right block starts mmTopnt(110) from the edge and mmTopnt(2) below the top, and is
        ' mmTopnt(65) wide.
        sctTextFormat.rectPosition.X = rectAssembly.X + mmTopnt(110)
        sctTextFormat.rectPosition.Y = rectAssembly.Y + mmTopnt(2)
        sctTextFormat.rectPosition.Width = mmTopnt(65)
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        ' Spannungsversorgung
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        sctTextFormat.rectPosition.Width = mmTopnt(65)
        strText = "ST01_L/N " & modÜbersetzer1.Uebersetze("Spannungsversorgung")
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        ' Ampere je nach Typ
        Dim strAmpere As String = "2,7"
        Dim strAmpere2 As String = "2.7"
        If InStr(objMySchaltplan.strArtikelnummer, "LPS72") > 0 Then
            strAmpere = "2,1"
            strAmpere2 = "2.1"
        End If
        If InStr(objMySchaltplan.strArtikelnummer, "LPS45") > 0 Then
            strAmpere = "1,9"
            strAmpere2 = "1.9"
        End If

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        ' The voltage and frequency text is fixed. Only the amperage separator follows the
        ' culture.
        strText = "220V-240V/1/50Hz-60Hz  " & strAmpere.Replace(",", colMyCulture1.NumberFormat.NumberDecimalSeparator) & "A"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        ' A third of a line height separates the two language blocks, as in PlatineIso_U.
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height / 3

        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = "ST01_L/N " & modÜbersetzer2.Uebersetze("Spannungsversorgung")
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = "220V-240V/1/50Hz-60Hz  " & strAmpere2.Replace(".", colMyCulture2.NumberFormat.NumberDecimalSeparator) & "A"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height


        ' The safety chain starts at a fixed mmTopnt(20) below the top, wherever the supply lines
        ' ended.
        sctTextFormat.rectPosition.Y = rectAssembly.Y + mmTopnt(20)
        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = "ST01_1/2 " & modÜbersetzer1.Uebersetze("Sicherheitskette")
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = modÜbersetzer1.Uebersetze("Siehe Bedienungsanleitung")
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height


        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = modÜbersetzer1.Uebersetze("Klemmen 1 und 2 potentialfrei schalten")
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        ' Terminal 1 combines the fixed 230V with the dblF1F2 rating, formatted per culture.
        strText = modÜbersetzer1.Uebersetze("Klemme 1") & " 230V " & objMySchaltplan.dblF1F2.ToString("F1", colMyCulture1) & "A"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)

        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height / 3

        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = "ST01_1/2 " & modÜbersetzer2.Uebersetze("Sicherheitskette")
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = modÜbersetzer2.Uebersetze("Siehe Bedienungsanleitung")
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height


        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = modÜbersetzer2.Uebersetze("Klemmen 1 und 2 potentialfrei schalten")
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = modÜbersetzer2.Uebersetze("Klemme 1") & " 230V " & objMySchaltplan.dblF1F2.ToString("F1", colMyCulture2) & "A"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        ' FU
        sctTextFormat.objFont = fntMyFußZeileFett
        ' The component list uses absolute page coordinates mmTopnt(168) and mmTopnt(140),
        ' independent of ypos and cEinzugLinks. It stays at the same spot on the page whatever
        ' ypos is passed.
        sctTextFormat.rectPosition.X = mmTopnt(168)
        sctTextFormat.rectPosition.Y = mmTopnt(140)
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        sctTextFormat.rectPosition.Width = mmTopnt(40)
        strText = "FU:"
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        sctTextFormat.objFont = fntMyFußZeile
        ' Descriptions get three lines of height: two language lines and one line of space before
        ' the next bold label.
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 3
        strText = modÜbersetzer1.Uebersetze("Frequenzumrichter") & vbCrLf & modÜbersetzer2.Uebersetze("Frequenzumrichter") ' Frequenzumrichter
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        'T1  
        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        ' The temperature switch is shown with its fixed 50°C label, and both descriptions append
        ' the number 1 after the translated word.
        strText = "STB1 50°C:"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 3
        strText = modÜbersetzer1.Uebersetze("Temperaturschalter") & " 1" & vbCrLf & modÜbersetzer2.Uebersetze("Temperaturschalter") & " 1"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height
        ' X1: Hutschiene 1
        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = "X1:"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 3
        ' Both DIN-rail entries append their number after the translated word, so one translation
        ' serves rail 1 and rail 2.
        strText = modÜbersetzer1.Uebersetze("Hutschiene") & " 1" & vbCrLf & modÜbersetzer2.Uebersetze("Hutschiene") & " 1"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        ' X2: Hutschiene 2
        sctTextFormat.objFont = fntMyFußZeileFett
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight
        strText = "X2:"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)
        sctTextFormat.rectPosition.Y += sctTextFormat.rectPosition.Height

        sctTextFormat.objFont = fntMyFußZeile
        sctTextFormat.rectPosition.Height = sctTextFormat.objFont.GetHeight * 3
        strText = modÜbersetzer1.Uebersetze("Hutschiene") & " 2" & vbCrLf & modÜbersetzer2.Uebersetze("Hutschiene") & " 2"
        PDF_SchreibeText(strText, sctTextFormat, gfxSeite)

    End Sub

    ''' <summary>
    ''' Water-part legend for adiabatic units: a white box mmTopnt(68) by mmTopnt(55) at ypos with
    ''' labelled rows. Green frames follow at fixed page coordinates, chosen by the load codes in
    ''' the article number.
    ''' </summary>
    Private Sub WasserAdi_O(ByVal gfxSeite As XGraphics, ByVal ypos As Integer, ByVal strPath As String)
        ' Die Legende
        Dim strText As String = ""
        Dim rectAssembly As New XRect

        rectAssembly.X = cEinzugLinks + mmTopnt(0)
        rectAssembly.Y = ypos + 0
        rectAssembly.Width = mmTopnt(68)
        rectAssembly.Height = mmTopnt(55)
        Dim brushweiss As New XSolidBrush(XColors.White)
        gfxSeite.DrawRectangle(brushweiss, rectAssembly)

        Dim te1 As New TextFormat
        Dim te2 As New TextFormat
        sctTextFormat.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
        sctTextFormat.rectPosition = rectAssembly
        ' Rows start 5 above the box top. Every row is two regular-text lines high, taken from
        ' fntMyText before the clone, so each bilingual description fits its row.
        sctTextFormat.rectPosition.Y = sctTextFormat.rectPosition.Y - 5
        sctTextFormat.rectPosition.Height = fntMyText.GetHeight * 2
        sctTextFormat.rectPosition.Width = 100
        te1 = sctTextFormat.Clone
        te2 = sctTextFormat.Clone
        ' te1 holds the bold code, 55 wide. te2 holds the two-line description, 180 wide, starting
        ' at te1's right edge.
        te1.objFont = fntMyFußZeileFett
        te1.rectPosition.Width = 55
        te2.objFont = fntMyFußZeile
        te2.rectPosition.Width = 180
        te2.rectPosition.X = te1.rectPosition.Right

        ' D1 niederdruck
        strText = "D1 1bar:"
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = modÜbersetzer1.Uebersetze("Niederdruckschalter") & vbCrLf & modÜbersetzer2.Uebersetze("Niederdruckschalter")
        PDF_SchreibeText(strText, te2, gfxSeite)
        ' Both columns advance by their own height. That is the same two lines of fntMyText for
        ' each, so the rows stay aligned.
        te1.rectPosition.Y += te1.rectPosition.Height
        te2.rectPosition.Y += te2.rectPosition.Height
        ' D2 Hochdruck
        strText = "D2:"
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = modÜbersetzer1.Uebersetze("Hochdrucksensor") & vbCrLf & modÜbersetzer2.Uebersetze("Hochdrucksensor")
        PDF_SchreibeText(strText, te2, gfxSeite)
        te1.rectPosition.Y += te1.rectPosition.Height
        te2.rectPosition.Y += te2.rectPosition.Height

        ' Y  
        strText = "Y:"
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = modÜbersetzer1.Uebersetze("Einlassmagnetventil") & vbCrLf & modÜbersetzer2.Uebersetze("Einlassmagnetventil") ' Einlassmagnetventil
        PDF_SchreibeText(strText, te2, gfxSeite)
        te1.rectPosition.Y += te1.rectPosition.Height
        te2.rectPosition.Y += te2.rectPosition.Height

        ' S  Spülmagnetventil
        strText = "S:"
        PDF_SchreibeText(strText, te1, gfxSeite)

        strText = modÜbersetzer1.Uebersetze("Spülmagnetventil") & vbCrLf & modÜbersetzer2.Uebersetze("Spülmagnetventil")
        PDF_SchreibeText(strText, te2, gfxSeite)
        te1.rectPosition.Y += te1.rectPosition.Height
        te2.rectPosition.Y += te2.rectPosition.Height


        ' L1-L3  
        strText = "L1-L3:"
        PDF_SchreibeText(strText, te1, gfxSeite)
        ' The loads row joins the translated first and third load names with a dash, once per
        ' language.
        strText = modÜbersetzer1.Uebersetze("1. Last") & " - " & modÜbersetzer1.Uebersetze("3. Last") & vbCrLf & modÜbersetzer2.Uebersetze("1. Last") & " - " & modÜbersetzer2.Uebersetze("3. Last")
        PDF_SchreibeText(strText, te2, gfxSeite)
        te1.rectPosition.Y += te1.rectPosition.Height
        te2.rectPosition.Y += te2.rectPosition.Height

        ' C  
        strText = "C:"
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = modÜbersetzer1.Uebersetze("Kühlen") & vbCrLf & modÜbersetzer2.Uebersetze("Kühlen")
        PDF_SchreibeText(strText, te2, gfxSeite)

        te1.rectPosition.Y += te1.rectPosition.Height
        te2.rectPosition.Y += te2.rectPosition.Height

        '  T1 60 
        strText = "STB2 60°C:"
        PDF_SchreibeText(strText, te1, gfxSeite)
        strText = modÜbersetzer1.Uebersetze("Temperaturschalter") & vbCrLf & modÜbersetzer2.Uebersetze("Temperaturschalter")
        PDF_SchreibeText(strText, te2, gfxSeite)

        ' rectBox is reused for every frame. Each branch sets all four fields, so no value leaks
        ' from one frame to the next.
        Dim rectBox As New XRect

        ' = binds tighter than And, so this is the L1 position And the Boolean "-C absent". True
        ' is -1, so L1 at position 5 with no -C gives 5 And -1 = 5, which is true, and any -C
        ' gives 0. The L1 frame is drawn only for articles without -C.
        If (InStr(objMySchaltplan.strArtikelnummer, "L1") And InStr(objMySchaltplan.strArtikelnummer, "-C") = 0) Then
            rectBox.X = mmTopnt(92)
            rectBox.Y = mmTopnt(45)
            rectBox.Height = mmTopnt(73)
            rectBox.Width = mmTopnt(44)
            Legende_Rahmen(gfxSeite, rectBox)
        End If

        ' Same test for L2 without -C, with the frame to the right at mmTopnt(150).
        If (InStr(objMySchaltplan.strArtikelnummer, "L2") And InStr(objMySchaltplan.strArtikelnummer, "-C") = 0) Then
            rectBox.X = mmTopnt(150)
            rectBox.Y = mmTopnt(45)
            rectBox.Height = mmTopnt(73)
            rectBox.Width = mmTopnt(44)
            Legende_Rahmen(gfxSeite, rectBox)
        End If
        ' The L3 frame has no -C condition. A non-zero InStr position counts as True.
        If InStr(objMySchaltplan.strArtikelnummer, "L3") Then
            rectBox.X = mmTopnt(92)
            rectBox.Y = mmTopnt(120)
            rectBox.Height = mmTopnt(76)
            rectBox.Width = mmTopnt(44)
            Legende_Rahmen(gfxSeite, rectBox)
        End If
        ' An L1-C article also contains -C, so the first frame is skipped and this lower right
        ' frame is drawn instead. Several frames can be drawn for one article, since each test is
        ' independent.
        If InStr(objMySchaltplan.strArtikelnummer, "L1-C") Then
            rectBox.X = mmTopnt(150)
            rectBox.Y = mmTopnt(120)
            rectBox.Height = mmTopnt(76)
            rectBox.Width = mmTopnt(44)
            Legende_Rahmen(gfxSeite, rectBox)
        End If

        If InStr(objMySchaltplan.strArtikelnummer, "L2-C") Then
            ' The L2-C frame runs along the left edge, mmTopnt(1) left of cEinzugLinks, starting
            ' at mmTopnt(97) and mmTopnt(100) tall.
            rectBox.X = cEinzugLinks - mmTopnt(1)
            rectBox.Y = mmTopnt(97)
            rectBox.Height = mmTopnt(100)
            rectBox.Width = mmTopnt(68)
            Legende_Rahmen(gfxSeite, rectBox)
        End If

    End Sub

End Class
