Imports System.IO
Imports Xunit

Public Class SchaltplanTests
    ''' <summary>
    ''' A program folder with the pictures of the wiring diagrams. No file is named Fehlt.png.
    ''' </summary>
    Private Function Programmordner() As String
        Dim strApp = NeuerOrdner()
        Directory.CreateDirectory(Path.Combine(strApp, "Documents"))
        For Each strBild In {"KeinBild.png", "Platine/Platine.png", "Zylinder/Wasser.png", "Adiabat/Wasser.png", "Leistungsteil/Leistung.png",
                             "Platine/Legende/Legende_U.png", "Platine/Legende/Legende_SL_U.png", "Platine/Legende/Legende_O.png",
                             "Platine/Legende/Legende_O_Cool.png", "Leistungsteil/Legende/Legende_O.png"}
            ' Each picture is 1200 by 800; the paths are relative to the Schaltplan folder, with
            ' legends in Legende subfolders of Platine and Leistungsteil.
            Bild(Path.Combine(strApp, "Schaltplan", strBild), 1200, 800)
        Next
        Return strApp
    End Function

    ''' <summary>
    ''' Only article number, kind, power-part picture and water picture vary; voltages, currents and
    ''' fuse ratings are the same for every plan the tests build.
    ''' </summary>
    Private Function Plan(strArtikel As String, enArt As Schaltplan.Art, strLeistung As String, Optional strWasser As String = "Wasser.png") As Schaltplan
        Return New Schaltplan With {.strArtikelnummer = strArtikel, .enArt = enArt, .strSchpl_Platine = "Platine.png", .strSchpl_Wasser = strWasser,
            .strSchpl_LeistungsTeil = strLeistung, .strBetriebsSpannung_1 = "380-415V 3~", .strBetriebsSpannung_2 = "", .strPhase = "3",
            .strSteuerSpannung = "230V", .strNennstrom = "10", .strNennleistung = "6", .dblF1F2 = 2.5, .dblF3 = 4, .dblF3F4 = 6.3,
            .dblLS1 = 10, .dblLS1LS2 = 16, .dblLS3 = 6, .dblMS1 = 1.6, .dblMS1MS2 = 2.5, .dblMS3 = 4}
    End Function

    Private Function Erstelle(strApp As String, lstPläne As List(Of Schaltplan), strSprache As String) As Integer
        Dim objPDF As New PDF(strApp)
        Dim intFortschritt As Integer = 0
        Dim objFertig As New TaskCompletionSource(Of Boolean)
        ' Handlers are attached before Schaltplan_Create so no event is missed; Interlocked keeps
        ' the count of progress reports right if they arrive on another thread, and the completion
        ' source lets Warte block until Schaltpläne_Fertig.
        AddHandler objPDF.ReportProgressSchaltpläne, Sub(intAnzahl) Threading.Interlocked.Increment(intFortschritt)
        AddHandler objPDF.Schaltpläne_Fertig, Sub() objFertig.TrySetResult(True)
        objPDF.Schaltplan_Create(lstPläne, strSprache)
        Warte(objFertig)
        Return intFortschritt
    End Function

    <Fact>
    Sub Schaltplan_Create_legt_jeden_Plan_in_seinen_Ordner_und_in_die_Liste()
        Dim strApp = Programmordner()
        Dim lstPläne As New List(Of Schaltplan) From {
            Plan("FLH-10-A", Schaltplan.Art.Isotherm, "Leistung.png"),
            Plan("SLE-20-B", Schaltplan.Art.Istoherm_DBL, "Leistung.png", "Fehlt.png"),
            Plan("HPS-30-C", Schaltplan.Art.Adiabat, ".png")}

        ' One progress report is expected per plan, here three.
        Assert.Equal(3, Erstelle(strApp, lstPläne, "EN"))

        Dim strFertig = Path.Combine(strApp, "Schaltplan", "DONE", "EN")
        ' Every plan carries the same supply text, yet FLH-10-A lands under 380-415V and SLE-20-B
        ' under 220-240V, so the voltage folder is not copied from that text alone.
        Assert.Equal(3, Seiten(Path.Combine(strFertig, "FLH", "A_380-415V_3_[400V]", "FLH-10-A_EN.pdf")))
        ' The SLE plan names a water picture that does not exist; it still gets 3 pages but its
        ' file name gains the prefix !_.
        Assert.Equal(3, Seiten(Path.Combine(strFertig, "SLE", "B_220-240V_3_[230V]", "!_SLE-20-B_EN.pdf")))
        ' The adiabatic plan goes straight into ADIABAT without a voltage folder, and with a
        ' power-part picture of just .png it has 2 pages, not 3.
        Assert.Equal(2, Seiten(Path.Combine(strFertig, "ADIABAT", "HPS-30-C_EN.pdf")))
        Assert.Contains("Liberation Sans", Poppler("pdffonts", Path.Combine(strFertig, "ADIABAT", "HPS-30-C_EN.pdf")))

        ' Schaltplan.bin is read back the way the program reads its list of datasheets.
        Dim strGelesen = NeuerOrdner()
        Directory.CreateDirectory(Path.Combine(strGelesen, "Documents"))
        File.Copy(Path.Combine(strApp, "Documents", "Schaltplan.bin"), Path.Combine(strGelesen, "Documents", "Documents.bin"))
        Dim objGelesen As New PDF(strGelesen)
        objGelesen.PDFLst_Load()
        ' The order of the loaded list is not asserted, so names are sorted ordinally, where !
        ' comes before the letters.
        Assert.Equal({"!_SLE-20-B", "FLH-10-A", "HPS-30-C"}, objGelesen.objPDFLst.Select(Function(objPlan) objPlan.strName).OrderBy(Function(s) s, StringComparer.Ordinal))
    End Sub

    <Theory>
    <InlineData("DE", "Hauptplatine", "Main board", "Carte principale")>
    <InlineData("EN", "Main board", "Carte principale", "Hauptplatine")>
    <InlineData("IT", "Scheda principale", "Main board", "Hauptplatine")>
    Sub Schaltplan_Create_beschriftet_die_Legende_in_zwei_Sprachen(strSprache As String, strErste As String, strZweite As String, strKeine As String)
        Dim strApp = Programmordner()

        Erstelle(strApp, New List(Of Schaltplan) From {Plan("FLH-10-A", Schaltplan.Art.Isotherm, "Leistung.png")}, strSprache)

        Dim strText = Poppler("pdftotext", Path.Combine(strApp, "Schaltplan", "DONE", strSprache, "FLH", "A_380-415V_3_[400V]", "FLH-10-A_" & strSprache & ".pdf"))
        ' The chosen language is followed on the next line by a second one: German and Italian
        ' pair with English, English with French; the third language must not appear.
        Assert.Contains(strErste & vbLf & strZweite, strText)
        Assert.DoesNotContain(strKeine, strText)
    End Sub
End Class
