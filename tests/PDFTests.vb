Imports System.IO
Imports PdfSharp.Pdf
Imports Xunit

Public Class PDFTests
    ''' <summary>
    ''' Writes a PDF of blank pages with PdfSharp and hands back the same path, so it can be used
    ''' inside a list initialiser.
    ''' </summary>
    Private Function NeuesPDF(strDatei As String, intSeiten As Integer) As String
        Using objPDF As New PdfDocument
            For i = 1 To intSeiten
                objPDF.AddPage()
            Next
            objPDF.Save(strDatei)
        End Using
        Return strDatei
    End Function

    <Fact>
    Sub PDF_Bündeln_haengt_alle_Seiten_an_und_fuellt_fuer_Duplex_auf()
        Dim strOrdner = NeuerOrdner()
        Dim lstDateien As New List(Of String) From {NeuesPDF(Path.Combine(strOrdner, "a.pdf"), 1), NeuesPDF(Path.Combine(strOrdner, "b.pdf"), 2)}
        Dim objPDF As New PDF(strOrdner)

        Assert.True(objPDF.PDF_Bündeln(lstDateien, Path.Combine(strOrdner, "einfach.pdf"), False))
        Assert.Equal(3, Seiten(Path.Combine(strOrdner, "einfach.pdf")))
        ' The files have 1 plus 2 pages, so the plain bundle has 3; with duplex one blank page is
        ' added and the count becomes even at 4.
        Assert.True(objPDF.PDF_Bündeln(lstDateien, Path.Combine(strOrdner, "duplex.pdf"), True))
        Assert.Equal(4, Seiten(Path.Combine(strOrdner, "duplex.pdf")))

        ' An empty list gives False and leaves no output file behind.
        Assert.False(objPDF.PDF_Bündeln(New List(Of String), Path.Combine(strOrdner, "leer.pdf"), False))
        Assert.False(File.Exists(Path.Combine(strOrdner, "leer.pdf")))
    End Sub

    <Fact>
    Sub PDF_Drucken_gibt_die_Datei_dem_Drucker()
        Dim strOrdner = NeuerOrdner()
        Dim strSpool = Path.Combine(strOrdner, "spool")
        ' The variable is process-wide and outlives the test; printing must leave exactly one
        ' byte-identical copy in this spool folder.
        Environment.SetEnvironmentVariable("LP_SPOOL", strSpool)
        Dim strDatei = NeuesPDF(Path.Combine(strOrdner, "druck.pdf"), 1)

        Call New PDF(strOrdner).PDF_Drucken(strDatei)

        Dim arrGedruckt = Directory.GetFiles(strSpool)
        Assert.Single(arrGedruckt)
        Assert.Equal(File.ReadAllBytes(strDatei), File.ReadAllBytes(arrGedruckt(0)))
    End Sub
End Class
