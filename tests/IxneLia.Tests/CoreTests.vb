Imports System.Drawing
Imports Xunit

''' <summary>The first jobs (JSON, images, settings) and the helper rules they rest on.</summary>
Public Class CoreTests

    <Fact>
    Public Sub Json_2Xml_writes_the_json_under_the_root()
        ' Json_2Xml turns each property of the JSON object into a child element of the root named
        ' by the third argument. The nested object "kunde" becomes a nested element, and the
        ' boolean true is written as the text "true".
        Dim d = NewFolder()
        IO.File.WriteAllText(d & "a.json", "{""kunde"":{""name"":""Müller"",""nr"":7},""aktiv"":true}")
        Dim j As New IxneLia.Cmd06_Json
        Assert.True(j.Json_2Xml(d & "a.json", d & "a.xml", "root"))
        Dim x = XDocument.Load(d & "a.xml")
        Assert.Equal("Müller", x.Root.Element("kunde").Element("name").Value)
        Assert.Equal("true", x.Root.Element("aktiv").Value)
    End Sub

    <Fact>
    Public Sub Json_Format_indents_an_object_and_refuses_an_array()
        Dim j As New IxneLia.Cmd06_Json
        ' Json_Format indents with two spaces after an LF line break, so the output has a newline
        ' followed by two spaces before "a". Res.par0 carries the outcome of the call last made on
        ' this object, "OK" or "Error".
        Assert.Contains(vbLf & "  ""a"": 1", j.Json_Format("{""a"":1}"))
        Assert.Equal("OK", j.Res.par0)
        ' A top-level array is refused: the call returns an empty string and sets Res.par0 to
        ' "Error" on the same object j.
        Assert.Equal("", j.Json_Format("[1,2]"))
        Assert.Equal("Error", j.Res.par0)
        Dim d = NewFolder()
        IO.File.WriteAllText(d & "in.json", "{""b"":[1,2]}")
        ' The file variant reads the file, indents it and writes the result. The nested array
        ' stays an array.
        Assert.True(j.Json_FileFormat(d & "in.json", d & "out.json"))
        Assert.Contains("""b"": [", IO.File.ReadAllText(d & "out.json"))
        ' An array: the job reports the error and writes nothing.
        IO.File.WriteAllText(d & "bad.json", "[1,2]")
        Assert.False(j.Json_FileFormat(d & "bad.json", d & "bad.out.json"))
        Assert.Equal("Error", j.Res.par0)
        Assert.False(IO.File.Exists(d & "bad.out.json"))
    End Sub

    <Fact>
    Public Sub BMP_FileVerkleinern_scales_the_longer_edge_and_never_enlarges()
        Dim d = NewFolder()
        Using b As New Bitmap(400, 200)
            b.Save(d & "in.jpg", Imaging.ImageFormat.Jpeg)
        End Using
        ' Worked example: 400x200 with a limit of 100 on the longer edge gives a factor of
        ' 100/400, so the result is 100x50. The .png target turns the JPEG source into a PNG file.
        Dim r = IxneLia.Cmd09_BMP.BMP_FileVerkleinern(d & "in.jpg", d & "out.png", 100)
        Assert.Equal("OK", r.par0)
        Using b As New Bitmap(d & "out.png")
            Assert.Equal(New Size(100, 50), b.Size)
            Assert.Equal(Imaging.ImageFormat.Png, b.RawFormat)
        End Using
        ' Larger than the picture: the same extension is copied unchanged.
        Assert.Equal("OK", IxneLia.Cmd09_BMP.BMP_FileVerkleinern(d & "in.jpg", d & "same.jpg", 1000).par0)
        ' The limit of 1000 is larger than 400, so nothing is scaled. The bytes are identical,
        ' which shows the file was copied and not encoded again.
        Assert.Equal(IO.File.ReadAllBytes(d & "in.jpg"), IO.File.ReadAllBytes(d & "same.jpg"))
    End Sub

    <Fact>
    Public Sub BMP_FileRotate90R_turns_the_picture()
        Dim d = NewFolder()
        Using b As New Bitmap(40, 20)
            ' The red top-left pixel shows which way the picture turned.
            b.SetPixel(0, 0, Color.Red)
            b.Save(d & "in.png", Imaging.ImageFormat.Png)
        End Using
        Assert.Equal("OK", IxneLia.Cmd09_BMP.BMP_FileRotate90R(d & "in.png", d & "out.bmp").par0)
        Using b As New Bitmap(d & "out.bmp")
            Assert.Equal(New Size(20, 40), b.Size)
            ' Turning right makes 40x20 into 20x40. The top-left pixel (0,0) ends up at the
            ' top-right corner, which is (19,0) in an image 20 wide.
            Assert.Equal(Color.Red.ToArgb(), b.GetPixel(19, 0).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub Settings_round_trip_through_the_database()
        ' A quote and a backslash come back unchanged, so neither is read as SQL syntax or as an
        ' escape.
        Assert.True(IxneLia.Tab_Stdrdwerte.setWert("TestWert", "a'b\c"))
        Assert.Equal("a'b\c", IxneLia.Tab_Stdrdwerte.getWert("TestWert"))
        Assert.True(IxneLia.Tab_Stdrdwerte.setWert("HTMLRichtext", "1"))
        Assert.True(IxneLia.Tab_Stdrdwerte.getBool("HTMLRichtext"))
        ' An unknown key gives False from getBool and an empty string from getWert, not an error.
        Assert.False(IxneLia.Tab_Stdrdwerte.getBool("GibtEsNicht"))
        Assert.Equal("", IxneLia.Tab_Stdrdwerte.getWert("GibtEsNicht"))
        ' A value longer than the column is cut to its 250 characters.
        IxneLia.Tab_Stdrdwerte.setWert("TestLang", New String("x"c, 300))
        ' 300 characters go in and 250 come back. The return value of setWert is not checked here.
        Assert.Equal(250, IxneLia.Tab_Stdrdwerte.getWert("TestLang").Length)
    End Sub

    <Fact>
    Public Sub INI_values_and_AppErrors_are_read_from_the_database()
        ' Removing the group first lets the test run again and again on the same database.
        Sql("DELETE FROM INI WHERE Grp = 'Test'")
        Sql("INSERT INTO INI (Grp, Var, Wert) VALUES ('Test', 'Pfad', @p0)", "C:\Daten")
        Assert.Equal("C:\Daten", IxneLia.Tab_INI.getWert("Test", "Pfad"))
        ' AppErrors is emptied so that ErrRec_exists can only find the rows inserted here.
        Sql("DELETE FROM AppErrors")
        Sql("INSERT INTO AppErrors (ErrText) VALUES (@p0)", "Fehler 'x'")
        ' The match is on the exact text, including the single quotes.
        Assert.True(IxneLia.Tab_AppError.ErrRec_exists("Fehler 'x'"))
        Assert.False(IxneLia.Tab_AppError.ErrRec_exists("anderer Fehler"))
        ' a backslash is a character of the text, not an escape of the SQL string
        Sql("INSERT INTO AppErrors (ErrText) VALUES (@p0), (@p1)", "Pfad C:\Temp\neu nicht gefunden", "Pfad C:\")
        Assert.True(IxneLia.Tab_AppError.ErrRec_exists("Pfad C:\Temp\neu nicht gefunden"))
        Assert.True(IxneLia.Tab_AppError.ErrRec_exists("Pfad C:\"))
    End Sub
End Class
