' Turns Excel workbooks into PDF datasheets in eight languages, gathers use-case texts into a new
' workbook, and starts worker threads that render circuit-diagram PDFs. Erstellen_Start picks one
' of three background routines by the Was value. The datasheet routine opens each matching
' workbook in the subfolders of 3_Ablage through Excel automation and hands every sheet from the
' third on to Datenblatt_Erstellen. Datenblatt_Erstellen reads the sheet's marker rows and draws
' into one PdfSharp document per language, and Anhängen_Datenblatt then adds footers, page numbers
' and a draft watermark before saving. Progress and completion are reported through events raised
' on the background threads, and the drawing methods share field state that every call overwrites.
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Runtime.InteropServices
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports PdfSharp.Drawing.Layout
Imports System.Threading
Imports Microsoft.VisualBasic

Class PDF_Datenblatt
    ''' <summary>
    ''' Holds the thread most recently started by Erstellen_Start; each call replaces it, so only
    ''' the latest run is reachable through this field.
    ''' </summary>
    Private trd As Thread
    Public strMyApplicationPath As String
    Public strMyDocFolder As String
    Public strMySchaltplanFolder As String

    Private bMyDebug = False
    ''' <summary>
    ''' One container per language column for the sheet being drawn. Datenblatt_Erstellen clears and
    ''' refills it at the start of every sheet.
    ''' </summary>
    Private lstMyDokumente As New List(Of DokContainer)
    ''' <summary>
    ''' Source of the RGB values for the pens, brushes and text colours built in the field
    ''' initialisers and in New.
    ''' </summary>
    Private objMyFarben As New HyFarben

    Private Class ExcelSheet
        Public xlWorkSheet As Excel.Worksheet = Nothing
        Public txtArray As Object()
    End Class

    ''' <summary>
    ''' Selects which background routine Erstellen_Start launches.
    ''' </summary>
    Public Enum Was
        Datenblatt = 0
        Schaltplan = 1
        Anwendungsfall = 2
    End Enum

    ' Progress Events
    Public Event ReportProgressGesamt(ByVal intProgressGesamtWert As Integer, intProgressGesamtMax As Integer)
    ''' <summary>
    ''' Reports row progress inside one sheet, or a status text with value 0 of 100 while Excel is
    ''' being opened and files are loaded.
    ''' </summary>
    Public Event ReportProgressDatei(ByVal intProgressDateiWert As Integer, ByVal intProgressDateiMax As Integer, ByVal strFile As String)
    ''' <summary>
    ''' Carries the running total of progress reports from all circuit-diagram workers, counted by
    ''' Thrd_Progress.
    ''' </summary>
    Public Event ReportProgressSchaltpläne(ByVal intAnzahl As Integer)

    ''' <summary>
    ''' Raised with False when Erstellen_Stop ended the run early. Like the other events of this
    ''' class, it is raised on the background thread, so handlers that touch UI controls must
    ''' marshal to the UI thread themselves.
    ''' </summary>
    Public Event Datenblätter_Fertig(ByVal bOk As Boolean)
    Public Event Schaltpläne_Fertig()

    ''' <summary>
    ''' These four lists are indexed by the numeric style value. New adds the green pen, brush,
    ''' first logo and green bar at index 0 and the yellow ones with the second logo at index 1, and
    ''' Datenblatt_Erstellen uses enStyle directly as the index, so the Style values must stay 0 and
    ''' 1 in this order.
    ''' </summary>
    Private lstMyPenLinie As New List(Of XPen)
    Private lstMyBrush As New List(Of XBrush)
    Private lstMyLogos As New List(Of System.Drawing.Image)
    Private lstMyBalken As New List(Of System.Drawing.Image)

    ''' <summary>
    ''' The table border pen is half a point wide; the four text brushes below all get the same
    ''' colour.
    ''' </summary>
    Private penTabelleRahmen As New XPen(XColor.FromArgb(objMyFarben.HyGrau.R, objMyFarben.HyGrau.G, objMyFarben.HyGrau.B), 0.5F)
    Private brushMyText As New XSolidBrush(XColor.FromArgb(objMyFarben.Schwarz80.R, objMyFarben.Schwarz80.G, objMyFarben.Schwarz80.B))
    Private brushMyTextEng As New XSolidBrush(XColor.FromArgb(objMyFarben.Schwarz80.R, objMyFarben.Schwarz80.G, objMyFarben.Schwarz80.B))
    Private brushMyKopfText As New XSolidBrush(XColor.FromArgb(objMyFarben.Schwarz80.R, objMyFarben.Schwarz80.G, objMyFarben.Schwarz80.B))
    Private brushMyFußText As New XSolidBrush(XColor.FromArgb(objMyFarben.Schwarz80.R, objMyFarben.Schwarz80.G, objMyFarben.Schwarz80.B))

    Private strMySheetFiles As String = ""

    ''' <summary>
    ''' Column numbers of the language texts in a datasheet row, German in column 2 through Swedish
    ''' in column 9. The loops from 2 to 9 in Thrd_Datenblatt and Datenblatt_Erstellen use the same
    ''' range.
    ''' </summary>
    Private Const cDeutsch = 2
    Private Const cEnglisch = 3
    Private Const cFranzösisch = 4
    Private Const cSpanisch = 5
    Private Const cJapanisch = 6
    Private Const cItalienisch = 7
    Private Const cRussisch = 8
    Private Const cSchwedisch = 9

    ''' <summary>
    ''' Finished datasheets. A full run clears it; a run for one folder keeps it and
    ''' Anhängen_Datenblatt replaces entries with the same name and language.
    ''' </summary>
    Public objMyLstDatenblatt As New PDF_Liste
    Private strMyFolderPath As String
    Public objMyLstSchaltplanAlle As New PDF_Liste
    ''' <summary>
    ''' One format shared by every drawing method. Each method sets the fields it needs before
    ''' calling PDF_SchreibeText, and any field it leaves alone keeps the value from the previous
    ''' call.
    ''' </summary>
    Private sctTextFormat As New TextFormat
    Private objMyAnwendungsfälle As New Anwendungsfälle
    ''' <summary>
    ''' Set by Erstellen_Start and passed unchanged to every worker in Thrd_Schaltplan.
    ''' </summary>
    Private lstMySchaltpläne As List(Of Schaltplan)
    Private strMyPath As String
    Private lstThrSchaltpläne As List(Of trdSchaltplan)
    ''' <summary>
    ''' Raised atomically in Thrd_Progress and reset to zero at the start of each circuit-diagram
    ''' run.
    ''' </summary>
    Private intMyAnzFertig As Integer = 0
    ''' <summary>
    ''' Set by Erstellen_Stop from another thread and read by Thrd_Datenblatt after each sheet.
    ''' </summary>
    Private bMyStop As Boolean
    Private strMySpracheSchaltplan As String
    ''' <summary>
    ''' After conversion with mmTopnt this is the lowest y any text or picture may reach.
    ''' Erstelle_Texte and Erstelle_Bild return 999 when content would pass it, and that sentinel is
    ''' what the callers' check against 900 detects.
    ''' </summary>
    Private cMMYMax = 270
    ''' <summary>
    ''' The alpha value 144 makes the watermark colour partly transparent, so the page content stays
    ''' readable under the draft text.
    ''' </summary>
    Private objMyRedBrush As New XSolidBrush(XColor.FromArgb(144, 156, 152, 150))
    Private fntMyEntwurf As New XFont("Arial", 80)
    ''' <summary>
    ''' Fills the style-indexed lists. The order of the Add calls sets which entry index 0 and index
    ''' 1 refer to.
    ''' </summary>
    Public Sub New()
        lstMyPenLinie.Add(New XPen(XColor.FromArgb(objMyFarben.HyGrün.R, objMyFarben.HyGrün.G, objMyFarben.HyGrün.B), 1))
        lstMyPenLinie.Add(New XPen(XColor.FromArgb(objMyFarben.HyGelb.R, objMyFarben.HyGelb.G, objMyFarben.HyGelb.B), 1))
        lstMyBrush.Add(New XSolidBrush(XColor.FromArgb(objMyFarben.HyGrün.R, objMyFarben.HyGrün.G, objMyFarben.HyGrün.B)))
        lstMyBrush.Add(New XSolidBrush(XColor.FromArgb(objMyFarben.HyGelb.R, objMyFarben.HyGelb.G, objMyFarben.HyGelb.B)))
        lstMyLogos.Add(My.Resources._111215_PelleFen)
        lstMyLogos.Add(My.Resources.PelleFen_SPA_Logo)
        lstMyBalken.Add(My.Resources.Balken_unten_grün_40_161_68)
        lstMyBalken.Add(My.Resources.Balken_unten_gelb_255_221_0)
    End Sub
    ''' <summary>
    ''' Attached to the e_ReportProgressGesamt event of every worker and runs on that worker's
    ''' thread. The value the worker passes is not used; the event carries the total number of
    ''' reports from all workers so far.
    ''' </summary>
    Private Sub Thrd_Progress(sender As Thread, intProgressValue As Integer)
        ' Seven workers report at once, so the count is raised atomically.
        Dim intAnzahl As Integer = Interlocked.Increment(intMyAnzFertig)
        RaiseEvent ReportProgressSchaltpläne(intAnzahl)
    End Sub
    ''' <summary>
    ''' Starts seven trdSchaltplan workers, one per product group name, each writing to its own
    ''' output folder under DONE and the chosen language. It then waits for all of them, merges
    ''' their finished PDFs into objMyLstSchaltplanAlle and raises Schaltpläne_Fertig.
    ''' </summary>
    Private Sub Thrd_Schaltplan()
        bMyStop = False
        intMyAnzFertig = 0
        lstThrSchaltpläne = New List(Of trdSchaltplan)
        ' Each worker gets its own clones of the bar and logo images and its own brush and pen.
        ' Cloning matters because a GDI+ image must not be used by several threads at once, and
        ' all seven run in parallel.
        lstThrSchaltpläne.Add(New trdSchaltplan)
        lstThrSchaltpläne.Last.strOrdnerArbeiten = strMySchaltplanFolder
        lstThrSchaltpläne.Last.strOrdnerAusgabe = strMySchaltplanFolder & "\DONE\" & strMySpracheSchaltplan & "\ADIABAT"
        lstThrSchaltpläne.Last.trd.Name = "ADIABAT"
        lstThrSchaltpläne.Last.imgBalken = lstMyBalken(0).Clone
        lstThrSchaltpläne.Last.imgLogo = lstMyLogos(0).Clone
        lstThrSchaltpläne.Last.objBrushText = New XSolidBrush(XColors.Black)
        lstThrSchaltpläne.Last.objXPen = New XPen(XColor.FromArgb(objMyFarben.HyGrün.R, objMyFarben.HyGrün.G, objMyFarben.HyGrün.B), 1)
        ' The handler is attached before _Start, so reports raised right after the worker starts
        ' are not lost.
        AddHandler lstThrSchaltpläne.Last.e_ReportProgressGesamt, AddressOf Thrd_Progress
        ' The ADIABAT worker is the only one given two codes; the others pass "none" in the second
        ' slot. All seven read the same lstMySchaltpläne list.
        lstThrSchaltpläne.Last._Start({"LPS", "HPS", strMySpracheSchaltplan, "none"}, lstMySchaltpläne)

        lstThrSchaltpläne.Add(New trdSchaltplan)
        lstThrSchaltpläne.Last.strOrdnerArbeiten = strMySchaltplanFolder
        lstThrSchaltpläne.Last.strOrdnerAusgabe = strMySchaltplanFolder & "\DONE\" & strMySpracheSchaltplan & "\FLH"
        lstThrSchaltpläne.Last.trd.Name = "FLH"
        lstThrSchaltpläne.Last.imgBalken = lstMyBalken(0).Clone
        lstThrSchaltpläne.Last.imgLogo = lstMyLogos(0).Clone
        lstThrSchaltpläne.Last.objBrushText = New XSolidBrush(XColors.Black)
        lstThrSchaltpläne.Last.objXPen = New XPen(XColor.FromArgb(objMyFarben.HyGrün.R, objMyFarben.HyGrün.G, objMyFarben.HyGrün.B), 1)
        AddHandler lstThrSchaltpläne.Last.e_ReportProgressGesamt, AddressOf Thrd_Progress
        lstThrSchaltpläne.Last._Start({"FLH", "none", strMySpracheSchaltplan, "none"}, lstMySchaltpläne)

        lstThrSchaltpläne.Add(New trdSchaltplan)
        lstThrSchaltpläne.Last.strOrdnerArbeiten = strMySchaltplanFolder
        lstThrSchaltpläne.Last.strOrdnerAusgabe = strMySchaltplanFolder & "\DONE\" & strMySpracheSchaltplan & "\FLP"
        lstThrSchaltpläne.Last.trd.Name = "FLP"
        lstThrSchaltpläne.Last.imgBalken = lstMyBalken(0).Clone
        lstThrSchaltpläne.Last.imgLogo = lstMyLogos(0).Clone
        lstThrSchaltpläne.Last.objBrushText = New XSolidBrush(XColors.Black)
        lstThrSchaltpläne.Last.objXPen = New XPen(XColor.FromArgb(objMyFarben.HyGrün.R, objMyFarben.HyGrün.G, objMyFarben.HyGrün.B), 1)
        AddHandler lstThrSchaltpläne.Last.e_ReportProgressGesamt, AddressOf Thrd_Progress
        lstThrSchaltpläne.Last._Start({"FLP", "none", strMySpracheSchaltplan, "none"}, lstMySchaltpläne)

        lstThrSchaltpläne.Add(New trdSchaltplan)
        lstThrSchaltpläne.Last.strOrdnerArbeiten = strMySchaltplanFolder
        lstThrSchaltpläne.Last.strOrdnerAusgabe = strMySchaltplanFolder & "\DONE\" & strMySpracheSchaltplan & "\SLH"
        lstThrSchaltpläne.Last.trd.Name = "SLH"
        lstThrSchaltpläne.Last.imgBalken = lstMyBalken(0).Clone
        lstThrSchaltpläne.Last.imgLogo = lstMyLogos(0).Clone
        lstThrSchaltpläne.Last.objBrushText = New XSolidBrush(XColors.Black)
        lstThrSchaltpläne.Last.objXPen = New XPen(XColor.FromArgb(objMyFarben.HyGrün.R, objMyFarben.HyGrün.G, objMyFarben.HyGrün.B), 1)
        AddHandler lstThrSchaltpläne.Last.e_ReportProgressGesamt, AddressOf Thrd_Progress
        lstThrSchaltpläne.Last._Start({"SLH", "none", strMySpracheSchaltplan, "none"}, lstMySchaltpläne)

        lstThrSchaltpläne.Add(New trdSchaltplan)
        lstThrSchaltpläne.Last.strOrdnerArbeiten = strMySchaltplanFolder
        lstThrSchaltpläne.Last.strOrdnerAusgabe = strMySchaltplanFolder & "\DONE\" & strMySpracheSchaltplan & "\SLE"
        lstThrSchaltpläne.Last.trd.Name = "SLE"
        lstThrSchaltpläne.Last.imgBalken = lstMyBalken(0).Clone
        lstThrSchaltpläne.Last.imgLogo = lstMyLogos(0).Clone
        lstThrSchaltpläne.Last.objBrushText = New XSolidBrush(XColors.Black)
        lstThrSchaltpläne.Last.objXPen = New XPen(XColor.FromArgb(objMyFarben.HyGrün.R, objMyFarben.HyGrün.G, objMyFarben.HyGrün.B), 1)
        AddHandler lstThrSchaltpläne.Last.e_ReportProgressGesamt, AddressOf Thrd_Progress
        lstThrSchaltpläne.Last._Start({"SLE", "none", strMySpracheSchaltplan, "none"}, lstMySchaltpläne)

        lstThrSchaltpläne.Add(New trdSchaltplan)
        lstThrSchaltpläne.Last.strOrdnerArbeiten = strMySchaltplanFolder
        lstThrSchaltpläne.Last.strOrdnerAusgabe = strMySchaltplanFolder & "\DONE\" & strMySpracheSchaltplan & "\MSE"
        lstThrSchaltpläne.Last.trd.Name = "MSE"
        lstThrSchaltpläne.Last.imgBalken = lstMyBalken(0).Clone
        lstThrSchaltpläne.Last.imgLogo = lstMyLogos(0).Clone
        lstThrSchaltpläne.Last.objBrushText = New XSolidBrush(XColors.Black)
        lstThrSchaltpläne.Last.objXPen = New XPen(XColor.FromArgb(objMyFarben.HyGrün.R, objMyFarben.HyGrün.G, objMyFarben.HyGrün.B), 1)
        AddHandler lstThrSchaltpläne.Last.e_ReportProgressGesamt, AddressOf Thrd_Progress
        lstThrSchaltpläne.Last._Start({"MSE", "none", strMySpracheSchaltplan, "none"}, lstMySchaltpläne)

        lstThrSchaltpläne.Add(New trdSchaltplan)
        lstThrSchaltpläne.Last.strOrdnerArbeiten = strMySchaltplanFolder
        lstThrSchaltpläne.Last.strOrdnerAusgabe = strMySchaltplanFolder & "\DONE\" & strMySpracheSchaltplan & "\FLE"
        lstThrSchaltpläne.Last.trd.Name = "FLE"
        lstThrSchaltpläne.Last.imgBalken = lstMyBalken(0).Clone
        lstThrSchaltpläne.Last.imgLogo = lstMyLogos(0).Clone
        lstThrSchaltpläne.Last.objBrushText = New XSolidBrush(XColors.Black)
        lstThrSchaltpläne.Last.objXPen = New XPen(XColor.FromArgb(objMyFarben.HyGrün.R, objMyFarben.HyGrün.G, objMyFarben.HyGrün.B), 1)
        AddHandler lstThrSchaltpläne.Last.e_ReportProgressGesamt, AddressOf Thrd_Progress
        lstThrSchaltpläne.Last._Start({"FLE", "none", strMySpracheSchaltplan, "none"}, lstMySchaltpläne)

        ' Joining every worker before the merge means objMyLstSchaltplanAlle is written from this
        ' thread only, and Schaltpläne_Fertig fires only after all seven have ended.
        For Each objThrd In lstThrSchaltpläne
            objThrd.trd.Join()
        Next
        ' Results are appended in worker order, and within each worker in the order of its
        ' lstFertig list.
        For Each objThrd In lstThrSchaltpläne
            For Each objPDF In objThrd.lstFertig
                objMyLstSchaltplanAlle.Add(objPDF)
            Next
        Next
        RaiseEvent Schaltpläne_Fertig()
    End Sub
    ''' <summary>
    ''' Builds the PDF datasheets. It opens one hidden Excel instance, collects the datasheet sheets
    ''' of every matching workbook, appends the folder path and footer rows to each, and then
    ''' renders them one at a time through Datenblatt_Erstellen.
    ''' </summary>
    Private Sub Thrd_Datenblatt()
        bMyStop = False

        ' An empty strMyPath means a full rebuild: every file whose path contains ".pdf" is
        ' deleted and the list is cleared. With a path, only that subfolder is processed, and
        ' other PDFs and list entries stay.
        If strMyPath = "" Then
            If Not Directory.Exists(strMyDocFolder) Then
                Directory.CreateDirectory(strMyDocFolder)
            Else
                For Each strFile In Directory.GetFiles(strMyDocFolder)
                    If InStr(strFile, ".pdf") > 0 Then
                        Try
                            System.IO.File.Delete(strFile)
                        Catch
                            ' A file that cannot be deleted is reported and skipped; the run
                            ' continues.
                            MsgBox("Kann folgende Datei nicht löschen: " & strFile, MsgBoxStyle.Critical)
                        End Try
                    End If
                Next
            End If
            objMyLstDatenblatt.Clear()
        End If

        RaiseEvent ReportProgressDatei(0, 100, "Öffne Excel")
        Dim xlApp As Excel.Application = Nothing
        Dim xlWorkBooks As Excel.Workbooks = Nothing
        Dim xlWorkBook As Excel.Workbook = Nothing
        Dim xlRange As Excel.Range
        Dim dirArbeiten As New DirectoryInfo(strMyApplicationPath & "\3_Ablage")
        Dim lstExcelSheets As New List(Of Excel.Worksheet)
        ' One Excel instance serves the whole run. Turning DisplayAlerts off keeps Excel dialogs
        ' from blocking this background thread.
        xlApp = New Excel.Application
        xlApp.DisplayAlerts = False
        xlWorkBooks = xlApp.Workbooks
        xlApp.Visible = False
        RaiseEvent ReportProgressDatei(0, 100, "Lade Dateien")
        For Each dirUnterordner In dirArbeiten.GetDirectories
            ' The subfolder is chosen by exact string equality with its full path, so a path that
            ' differs only in a trailing backslash or in letter case selects nothing.
            If strMyPath = dirUnterordner.FullName Or strMyPath = "" Then
                For Each objFile In dirUnterordner.GetFiles
                    ' A workbook counts only if its name contains "Datenblätter", its extension is
                    ' exactly ".xlsx" in lower case, and it has no "$", which leaves out Excel's
                    ' "~$" lock files.
                    If InStr(objFile.Name, "Datenblätter") > 0 And objFile.Extension = ".xlsx" And InStr(objFile.Name, "$") = 0 Then
                        xlWorkBook = xlWorkBooks.Open(objFile.FullName)
                        Dim xlRangeSheet2 As Excel.Range = Nothing
                        ' Row 2 of the second sheet holds the footer text for each language in
                        ' columns 2 to 9. Sheets 1 and 2 are not rendered.
                        xlRangeSheet2 = xlWorkBook.Sheets(2).UsedRange
                        Dim intAnzSheet = xlWorkBook.Sheets.Count
                        For inti = 3 To intAnzSheet
                            lstExcelSheets.Add(xlWorkBook.Sheets(inti))
                            xlRange = lstExcelSheets.Last.UsedRange
                            ' Two rows are written below each sheet's used range: the folder path
                            ' in column 1, then the footers. Datenblatt_Erstellen reads them back
                            ' as the last two rows of the array. For example, a used range of 40
                            ' rows gives the path in row 41 and the footers in row 42, because
                            ' xlRange was taken before the writes.
                            lstExcelSheets.Last.Cells(xlRange.Rows.Count + 1, 1) = dirUnterordner.FullName
                            For intiSprache As Integer = 2 To 9
                                lstExcelSheets.Last.Cells(xlRange.Rows.Count + 2, intiSprache).value = xlRangeSheet2.Cells(2, intiSprache).value
                            Next
                        Next
                        Marshal.ReleaseComObject(xlRangeSheet2)
                    End If
                Next
            End If
        Next

        ' All workbooks stay open until every sheet has been processed, because the sheet
        ' objects in lstExcelSheets belong to them.
        For Each xlWorkSheet In lstExcelSheets
            ' Overall progress is the 1-based position of the sheet in the list against the total
            ' number of sheets.
            RaiseEvent ReportProgressGesamt(lstExcelSheets.IndexOf(xlWorkSheet) + 1, lstExcelSheets.Count)
            Datenblatt_Erstellen(xlWorkSheet)
            Marshal.ReleaseComObject(xlWorkSheet)
            ' The stop flag is checked only after a sheet is done, so the sheet in progress always
            ' finishes and its PDFs are saved.
            If bMyStop Then Exit For
        Next
        lstExcelSheets = Nothing
        ' Without a workbook in the folders there is none to close.
        If Not IsNothing(xlWorkBook) Then xlWorkBook.Close()
        xlApp.UserControl = True
        xlApp.Quit()

        ' The COM references are released after Quit so the Excel process can end.
        If Not IsNothing(xlWorkBook) Then Marshal.ReleaseComObject(xlWorkBook)
        Marshal.ReleaseComObject(xlWorkBooks)
        Marshal.ReleaseComObject(xlApp)
        ' Passes True only when the run was not stopped.
        RaiseEvent Datenblätter_Fertig(Not bMyStop)
    End Sub
    ''' <summary>
    ''' Collects use-case texts from the datasheet sheets of every matching workbook and writes them
    ''' to a new workbook saved on the desktop. Unlike the datasheet routine, it deletes no PDFs.
    ''' </summary>
    Private Sub Thrd_Anwendungsfall()
        Dim xlApp As Excel.Application = Nothing
        Dim xlWorkBooks As Excel.Workbooks = Nothing
        Dim xlWorkBook As Excel.Workbook = Nothing
        Dim xlWorkSheet As Excel.Worksheet = Nothing
        Dim xlSheets As Excel.Sheets = Nothing
        Dim xlRange As Excel.Range = Nothing
        ' The use cases rebuild no datasheet, so the PDFs in the document folder stay.
        If strMyPath = "" Then
            If Not Directory.Exists(strMyDocFolder) Then
                Directory.CreateDirectory(strMyDocFolder)
            End If
        End If

        ' Clearing first makes the output hold only the entries of this run.
        objMyAnwendungsfälle.Clear()
        Dim dirArbeiten As New DirectoryInfo(strMyApplicationPath & "\3_Ablage")
        For Each dirUnterordner In dirArbeiten.GetDirectories
            If strMyPath = dirUnterordner.FullName Or strMyPath = "" Then
                strMyFolderPath = dirUnterordner.FullName
                For Each objFile In dirUnterordner.GetFiles
                    If InStr(objFile.Name, "Datenblätter") > 0 And objFile.Extension = ".xlsx" And InStr(objFile.Name, "$") = 0 Then
                        ' Each workbook gets its own visible Excel instance, which is closed and
                        ' released once its sheets have been read.
                        xlApp = New Excel.Application
                        xlApp.DisplayAlerts = False
                        xlWorkBooks = xlApp.Workbooks
                        xlWorkBook = xlWorkBooks.Open(objFile.FullName)
                        xlApp.Visible = True
                        xlSheets = xlWorkBook.Sheets
                        xlWorkSheet = xlSheets(2)
                        xlRange = xlWorkSheet.UsedRange
                        Dim intMyStartZeile = 1
                        ' Searches column 1 of the second sheet for "##Warnungen##" and gives up
                        ' after row 50.
                        Do
                            If xlRange(intMyStartZeile, 1).value = "##Warnungen##" Then Exit Do
                            intMyStartZeile += 1
                            If intMyStartZeile > 50 Then Exit Do
                        Loop
                        Dim intAnzSheet = xlSheets.Count
                        For inti = 3 To intAnzSheet
                            xlWorkSheet = xlSheets(inti)
                            ' Every sheet from the third on is handed to Hinzu with the value 2,
                            ' the same number as cDeutsch.
                            objMyAnwendungsfälle.Hinzu(xlWorkSheet, 2)
                            ' FinalReleaseComObject drops the sheet's reference before the next
                            ' sheet is fetched.
                            Marshal.FinalReleaseComObject(xlWorkSheet)
                            xlWorkSheet = Nothing
                        Next
                        xlWorkBook.Close()
                        xlApp.UserControl = True
                        xlApp.Quit()

                        Marshal.ReleaseComObject(xlSheets)
                        Marshal.ReleaseComObject(xlWorkBook)
                        Marshal.ReleaseComObject(xlRange)
                        Marshal.ReleaseComObject(xlWorkBooks)
                        Marshal.ReleaseComObject(xlApp)
                    End If
                Next
            End If
        Next

        ' An output workbook is created only when at least one use case was collected.
        If objMyAnwendungsfälle.Count > 0 Then
            xlApp = New Excel.Application
            xlWorkBook = xlApp.Workbooks.Add
            xlApp.Visible = True
            ' Trailing sheets are deleted until one remains. The added sheet is inserted before
            ' the active one, so it becomes Sheets(1), the one that is filled.
            While xlWorkBook.Sheets.Count <> 1
                xlWorkSheet = xlWorkBook.Sheets(xlWorkBook.Sheets.Count)
                xlWorkSheet.Delete()
            End While
            xlWorkBook.Sheets.Add()
            xlWorkSheet = xlWorkBook.Sheets(1)

            ' Row 1 holds the headers and the entries follow from row 2. The fourth column gets
            ' only its header; its cells stay empty.
            Dim intMyX = 1
            xlWorkSheet.Cells(intMyX, 1).value = "Name"
            xlWorkSheet.Cells(intMyX, 2).value = "Anwendungsfall"
            xlWorkSheet.Cells(intMyX, 3).value = "Funktionsbeschreibung"
            xlWorkSheet.Cells(intMyX, 4).value = "Anwendungsfall Neu"
            intMyX += 1
            For Each objA In objMyAnwendungsfälle
                xlWorkSheet.Cells(intMyX, 1).value = objA.strMyName
                xlWorkSheet.Cells(intMyX, 2).value = objA.strMyUseCase
                xlWorkSheet.Cells(intMyX, 3).value = objA.strMyFunktionsbeschreibung
                intMyX += 1
            Next

            ' Widths are in Excel character units: 34 for the name column and 60 for the three
            ' text columns.
            xlRange = xlWorkSheet.Range(xlWorkSheet.Cells(1, 1), xlWorkSheet.Cells(1, 1))
            xlRange.Cells.ColumnWidth = 34
            xlRange = xlWorkSheet.Range(xlWorkSheet.Cells(1, 2), xlWorkSheet.Cells(1, 2))
            xlRange.Cells.ColumnWidth = 60
            xlRange = xlWorkSheet.Range(xlWorkSheet.Cells(1, 3), xlWorkSheet.Cells(1, 3))
            xlRange.Cells.ColumnWidth = 60
            xlRange = xlWorkSheet.Range(xlWorkSheet.Cells(1, 4), xlWorkSheet.Cells(1, 4))
            xlRange.Cells.ColumnWidth = 60

            ' Font, alignment and wrapping apply to the whole used range, header included; only
            ' the header row is then made bold.
            xlRange = xlWorkSheet.UsedRange
            xlRange.Font.Name = "Arial"
            xlRange.Font.Size = 11
            xlRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            xlRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            xlRange.WrapText = True
            xlRange.ShrinkToFit = True
            xlRange = xlWorkSheet.Range(xlWorkSheet.Cells(1, 1), xlWorkSheet.Cells(1, 4))
            xlRange.Font.Bold = True
            Try
                ' Saves as UseCase.xlsx on the current user's desktop and shows a message if
                ' saving fails. The workbook is neither closed nor is Excel quit, so it stays open
                ' on screen.
                xlWorkBook.SaveAs(Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\UseCase.xlsx")
            Catch
                MsgBox("Zugriff verweigert!")
            End Try

            ' Excel freigeben
            Marshal.ReleaseComObject(xlRange)
            Marshal.ReleaseComObject(xlSheets)
            Marshal.ReleaseComObject(xlWorkBook)
            Marshal.ReleaseComObject(xlWorkBooks)
            Marshal.ReleaseComObject(xlApp)
        End If
    End Sub
    ''' <summary>
    ''' Within this class only Thrd_Datenblatt reads the flag, and only between sheets.
    ''' </summary>
    Public Sub Erstellen_Stop()
        bMyStop = True
    End Sub
    ''' <summary>
    ''' Returns at once after starting one background routine. An empty strPath means all subfolders
    ''' of 3_Ablage. The schematic list is used only by the circuit-diagram run, while the language
    ''' code is stored for every run.
    ''' </summary>
    Public Sub Erstellen_Start(ByVal enWas As PDF_Datenblatt.Was, ByVal strPath As String, Optional lstSchaltpläne As List(Of Schaltplan) = Nothing, Optional strSprache As String = "DE")
        strMySpracheSchaltplan = strSprache
        If enWas = Was.Schaltplan Then
            ' Both translators are initialised on the calling thread before the worker starts.
            modÜbersetzer1.Init()
            modÜbersetzer2.Init()
            objMyLstSchaltplanAlle.Clear()
            strMyPath = strPath
            lstMySchaltpläne = lstSchaltpläne
            trd = New Thread(AddressOf Thrd_Schaltplan)
            ' As a background thread, a running export does not keep the process alive when the
            ' application exits.
            trd.IsBackground = True
            trd.Start()
        End If
        If enWas = Was.Datenblatt Then
            strMyPath = strPath
            trd = New Thread(AddressOf Thrd_Datenblatt)
            trd.IsBackground = True
            trd.Start()
        End If
        If enWas = Was.Anwendungsfall Then
            strMyPath = strPath
            trd = New Thread(AddressOf Thrd_Anwendungsfall)
            trd.IsBackground = True
            trd.Start()
        End If
    End Sub
    ''' <summary>
    ''' Renders one sheet into up to eight PDFs, one per language column. Column 1 of each row holds
    ''' a marker in its first line and parameters in later lines, and columns 2 to 9 hold the
    ''' language texts. Each marker draws the same element into every language's container, and the
    ''' documents are saved at the end.
    ''' </summary>
    Private Sub Datenblatt_Erstellen(ByVal xlWorkSheet As Excel.Worksheet)
        Dim xlRange As Excel.Range
        xlRange = xlWorkSheet.UsedRange
        ' The Value of a multi-cell range is a 1-based two-dimensional array, with empty cells as
        ' Nothing. Thanks to the two appended rows the range always has more than one cell.
        Dim inArray(,) As Object = xlRange.Value
        lstMyDokumente.Clear()
        ' The second-to-last row holds the folder path that Thrd_Datenblatt appended; it is used
        ' for picture lookup.
        Dim strMySaveAS As String = inArray(UBound(inArray) - 1, 1)

        ' Containers are created in column order 2 to 9, so the German one is first. Each takes
        ' its footer from the last row of the array.
        For inti = 2 To 9
            lstMyDokumente.Add(New DokContainer)
            lstMyDokumente.Last.intSprache = inti
            lstMyDokumente.Last.strFusstext = inArray(UBound(inArray), inti)
        Next
        Dim intEndeZeile As Integer = 1
        ' Finds the first row whose column-1 cell starts with ##ENDE##; that row number is only
        ' used as the progress value.
        For inti = 1 To UBound(inArray)
            If Not IsNothing(inArray(inti, 1)) Then
                If inArray(inti, 1).Split(vbLf)(0) = "##ENDE##" Then
                    intEndeZeile = inti
                    Exit For
                End If
            End If
        Next
        Dim intZeile As Integer = 1
        ' Kleiner gets the sheet's own picture folder, the same folder Erstelle_Bild_laden
        ' searches for pictures that are not global.
        With New Bildbearbeitung
            .Kleiner(strMySaveAS & "\" & xlWorkSheet.Name)
        End With
        Dim intAnzZeilen As Integer = UBound(inArray)
        Debug.WriteLine(xlWorkSheet.Name & ": " & Date.Now.ToString("dd.MM.yyyy HH:mm:ss.fff"))
        ' A sheet shorter than 300 rows must contain an ##ENDE## row, because the loop's only
        ' other exit is after row 300. Rows with an empty first column are skipped.
        Do
            Dim strInhalt As String = inArray(intZeile, 1)
            If IsNothing(strInhalt) Then
                GoTo nächsteZeile
            End If
            Dim sAr() As String = strInhalt.Split(vbLf)
            Debug.WriteLine(sAr(0) & ": " & Date.Now.ToString("dd.MM.yyyy HH:mm:ss.fff"))
            Select Case sAr(0)
                ' ##Style## must come before any drawing marker. It sets the colours, logo and
                ' bar, creates the first A4 page and its XGraphics, and draws the header that the
                ' later markers continue below. A column-2 value other than SPA or HVAC keeps the
                ' style the document already had.
                Case "##Style##"
                    For Each objDokContainer In lstMyDokumente
                        If inArray(intZeile, 2) = "SPA" Then objDokContainer.objDatenblatt.enStyle = PDF_Dokument.Style.SPA
                        If inArray(intZeile, 2) = "HVAC" Then objDokContainer.objDatenblatt.enStyle = PDF_Dokument.Style.HVAC
                        objDokContainer.imgBalken = lstMyBalken(objDokContainer.objDatenblatt.enStyle)
                        objDokContainer.imgLogo = lstMyLogos(objDokContainer.objDatenblatt.enStyle)
                        objDokContainer.objXBrushText = New XSolidBrush(XColors.Black)
                        objDokContainer.objXPen = lstMyPenLinie(objDokContainer.objDatenblatt.enStyle)
                    Next
                    For Each objDokContainer In lstMyDokumente
                        objDokContainer.objPDFSharp.AddPage(New PdfPage)
                        objDokContainer.objPDFSharp.Pages(0).Size = PageSize.A4
                        ' The usable text width is the page width minus both indents; every
                        ' full-width element uses it.
                        objDokContainer.intSeitenBreite = CInt(objDokContainer.objPDFSharp.Pages(0).Width) - cEinzugLinks - cEinzugRechts
                        objDokContainer.gfxSeite = XGraphics.FromPdfPage(objDokContainer.objPDFSharp.Pages(0))
                        objDokContainer.yPos = modGlobalLib.PDF_Head(objDokContainer)
                    Next
                ' A missing group is stored as "Fehlt".
                Case "##Gruppe##"
                    For Each objDokContainer In lstMyDokumente
                        objDokContainer.objDatenblatt.strGruppe = inArray(intZeile, 2)
                        If IsNothing(objDokContainer.objDatenblatt.strGruppe) Then
                            objDokContainer.objDatenblatt.strGruppe = "Fehlt"
                        End If
                    Next
                Case "##Kategorie##"
                    For Each objDokContainer In lstMyDokumente
                        objDokContainer.objDatenblatt.strKategorie = inArray(intZeile, 2)
                    Next
                ' The approvals are read per language. An empty approval in any one language puts
                ' the draft watermark on that language's PDF only.
                Case "##Freigabe_Technik##"
                    For Each objDokContainer In lstMyDokumente
                        objDokContainer.objDatenblatt.strFreigabeTechnik = inArray(intZeile, objDokContainer.intSprache)
                    Next
                Case "##Freigabe_Vertrieb##"
                    For Each objDokContainer In lstMyDokumente
                        objDokContainer.objDatenblatt.strFreigabeVertrieb = inArray(intZeile, objDokContainer.intSprache)
                    Next
                ' A language whose file name is empty gets no pictures and is never saved.
                Case "##Dateiname##"
                    For Each objDokContainer In lstMyDokumente
                        objDokContainer.objDatenblatt.strName = inArray(intZeile, objDokContainer.intSprache)
                    Next
                Case "##Kürzel##"
                    For Each objDokContainer In lstMyDokumente
                        objDokContainer.objDatenblatt.strKürzel = inArray(intZeile, 2)
                    Next
                Case "##Artikelnummern##"
                    For Each objDokContainer In lstMyDokumente
                        objDokContainer.objDatenblatt.strArtikelnummern = inArray(intZeile, 2)
                    Next
                Case "##Head##"
                    For Each objDokContainer In lstMyDokumente
                        With objDokContainer
                            .yPos = modGlobalLib.Überschrift(inArray(intZeile, .intSprache), objDokContainer)
                        End With
                    Next
                Case "##Kapitel##"
                    For Each objDokContainer In lstMyDokumente
                        With objDokContainer
                            .yPos = Erstelle_Kapitel(intZeile, inArray, objDokContainer)
                        End With
                    Next
                Case "##Text_Überschrift##"
                    For Each objDokContainer In lstMyDokumente
                        With objDokContainer
                            .yPos = Erstelle_Text_Überschrift(inArray(intZeile, .intSprache), objDokContainer)
                        End With
                    Next
                ' When the text would pass the bottom limit, Erstelle_Texte returns 999. The
                ' container then starts a new page, draws the header and writes the same text once
                ' more there.
                Case "##Text##"
                    For Each objDokContainer In lstMyDokumente
                        With objDokContainer
                            .yPos = Erstelle_Texte(intZeile, inArray, objDokContainer)
                            If .yPos > 900 Then
                                .gfxSeite.Dispose()
                                .objPDFSharp.AddPage(New PdfPage)
                                .gfxSeite = XGraphics.FromPdfPage(.objPDFSharp.Pages(.objPDFSharp.PageCount - 1))
                                .yPos = modGlobalLib.PDF_Head(objDokContainer)
                                .yPos = Erstelle_Texte(intZeile, inArray, objDokContainer)
                            End If
                        End With
                    Next
                ' Both pictures are loaded once per row and shared by all containers. The English
                ' one is optional and is taken from the seventh line of the column-1 cell.
                Case "##Bild##"
                    Dim objImage As XImage = Erstelle_Bild_laden(intZeile, inArray, xlWorkSheet, strMySaveAS, 2)
                    Dim objImageEng As XImage = Erstelle_Bild_laden(intZeile, inArray, xlWorkSheet, strMySaveAS, 3)
                    Dim objImageDeu As XImage = objImage

                    For Each objDokContainer In lstMyDokumente
                        With objDokContainer
                            If .objDatenblatt.strName = "" Then Continue For
                            ' Once objImage has switched to the English picture it stays switched
                            ' for the later containers. With the containers in column order, only
                            ' the German PDF gets the German picture.
                            If Not IsNothing(objImageEng) And Not .intSprache = 2 Then objImage = objImageEng
                            ' A picture that was not found has been reported and is left out.
                            If IsNothing(objImage) Then Continue For
                            .yPos = Erstelle_Bild(intZeile, inArray, .gfxSeite, .yPos, xlWorkSheet, strMySaveAS, .intSprache, objImage)
                            If .yPos > 900 Then
                                .gfxSeite.Dispose()
                                .objPDFSharp.AddPage(New PdfPage)
                                .gfxSeite = XGraphics.FromPdfPage(.objPDFSharp.Pages(.objPDFSharp.PageCount - 1))
                                .yPos = modGlobalLib.PDF_Head(objDokContainer)
                                .yPos = Erstelle_Bild(intZeile, inArray, .gfxSeite, .yPos, xlWorkSheet, strMySaveAS, .intSprache, objImage)
                            End If
                        End With
                    Next
                    ' The pictures are disposed only after every container has drawn them.
                    If Not IsNothing(objImageDeu) Then objImageDeu.Dispose()
                    If Not IsNothing(objImageEng) Then objImageEng.Dispose()
                    GoTo nächsteZeile
                Case "##Tabelle##"
                    For Each objDokContainer In lstMyDokumente
                        With objDokContainer
                            .yPos = Erstelle_Tabelle(intZeile, inArray, .gfxSeite, .yPos, .intSprache)
                        End With
                    Next
                ' Forces a page break in every language, followed by a fresh header.
                Case "##Seite##"
                    For Each objDokContainer In lstMyDokumente
                        With objDokContainer
                            .gfxSeite.Dispose()
                            .objPDFSharp.AddPage(New PdfPage)
                            .gfxSeite = XGraphics.FromPdfPage(.objPDFSharp.Pages(.objPDFSharp.PageCount - 1))
                            .yPos = modGlobalLib.PDF_Head(objDokContainer)
                        End With
                    Next
                Case "##ENDE##"
                    Exit Do
            End Select
nächsteZeile:
            intZeile += 1
            RaiseEvent ReportProgressDatei(intEndeZeile, UBound(inArray), xlWorkSheet.Name)
            If intZeile > 300 Then Exit Do
        Loop
        Debug.WriteLine("Fertig: " & Date.Now.ToString("dd.MM.yyyy HH:mm:ss.fff"))
        RaiseEvent ReportProgressDatei(intAnzZeilen, intAnzZeilen, xlWorkSheet.Name)
        ' The drawing graphics are released first because Anhängen_Datenblatt opens its own
        ' XGraphics on every page.
        For Each objDokContainer In lstMyDokumente
            With objDokContainer
                .gfxSeite.Dispose()
            End With
        Next
        For Each objDokContainer In lstMyDokumente
            With objDokContainer
                ' Maps the column to a language code and enumeration. Column 2 keeps "DE" and
                ' whatever enSprache the document already has.
                Dim strSprache As String = "DE"
                If .intSprache = 3 Then
                    strSprache = "EN"
                    .objDatenblatt.enSprache = PDF_Dokument.Sprache.Englisch
                End If
                If .intSprache = 4 Then
                    strSprache = "FR"
                    .objDatenblatt.enSprache = PDF_Dokument.Sprache.Französisch
                End If
                If .intSprache = 5 Then
                    strSprache = "ES"
                    .objDatenblatt.enSprache = PDF_Dokument.Sprache.Spanisch
                End If
                If .intSprache = 6 Then
                    strSprache = "JP"
                    .objDatenblatt.enSprache = PDF_Dokument.Sprache.Japanisch
                End If
                If .intSprache = 7 Then
                    strSprache = "IT"
                    .objDatenblatt.enSprache = PDF_Dokument.Sprache.Italienisch
                End If
                If .intSprache = 8 Then
                    strSprache = "RU"
                    .objDatenblatt.enSprache = PDF_Dokument.Sprache.Russisch
                End If
                If .intSprache = 9 Then
                    strSprache = "SV"
                    .objDatenblatt.enSprache = PDF_Dokument.Sprache.Schwedisch
                End If
                ' The name passed on becomes the PDF title and the footer text, for example the
                ' yyMMdd date followed by "_EN_Pumpe.pdf". The file on disk is named by
                ' MakeFileName instead.
                Dim strName As String = Date.Now.ToString("yyMMdd")
                If Not .objDatenblatt.strName = "" Then Anhängen_Datenblatt(strName & "_" & strSprache & "_" & .objDatenblatt.strName & ".pdf", xlWorkSheet, objDokContainer)
            End With
        Next
        inArray = Nothing
    End Sub
    ''' <summary>
    ''' Writes a single-line chapter heading in the left-indented full-width box and returns the new
    ''' y. It advances by 1.5 times the measured text height, so a height of 20 gives a y 30 points
    ''' further down. A missing translation is written as asterisks so the gap stays visible.
    ''' </summary>
    Private Function Erstelle_Kapitel(ByVal Zeile As Integer, ByVal inArray As Object(,),
                                ByVal objDokContainer As DokContainer) As Double
        Dim yPosOld As Double = objDokContainer.yPos
        Dim strText As String = inArray(Zeile, objDokContainer.intSprache)
        If IsNothing(strText) Then strText = "*********"
        sctTextFormat.objFont = fntMyKapitel
        sctTextFormat.rectPosition.X = cEinzugLinks
        sctTextFormat.rectPosition.Y = objDokContainer.yPos
        sctTextFormat.rectPosition.Width = objDokContainer.intSeitenBreite
        sctTextFormat.rectPosition.Height = objDokContainer.gfxSeite.MeasureString(strText, fntMyKapitel).Height
        sctTextFormat.Alignment = XParagraphAlignment.Left
        sctTextFormat.brushText = brushMyText
        sctTextFormat.bZeilenumbruch = False
        sctTextFormat.Unterstreichen = XDashStyle.Custom
        modGlobalLib.PDF_SchreibeText(strText, sctTextFormat, objDokContainer.gfxSeite)
        yPosOld += sctTextFormat.rectPosition.Height
        yPosOld += (sctTextFormat.rectPosition.Height / 2)
        Return yPosOld
    End Function
    ''' <summary>
    ''' Works like Erstelle_Kapitel with the bold text font, but takes the text itself instead of a
    ''' row.
    ''' </summary>
    Private Function Erstelle_Text_Überschrift(ByVal strText As String, ByVal objDokContainer As DokContainer) As Double
        Dim yPosOld As Double = objDokContainer.yPos
        If IsNothing(strText) Then strText = "*********"
        sctTextFormat.objFont = fntMyTextFett
        sctTextFormat.rectPosition.X = cEinzugLinks
        sctTextFormat.rectPosition.Y = objDokContainer.yPos
        sctTextFormat.rectPosition.Width = objDokContainer.intSeitenBreite
        sctTextFormat.rectPosition.Height = objDokContainer.gfxSeite.MeasureString(strText, fntMyTextFett).Height
        sctTextFormat.Alignment = XParagraphAlignment.Left
        sctTextFormat.brushText = brushMyText
        sctTextFormat.bZeilenumbruch = False
        sctTextFormat.Unterstreichen = XDashStyle.Custom
        modGlobalLib.PDF_SchreibeText(strText, sctTextFormat, objDokContainer.gfxSeite)
        yPosOld += sctTextFormat.rectPosition.Height
        yPosOld += sctTextFormat.rectPosition.Height / 2
        Return yPosOld
    End Function
    ''' <summary>
    ''' Writes a wrapped paragraph from the container's language column. It returns 999 when the
    ''' measured box would pass the bottom limit, without drawing anything. Otherwise it moves the
    ''' container's yPos by the value PDF_SchreibeText returns plus the measured height, and returns
    ''' that y.
    ''' </summary>
    Private Function Erstelle_Texte(ByVal Zeile As Integer, ByVal inArray As Object(,),
                             ByVal objDokContainer As DokContainer) As Double
        Dim yPosOld As Double = objDokContainer.yPos
        Dim strText As String = ""
        Dim intMyEinzug As Integer = 0
        strText = inArray(Zeile, objDokContainer.intSprache)
        If IsNothing(strText) Then strText = "*********"
        sctTextFormat.objFont = fntMyText
        sctTextFormat.rectPosition.X = cEinzugLinks + intMyEinzug
        sctTextFormat.rectPosition.Y = objDokContainer.yPos
        sctTextFormat.rectPosition.Width = objDokContainer.intSeitenBreite - intMyEinzug
        sctTextFormat.rectPosition.Height = objDokContainer.gfxSeite.MeasureString(strText, fntMyText).Height
        sctTextFormat.Alignment = XParagraphAlignment.Left
        sctTextFormat.brushText = brushMyText
        sctTextFormat.bZeilenumbruch = True
        sctTextFormat.Unterstreichen = XDashStyle.Custom

        ' For example, a text at y 700 with a measured height of 15 is drawn only if 715 stays
        ' within mmTopnt(cMMYMax).
        If sctTextFormat.rectPosition.Y + sctTextFormat.rectPosition.Height > mmTopnt(cMMYMax) Then
            yPosOld = 999
        Else
            objDokContainer.yPos += modGlobalLib.PDF_SchreibeText(strText, sctTextFormat, objDokContainer.gfxSeite)
            objDokContainer.yPos += sctTextFormat.rectPosition.Height
            yPosOld = objDokContainer.yPos
        End If

        Return yPosOld
    End Function

    ''' <summary>
    ''' Loads the picture named in the fifth line of the column-1 cell, or, for English, the one in
    ''' the seventh line. It returns Nothing when there is no English line or no file is found, and
    ''' the caller handles both cases.
    ''' </summary>
    Private Function Erstelle_Bild_laden(ByVal Zeile As Integer, ByVal inArray As Object(,), ByVal xlWorkSheet As Excel.Worksheet, ByVal strPfad As String, ByVal intSprache As Integer) As XImage
        Debug.WriteLine("Erstelle_Bild_laden  start: " & Date.Now.ToString("dd.MM.yyyy HH:mm:ss.fff"))
        Erstelle_Bild_laden = Nothing
        Dim objXImage As XImage = Nothing
        Dim strText As String = inArray(Zeile, 1)
        Dim txt() As String = strText.Split(vbLf)
        ' A name with "|" is looked up by its second part in 2_GlobaleAblage; otherwise the first
        ' part is looked up in the sheet's own folder under the appended path.
        Dim txtImgName() As String = txt(4).Split("|"c)
        ' Only a cell with exactly seven lines has an English picture; otherwise Nothing is
        ' returned and the caller keeps the German one.
        If intSprache = cEnglisch Then
            If txt.Count = 7 Then
                txtImgName = txt(6).Split("|"c)
            Else
                objXImage = Nothing
                GoTo weiter
            End If
        End If

        Dim strOrdnerName As String = ""
        Dim strImageName As String = ""

        If txtImgName.Count > 1 Then
            strOrdnerName = strMyApplicationPath & "\2_GlobaleAblage\"
            strImageName = txtImgName(1)
        Else
            strOrdnerName = strPfad & "\" & xlWorkSheet.Name & "\"
            strImageName = txtImgName(0)
        End If
        Dim sImageSavePath As String = ""
        If Directory.Exists(strOrdnerName) Then
            Dim strFileList As String() = Directory.GetFiles(strOrdnerName)
            For Each strFile In strFileList
                ' This message is shown once per file in the folder whenever the picture name does
                ' not contain exactly one dot.
                If strImageName.Split("."c).Count <> 2 Then
                    MsgBox("Fehler:" & xlWorkSheet.Name & " Zeile:" & Zeile & "Dateiname:" & strOrdnerName)
                End If
                ' Only the part before the dot is compared, case-insensitive and anchored to the
                ' start of the file name. For example, "Pumpe.png" matches "PUMPE.jpg" but not
                ' "Altpumpe.png", and the file must have a PNG, BMP, JPG or PDF extension. The
                ' first match in GetFiles order wins.
                If InStr(UCase("\" & Path.GetFileName(strFile)), UCase("\" & strImageName.Split("."c)(0)) & ".") > 0 And (InStr(UCase(strFile), ".PNG") > 0 Or InStr(UCase(strFile), ".BMP") > 0 Or InStr(UCase(strFile), ".JPG") > 0 Or InStr(UCase(strFile), ".PDF") > 0) Then
                    sImageSavePath = strFile
                    Exit For
                End If
            Next
        Else
            MsgBox("Fehler:" & xlWorkSheet.Name & " Zeile:" & Zeile & "Kann folgenden Pfad nicht löschen: " & strOrdnerName)
        End If

        ' A missing picture is reported and Nothing is returned.
        If sImageSavePath = "" Then
            MsgBox("Fehler:" & xlWorkSheet.Name & " Zeile:" & Zeile & "Kann folgendes Bild nicht finden: " & vbCrLf & strOrdnerName & vbCrLf & strImageName)
            Exit Function
        End If
        ' The returned XImage is disposed by the caller after all languages have drawn it.
        objXImage = XImage.FromFile(sImageSavePath)
        Debug.WriteLine("Erstelle_Bild_laden  Ende: " & sImageSavePath & Date.Now.ToString("dd.MM.yyyy HH:mm:ss.fff"))
weiter:
        Debug.WriteLine("Erstelle_Bild_laden  Ende: " & Date.Now.ToString("dd.MM.yyyy HH:mm:ss.fff"))
        Erstelle_Bild_laden = objXImage
    End Function

    ''' <summary>
    ''' Draws a picture scaled to the width given in the cell, keeping its aspect ratio, and adds
    ''' the language's caption centred below it. It returns the new y, or 999 when picture and
    ''' caption would pass the bottom limit.
    ''' </summary>
    Private Function Erstelle_Bild(ByVal Zeile As Integer, ByVal inArray As Object(,), ByVal gfx As XGraphics,
                                 ByVal yPos As Double, ByVal xlWorkSheet As Excel.Worksheet, ByVal strPfad As String, ByVal intSprache As Integer, ByVal objXImage As XImage) As Double
        Debug.WriteLine("Erstelle_Bild  start: " & Date.Now.ToString("dd.MM.yyyy HH:mm:ss.fff"))
        Dim yPosOld As Double = yPos
        Dim strText As String = inArray(Zeile, 1)
        Dim txt() As String = strText.Split(vbLf)
        ' The lines of the column-1 cell are: the marker, X in millimetres, width in millimetres,
        ' anchor, picture name, and line mode.
        Dim intMyX As Integer = txt(1)
        Dim intMyBreite As Integer = txt(2)
        Dim strMyAnker As String = txt(3)
        Dim strMyImageBreak As String = txt(5)
        ' The aspect ratio comes from the pixel size. For example, 800 × 600 px gives 0.75, so
        ' a width of mmTopnt(80) yields a height of 0.75 × mmTopnt(80).
        Dim fImageFactor As Double = objXImage.PixelHeight / objXImage.PixelWidth
        Dim strMyText As String = inArray(Zeile, intSprache)

        Dim bTextMitRahmen = True
        ' With "keine Zeile" the y is not moved, so the next element starts at the picture's top
        ' and can sit beside it or over it.
        If strMyImageBreak = "keine Zeile" Then
            bTextMitRahmen = False
        End If

        sctTextFormat.rectPosition.Width = mmTopnt(intMyBreite)
        sctTextFormat.rectPosition.Height = sctTextFormat.rectPosition.Width * fImageFactor     ' Höhe = Breite * Factor

        ' The anchor says how X relates to the picture. "Links" puts the right edge at X, "Mitte"
        ' centres the picture on X, and "Rechts" puts the left edge at X. For example, X 105 and
        ' width 80 with "Mitte" gives a left edge of mmTopnt(105) minus half of mmTopnt(80). Any
        ' other anchor keeps the X the shared format last held.
        If strMyAnker = "Links" Then sctTextFormat.rectPosition.X = mmTopnt(intMyX) - sctTextFormat.rectPosition.Width
        If strMyAnker = "Mitte" Then sctTextFormat.rectPosition.X = mmTopnt(intMyX) - (sctTextFormat.rectPosition.Width / 2)
        If strMyAnker = "Rechts" Then sctTextFormat.rectPosition.X = mmTopnt(intMyX)

        sctTextFormat.rectPosition.Y = yPos
        ' The check includes the 5-point gap and one caption line, so a picture is never split
        ' from its caption.
        If sctTextFormat.rectPosition.Y + sctTextFormat.rectPosition.Height + 5 + fntMyBildUnterschrift.Height > mmTopnt(cMMYMax) Then
            yPosOld = 999
        Else
            Debug.WriteLine("Erstelle_Bild  draw start: " & Date.Now.ToString("dd.MM.yyyy HH:mm:ss.fff"))
            gfx.DrawImage(objXImage, sctTextFormat.rectPosition)
            Debug.WriteLine("Erstelle_Bild  draw ende: " & Date.Now.ToString("dd.MM.yyyy HH:mm:ss.fff"))
            If bTextMitRahmen Then yPosOld += (sctTextFormat.rectPosition.Height + 5)       ' yPos umsetzen
            ' Unterschrift des Bildes
            sctTextFormat.objFont = fntMyBildUnterschrift
            sctTextFormat.rectPosition.Y = yPosOld
            sctTextFormat.rectPosition.Width = mmTopnt(intMyBreite)
            sctTextFormat.rectPosition.Height = fntMyBildUnterschrift.Height
            sctTextFormat.Alignment = XParagraphAlignment.Center
            sctTextFormat.brushText = brushMyFußText
            sctTextFormat.bZeilenumbruch = True
            sctTextFormat.Unterstreichen = XDashStyle.Custom
            ' A blank caption cell is Nothing, which VB compares equal to "", so no caption is
            ' written.
            If Not strMyText = "" Then
                yPosOld += modGlobalLib.PDF_SchreibeText(strMyText, sctTextFormat, gfx)
                If bTextMitRahmen Then yPosOld += (fntMyBildUnterschrift.Height)       ' yPos umsetzen
            End If
        End If
        Debug.WriteLine("Erstelle_Bild  ende: " & Date.Now.ToString("dd.MM.yyyy HH:mm:ss.fff"))
        Return yPosOld
    End Function

    ''' <summary>
    ''' Draws a table from the row's cell. The second line of the column-1 cell gives the column
    ''' widths in millimetres, separated by "|", and the language column holds the rows separated by
    ''' line feeds and the cells separated by "|". It returns the y below the table plus one blank
    ''' row.
    ''' </summary>
    Private Function Erstelle_Tabelle(ByVal Zeile As Integer, ByVal inArray As Object(,), ByVal gfx As XGraphics,
                               ByVal yPos As Double, ByVal intSprache As Integer) As Double
        Dim yPosOld As Double = yPos
        Dim strText As String = ""
        Dim intMyEinzug As Integer = 0
        Dim lstTabelleZeilenLinks As New List(Of List(Of String))
        Dim strTabelleBreite As String = inArray(Zeile, 1)
        Dim txt() As String = strTabelleBreite.Split(vbLf)
        Dim txtBreite() As String = Split(txt(1), "|")

        Dim arrAlignment(txtBreite.Count) As XParagraphAlignment
        Dim intSpalte As Integer
        For i = 0 To txtBreite.Count - 1
            arrAlignment(i) = XParagraphAlignment.Left
            ' By default columns 0 and 4 are right-aligned and the rest left-aligned. A "Li", "Re"
            ' or "Mi" suffix overrides this and is stripped, so only the number reaches mmTopnt;
            ' "20Re" becomes 20.
            If i = 0 Or i = 4 Then arrAlignment(i) = XParagraphAlignment.Right
            If InStr(txtBreite(i), "Li") > 0 Then
                txtBreite(i) = txtBreite(i).Replace("Li", "")
                arrAlignment(i) = XParagraphAlignment.Left
            End If
            If InStr(txtBreite(i), "Re") > 0 Then
                txtBreite(i) = txtBreite(i).Replace("Re", "")
                arrAlignment(i) = XParagraphAlignment.Right
            End If
            If InStr(txtBreite(i), "Mi") > 0 Then
                txtBreite(i) = txtBreite(i).Replace("Mi", "")
                arrAlignment(i) = XParagraphAlignment.Center
            End If
        Next

        strText = inArray(Zeile, intSprache)

        Dim txtZeilen() As String = Split(strText, vbLf)
        For i = 0 To txtZeilen.Count - 1
            Dim lstTabelleSpaltenLinks As New List(Of String)
            Dim txtSpalten = Split(txtZeilen(i), "|")
            For j = 0 To txtSpalten.Count - 1
                lstTabelleSpaltenLinks.Add(txtSpalten(j))
            Next
            lstTabelleZeilenLinks.Add(lstTabelleSpaltenLinks)
        Next
        Dim rectTabelleMitte = New XRect
        ' Every row has the text height plus 5 points.
        rectTabelleMitte.Height = fntMyText.Height + 5
        Dim strInhalt As String = ""

        sctTextFormat.objFont = fntMyText
        sctTextFormat.brushText = brushMyText
        sctTextFormat.Alignment = arrAlignment(intSpalte)
        strInhalt = "MB:"
        sctTextFormat.Alignment = XParagraphAlignment.Left

        For Each lstTabelleZeilenMitte In lstTabelleZeilenLinks
            intSpalte = 0
            For Each strInhalt In lstTabelleZeilenMitte
                rectTabelleMitte.X = cEinzugLinks + intMyEinzug
                ' A cell's X is the indent plus the widths of all columns before it. With widths
                ' 20|30|15, the third column starts at cEinzugLinks + mmTopnt(20) + mmTopnt(30).
                For j = 0 To intSpalte - 1
                    rectTabelleMitte.X += mmTopnt(txtBreite(j))
                Next
                rectTabelleMitte.Y = yPos
                rectTabelleMitte.Width = mmTopnt(txtBreite(intSpalte))
                ' A cell containing "##" is left blank: it gets no text and no border.
                If Not strInhalt = "##" Then
                    sctTextFormat.rectPosition = rectTabelleMitte
                    ' The text is centred vertically in its row. With the row 5 points taller than
                    ' the font, the text starts 2.5 points below the row's top.
                    sctTextFormat.rectPosition.Y = rectTabelleMitte.Y + rectTabelleMitte.Height / 2 - fntMyText.Height / 2
                    sctTextFormat.bZeilenumbruch = False
                    modGlobalLib.PDF_SchreibeText(strInhalt, sctTextFormat, gfx)
                    sctTextFormat.bZeilenumbruch = True
                    ' Rahmen
                    gfx.DrawLine(penTabelleRahmen, rectTabelleMitte.Left, rectTabelleMitte.Top, rectTabelleMitte.Right, rectTabelleMitte.Top)
                    ' Every cell gets a top border, but only cells of the last row get a bottom
                    ' border.
                    If lstTabelleZeilenLinks.IndexOf(lstTabelleZeilenMitte) = lstTabelleZeilenLinks.Count - 1 Then
                        gfx.DrawLine(penTabelleRahmen, rectTabelleMitte.Left, rectTabelleMitte.Bottom, rectTabelleMitte.Right, rectTabelleMitte.Bottom)
                    End If
                End If
                intSpalte += 1
            Next
            yPos += rectTabelleMitte.Height
        Next
        yPos += rectTabelleMitte.Height
        yPosOld = yPos
        Return yPosOld
    End Function


    ''' <summary>
    ''' Finishes a language's document. It sets the PDF metadata, then on every page writes the
    ''' footer, the name, "page/total" and the abbreviation with today's date, and adds a diagonal
    ''' draft mark when an approval is missing. It then replaces the list entry and saves.
    ''' </summary>
    Public Sub Anhängen_Datenblatt(ByVal strName As String, ByVal xlWorkSheet As Excel.Worksheet, ByVal objContainer As DokContainer)
        With objContainer
            .objPDFSharp.Info.Title = strName
            .objPDFSharp.Info.Author = "PelleFen"
            .objPDFSharp.Info.CreationDate = Date.Now
            ' A document without pages gets its metadata but is neither saved nor added to the
            ' list.
            If .objPDFSharp.PageCount = 0 Then Exit Sub

            Dim gfx As XGraphics
            Dim intSeitenZahl As Integer = 1
            Dim strFilePath As String = ""
            For Each objPage As PdfPage In .objPDFSharp.Pages
                gfx = XGraphics.FromPdfPage(objPage)
                ' Die Seiten mit Text bedrucken
                ' Fußzeile
                sctTextFormat.objFont = fntMyFußZeile
                sctTextFormat.rectPosition.X = cEinzugLinks
                sctTextFormat.rectPosition.Y = mmTopnt(274)
                ' The footer spans the full width between the indents and wraps if it is longer.
                sctTextFormat.rectPosition.Width = CInt(objPage.Width) - cEinzugLinks - cEinzugRechts
                sctTextFormat.rectPosition.Height = fntMyFußZeile.GetHeight
                sctTextFormat.Alignment = XParagraphAlignment.Left
                sctTextFormat.brushText = brushMyFußText
                sctTextFormat.bZeilenumbruch = True
                sctTextFormat.Unterstreichen = XDashStyle.Custom
                modGlobalLib.PDF_SchreibeText(.strFusstext, sctTextFormat, gfx)

                ' Seitenzahl
                sctTextFormat.bZeilenumbruch = False
                sctTextFormat.objFont = fntMySeitenZahl
                sctTextFormat.rectPosition.Y = mmTopnt(288)
                sctTextFormat.rectPosition.Height = fntMySeitenZahl.GetHeight
                sctTextFormat.rectPosition.X = cEinzugLinks
                sctTextFormat.Alignment = XParagraphAlignment.Left
                ' The box is measured to the name's own width, so the name stays at the left
                ' indent.
                sctTextFormat.rectPosition.Width = gfx.MeasureString(strName, sctTextFormat.objFont).Width
                modGlobalLib.PDF_SchreibeText(strName & vbTab, sctTextFormat, gfx)
                ' The page number reads like "2/3" and is centred on the text width.
                sctTextFormat.rectPosition.Width = gfx.MeasureString(intSeitenZahl & "/" & .objPDFSharp.Pages.Count, sctTextFormat.objFont).Width
                sctTextFormat.rectPosition.X = cEinzugLinks + (objContainer.intSeitenBreite / 2) - (sctTextFormat.rectPosition.Width / 2)
                sctTextFormat.Alignment = XParagraphAlignment.Center
                modGlobalLib.PDF_SchreibeText(intSeitenZahl & "/" & .objPDFSharp.Pages.Count, sctTextFormat, gfx)
                Dim strKürzelDatum As String = .objDatenblatt.strKürzel & " " & Date.Now.ToString("dd.MM.yyyy")
                sctTextFormat.rectPosition.Width = gfx.MeasureString(strKürzelDatum, fntMySeitenZahl).Width
                ' The abbreviation and date are right-aligned so they end at the right indent.
                sctTextFormat.rectPosition.X = cEinzugLinks + objContainer.intSeitenBreite - sctTextFormat.rectPosition.Width
                sctTextFormat.Alignment = XParagraphAlignment.Right
                modGlobalLib.PDF_SchreibeText(strKürzelDatum, sctTextFormat, gfx)

                ' Entwurfszeichen
                If .objDatenblatt.strFreigabeTechnik = "" Or .objDatenblatt.strFreigabeVertrieb = "" Then
                    ' Drehen
                    gfx.TranslateTransform(objPage.Width / 2, objPage.Height / 2)
                    ' The mark is drawn after a rotation about the page centre by the page's
                    ' diagonal angle. For A4 at 595 × 842 points that is atan(842/595), about 54.7
                    ' degrees. The text is then centred using its measured size. It is drawn when
                    ' either approval is empty or Nothing.
                    gfx.RotateTransform(-Math.Atan(objPage.Height / objPage.Width) * 180 / Math.PI)
                    gfx.TranslateTransform(-objPage.Width / 2, -objPage.Height / 2)

                    Dim format As New XStringFormat
                    format.Alignment = XStringAlignment.Near
                    format.LineAlignment = XLineAlignment.Near
                    ' Measure the text.
                    Dim size As XSize = gfx.MeasureString("Entwurf", fntMyEntwurf)
                    ' Center the text.
                    gfx.DrawString("Entwurf", fntMyEntwurf,
                                   objMyRedBrush, New XPoint((objPage.Width - size.Width) / 2, (objPage.Height - size.Height) / 2), format)

                    ' Drehen zurück
                    gfx.TranslateTransform(objPage.Width / 2, objPage.Height / 2)
                    ' The same steps in reverse undo the rotation.
                    gfx.RotateTransform(Math.Atan(objPage.Height / objPage.Width) * 180 / Math.PI)
                    gfx.TranslateTransform(-objPage.Width / 2, -objPage.Height / 2)
                End If

                intSeitenZahl += 1
                gfx.Dispose()

            Next

            ' Any earlier entry with the same name and language is replaced. Exit For right after
            ' Remove keeps the loop from going on over the changed list.
            For Each objAltesDoku As PDF_Dokument In objMyLstDatenblatt
                If objAltesDoku.strName = .objDatenblatt.strName And objAltesDoku.enSprache = .objDatenblatt.enSprache Then
                    objMyLstDatenblatt.Remove(objAltesDoku)
                    Exit For
                End If
            Next
            objMyLstDatenblatt.Add(.objDatenblatt)
            ' The file is written to the document folder under the name from MakeFileName, and the
            ' container then drops its reference to the document.
            .objPDFSharp.Save(MakeFileName(.objDatenblatt))
            .objPDFSharp = Nothing
        End With
    End Sub
    ''' <summary>
    ''' Builds the output path from the document folder, a language prefix and the name. For
    ''' example, English and "Pumpe" give strMyDocFolder\EN_Pumpe.pdf, and a language outside the
    ''' list gets no prefix.
    ''' </summary>
    Public Function MakeFileName(objPDF As PDF_Dokument) As String
        Dim strPrefix = ""
        Select Case objPDF.enSprache
            Case PDF_Dokument.Sprache.Deutsch : strPrefix = "DE_"
            Case PDF_Dokument.Sprache.Englisch : strPrefix = "EN_"
            Case PDF_Dokument.Sprache.Französisch : strPrefix = "FR_"
            Case PDF_Dokument.Sprache.Spanisch : strPrefix = "ES_"
            Case PDF_Dokument.Sprache.Japanisch : strPrefix = "JP_"
            Case PDF_Dokument.Sprache.Italienisch : strPrefix = "IT_"
            Case PDF_Dokument.Sprache.Russisch : strPrefix = "RU_"
            Case PDF_Dokument.Sprache.Schwedisch : strPrefix = "SV_"
        End Select

        MakeFileName = strMyDocFolder & "\" & strPrefix & objPDF.strName & ".pdf"
    End Function
End Class
