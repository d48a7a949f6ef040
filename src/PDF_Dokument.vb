' Holds a serializable list of PDF_Dokument entries and TextFormat, which bundles the font, target
' rectangle, alignment, brushes, dash style and wrap flag that are handed to the text-drawing
' routine.
Imports System.Drawing
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Drawing.Layout

<Serializable()> Public Class PDF_Liste
	Inherits List(Of PDF_Dokument)
End Class

Public Class TextFormat
	Implements ICloneable
	Public objFont As XFont
	Public rectPosition As XRect
	Public Alignment As XParagraphAlignment
	Public brushText As XSolidBrush
	Public brushBack As XBrush = Nothing
	Public Unterstreichen As XDashStyle
	Public bZeilenumbruch As Boolean

	Public Sub New()
		brushText = New XSolidBrush(XColor.FromArgb(Color.Black.R, Color.Black.G, Color.Black.B))
		Alignment = XParagraphAlignment.Left
		rectPosition = New XRect(0, 0, 10, 10)
		objFont = New XFont("Arial", 10, XFontStyleEx.Regular)
		Unterstreichen = XDashStyle.Custom
		bZeilenumbruch = False

	End Sub

	''' <summary>
	''' MemberwiseClone copies the XRect value, but the clone shares the same font and brush objects
	''' with its source.
	''' </summary>
	Public Function Clone() As Object Implements ICloneable.Clone
		Return Me.MemberwiseClone()
	End Function
End Class
