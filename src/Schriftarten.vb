Imports System.IO
Imports PdfSharp.Fonts

''' <summary>
''' Hands PDFsharp the font files, which it finds none of itself under Mono: Arial, the family the
''' documents are written in, is taken from Liberation Sans (Debian's fonts-liberation), which has
''' Arial's metrics.
''' </summary>
Public Class Schriftarten
    Implements IFontResolver

    Private Const cOrdner = "/usr/share/fonts/truetype/liberation/"

    Public Function ResolveTypeface(familyName As String, isBold As Boolean, isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
        If Not familyName.Equals("Arial", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Return New FontResolverInfo("LiberationSans-" & If(isBold, If(isItalic, "BoldItalic", "Bold"), If(isItalic, "Italic", "Regular")))
    End Function

    Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
        Return File.ReadAllBytes(cOrdner & faceName & ".ttf")
    End Function
End Class
