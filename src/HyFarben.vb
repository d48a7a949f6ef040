Imports System.Drawing

''' <summary>
''' The house colours.
''' </summary>
Public Class HyFarben
    Public HyGrün As Color = Color.FromArgb(40, 161, 68)
    Public HyGelb As Color = Color.FromArgb(255, 221, 0)
    ''' <summary>
    ''' Black at 80 %.
    ''' </summary>
    Public Schwarz80 As Color = Color.FromArgb(51, 51, 51)
    Public HyGrau As Color = Color.Gray
End Class
