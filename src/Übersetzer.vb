' Loads a tab-separated translation table from an embedded resource and looks up German texts in
' it. New creates the dictionary, and Init must run afterwards to fill it, keyed by the German
' column. The Sprache property then selects which column Uebersetze returns, while Uebersetze_In
' reads any given language. Both fall back to the German text or to an empty string when no
' translation exists.
Imports PdfSharp
Imports PdfSharp.Drawing
Imports System.Globalization

Public Class Übersetzer

#Region "aufzählung Sprachen"
	Public Enum Sprachen
		deutsch = 0
		englisch = 1
		französisch = 2
		spanisch = 3
		japanisch = 4
		italienisch = 5
		russisch = 6
		schwedisch = 7
	End Enum

#End Region

#Region "Struktur"
	Public Structure Übersetzungen
		Dim strMyDeutsch As String
		Dim strMyEnglisch As String
		Dim strMyFranzösich As String
		Dim strMySpanisch As String
		Dim strMyJapanisch As String
		Dim strMyItalienisch As String
		Dim strMySchwedisch As String
		Dim strMyRussisch As String
		Dim strMyName As String
	End Structure

#End Region

#Region "Variablen"

	Private objMySprache As Sprachen


	''' <summary>
	''' Set only by Init or the strCulture setter, so reading strCulture before either of them
	''' throws.
	''' </summary>
	Private Cultureinfo As CultureInfo

	''' <summary>
	''' Keyed by the German text; each value holds every language column plus the row's name.
	''' </summary>
	Public dicMySprache As Dictionary(Of String, Übersetzungen)
#End Region


	Property Sprache() As Sprachen
		Get
			Return objMySprache
		End Get

		Set(value As Sprachen)
			objMySprache = value
		End Set
	End Property


	Property strCulture As String
		Get
			Return Cultureinfo.Name
		End Get

		Set(value As String)
			Cultureinfo = New CultureInfo(value)
		End Set
	End Property


	Public Sub Init()
		Dim readText As String = My.Resources.Sprache
		' Lines are split on CR only, so each line after the first still begins with the LF that
		' is stripped from the name column below.
		Dim arrZeilen As String() = readText.Split(vbCr)                 'Array mit Zeilen erstellen


		Cultureinfo = New CultureInfo("de-DE")
		' The loop starts at 1 to skip the header line and stops one before the last split part,
		' which is never read. Every line needs at least nine tab-separated columns, or the
		' indexing throws.
		For i = 1 To UBound(arrZeilen) - 1
			Dim arrSpalte As String() = arrZeilen(i).Split(vbTab)
			Dim objTemp As New Übersetzungen
			If IsNothing(arrSpalte(0).ToString) = False Then
				objTemp.strMyName = arrSpalte(0).ToString
			Else
				objTemp.strMyName = ""
			End If
			objTemp.strMyName = objTemp.strMyName.Replace(vbLf, "")
			' The column order is name, German, English, French, Spanish, Japanese, Italian,
			' Russian, Swedish.
			objTemp.strMyDeutsch = arrSpalte(1).ToString
			If IsNothing(arrSpalte(2).ToString) = False Then
				objTemp.strMyEnglisch = arrSpalte(2).ToString
			Else
				objTemp.strMyEnglisch = ""
			End If
			If IsNothing(arrSpalte(3).ToString) = False Then
				objTemp.strMyFranzösich = arrSpalte(3).ToString
			Else
				objTemp.strMyFranzösich = ""
			End If
			If IsNothing(arrSpalte(4).ToString) = False Then
				objTemp.strMySpanisch = arrSpalte(4).ToString
			Else
				objTemp.strMySpanisch = ""
			End If
			If IsNothing(arrSpalte(5).ToString) = False Then
				objTemp.strMyJapanisch = arrSpalte(5).ToString
			Else
				objTemp.strMyJapanisch = ""
			End If
			If IsNothing(arrSpalte(6).ToString) = False Then
				objTemp.strMyItalienisch = arrSpalte(6).ToString
			Else
				objTemp.strMyItalienisch = ""
			End If
			If IsNothing(arrSpalte(7).ToString) = False Then
				objTemp.strMyRussisch = arrSpalte(7).ToString
			Else
				objTemp.strMyRussisch = ""
			End If
			If IsNothing(arrSpalte(8).ToString) = False Then
				objTemp.strMySchwedisch = arrSpalte(8).ToString
			Else
				objTemp.strMySchwedisch = ""
			End If
			' The first row for a German text wins; later duplicates, and keys already present
			' from an earlier Init call, are skipped.
			If dicMySprache.ContainsKey(arrSpalte(1).ToString) = False Then
				Try
					dicMySprache.Add(arrSpalte(1).ToString, objTemp)
				Catch ex As Exception
				End Try

			End If


		Next
	End Sub

	Public Sub New()
		dicMySprache = New Dictionary(Of String, Übersetzungen)


	End Sub

#Region "Privat-ALT"
	''' <summary>
	''' An empty German text yields an empty string in any language; the English return after the
	''' Select is reached only for values outside the enum.
	''' </summary>
	Private Function GetTextSprache(ByVal strDeutsch As String, stcÜbersetzungen As Übersetzungen, ByVal objSprache As Sprachen) As String
		If strDeutsch = "" Then Return ""
		Select Case objSprache
			Case Sprachen.deutsch
				Return stcÜbersetzungen.strMyDeutsch
			Case Sprachen.englisch
				Return stcÜbersetzungen.strMyEnglisch
			Case Sprachen.französisch
				Return stcÜbersetzungen.strMyFranzösich
			Case Sprachen.spanisch
				Return stcÜbersetzungen.strMySpanisch
			Case Sprachen.japanisch
				Return stcÜbersetzungen.strMyJapanisch
			Case Sprachen.italienisch
				Return stcÜbersetzungen.strMyItalienisch
			Case Sprachen.russisch
				Return stcÜbersetzungen.strMyRussisch
			Case Sprachen.schwedisch
				Return stcÜbersetzungen.strMySchwedisch
		End Select
		Return stcÜbersetzungen.strMyEnglisch
	End Function
#End Region

	''' <summary>
	''' Scans the keys for an exact match. For an unknown text the default structure is kept, whose
	''' name is Nothing, since IsNothing on a structure is False.
	''' </summary>
	Public Function GetName(ByVal strDeutsch As String) As String
		Dim Temp As New Übersetzungen

		For Each item As String In dicMySprache.Keys
			If item = strDeutsch Then
				Temp = dicMySprache.Item(item)
				Exit For
			End If
		Next

		If IsNothing(Temp) = True Then Return ""

		Return Temp.strMyName
	End Function
#Region "Methoden"
	''' <summary>
	''' Nothing returns Nothing; a known text gives its translation in Sprache, and an unknown text
	''' comes back unchanged.
	''' </summary>
	Public Function Uebersetze(ByVal strText As String) As String
		Dim strÜbersetzung As String = strText

		If IsNothing(strText) Then
			Exit Function
		End If

		If dicMySprache.ContainsKey(strText) Then
			strÜbersetzung = GetTextSprache(strText, dicMySprache.Item(strText), objMySprache)
		Else
			strÜbersetzung = strText
		End If


		' An empty translation falls back to the German column, so with Sprache schwedisch and an
		' empty Swedish cell the German text is returned.
		If strÜbersetzung = "" Then
			strÜbersetzung = Uebersetze_In(strText, Sprachen.deutsch, Sprachen.deutsch)
		End If

		Return strÜbersetzung

	End Function

	Public Function Uebersetze_In(strTextDeutsch As String, ByVal objSprache As Sprachen, Optional enDefault As Sprachen = Sprachen.deutsch) As String
		Dim strÜbersetzung As String = ""

		If IsNothing(strTextDeutsch) Then
			Return strÜbersetzung
		End If

		If dicMySprache.ContainsKey(strTextDeutsch) = True Then
			strÜbersetzung = GetTextSprache(strTextDeutsch, dicMySprache.Item(strTextDeutsch), objSprache)
		Else
			' An unknown text with the German default returns "", with another default the text
			' itself, as the table has no translation of it.
			If enDefault = Sprachen.deutsch Then

			Else
				strÜbersetzung = strTextDeutsch
			End If
		End If
		Return strÜbersetzung
	End Function


	''' <summary>
	''' Any exception from the release, such as for an object that is not a COM wrapper, is
	''' swallowed, and a full collection runs in every case; setting obj changes only the local
	''' parameter.
	''' </summary>
	Private Sub releaseObject(ByVal obj As Object)
		Try
			System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
			obj = Nothing
		Catch ex As Exception
			obj = Nothing
		Finally
			GC.Collect()
		End Try
	End Sub
#End Region
End Class
