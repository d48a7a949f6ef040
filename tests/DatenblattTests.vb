Imports System.Drawing
Imports System.IO
Imports ClosedXML.Excel
Imports Xunit

''' <summary>
''' Each test builds a program folder of its own under the temp path, drives the library the way the
''' program does, then reads back the PDFs, the saved list or the use-case workbook.
''' </summary>
Public Class DatenblattTests
    ''' <summary>
    ''' The order matches sheet columns 2 to 9. Each code is the file-name suffix, and in upper case
    ''' the prefix the tests expect, as in DE_Eins_de.pdf.
    ''' </summary>
    Private ReadOnly arrSprachen As String() = {"de", "en", "fr", "es", "jp", "it", "ru", "sv"}

    ''' <summary>
    ''' A program folder with one workbook in 3_Ablage\Produkte: sheet 2 holds the footers in row 2,
    ''' below a header row; sheet "Eins" a released datasheet of two pages with a picture of its own
    ''' folder, sheet "Zwei" one page released by Technik alone with a picture from 2_GlobaleAblage.
    ''' Japanese has no file name.
    ''' </summary>
    Private Function Programmordner() As String
        Dim strApp = NeuerOrdner()
        Dim strAblage = Path.Combine(strApp, "3_Ablage", "Produkte")
        ' At 3000×1000 the longer side is over 1500, so the second test expects 1500×500 after
        ' scaling. Klein.png at 800×600 stays as it is.
        Bild(Path.Combine(strAblage, "Eins", "Bild.png"), 3000, 1000)
        Bild(Path.Combine(strAblage, "Eins", "Klein.png"), 800, 600)
        Bild(Path.Combine(strApp, "2_GlobaleAblage", "Global.png"), 600, 400)
        Using objMappe As New XLWorkbook
            ' "Info" comes first, which makes the footer sheet the second one.
            objMappe.AddWorksheet("Info")
            Dim objFuß = objMappe.AddWorksheet("Fuß")
            objFuß.Cell(1, 1).Value = "Sprache"
            objFuß.Cell(2, 1).Value = "##Fußtext##"
            For i = 0 To 7
                objFuß.Cell(1, i + 2).Value = arrSprachen(i)
                objFuß.Cell(2, i + 2).Value = "Fußtext " & arrSprachen(i)
            Next
            ' Eins has sales release "ja", two article numbers and a second page. Zwei has an
            ' empty sales release and takes its picture from the global folder.
            Blatt(objMappe.AddWorksheet("Eins"), "HVAC", "ja", "FLH-100, FLH-200", "Bild.png", True)
            Blatt(objMappe.AddWorksheet("Zwei"), "SPA", "", "FLH-100", "Alt|Global.png", False)
            objMappe.SaveAs(Path.Combine(strAblage, "Produkt_Datenblätter.xlsx"))
        End Using
        Return strApp
    End Function

    Private Sub Blatt(objBlatt As IXLWorksheet, strStyle As String, strFreigabe As String, strArtikel As String, strBild As String, bZweiteSeite As Boolean)
        ' The lambda captures intZeile, so each Zeile call writes the next row: the key in column
        ' 1 and one text per language in columns 2 to 9.
        Dim intZeile = 0
        Dim Zeile = Sub(strSchlüssel As String, fnText As Func(Of String, String))
                        intZeile += 1
                        objBlatt.Cell(intZeile, 1).Value = strSchlüssel
                        For i = 0 To 7
                            objBlatt.Cell(intZeile, i + 2).Value = fnText(arrSprachen(i))
                        Next
                    End Sub
        Zeile("##Style##", Function(s) strStyle)
        Zeile("##Gruppe##", Function(s) "Gruppe")
        Zeile("##Kategorie##", Function(s) "Kategorie")
        Zeile("##Freigabe_Technik##", Function(s) "ja")
        Zeile("##Freigabe_Vertrieb##", Function(s) strFreigabe)
        ' Japanese gets an empty file name, so no JP_ file is expected.
        Zeile("##Dateiname##", Function(s) If(s = "jp", "", objBlatt.Name & "_" & s))
        Zeile("##Kürzel##", Function(s) "DB-" & objBlatt.Name)
        Zeile("##Artikelnummern##", Function(s) strArtikel)
        Zeile("##Head##", Function(s) "Produkt " & objBlatt.Name)
        ' Only the "de" column carries the chapter names that Anwendungsfälle.Hinzu matches. That
        ' is why the use-case test finds texts for German.
        Zeile("##Kapitel##", Function(s) If(s = "de", "Anwendungsfall", "Use case"))
        Zeile("##Text##", Function(s) "Anwendung " & objBlatt.Name & " " & s)
        Zeile("##Kapitel##", Function(s) If(s = "de", "Funktionsbeschreibung", "Function"))
        Zeile("##Text##", Function(s) "Funktion " & objBlatt.Name & " " & s)
        ' The key cell holds several lines joined by vbLf. Hinzu compares only the first line, and
        ' the lines after it are parameters.
        Zeile("##Bild##" & vbLf & "100" & vbLf & "80" & vbLf & "Mitte" & vbLf & strBild & vbLf & "Zeile", Function(s) "Bild " & s)
        Zeile("##Tabelle##" & vbLf & "40|60", Function(s) "Leistung|6 kW" & vbLf & "Spannung|400 V")
        If bZweiteSeite Then
            ' This ##Seite## row is what gives Eins the two pages expected at 646.
            Zeile("##Seite##", Function(s) "")
            Zeile("##Text##", Function(s) "Zweite Seite " & s)
        End If
        Zeile("##ENDE##", Function(s) "")
    End Sub

    ''' <summary>
    ''' Returns the bOk that Datenblätter_Fertig reports. Warte fails the test if it does not come
    ''' within three minutes.
    ''' </summary>
    Private Function Erstelle(strApp As String, Optional strUnterordner As String = "") As Boolean
        ' As the program starts: New PDF, then the list of an earlier run.
        Dim objPDF As New PDF(strApp)
        objPDF.PDFLst_Load()
        Dim objFertig As New TaskCompletionSource(Of Boolean)
        ' TrySetResult keeps the first result and ignores any later raise.
        AddHandler objPDF.Datenblätter_Fertig, Sub(bOk) objFertig.TrySetResult(bOk)
        objPDF.Datenblatt_Create(strUnterordner)
        Return Warte(objFertig)
    End Function

    <Fact>
    Sub Datenblatt_Create_macht_jede_benannte_Sprache_und_die_Liste()
        Dim strApp = Programmordner()
        Dim strDokumente = Path.Combine(strApp, "Documents")

        Assert.True(Erstelle(strApp))

        For Each strSprache In arrSprachen.Except({"jp"})
            Assert.Equal(2, Seiten(Path.Combine(strDokumente, UCase(strSprache) & "_Eins_" & strSprache & ".pdf")))
            Assert.Equal(1, Seiten(Path.Combine(strDokumente, UCase(strSprache) & "_Zwei_" & strSprache & ".pdf")))
        Next
        Assert.Empty(Directory.GetFiles(strDokumente, "JP_*"))

        Dim strEins = Poppler("pdftotext", Path.Combine(strDokumente, "DE_Eins_de.pdf"))
        ' "1/2" and "2/2" come from the two pages of Eins. The last entry is the short name
        ' followed by today's date.
        For Each strText In {"Musterstadt", "Produkt Eins", "Anwendung Eins de", "Bild de", "Spannung", "Fußtext de", "1/2", "2/2", "Zweite Seite de", "DB-Eins " & Date.Now.ToString("dd.MM.yyyy")}
            Assert.Contains(strText, strEins)
        Next
        ' The rotated mark comes out one letter a line.
        Assert.DoesNotContain("Entwurf", Poppler("pdftotext -raw", Path.Combine(strDokumente, "DE_Eins_de.pdf")).Replace(vbLf, ""))
        ' Eins has the sales release and carries no Entwurf mark; Zwei has none and carries it.
        Assert.Contains("Entwurf", Poppler("pdftotext -raw", Path.Combine(strDokumente, "EN_Zwei_en.pdf")).Replace(vbLf, ""))
        ' The letterhead: the logo and the footer bar of the style.
        Dim strBilder = Poppler("pdfimages -list", Path.Combine(strDokumente, "DE_Eins_de.pdf"))
        ' pdfimages -list prints width and height as neighbouring columns, so these patterns match
        ' a 400×100 picture and a 1100×20 picture.
        Assert.Matches("\s400\s+100\s", strBilder)
        Assert.Matches("\s1100\s+20\s", strBilder)
        ' Arial is resolved to Liberation Sans by Schriftarten.
        Assert.Contains("Liberation Sans", Poppler("pdffonts", Path.Combine(strDokumente, "DE_Eins_de.pdf")))

        Dim objGeladen As New PDF(strApp)
        objGeladen.PDFLst_Load()
        ' The expected paths use "\" separators, as they come back from the loaded list.
        Dim strDE As String = strApp & "\Documents\DE_"
        ' FLH-100 is on both sheets. Without "alle" only the first match comes back; with it,
        ' every match does, each followed by ";".
        Assert.Equal(strDE & "Eins_de.pdf;", objGeladen.Datenblatt_Get(Nothing, "FLH-100", PDF_Dokument.Sprache.Deutsch, False))
        Assert.Equal(strDE & "Eins_de.pdf;" & strDE & "Zwei_de.pdf;", objGeladen.Datenblatt_Get(Nothing, "FLH-100", PDF_Dokument.Sprache.Deutsch, True))
        Assert.Equal("", objGeladen.Datenblatt_Get(Nothing, "FLH-300", PDF_Dokument.Sprache.Deutsch, True))
        Dim objGesucht As New PDF_Dokument With {.strName = "Zwei_en", .enSprache = PDF_Dokument.Sprache.Englisch}
        ' When a document is given, its name and language decide the result, even though Deutsch
        ' is passed. The path then has no trailing ";".
        Assert.Equal(strApp & "\Documents\EN_Zwei_en.pdf", objGeladen.Datenblatt_Get(objGesucht, "", PDF_Dokument.Sprache.Deutsch, True))
    End Sub

    <Fact>
    Sub Datenblatt_Create_eines_Ordners_verkleinert_grosse_Bilder_und_ersetzt_die_Eintraege()
        Dim strApp = Programmordner()
        Dim strBilder = Path.Combine(strApp, "3_Ablage", "Produkte", "Eins")
        ' A run for one folder follows a full run, which made the document folder and the list.
        Assert.True(Erstelle(strApp))
        ' The full run already shrank Bild.png, so it is made large again to show that the folder
        ' run scales it too.
        Bild(Path.Combine(strBilder, "Bild.png"), 3000, 1000)

        Assert.True(Erstelle(strApp, Path.Combine(strApp, "3_Ablage", "Produkte")))

        Assert.Equal(New Size(1500, 500), Größe(Path.Combine(strBilder, "Bild.png")))
        Assert.Equal(New Size(800, 600), Größe(Path.Combine(strBilder, "Klein.png")))
        Dim objGeladen As New PDF(strApp)
        objGeladen.PDFLst_Load()
        Dim strDE As String = strApp & "\Documents\DE_"
        ' Each file is listed once after the second run, so the folder run replaced its entries
        ' instead of adding to them.
        Assert.Equal(strDE & "Eins_de.pdf;" & strDE & "Zwei_de.pdf;", objGeladen.Datenblatt_Get(Nothing, "FLH-100", PDF_Dokument.Sprache.Deutsch, True))
    End Sub

    <Fact>
    Sub Datenblatt_Create_meldet_das_Ende_auch_ohne_Mappe_und_Fehler_der_Liste()
        ' A program folder with an empty subfolder and no workbook.
        Dim strApp = NeuerOrdner()
        Directory.CreateDirectory(Path.Combine(strApp, "3_Ablage", "Leer"))
        Dim strListe = Path.Combine(strApp, "Documents", "Documents.bin")

        ' Even with no workbook, the run reports True and writes Documents.bin.
        Assert.True(Erstelle(strApp))
        Assert.True(File.Exists(strListe))

        ' A list that cannot be read is not taken for an empty one.
        File.WriteAllText(strListe, "kaputt")
        Assert.ThrowsAny(Of Exception)(Sub() Call New PDF(strApp).PDFLst_Load())
        ' A list that cannot be saved makes the run report False.
        File.Delete(strListe)
        ' A directory in the list's place makes saving fail.
        Directory.CreateDirectory(strListe)
        Assert.False(Erstelle(strApp))
    End Sub

    <Fact>
    Sub Datenblatt_CreateStop_beendet_das_Blatt_und_laesst_den_Rest()
        Dim strApp = Programmordner()
        Dim objPDF As New PDF(strApp)
        Dim objFertig As New TaskCompletionSource(Of Boolean)
        ' The stop is asked for at the first progress event. The test expects False, with Eins
        ' finished and Zwei never written.
        AddHandler objPDF.ReportProgressGesamt, Sub(intWert, intMax) objPDF.Datenblatt_CreateStop()
        AddHandler objPDF.Datenblätter_Fertig, Sub(bOk) objFertig.TrySetResult(bOk)

        objPDF.Datenblatt_Create()

        Assert.False(Warte(objFertig))
        Assert.True(File.Exists(Path.Combine(strApp, "Documents", "DE_Eins_de.pdf")))
        Assert.False(File.Exists(Path.Combine(strApp, "Documents", "DE_Zwei_de.pdf")))
    End Sub

    <Fact>
    Sub Anwendungsfall_Create_schreibt_UseCase_auf_den_Desktop()
        Dim strApp = Programmordner()
        ' Mono takes the Desktop from XDG_DESKTOP_DIR before HOME, which it reads once at start.
        Dim strDesktop = Path.Combine(NeuerOrdner(), "Desktop")
        Directory.CreateDirectory(strDesktop)
        ' Set before New PDF, so the job writes to this folder.
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", strDesktop)
        Dim strUseCase = Path.Combine(strDesktop, "UseCase.xlsx")
        ' The datasheets of an earlier run stay.
        Dim strDatenblatt = Path.Combine(strApp, "Documents", "DE_Eins_de.pdf")
        Directory.CreateDirectory(Path.GetDirectoryName(strDatenblatt))
        ' An empty placeholder; 759 checks that the job leaves it in place.
        File.WriteAllText(strDatenblatt, "")

        Call New PDF(strApp).Anwendungsfall_Create()

        ' The job raises no event: it is done when UseCase.xlsx is saved and closed.
        Dim objZeit = Stopwatch.StartNew
        Do
            Threading.Thread.Sleep(200)
            Try
                Using New FileStream(strUseCase, FileMode.Open, FileAccess.Read, FileShare.None)
                End Using
                Exit Do
            Catch ex As IOException When objZeit.Elapsed.TotalMinutes < 3
            End Try
        Loop
        Using objMappe As New XLWorkbook(strUseCase)
            Dim objBlatt = objMappe.Worksheet(1)
            ' Reads the first four cells of row i as strings.
            Dim Zeile = Function(i As Integer) Enumerable.Range(1, 4).Select(Function(j) objBlatt.Cell(i, j).GetString).ToArray
            Assert.Equal({"Name", "Anwendungsfall", "Funktionsbeschreibung", "Anwendungsfall Neu"}, Zeile(1))
            ' One row per sheet in sheet order, with the German texts and an empty fourth column.
            ' Row 4 stays empty after the last sheet.
            Assert.Equal({"Eins_de", "Anwendung Eins de", "Funktion Eins de", ""}, Zeile(2))
            Assert.Equal({"Zwei_de", "Anwendung Zwei de", "Funktion Zwei de", ""}, Zeile(3))
            Assert.True(objBlatt.Cell(4, 1).IsEmpty)
        End Using
        Assert.True(File.Exists(strDatenblatt))
    End Sub
End Class
