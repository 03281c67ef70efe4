''' <summary>
''' Writes keys through clsIniFile into a newly created settings file and checks that section and
''' key names match in any letter case, so a second write with different casing replaces the first
''' key rather than adding a line. It also checks that a key missing from its section, or a section
''' missing altogether, returns the supplied default.
''' </summary>
Public Class IniFileTests
    <Fact>
    Public Sub IniStore_CreatesTheFile_MatchesSectionsAndKeysInAnyCase_AndFallsBackToTheDefault()
        Directory.CreateDirectory(Path.GetDirectoryName(clsIniFile.iniFilePath))
        File.Delete(clsIniFile.iniFilePath)
        Assert.False(clsIniFile.iniFileExists())

        clsIniFile.SetIniValue("AddIn Settings", "SupportEmail", "first@acme.example")
        clsIniFile.SetIniValue("ADDIN SETTINGS", "supportemail", "second@acme.example")
        clsIniFile.SetIniValue("Local", "Port", "8080")

        Assert.True(clsIniFile.iniFileExists())
        Assert.Equal("second@acme.example", clsIniFile.GetIniValue("addin settings", "SUPPORTEMAIL"))
        Assert.Equal("8080", clsIniFile.GetIniValue("Local", "Port"))
        Assert.Equal("none", clsIniFile.GetIniValue("Local", "SupportEmail", "none"))
        Assert.Equal("none", clsIniFile.GetIniValue("Missing", "Port", "none"))
        Assert.Equal(1, File.ReadAllLines(clsIniFile.iniFilePath).Count(Function(line) line.ToLower().StartsWith("supportemail=")))
    End Sub
End Class
