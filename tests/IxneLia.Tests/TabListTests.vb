Imports IxneLia
Imports Xunit

''' <summary>The list fills and the row rules that the jobs rest on.</summary>
Public Class TabListTests

    ''' <summary>Cmd10 lays out a page's fields top to bottom, then left to right.</summary>
    <Fact>
    Public Sub FrmFldList_fills_the_page_filter_in_the_order_given()
        Sql("DELETE FROM FrmFld WHERE PageID IN (901, 902)")
        For Each p In {(901, "c", 20.0, 5.0), (901, "b", 10.0, 9.0), (901, "a", 10.0, 1.0), (902, "x", 0.0, 0.0)}
            Dim f As New Tab_FrmFld With {.PageID = p.Item1, .FldName = p.Item2, .Top = p.Item3, .Left = p.Item4}
            Assert.True(f.Insert())
        Next
        Dim l As New Tab_FrmFldList("PageID = 901", "`Top`, `Left`")
        Assert.True(l.OK)
        Assert.Equal({"a", "b", "c"}, l.Items.Select(Function(x) x.FldName).ToArray())
        Assert.Equal(9.0, l.Items(1).Left)
    End Sub

    ''' <summary>The OMD picture import links a picture only when ReadByFilter finds no row.</summary>
    <Fact>
    Public Sub ArtikelBilder_sets_NoMatch_after_a_miss()
        Sql("DELETE FROM ArtikelBilder WHERE IdentNr = 'TL''1'")
        Dim ab As New Tab_ArtikelBilder With {.IdentNr = "TL'1", .BildID = 41, .BildSize = 2.5}
        Assert.True(ab.Insert())
        Dim r As New Tab_ArtikelBilder
        Assert.True(r.ReadByFilter("BildID = 41 and IdentNr = 'TL''1'", ""))
        Assert.False(r.NoMatch)
        Assert.Equal(2.5, New Tab_ArtikelBilder(r.ID).BildSize)
        Assert.False(r.ReadByFilter("BildID = 42 and IdentNr = 'TL''1'", ""))
        Assert.True(r.NoMatch)
    End Sub

    ''' <summary>The OMD job's selling-price mode: the supplier's option, else the default.</summary>
    <Fact>
    Public Sub Get_Opt_gives_the_default_when_the_option_is_unset()
        Sql("DELETE FROM lfdnoptionen WHERE LFNr IN (9901, 9902)")
        Sql("INSERT INTO lfdnoptionen (LFNr, DNOptStdrdVK) VALUES (9901, 0), (9902, NULL)")
        Assert.Equal(0, Tab_lfdnoptionen.Get_Opt(9901, "DNOptStdrdVK", 2))
        Assert.Equal(2, Tab_lfdnoptionen.Get_Opt(9902, "DNOptStdrdVK", 2))
        Assert.Equal(2, Tab_lfdnoptionen.Get_Opt(9903, "DNOptStdrdVK", 2))
    End Sub
End Class
