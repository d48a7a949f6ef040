' Renders wiring diagrams to PDF files on a background thread. _Start hands over the diagram list
' and an argument array. The thread then builds one document for each diagram whose article number
' contains either of two filter strings, and after each one it raises a progress event with the
' running count. Each document gets a board page, an optional power-section page and a water page,
' and each of these pages has a head, a heading, a scaled image and legends. A footer pass then
' numbers every page, and the file is saved into a voltage sub-folder. The images, pen and brush
' set on the fields before the start are shared by all documents, and saved documents are
' collected in lstFertig.
Imports System.IO
Imports System.Drawing
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Drawing.Layout
Imports PdfSharp.Pdf
Imports System.Resources

Public Class trdSchaltplan
	''' <summary>
	''' The thread is created once in New, and a Thread can be started only once, so _Start may be
	''' called a single time per instance.
	''' </summary>
	Public trd As Threading.Thread
	Public lstSchaltpläne As List(Of Schaltplan)
	''' <summary>
	''' This flag is checked after each matching or skipped diagram, so a stop request lets the
	''' current document finish before the loop ends.
	''' </summary>
	Public bStop As Boolean = False
	''' <summary>
	''' This folder must contain the sub-folders Platine, Zylinder, Adiabat and Leistungsteil, plus
	''' the fallback image KeinBild.png.
	''' </summary>
	Public strOrdnerArbeiten As String
	Public strOrdnerAusgabe As String
	''' <summary>
	''' Receives the datasheet entry of each document that was saved; it is filled from the worker
	''' thread.
	''' </summary>
	Public lstFertig As New List(Of PDF_Dokument)
	Public imgBalken As Image
	Public imgLogo As Image
	Public objXPen As XPen
	Public objBrushText As XSolidBrush

#Region "Event"
	''' <summary>
	''' Raised on the worker thread with the number of documents built so far, so handlers run there
	''' and not on the caller's thread.
	''' </summary>
	Public Event e_ReportProgressGesamt(ByVal sender As Threading.Thread, ByVal intProgressValue As Integer)
#End Region

	Public Sub New()
		trd = New Threading.Thread(AddressOf Thrd_Schaltplan_Gerät)
		trd.IsBackground = True
	End Sub

	''' <summary>
	''' args must be an Object array of at least three elements: two search strings for the article
	''' number, and the language code used for legends and file names.
	''' </summary>
	Public Sub _Start(args As Object, lstPläne As List(Of Schaltplan))
		Me.lstSchaltpläne = lstPläne
		trd.Start(args)
	End Sub

	Private Sub Thrd_Schaltplan_Gerät(ByVal args As Object)
		Dim i As Int32 = 0
		For Each objSchaltplan As Schaltplan In lstSchaltpläne
			' InStr returns 1 for an empty search string, so an empty filter matches every diagram
			' with a non-empty article number. A Nothing element makes ToString throw.
			If (InStr(objSchaltplan.strArtikelnummer, CType(args, Object())(0).ToString) > 0 Or InStr(objSchaltplan.strArtikelnummer, CType(args, Object())(1).ToString) > 0) Then
				Schaltplan_Erstellen(objSchaltplan, CType(args, Object())(2).ToString)
				i += 1
				RaiseEvent e_ReportProgressGesamt(trd, i)
			End If
			If bStop = True Then Exit Sub
		Next
	End Sub

	Private Sub Schaltplan_Erstellen(objSchaltplan As Schaltplan, strSprache As String)
		' The container carries the PdfDocument, the current page graphics and the running y
		' position between this method, the shared head and heading helpers, and the footer pass.
		Dim objSchalplanContainer As New DokContainer

		With objSchalplanContainer
			.intSprache = 1
			.objPDFSharp = New PdfDocument
			.gfxSeite = Nothing
			.objDatenblatt = New PDF_Dokument With {.enStyle = PDF_Dokument.Style.HVAC}
		End With
		objSchalplanContainer.imgBalken = imgBalken
		objSchalplanContainer.imgLogo = imgLogo
		objSchalplanContainer.objXPen = objXPen
		objSchalplanContainer.objXBrushText = objBrushText

		'Seitenaufbau
		objSchalplanContainer.objPDFSharp.AddPage(New PdfSharp.Pdf.PdfPage)
		objSchalplanContainer.objPDFSharp.Pages(0).Size = PageSize.A4
		' The content width is the A4 page width minus both indents; the footer uses it to center
		' the page number and to right-align the date.
		objSchalplanContainer.intSeitenBreite = CInt(objSchalplanContainer.objPDFSharp.Pages(0).Width) - cEinzugLinks - cEinzugRechts
		objSchalplanContainer.gfxSeite = XGraphics.FromPdfPage(objSchalplanContainer.objPDFSharp.Pages(0))


		' Head and heading each return the y position below what they drew, so the image and every
		' legend of the page start at the value returned last.
		objSchalplanContainer.yPos = modGlobalLib.PDF_Head(objSchalplanContainer)
		objSchalplanContainer.yPos = modGlobalLib.Überschrift(objSchaltplan.strArtikelnummer, objSchalplanContainer)
		Dim enLegende_L As Legende.Art = Legende.Art.Nicht_Gebraucht
		Dim enLegende_O As Legende.Art = Legende.Art.Nicht_Gebraucht
		Dim enLegende_M As Legende.Art = Legende.Art.Nicht_Gebraucht
		Dim enLegende_M_L As Legende.Art = Legende.Art.Nicht_Gebraucht
		Dim enLegende_M_O As Legende.Art = Legende.Art.Nicht_Gebraucht
		Dim enLegende_U_O As Legende.Art = Legende.Art.Nicht_Gebraucht
		Dim enLegende_U_M As Legende.Art = Legende.Art.Nicht_Gebraucht
		' Legend kinds depend on the diagram type; any type other than the three handled here
		' leaves every slot at Nicht_Gebraucht.
		If objSchaltplan.enArt = Schaltplan.Art.Isotherm Then
			enLegende_L = Legende.Art.PlatineIso_L
			enLegende_O = Legende.Art.PlatineIso_U
			enLegende_U_O = Legende.Art.LeistungIso_O
			enLegende_U_M = Legende.Art.LeistungIso_U
		End If
		If objSchaltplan.enArt = Schaltplan.Art.Istoherm_DBL Then
			enLegende_L = Legende.Art.PlatineIso_L
			enLegende_O = Legende.Art.PlatineIso_U
			enLegende_M = Legende.Art.LeistungIso_U
			enLegende_U_O = Legende.Art.WasserIso_O_DBL
			enLegende_U_M = Legende.Art.WasserIso_U_DBL
		End If
		Dim bitWasser As XImage = Nothing
		Dim strPfadWasserBild As String = strOrdnerArbeiten & "\Zylinder\" & objSchaltplan.strSchpl_Wasser
		' Adiabatic diagrams take their water image from the Adiabat folder instead of Zylinder.
		' Their M_O legend is drawn only on the power-section page, so it is left out when that
		' page is skipped.
		If objSchaltplan.enArt = Schaltplan.Art.Adiabat Then
			enLegende_L = Legende.Art.PlatineAdi_L
			enLegende_M_L = Legende.Art.PlatineAdi_O
			enLegende_M_O = Legende.Art.LeistungAdi_O
			enLegende_U_O = Legende.Art.WasserAdi_O
			strPfadWasserBild = strOrdnerArbeiten & "\Adiabat\" & objSchaltplan.strSchpl_Wasser
		End If
		Dim blnKeinBild As Boolean = False
		Dim bitPlatine As XImage = Nothing

		Dim strPfadPlatineBild As String = strOrdnerArbeiten & "\Platine\" & objSchaltplan.strSchpl_Platine
		' A missing image is replaced by KeinBild.png and marks the document, whose name later
		' gets the !_ prefix.
		If My.Computer.FileSystem.FileExists(strPfadPlatineBild) = True Then
			bitPlatine = XImage.FromFile(strPfadPlatineBild)
		Else
			blnKeinBild = True
			bitPlatine = XImage.FromFile(strOrdnerArbeiten & "\KeinBild.png")
		End If
		If My.Computer.FileSystem.FileExists(strPfadWasserBild) = True Then
			bitWasser = XImage.FromFile(strPfadWasserBild)
		Else
			blnKeinBild = True
			bitWasser = XImage.FromFile(strOrdnerArbeiten & "\KeinBild.png")
		End If
		Dim intPlatineRectBreite As Integer = 180
		Dim intWasserRectBreite As Integer = 180


		Dim rectPlatine As New XRect
		' The width is 180 mm converted to points, and the height keeps the image's aspect ratio:
		' a 1200 by 600 pixel image gets a height of half its width.
		rectPlatine.Width = mmTopnt(intPlatineRectBreite)
		rectPlatine.Height = rectPlatine.Width * bitPlatine.PixelHeight / bitPlatine.PixelWidth
		rectPlatine.Y = objSchalplanContainer.yPos
		rectPlatine.X = cEinzugLinks
		objSchalplanContainer.gfxSeite.DrawImage(bitPlatine, rectPlatine)

		Dim objLegende As New Legende

		' Every legend of a page receives the y position of the image top, not the bottom of the
		' image.
		objLegende.Schreibe_Legende(objSchalplanContainer.gfxSeite, strOrdnerArbeiten, enLegende_L, objSchaltplan, objSchalplanContainer.yPos, strSprache)
		objLegende.Schreibe_Legende(objSchalplanContainer.gfxSeite, strOrdnerArbeiten, enLegende_M_L, objSchaltplan, objSchalplanContainer.yPos, strSprache)
		objLegende.Schreibe_Legende(objSchalplanContainer.gfxSeite, strOrdnerArbeiten, enLegende_O, objSchaltplan, objSchalplanContainer.yPos, strSprache)
		' The graphics of each page are disposed before the next page is added, and before the
		' footer pass opens every page again.
		objSchalplanContainer.gfxSeite.Dispose()

		' A LeistungsTeil value of just ".png" leaves out the power-section page, which gives a
		' two-page document.
		If objSchaltplan.strSchpl_LeistungsTeil <> ".png" Then
			Dim bitLeistung As XImage = Nothing
			Dim strPfadLeistung As String = strOrdnerArbeiten & "\Leistungsteil\" & objSchaltplan.strSchpl_LeistungsTeil
			If My.Computer.FileSystem.FileExists(strPfadLeistung) = True Then
				bitLeistung = XImage.FromFile(strPfadLeistung)
			Else
				bitLeistung = XImage.FromFile(strOrdnerArbeiten & "\KeinBild.png")
				blnKeinBild = True
			End If
			objSchalplanContainer.objPDFSharp.AddPage(New PdfSharp.Pdf.PdfPage)
			objSchalplanContainer.objPDFSharp.Pages(objSchalplanContainer.objPDFSharp.PageCount - 1).Size = PageSize.A4
			objSchalplanContainer.gfxSeite = XGraphics.FromPdfPage(objSchalplanContainer.objPDFSharp.Pages(objSchalplanContainer.objPDFSharp.PageCount - 1))
			objSchalplanContainer.yPos = modGlobalLib.PDF_Head(objSchalplanContainer)
			objSchalplanContainer.yPos = modGlobalLib.Überschrift(objSchaltplan.strArtikelnummer, objSchalplanContainer)
			Dim recLeistung As XRect = New XRect
			' The power-section image takes the board image's height and derives its width from
			' its own aspect ratio; a 2000 by 1000 pixel image becomes twice as wide as that
			' height.
			recLeistung.Height = rectPlatine.Height
			recLeistung.Width = recLeistung.Height * bitLeistung.PixelWidth / bitLeistung.PixelHeight
			recLeistung.Y = objSchalplanContainer.yPos
			recLeistung.X = cEinzugLinks
			objSchalplanContainer.gfxSeite.DrawImage(bitLeistung, recLeistung)
			objLegende.Schreibe_Legende(objSchalplanContainer.gfxSeite, strOrdnerArbeiten, enLegende_M_O, objSchaltplan, objSchalplanContainer.yPos, strSprache)
			objLegende.Schreibe_Legende(objSchalplanContainer.gfxSeite, strOrdnerArbeiten, enLegende_M, objSchaltplan, objSchalplanContainer.yPos, strSprache)
			objSchalplanContainer.gfxSeite.Dispose()
			bitLeistung.Dispose()
			bitLeistung = Nothing
		End If
		objSchalplanContainer.objPDFSharp.AddPage(New PdfSharp.Pdf.PdfPage)
		objSchalplanContainer.objPDFSharp.Pages(objSchalplanContainer.objPDFSharp.PageCount - 1).Size = PageSize.A4
		objSchalplanContainer.gfxSeite = XGraphics.FromPdfPage(objSchalplanContainer.objPDFSharp.Pages(objSchalplanContainer.objPDFSharp.PageCount - 1))
		objSchalplanContainer.yPos = modGlobalLib.PDF_Head(objSchalplanContainer)
		objSchalplanContainer.yPos = modGlobalLib.Überschrift(objSchaltplan.strArtikelnummer, objSchalplanContainer)
		Dim rectWasser As XRect = New XRect
		rectWasser.Width = mmTopnt(intWasserRectBreite)
		rectWasser.Height = rectWasser.Width * bitWasser.PixelHeight / bitWasser.PixelWidth
		rectWasser.Y = objSchalplanContainer.yPos
		rectWasser.X = cEinzugLinks
		objSchalplanContainer.gfxSeite.DrawImage(bitWasser, rectWasser)
		objLegende.Schreibe_Legende(objSchalplanContainer.gfxSeite, strOrdnerArbeiten, enLegende_U_O, objSchaltplan, objSchalplanContainer.yPos, strSprache)
		objLegende.Schreibe_Legende(objSchalplanContainer.gfxSeite, strOrdnerArbeiten, enLegende_U_M, objSchaltplan, objSchalplanContainer.yPos, strSprache)
		objSchalplanContainer.gfxSeite.Dispose()
		objSchalplanContainer.objDatenblatt.strName = objSchaltplan.strArtikelnummer
		' Any fallback image, or a configured file name equal to KeinBild.png, prefixes the name
		' with !_, and the prefix carries into the file name and the output folder choice.
		If blnKeinBild = True Then
			objSchalplanContainer.objDatenblatt.strName = "!_" & objSchalplanContainer.objDatenblatt.strName
		Else
			If objSchaltplan.strSchpl_Wasser = "KeinBild.png" Or objSchaltplan.strSchpl_Platine = "KeinBild.png" Or objSchaltplan.strSchpl_LeistungsTeil = "KeinBild.png" Then
				objSchalplanContainer.objDatenblatt.strName = "!_" & objSchalplanContainer.objDatenblatt.strName
			End If
		End If

		' Only an empty article number with no fallback skips saving. The file name is the name,
		' an underscore, the language code and .pdf, so X-A12 with de gives X-A12_de.pdf.
		If objSchalplanContainer.objDatenblatt.strName <> "" Then
			Anhängen_Schaltplan(objSchalplanContainer.objDatenblatt.strName & "_" & strSprache & ".pdf", objSchalplanContainer)
			lstFertig.Add(objSchalplanContainer.objDatenblatt)
		End If
		bitPlatine.Dispose()
		bitWasser.Dispose()
		bitPlatine = Nothing
		bitWasser = Nothing

		objSchalplanContainer = Nothing
		GC.Collect()
	End Sub


	''' <summary>
	''' Sets the document info, writes a footer onto every page and saves the file into the output
	''' folder chosen by the voltage code in the name. It then disposes the PdfDocument, so the
	''' container's document cannot be used afterwards.
	''' </summary>
	Public Sub Anhängen_Schaltplan(ByVal strName As String, SchaltplanContainer As DokContainer)
		SchaltplanContainer.objPDFSharp.Info.Title = strName
		SchaltplanContainer.objPDFSharp.Info.Author = "PelleFen"
		SchaltplanContainer.objPDFSharp.Info.CreationDate = DateTime.Now
		' A document without pages gets its info set but is neither saved nor disposed.
		If SchaltplanContainer.objPDFSharp.PageCount = 0 Then Exit Sub

		Dim intSeitenNummer As Integer = 1
		Dim objFormat As New TextFormat
		objFormat.objFont = fntMyFußZeile
		' The footer row sits at 290 mm with the footer font's height. One TextFormat is reused
		' for every text, and only X, width and alignment change per text.
		objFormat.rectPosition.Y = mmTopnt(290)
		objFormat.rectPosition.Height = fntMyFußZeile.GetHeight
		objFormat.brushText = SchaltplanContainer.objXBrushText
		objFormat.Unterstreichen = XDashStyle.Custom

		For Each page As PdfPage In SchaltplanContainer.objPDFSharp.Pages
			Dim gfx As XGraphics = XGraphics.FromPdfPage(page)
			objFormat.rectPosition.X = cEinzugLinks
			objFormat.Alignment = XParagraphAlignment.Left
			objFormat.rectPosition.Width = gfx.MeasureString(strName, objFormat.objFont).Width
			modGlobalLib.PDF_SchreibeText(strName, objFormat, gfx)
			objFormat.rectPosition.Width = gfx.MeasureString(intSeitenNummer & "/" & SchaltplanContainer.objPDFSharp.Pages.Count, objFormat.objFont).Width
			' The page number is centered on the content width: with a left indent of 50, a width
			' of 495 and a label 20 wide, X = 50 + 247.5 − 10 = 287.5.
			objFormat.rectPosition.X = (cEinzugLinks + (SchaltplanContainer.intSeitenBreite / 2)) - (objFormat.rectPosition.Width / 2)
			objFormat.Alignment = XParagraphAlignment.Center
			modGlobalLib.PDF_SchreibeText(intSeitenNummer & "/" & SchaltplanContainer.objPDFSharp.Pages.Count, objFormat, gfx)

			' This text is the datasheet abbreviation plus today's date, right-aligned so that it
			' ends at the right edge of the content area.
			Dim strDate As String = SchaltplanContainer.objDatenblatt.strKürzel & " " & DateTime.Now.ToString("dd.MM.yyyy")
			objFormat.rectPosition.Width = gfx.MeasureString(strDate, fntMySeitenZahl).Width
			objFormat.rectPosition.X = cEinzugLinks + SchaltplanContainer.intSeitenBreite - objFormat.rectPosition.Width
			objFormat.Alignment = XParagraphAlignment.Right
			modGlobalLib.PDF_SchreibeText(strDate, objFormat, gfx)

			intSeitenNummer += 1
			gfx.Dispose()
		Next

		Dim strPfadAusgabe As String = strOrdnerAusgabe

		'Einsortieren nach Netzspannung
		If InStr(SchaltplanContainer.objDatenblatt.strName, "LPS") Or InStr(SchaltplanContainer.objDatenblatt.strName, "HPS") Then

		Else
			' Each voltage code found after the third character appends its sub-folder. For
			' example, X12-A has -A at position 4 and goes to A_380-415V_3_[400V]. A name with
			' several codes gets nested folders in the order of these checks.
			If InStr(SchaltplanContainer.objDatenblatt.strName, "-A") > 3 Then strPfadAusgabe &= "\A_380-415V_3_[400V]"
			If InStr(SchaltplanContainer.objDatenblatt.strName, "-B") > 3 Then strPfadAusgabe &= "\B_220-240V_3_[230V]"
			If InStr(SchaltplanContainer.objDatenblatt.strName, "-C") > 3 Then strPfadAusgabe &= "\C_208-240V_3_[208V]"
			If InStr(SchaltplanContainer.objDatenblatt.strName, "-G") > 3 Then strPfadAusgabe &= "\G_440-480V_3_[460V]"
			If InStr(SchaltplanContainer.objDatenblatt.strName, "-H") > 3 Then strPfadAusgabe &= "\H_575-600V_3_[600V]"
			If InStr(SchaltplanContainer.objDatenblatt.strName, "-J") > 3 Then strPfadAusgabe &= "\J_200V_3"
			If InStr(SchaltplanContainer.objDatenblatt.strName, "-K") > 3 Then strPfadAusgabe &= "\K_490-510V_3_[500V]"
			If InStr(SchaltplanContainer.objDatenblatt.strName, "-M") > 3 Then strPfadAusgabe &= "\M_220-240V_1_[230V]"
			If InStr(SchaltplanContainer.objDatenblatt.strName, "-N") > 3 Then strPfadAusgabe &= "\N_110-130V_1_[120V]"
			If InStr(SchaltplanContainer.objDatenblatt.strName, "-O") > 3 Then strPfadAusgabe &= "\O_208-240V_1_[208V]"
			If InStr(SchaltplanContainer.objDatenblatt.strName, "-Q") > 3 Then strPfadAusgabe &= "\Q_220-240V_1_[230V]"
			If InStr(SchaltplanContainer.objDatenblatt.strName, "-R") > 3 Then strPfadAusgabe &= "\R_380-415V_2_[400V]"
			If InStr(SchaltplanContainer.objDatenblatt.strName, "-Y") > 3 Then strPfadAusgabe &= "\Y_660-690V_3_[690V]"
		End If

		' CreateDirectory also creates missing parent folders, so nested voltage folders need no
		' separate step.
		If My.Computer.FileSystem.DirectoryExists(strPfadAusgabe) = False Then My.Computer.FileSystem.CreateDirectory(strPfadAusgabe)
		SchaltplanContainer.objPDFSharp.Save(strPfadAusgabe & "\" & strName)

		SchaltplanContainer.objPDFSharp.Dispose()

		GC.Collect()
	End Sub

End Class
