Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text
Imports PdfSharp.Pdf.IO
Imports Xunit

' The jobs share the module Lib_Module and the process's environment.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: a program folder of their own, waiting for the library's events, and
''' reading back what it made.
''' </summary>
Module Hilfen
    Function NeuerOrdner() As String
        Dim strOrdner As String = Path.Combine(Path.GetTempPath(), "ZALRAVIO_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(strOrdner)
        Return strOrdner
    End Function

    Function Warte(Of T)(objEreignis As TaskCompletionSource(Of T)) As T
        Assert.True(objEreignis.Task.Wait(TimeSpan.FromMinutes(3)), "the job did not finish")
        Return objEreignis.Task.Result
    End Function

    Function Seiten(strDatei As String) As Integer
        Using objPDF = PdfReader.Open(strDatei, PdfDocumentOpenMode.Import)
            Return objPDF.PageCount
        End Using
    End Function

    ''' <summary>
    ''' What a command of Debian's poppler-utils prints for a PDF: pdftotext gives its
    ''' text, pdffonts its fonts, pdfimages -list its pictures.
    ''' </summary>
    Function Poppler(strBefehl As String, strDatei As String) As String
        Dim arrBefehl As String() = (strBefehl & " ").Split({" "c}, 2)
        Dim objStart As New ProcessStartInfo(arrBefehl(0), arrBefehl(1) & """" & strDatei & """" & If(arrBefehl(0) = "pdftotext", " -", "")) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Encoding.UTF8}
        Using objProzess = Process.Start(objStart)
            Dim strAusgabe As String = objProzess.StandardOutput.ReadToEnd()
            objProzess.WaitForExit()
            Return strAusgabe
        End Using
    End Function

    Sub Bild(strDatei As String, intBreite As Integer, intHöhe As Integer)
        Directory.CreateDirectory(Path.GetDirectoryName(strDatei))
        Using bmpBild As New Bitmap(intBreite, intHöhe)
            Using gfx = Graphics.FromImage(bmpBild)
                gfx.Clear(Color.SteelBlue)
            End Using
            bmpBild.Save(strDatei, ImageFormat.Png)
        End Using
    End Sub

    Function Größe(strDatei As String) As Size
        Using imgBild = Image.FromFile(strDatei)
            Return imgBild.Size
        End Using
    End Function
End Module
