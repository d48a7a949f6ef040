Imports System.IO
Imports System.Threading
Imports System.Xml.Serialization
Imports ZALRAVIO

''' <summary>
''' Does the part of the desktop program that calls the library: creates PDF once with the program
''' folder, starts one job and waits for its events.
''' </summary>
Module Beispiel
    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below receive the library's events. Main
    ''' assigns it once, before any job starts.
    ''' </summary>
    Private WithEvents objPDF As PDF
    ''' <summary>
    ''' Starts unsignalled. Main blocks on it after starting a job that reports through events, and
    ''' the two Fertig handlers set it. It is never reset, so it serves one job per run.
    ''' </summary>
    Private ReadOnly objFertig As New ManualResetEvent(False)
    ''' <summary>
    ''' Set only by the "abbrechen" command. The progress handler reads it, so the stop request is
    ''' made from inside the job's own progress report.
    ''' </summary>
    Private bAbbrechen As Boolean

    Function Main(args As String()) As Integer
        ' Without at least the program folder and a command, the usage line is printed and the
        ' exit code is 1.
        If args.Length < 2 Then
            Console.WriteLine("Beispiel <Programmordner> datenblatt [<Unterordner>] | abbrechen | suchen <Artikelnummer> <Sprache> [alle] |" &
                              " schaltplan <DE|EN|IT|RU|SE|ES> <Liste.xml> | anwendungsfall | buendeln <Ziel.pdf> <duplex|einfach> <Datei>... | drucken <Datei>")
            Return 1
        End If
        objPDF = New PDF(args(0))
        Try
            ' A list that cannot be read is reported, and the run goes on. The tests show that an
            ' unreadable list throws rather than being taken as empty.
            objPDF.PDFLst_Load()
        Catch ex As Exception
            Console.WriteLine("Liste nicht lesbar: " & ex.Message)
        End Try
        Select Case args(1)
            Case "datenblatt"
                ' An empty string stands for the whole run when no subfolder is given.
                objPDF.Datenblatt_Create(If(args.Length > 2, args(2), ""))
                ' Returns once the Datenblätter_Fertig handler has set objFertig.
                objFertig.WaitOne()
            Case "abbrechen"
                ' The flag is set before the job starts, so the very first ReportProgressGesamt
                ' event already asks for the stop.
                bAbbrechen = True
                objPDF.Datenblatt_Create()
                objFertig.WaitOne()
            Case "suchen"
                ' Enum.Parse takes the member name of PDF_Dokument.Sprache, such as Deutsch.
                ' Searching is synchronous, so the result is printed without waiting.
                Console.WriteLine(objPDF.Datenblatt_Get(Nothing, args(2), [Enum].Parse(GetType(PDF_Dokument.Sprache), args(3)), args.Length > 4 AndAlso args(4) = "alle"))
            Case "schaltplan"
                Using fsListe As New FileStream(args(3), FileMode.Open, FileAccess.Read)
                    ' The XML file must hold a serialized List(Of Schaltplan); args(2) is the
                    ' language code.
                    objPDF.Schaltplan_Create(New XmlSerializer(GetType(List(Of Schaltplan))).Deserialize(fsListe), args(2))
                End Using
                objFertig.WaitOne()
            Case "anwendungsfall"
                ' The job raises no event: it is done when Excel has saved and closed UseCase.xlsx.
                Dim strUseCase As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "UseCase.xlsx")
                ' Deleting first keeps an old UseCase.xlsx from ending the wait. Deleting a
                ' missing file does not throw.
                File.Delete(strUseCase)
                objPDF.Anwendungsfall_Create()
                ' Polls every 200 ms with no time limit.
                Do Until Geschlossen(strUseCase)
                    Thread.Sleep(200)
                Loop
                Console.WriteLine(strUseCase)
            Case "buendeln"
                ' args(2) is the target file and args(3) picks duplex; every argument from index 4
                ' on is a file to bundle.
                Console.WriteLine(objPDF.PDF_Bündeln(args.Skip(4).ToList, args(2), args(3) = "duplex"))
            Case "drucken"
                objPDF.PDF_Drucken(args(2))
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Opening with FileShare.None succeeds only when no other handle holds the file. A missing
    ''' file throws FileNotFoundException, which is an IOException, so it also counts as not closed.
    ''' </summary>
    Private Function Geschlossen(strDatei As String) As Boolean
        Try
            Using New FileStream(strDatei, FileMode.Open, FileAccess.Read, FileShare.None)
            End Using
            Return True
        Catch ex As IOException
            Return False
        End Try
    End Function

    Private Sub objPDF_ReportProgressGesamt(intWert As Integer, intMax As Integer) Handles objPDF.ReportProgressGesamt
        Console.WriteLine("Blatt " & intWert & "/" & intMax)
        ' While bAbbrechen is set, every progress report asks the job to stop. The tests show the
        ' sheet in progress still finishes and Datenblätter_Fertig reports False.
        If bAbbrechen Then objPDF.Datenblatt_CreateStop()
    End Sub

    Private Sub objPDF_ReportProgressDatei(intWert As Integer, intMax As Integer, strFile As String) Handles objPDF.ReportProgressDatei
        Console.WriteLine(strFile & ": " & intWert & "/" & intMax)
    End Sub

    Private Sub objPDF_ReportProgressSchaltpläne(intAnzahl As Integer) Handles objPDF.ReportProgressSchaltpläne
        Console.WriteLine("Schaltplan " & intAnzahl)
    End Sub

    Private Sub objPDF_Datenblätter_Fertig(bOk As Boolean) Handles objPDF.Datenblätter_Fertig
        Console.WriteLine("Datenblätter_Fertig: " & bOk)
        ' Releases Main's WaitOne for the datasheet commands.
        objFertig.Set()
    End Sub

    Private Sub objPDF_Schaltpläne_Fertig() Handles objPDF.Schaltpläne_Fertig
        Console.WriteLine("Schaltpläne_Fertig")
        ' Releases Main's WaitOne for the schaltplan command.
        objFertig.Set()
    End Sub
End Module
