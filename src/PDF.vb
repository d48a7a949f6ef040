Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml.Serialization
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO

''' <summary>
''' Keeps a list of PDF documents in an encrypted XML file and drives a PDF_Datenblatt worker that
''' builds datasheets, wiring diagrams and use cases. The constructor sets the folder paths and the
''' fixed key and IV, and it must run before PDFLst_Load, because Load and PDFLst_Save use that key
''' and IV to read and write the list. Once the list is loaded, Datenblatt_Get looks up file names
''' in it. The worker's events are re-raised to the caller, and its finish events first save the
''' worker's lists back to disk. PDF_Bündeln merges several PDFs into one file, and PDF_Drucken
''' hands a file to Drucker.
''' </summary>
Public Class PDF
    Private strMyApplicationPath As String
    ''' <summary>
    ''' WithEvents lets the Handles clauses below catch this worker's progress and finish events and
    ''' raise them again from this class.
    ''' </summary>
    Private WithEvents objMyPDF_Datenblatt As New PDF_Datenblatt
    ''' <summary>
    ''' A 32-byte key and a 16-byte IV, which fit a Rijndael cipher with a 256-bit key and its
    ''' default 128-bit block.
    ''' </summary>
    Private MyKey(31) As Byte
    Private MyIv(15) As Byte

    Public objPDFLst As New PDF_Liste
    Private strMyDocFolder As String = ""
    Private strMyDocFile As String = ""
    Private strMySchaltplanFolder As String = ""
    Private strMySchaltplanFile As String = ""


    Public Event ReportProgressGesamt(intProgressGesamtWert As Integer, intProgressGesamtMax As Integer)
    Public Event ReportProgressSchaltpläne(intAnzahl As Integer)
    Public Event ReportProgressDatei(intProgressDateiWert As Integer, intProgressDateiMax As Integer, strFile As String)

    Public Event Datenblätter_Fertig(bOk As Boolean)
    Public Event Schaltpläne_Fertig()

    ''' <summary>
    ''' Registers the fonts before the first XFont is made, which the field initialisers of this
    ''' class already do.
    ''' </summary>
    Shared Sub New()
        PdfSharp.Fonts.GlobalFontSettings.FontResolver = New Schriftarten
    End Sub

    ''' <summary>
    ''' Aufruf bei Programmstart
    ''' </summary>
    Public Sub New(strAppPath As String)
        strMyApplicationPath = strAppPath
        objMyPDF_Datenblatt.strMyApplicationPath = strAppPath


        strMyDocFolder = strMyApplicationPath & "\Documents"
        strMyDocFile = strMyDocFolder & "\Documents.bin"
        objMyPDF_Datenblatt.strMyDocFolder = strMyDocFolder


        strMySchaltplanFolder = strMyApplicationPath & "\Schaltplan"
        strMySchaltplanFile = strMyDocFolder & "\Schaltplan.bin"
        objMyPDF_Datenblatt.strMySchaltplanFolder = strMySchaltplanFolder

        ' Fills the key and IV with bytes derived from their index, so every run makes the same
        ' pair and can read files saved earlier; key byte 0 is 7 and byte 31 is 69.
        For i = 0 To MyKey.Length - 1
            MyKey(i) = i * 2 + 7
        Next

        For i = 0 To MyIv.Length - 1
            MyIv(i) = i * 3
        Next
    End Sub

    ''' <summary>
    ''' Aufruf bei Programmstart
    ''' </summary>
    Public Sub PDFLst_Load()
        ' objPDFLst is passed ByRef, so a successful Load replaces the field with the deserialized
        ' list.
        Load(strMyDocFile, objPDFLst)

    End Sub

    ''' <summary>
    ''' Holt das/die Datenblätter
    ''' </summary>
    Public Function Datenblatt_Get(objPDF As PDF_Dokument, strArtikelnummer As String, enLangugae As PDF_Dokument.Sprache, bAuchOhneFreigabe As Boolean) As String

        Datenblatt_Get = ""
        For Each objDok As PDF_Dokument In objPDFLst


            ' And binds tighter than Or, so this reads as (both releases filled) Or
            ' bAuchOhneFreigabe; both sides of And are always evaluated.
            If Not objDok.strFreigabeTechnik = "" And Not objDok.strFreigabeVertrieb = "" Or bAuchOhneFreigabe Then

                If Not IsNothing(objPDF) Then
                    ' A match by name and language replaces anything gathered so far with that
                    ' single file name and ends the search.
                    If objDok.strName = objPDF.strName And objDok.enSprache = objPDF.enSprache Then
                        Datenblatt_Get = objMyPDF_Datenblatt.MakeFileName(objDok)
                        Exit For
                    End If
                End If


                If Not strArtikelnummer = "" Then
                    ' InStr matches substrings, so "12" also matches an entry listing "4123"; each
                    ' hit appends a name and ";", so two hits give "a;b;" with a trailing
                    ' separator.
                    If InStr(objDok.strArtikelnummern, strArtikelnummer) > 0 And objDok.enSprache = enLangugae Then
                        Datenblatt_Get &= objMyPDF_Datenblatt.MakeFileName(objDok) & ";"

                    End If
                End If
            End If
        Next


    End Function

    ''' <summary>
    ''' Erstellt die Datenblätter, welche sich im Verzeichnis "strPath" befinden
    ''' </summary>
    Public Sub Datenblatt_Create(Optional strPath As String = "")
        If Not strPath = "" Then
            ' Only with a path does the worker get this list, which the Datenblätter_Fertig
            ' handler later saves to Documents.bin.
            objMyPDF_Datenblatt.objMyLstDatenblatt = objPDFLst
        End If
        objMyPDF_Datenblatt.Erstellen_Start(PDF_Datenblatt.Was.Datenblatt, strPath, Nothing, "DE")
    End Sub

    ''' <summary>
    ''' Erstellen der HTML Datein sowie der umbertsellten Datenblätter_Erstellen anbrechen
    ''' </summary>
    Public Sub Datenblatt_CreateStop()
        objMyPDF_Datenblatt.Erstellen_Stop()
    End Sub

    ''' <summary>
    ''' Erstellt sämtliche Schaltpläne gemäss Liste
    ''' </summary>
    Public Sub Schaltplan_Create(objlstSchaltpläne As List(Of Schaltplan), strSprache As String, Optional strPath As String = "")
        objMyPDF_Datenblatt.Erstellen_Start(PDF_Datenblatt.Was.Schaltplan, strPath, objlstSchaltpläne, strSprache)
    End Sub

    ''' <summary>
    ''' Erstellt sämtliche Anwendungsfälle mit der Beschriftung ON und OFF gemäss Liste
    ''' </summary>
    Public Sub Anwendungsfall_Create()
        objMyPDF_Datenblatt.Erstellen_Start(PDF_Datenblatt.Was.Anwendungsfall, "", Nothing, "DE")
    End Sub

    Public Function PDF_Bündeln(objPDFSelection As List(Of String), strOutFile As String, bDuplex As Boolean) As Boolean
        Dim objOutPDF As New PdfDocument()

        For Each objPDFFile As String In objPDFSelection
            ' Import mode is what lets pages from this document be added to another PdfDocument;
            ' an open failure is not caught here and reaches the caller.
            Dim objNewPDF As PdfDocument = PdfReader.Open(objPDFFile, PdfDocumentOpenMode.Import)
            For Each objO As PdfPage In objNewPDF.Pages
                objOutPDF.AddPage(objO)
            Next

            ' In duplex mode a file with an odd page count gets a blank page, so the next file
            ' starts on a front side; 3 pages become 4.
            If bDuplex = True And objNewPDF.PageCount Mod 2 > 0 Then
                objOutPDF.AddPage(New PdfPage)
            End If
        Next

        PDF_Bündeln = False
        ' An empty result is not saved and returns False, as does a failed save.
        If Not objOutPDF.PageCount <= 0 Then
            Try
                objOutPDF.Save(strOutFile)
                PDF_Bündeln = True

            Catch
                PDF_Bündeln = False
            End Try
        End If

    End Function


#Region " private Methods"

    ''' <summary>
    ''' Lädt die Daten
    ''' </summary>
    ''' <param name="strFileName">Datei zum Laden</param>
    ''' <param name="objObject">Zu ladendes Objekt</param>
    Private Sub Load(ByVal strFileName As String, ByRef objObject As Object)
        Try
            ' The serializer type comes from the object passed in, so it must not be Nothing;
            ' objPDFLst is created with New for this reason.
            Dim xml As New XmlSerializer(objObject.GetType())

            Using fs As New FileStream(strFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim rij As Rijndael = Rijndael.Create()

                Dim cs As New CryptoStream(fs, rij.CreateDecryptor(MyKey, MyIv), CryptoStreamMode.Read)
                Dim sr As New StreamReader(cs)
                Dim MyStrEnc As String = sr.ReadToEnd()

                ' The decrypted text is turned back into UTF-8 bytes because the serializer reads
                ' from a stream, matching how PDFLst_Save writes it.
                Dim MyArrayOrig As Byte() = Encoding.UTF8.GetBytes(MyStrEnc)
                Dim ms As New MemoryStream(MyArrayOrig)
                objObject = xml.Deserialize(ms)


                sr.Close()
                cs.Close()
                fs.Close()
            End Using
            ' Only a missing list starts empty. A list that cannot be read goes to the caller,
            ' so that no empty list is saved over it.
        Catch When Not File.Exists(strFileName)
            objObject = New PDF_Liste
        End Try

    End Sub
    Private Sub objMyPDF_Datenblatt_Schaltpläne_Fertig() Handles objMyPDF_Datenblatt.Schaltpläne_Fertig
        PDFLst_Save(strMySchaltplanFile, objMyPDF_Datenblatt.objMyLstSchaltplanAlle)
        RaiseEvent Schaltpläne_Fertig()
    End Sub

    Private Sub objMyPDF_Datenblatt_Datenblätter_Fertig(bOk As Boolean) Handles objMyPDF_Datenblatt.Datenblätter_Fertig
        ' The non-short-circuit And makes the save run even when the worker already reported
        ' failure; the result is true only if both succeeded.
        bOk = PDFLst_Save(strMyDocFile, objMyPDF_Datenblatt.objMyLstDatenblatt) And bOk
        RaiseEvent Datenblätter_Fertig(bOk)

    End Sub


    ''' <summary>
    ''' Liste wegspeichern
    ''' </summary>
    ''' <param name="FileName">Datei</param>
    ''' <param name="objObject">Variable, welche gespeichert werden soll</param>
    ''' <returns>False, wenn die Liste nicht gespeichert werden konnte</returns>
    Public Function PDFLst_Save(ByVal FileName As String, objObject As Object) As Boolean
        Try
            ' Serializes into memory first, so a serializer error is caught before the target file
            ' is opened and truncated.
            Dim xml As New XmlSerializer(objObject.GetType())
            Dim ms As New MemoryStream()
            xml.Serialize(ms, objObject)

            ' The upper bound is Length - 1, so the array holds exactly Length bytes.
            Dim MyArrayOrig(ms.Length - 1) As Byte
            ms.Position = 0
            ms.Read(MyArrayOrig, 0, ms.Length)

            Using fs As New FileStream(FileName, FileMode.Create)
                Dim rij As Rijndael = Rijndael.Create()

                Dim cs As New CryptoStream(fs, rij.CreateEncryptor(MyKey, MyIv), CryptoStreamMode.Write)
                Dim sw As New StreamWriter(cs)

                sw.Write(Encoding.UTF8.GetString(MyArrayOrig))

                ' Closing the writer first flushes the text and lets the CryptoStream write its
                ' final padded block before the file stream closes; without it the file could not
                ' be decrypted.
                sw.Close()
                cs.Close()
                fs.Close()
            End Using
            PDFLst_Save = True
        Catch
            PDFLst_Save = False
        End Try
    End Function

#End Region


#Region "Drucke die Datei"
    ''' <summary>
    '''  Drucken einer PDF Datei aus
    ''' </summary>
    Public Sub PDF_Drucken(strFileName As String)
        Dim objDruck As New Drucker
        objDruck.Drucken(strFileName)
    End Sub


#End Region

    ''' <summary>
    ''' These three handlers pass the worker's progress on unchanged so callers only need to
    ''' subscribe to this class.
    ''' </summary>
    Private Sub objMyPDF_Datenblatt_ReportProgressDatei(intProgress As Integer, intProgressMax As Integer, strFile As String) Handles objMyPDF_Datenblatt.ReportProgressDatei
        RaiseEvent ReportProgressDatei(intProgress, intProgressMax, strFile)
    End Sub

    Private Sub objMyPDF_Datenblatt_ReportProgressSchaltpläne(intProgress As Integer) Handles objMyPDF_Datenblatt.ReportProgressSchaltpläne
        RaiseEvent ReportProgressSchaltpläne(intProgress)

    End Sub

    Private Sub objMyPDF_Datenblatt_ReportProgressGesamt(intProgress As Integer, intProgressMax As Integer) Handles objMyPDF_Datenblatt.ReportProgressGesamt
        RaiseEvent ReportProgressGesamt(intProgress, intProgressMax)
    End Sub
End Class

''' <summary>
''' A wiring diagram entry whose public fields are what XmlSerializer writes; enum fields are stored
''' by member name, so renaming a member such as Istoherm_DBL stops saved lists from loading.
''' </summary>
<Serializable()> _
Public Class Schaltplan
    Public strArtikelnummer As String
    Public strSchpl_Platine As String
    Public strSchpl_Wasser As String
    Public strSchpl_LeistungsTeil As String

    Public strBetriebsSpannung_1 As String
    Public strBetriebsSpannung_2 As String
    Public strPhase As String
    Public strSteuerSpannung As String

    Public Enum Art
        Isotherm
        Istoherm_DBL
        Adiabat
    End Enum
    Public enArt As Art

    Public bCSA As Boolean

    Public Enum Steuerspannung
        intern
        trafo
        separat
    End Enum
    Public enSteuerspannung As Steuerspannung

    Public strNennstrom As String
    Public strNennleistung As String

    Public dblF1F2 As Double
    Public dblF3 As Double
    Public dblF3F4 As Double

    Public dblLS3 As Double
    Public dblLS1 As Double
    Public dblLS1LS2 As Double

    Public dblMS3 As Double
    Public dblMS1 As Double
    Public dblMS1MS2 As Double

End Class

''' <summary>
''' One stored document inside PDF_Liste; XmlSerializer writes byteFile as base64 text in the
''' encrypted list file.
''' </summary>
<Serializable()> _
Public Class PDF_Dokument
    Public byteFile As Byte()
    Public strKategorie As String
    Public strGruppe As String
    Public strArtikelnummern As String

    Public strName As String
    ''' <summary>
    ''' Datenblatt_Get compares this language and strName to identify a document.
    ''' </summary>
    Public enSprache As Sprache

    Public Enum Sprache
        Deutsch
        Englisch
        Französisch
        Spanisch
        Japanisch
        Italienisch
        Russisch
        Schwedisch
    End Enum

    Public enStyle As Style
    Public Enum Style
        HVAC
        SPA
    End Enum
    Public strKürzel As String

    ''' <summary>
    ''' Datenblatt_Get treats a document as released only when both of these are non-empty.
    ''' </summary>
    Public strFreigabeTechnik As String
    Public strFreigabeVertrieb As String


    Public lstArtikelnummern As List(Of String)
    Public strSchpl_Platine As String
    Public strSchpl_Dampf As String
    Public strSchpl_PWR As String


End Class
