Public Class IniFileTests
    <Fact>
    Public Sub RoundTripThroughTwoSections()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ini" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        ' Callers build paths with backslashes, as Handlers does with "config\<name>.ini".
        Dim ini As New IniFile(folder & "\program.ini")
        Assert.True(ini.setIniParameter("Cluster", "TransClusterURL", "http://localhost/a"))
        ini.writeIniParameter("Handlers", "HandlerList", "one,two")
        ini.writeIniParameter("Cluster", "Other", "x")
        Assert.Equal("http://localhost/a", ini.getIniParameter("Cluster", "TransClusterURL"))
        Assert.Equal("one,two", ini.getIniParameter("Handlers", "HandlerList"))
        Assert.Null(ini.getIniParameter("Handlers", "Missing"))
        Assert.True(ini.setIniParameter("Cluster", "TransClusterURL", Nothing))
        Assert.Null(ini.getIniParameter("Cluster", "TransClusterURL"))
        Assert.Equal("x", ini.getIniParameter("Cluster", "Other"))
    End Sub
End Class
