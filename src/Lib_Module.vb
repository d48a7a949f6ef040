' Holds the shared helper instances, the standard PDF fonts, the page indents and the
' millimetre-to-point conversion used by the drawing code.
Imports PdfSharp.Drawing

Module Lib_Module

    Public modHyFarben As New HyFarben

    Public modÜbersetzer1 As New Übersetzer

    Public modÜbersetzer2 As New Übersetzer

    Public modGlobalLib As New Lib_Global

    Public fntMyÜberschrift As New XFont("Arial", 16, XFontStyleEx.Bold)

    ''' <summary>
    ''' Definition der Standard Schriftarten
    ''' </summary>
    Public fntMyKapitel As New XFont("Arial", 12, XFontStyleEx.Bold)
    Public fntMySeitenZahl As New XFont("Arial", 8, XFontStyleEx.Regular)
    Public fntMyBildUnterschrift As New XFont("Arial", 8, XFontStyleEx.Italic)
    Public fntMyTextFett As New XFont("Arial", 10, XFontStyleEx.Bold)
    Public fntMyText As New XFont("Arial", 10, XFontStyleEx.Regular)
    Public fntMyFußZeile As New XFont("Arial", 9, XFontStyleEx.Regular)
    Public fntMyFußZeileFett As New XFont("Arial", 9, XFontStyleEx.Bold)
    Public fntMyKopfZeile As New XFont("Arial", 8, XFontStyleEx.Regular)

    ''' <summary>
    ''' Left indent in points; headers, headings and rules start here and run intSeitenBreite wide.
    ''' </summary>
    Public cEinzugLinks = 50
    Public cEinzugRechts = 30

    ''' <summary>
    ''' Uses 72/25.4 points per millimetre, so 12 mm gives about 34.02 pt. Only whole millimetres
    ''' can be passed in.
    ''' </summary>
    Public Function mmTopnt(mm As Integer) As Double
        Return mm * 2.835016835
    End Function

End Module
