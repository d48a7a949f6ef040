Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO

''' <summary>
''' Makes the pictures of a datasheet smaller before they go into the PDFs.
''' </summary>
Public Class Bildbearbeitung
    ''' <summary>
    ''' Longest side in pixels that a picture keeps.
    ''' </summary>
    Private Const cMaxPixel = 1500

    ''' <summary>
    ''' Scales every PNG, JPG or BMP picture in the folder whose longer side is over cMaxPixel down
    ''' to cMaxPixel on that side, keeping its proportions, and saves it back under its name in its
    ''' own format. A missing folder means the sheet has no pictures. The files are read and written
    ''' through streams, so that paths with "\" work under MONO_IOMAP.
    ''' </summary>
    Public Sub Kleiner(strOrdner As String)
        If Not Directory.Exists(strOrdner) Then Exit Sub
        For Each strDatei In Directory.GetFiles(strOrdner)
            Dim objFormat As ImageFormat
            Select Case UCase(Path.GetExtension(strDatei))
                Case ".PNG" : objFormat = ImageFormat.Png
                Case ".JPG" : objFormat = ImageFormat.Jpeg
                Case ".BMP" : objFormat = ImageFormat.Bmp
                Case Else : Continue For
            End Select
            Dim imgKlein As Bitmap
            Using fsBild As New FileStream(strDatei, FileMode.Open, FileAccess.Read), imgBild As Image = Image.FromStream(fsBild)
                Dim intSeite As Integer = Math.Max(imgBild.Width, imgBild.Height)
                If intSeite <= cMaxPixel Then Continue For
                imgKlein = New Bitmap(imgBild, CInt(imgBild.Width * cMaxPixel / intSeite), CInt(imgBild.Height * cMaxPixel / intSeite))
            End Using
            Using fsKlein As New FileStream(strDatei, FileMode.Create)
                imgKlein.Save(fsKlein, objFormat)
            End Using
            imgKlein.Dispose()
        Next
    End Sub
End Class
