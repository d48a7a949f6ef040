' Stand-in for Excel, a host program that the library reaches through COM, which is not to be
' had here. It holds only the members that ZALRAVIO calls and hands their work to ClosedXML:
' workbooks are real .xlsx files, read and written in memory as Excel would.
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlHAlign
        xlHAlignLeft
    End Enum

    Public Enum XlVAlign
        xlVAlignTop
    End Enum

    Public Class Application
        Public DisplayAlerts As Boolean = True
        Public Visible As Boolean
        Public UserControl As Boolean
        Public ReadOnly Workbooks As New Workbooks

        ''' <summary>
        ''' Closes every workbook that is still open, as Excel does when it ends.
        ''' </summary>
        Public Sub Quit()
            For Each objMappe In Workbooks.lstMappen
                objMappe.Close()
            Next
        End Sub
    End Class

    Public Class Workbooks
        Friend ReadOnly lstMappen As New List(Of Workbook)

        Public Function Open(Filename As String) As Workbook
            lstMappen.Add(New Workbook(New XLWorkbook(Filename)))
            Return lstMappen.Last
        End Function

        ''' <summary>
        ''' A new workbook holds one empty sheet.
        ''' </summary>
        Public Function Add() As Workbook
            lstMappen.Add(New Workbook(New XLWorkbook))
            lstMappen.Last.Sheets.Add()
            Return lstMappen.Last
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly objMappe As XLWorkbook
        Public ReadOnly Sheets As Sheets

        Friend Sub New(objXLMappe As XLWorkbook)
            objMappe = objXLMappe
            Sheets = New Sheets(objMappe)
        End Sub

        Public Sub SaveAs(Filename As String)
            objMappe.SaveAs(Filename)
        End Sub

        Public Sub Close()
            objMappe.Dispose()
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly objMappe As XLWorkbook

        Friend Sub New(objXLMappe As XLWorkbook)
            objMappe = objXLMappe
        End Sub

        ''' <summary>
        ''' Counts from 1, as Excel does.
        ''' </summary>
        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                Return New Worksheet(objMappe.Worksheet(CInt(Index)))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return objMappe.Worksheets.Count
            End Get
        End Property

        ''' <summary>
        ''' Inserts a new sheet before the first one and names it after the next free number.
        ''' </summary>
        Public Function Add() As Worksheet
            Dim intNummer As Integer = Count + 1
            While objMappe.Worksheets.Contains("Tabelle" & intNummer)
                intNummer += 1
            End While
            Return New Worksheet(objMappe.Worksheets.Add("Tabelle" & intNummer, 1))
        End Function
    End Class

    Public Class Worksheet
        Private ReadOnly objBlatt As IXLWorksheet

        Friend Sub New(objXLBlatt As IXLWorksheet)
            objBlatt = objXLBlatt
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return objBlatt.Name
            End Get
        End Property

        ''' <summary>
        ''' The whole sheet, so that Cells(r, c) counts from A1.
        ''' </summary>
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(objBlatt.AsRange)
            End Get
        End Property

        ''' <summary>
        ''' From the first to the last cell that holds something now, in memory; A1 on an empty
        ''' sheet.
        ''' </summary>
        Public ReadOnly Property UsedRange As Range
            Get
                Return New Range(If(objBlatt.RangeUsed, objBlatt.Range(1, 1, 1, 1)))
            End Get
        End Property

        Public ReadOnly Property Range(Cell1 As Object, Cell2 As Object) As Range
            Get
                Return New Range(objBlatt.Range(CType(Cell1, Range).objBereich.FirstCell, CType(Cell2, Range).objBereich.LastCell))
            End Get
        End Property

        Public Sub Delete()
            objBlatt.Delete()
        End Sub
    End Class

    Public Class Range
        Friend ReadOnly objBereich As IXLRange
        Private bZeilen As Boolean

        Friend Sub New(objXLBereich As IXLRange)
            objBereich = objXLBereich
        End Sub

        ''' <summary>
        ''' The cell at row and column counted from 1 within this range; setting it sets that
        ''' cell's value.
        ''' </summary>
        Default Public Property Item(RowIndex As Object, ColumnIndex As Object) As Object
            Get
                Return New Range(objBereich.Cell(CInt(RowIndex), CInt(ColumnIndex)).AsRange)
            End Get
            Set(value As Object)
                CType(Item(RowIndex, ColumnIndex), Range).Value = value
            End Set
        End Property

        ''' <summary>
        ''' One cell gives its value (Nothing when empty); several cells give a two-dimensional
        ''' Object array counted from 1, rows first.
        ''' </summary>
        Public Property Value As Object
            Get
                If objBereich.RowCount = 1 And objBereich.ColumnCount = 1 Then Return Wert(objBereich.FirstCell)
                Dim arrWerte As Array = Array.CreateInstance(GetType(Object), {objBereich.RowCount, objBereich.ColumnCount}, {1, 1})
                For intZeile = 1 To objBereich.RowCount
                    For intSpalte = 1 To objBereich.ColumnCount
                        arrWerte.SetValue(Wert(objBereich.Cell(intZeile, intSpalte)), intZeile, intSpalte)
                    Next
                Next
                Return arrWerte
            End Get
            Set(value As Object)
                objBereich.Value = XLCellValue.FromObject(value, Nothing)
            End Set
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(objBereich) With {.bZeilen = True}
            End Get
        End Property

        ''' <summary>
        ''' Rows in the range given by Rows, cells otherwise.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return If(bZeilen, objBereich.RowCount, objBereich.RowCount * objBereich.ColumnCount)
            End Get
        End Property

        Public WriteOnly Property ColumnWidth As Double
            Set(value As Double)
                For Each objSpalte In objBereich.Columns
                    objSpalte.WorksheetColumn.Width = value
                Next
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(objBereich.Style.Font)
            End Get
        End Property

        Public WriteOnly Property HorizontalAlignment As XlHAlign
            Set(value As XlHAlign)
                If value = XlHAlign.xlHAlignLeft Then objBereich.Style.Alignment.Horizontal = XLAlignmentHorizontalValues.Left
            End Set
        End Property

        Public WriteOnly Property VerticalAlignment As XlVAlign
            Set(value As XlVAlign)
                If value = XlVAlign.xlVAlignTop Then objBereich.Style.Alignment.Vertical = XLAlignmentVerticalValues.Top
            End Set
        End Property

        Public WriteOnly Property WrapText As Boolean
            Set(value As Boolean)
                objBereich.Style.Alignment.WrapText = value
            End Set
        End Property

        Public WriteOnly Property ShrinkToFit As Boolean
            Set(value As Boolean)
                objBereich.Style.Alignment.ShrinkToFit = value
            End Set
        End Property

        ''' <summary>
        ''' A cell's value as Excel hands it to a caller: text as String, numbers as Double, an
        ''' empty cell as Nothing.
        ''' </summary>
        Private Shared Function Wert(objZelle As IXLCell) As Object
            Dim objWert As XLCellValue = objZelle.Value
            Select Case objWert.Type
                Case XLDataType.Blank : Return Nothing
                Case XLDataType.Text : Return objWert.GetText
                Case XLDataType.Number : Return objWert.GetNumber
                Case XLDataType.Boolean : Return objWert.GetBoolean
                Case XLDataType.DateTime : Return objWert.GetDateTime
                Case Else : Return objWert.ToString
            End Select
        End Function
    End Class

    Public Class Font
        Private ReadOnly objSchrift As IXLFont

        Friend Sub New(objXLSchrift As IXLFont)
            objSchrift = objXLSchrift
        End Sub

        Public WriteOnly Property Name As String
            Set(value As String)
                objSchrift.FontName = value
            End Set
        End Property

        Public WriteOnly Property Size As Double
            Set(value As Double)
                objSchrift.FontSize = value
            End Set
        End Property

        Public WriteOnly Property Bold As Boolean
            Set(value As Boolean)
                objSchrift.Bold = value
            End Set
        End Property
    End Class

End Namespace
