Imports Xunit

Public Class LibGlobalTests
    <Fact>
    Sub GetTyp_findet_die_Gruppe_in_ihrer_Reihenfolge()
        Dim objLib As New Lib_Global
        Assert.Equal("HKDB", objLib.GetTyp("FLH-10-A"))
        Assert.Equal("HKDB", objLib.GetTyp("X-MSH"))
        Assert.Equal("ELDB", objLib.GetTyp("SLE-20-B"))
        Assert.Equal("XPS", objLib.GetTyp("HPS-30-C"))
        ' An article number that fits no group, and Nothing, both give an empty string rather than
        ' an error.
        Assert.Equal("", objLib.GetTyp("ABC-1"))
        Assert.Equal("", objLib.GetTyp(Nothing))
        ' The first group that matches wins: heater before electrode before XPS.
        Assert.Equal("HKDB", objLib.GetTyp("LPS-FLE-SLH"))
        Assert.Equal("ELDB", objLib.GetTyp("HPS-MSE"))
    End Sub

    <Fact>
    Sub FixFileName_ersetzt_jedes_verbotene_Zeichen()
        ' Holds one each of backslash, slash, colon, star, question mark, quote, less-than,
        ' greater-than and pipe; the dot before pdf is not among them and must stay.
        Dim strName As String = "A\B/C:D*E?F""G<H>I|J.pdf"
        Dim objLib As New Lib_Global
        objLib.FixFileName(strName)
        Assert.Equal("A_B_C_D_E_F_G_H_I_J.pdf", strName)
    End Sub
End Class
