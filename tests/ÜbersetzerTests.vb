Imports Xunit

Public Class ÜbersetzerTests
    ''' <summary>
    ''' Init fills dicMySprache and strCulture, so lookups need it first.
    ''' </summary>
    Private Function Geladen() As Übersetzer
        Dim objÜbersetzer As New Übersetzer
        objÜbersetzer.Init()
        Return objÜbersetzer
    End Function

    <Fact>
    Sub Init_liest_jede_Zeile_mit_ihren_Spalten()
        Dim objÜbersetzer = Geladen()
        ' The table has 58 rows after Init, and the culture is German.
        Assert.Equal(58, objÜbersetzer.dicMySprache.Count)
        Assert.Equal("de-DE", objÜbersetzer.strCulture)
        ' Column 7 is Russian, column 8 Swedish.
        Assert.Equal("Предохранитель", objÜbersetzer.Uebersetze_In("Sicherung", Übersetzer.Sprachen.russisch))
        Assert.Equal("Säkring", objÜbersetzer.Uebersetze_In("Sicherung", Übersetzer.Sprachen.schwedisch))
        Assert.Equal("Scheda principale", objÜbersetzer.Uebersetze_In("Hauptplatine", Übersetzer.Sprachen.italienisch))
        ' An unknown word gives an empty string, but naming a language as third argument makes it
        ' come back unchanged.
        Assert.Equal("", objÜbersetzer.Uebersetze_In("Unbekannt", Übersetzer.Sprachen.englisch))
        Assert.Equal("Unbekannt", objÜbersetzer.Uebersetze_In("Unbekannt", Übersetzer.Sprachen.englisch, Übersetzer.Sprachen.englisch))
    End Sub

    <Fact>
    Sub Uebersetze_faellt_auf_Deutsch_und_auf_den_Text_zurueck()
        Dim objÜbersetzer = Geladen()
        objÜbersetzer.Sprache = Übersetzer.Sprachen.englisch
        Assert.Equal("Main board", objÜbersetzer.Uebersetze("Hauptplatine"))
        ' Uebersetze returns the input for an unknown word and Nothing for Nothing.
        Assert.Equal("Unbekannt", objÜbersetzer.Uebersetze("Unbekannt"))
        Assert.Null(objÜbersetzer.Uebersetze(Nothing))
        ' A row whose English is empty makes Uebersetze fall back to the German text rather than
        ' return an empty string.
        objÜbersetzer.dicMySprache.Add("Ohne Englisch", New Übersetzer.Übersetzungen With {.strMyDeutsch = "Ohne Englisch", .strMyEnglisch = ""})
        Assert.Equal("Ohne Englisch", objÜbersetzer.Uebersetze("Ohne Englisch"))
    End Sub

    <Fact>
    Sub GetName_gibt_den_Namen_ohne_Zeilenvorschub()
        Dim objÜbersetzer = Geladen()
        Assert.Equal("Anschluss_Kundenseite", objÜbersetzer.GetName("Anschluss Kundenseite"))
        ' GetName gives Nothing for an unknown word, not the word itself; spaces in a known one
        ' become underscores.
        Assert.Null(objÜbersetzer.GetName("Unbekannt"))
    End Sub
End Class
