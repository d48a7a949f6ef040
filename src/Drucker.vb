''' <summary>
''' Prints through the system's print command lp.
''' </summary>
Public Class Drucker
    ''' <summary>
    ''' Hands the PDF file to lp and waits until lp has taken it.
    ''' </summary>
    Public Sub Drucken(strFileName As String)
        Using objLp As Process = Process.Start(New ProcessStartInfo("lp", """" & strFileName & """") With {.UseShellExecute = False})
            objLp.WaitForExit()
        End Using
    End Sub
End Class
