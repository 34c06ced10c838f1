Imports AlbeTo.INIWriterReaderEngine

Public Class IniTests

    <Theory>
    <InlineData(ConversionMode.None)>
    <InlineData(ConversionMode.Mask)>
    <InlineData(ConversionMode.Encrypt)>
    Public Sub PerUserSettingReadsBackInEachMode(ByVal mode As ConversionMode)
        ' The per-user folder follows XDG_CONFIG_HOME here, so the settings file goes to a temp folder.
        Dim saved As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", NewTempFolder())
        Try
            WriteIniValue("Volume", "Hi there 7", mode)
            Assert.Equal("Hi there 7", ReadIniValue("Volume", mode))
            ' The id suffix has no separator: the file sits beside the per-user folder, not in it.
            Dim text As String = File.ReadAllText(FileIO.SpecialDirectories.CurrentUserApplicationData & ResourceStrings.GetString(-1015026940))
            Dim stored As Func(Of String, String) = Function(s) If(mode = ConversionMode.Mask, StringModificationEngine.UnmaskRawText(s), If(mode = ConversionMode.Encrypt, CStr(StringModificationEngine.EncryptText(s, 99)), s))
            Assert.Contains(stored("Volume") & "=" & stored("Hi there 7"), text)
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", saved)
        End Try
    End Sub

    <Fact>
    Public Sub IniEntryWrittenByRequestReadsBack()
        Dim folder As String = NewTempFolder()
        ' As on Windows, the backslash is a directory separator; a second write replaces the value.
        Dim ini As String = folder & "\game.ini"
        WriteIniEntry(New IniWriteRequest("Video", "800", "Width", ini))
        WriteIniEntry(New IniWriteRequest("Video", "1024", "Width", ini))
        ' Section and key match without regard to case; a missing key gives the empty default.
        Dim request As New IniReadRequest("VIDEO", "width", ini)
        Assert.Equal("1024", ReadIniEntry(request))
        request.Property = "Height"
        Assert.Equal("", ReadIniEntry(request))
        Assert.Equal({"[Video]", "Width=1024"}, File.ReadAllLines(Path.Combine(folder, "game.ini")))
    End Sub

    <Fact>
    Public Sub IniDocumentSavesAndLoadsSections()
        Dim ini As String = Path.Combine(NewTempFolder(), "layout.ini")
        Dim doc As New IniDocument
        For Each name As String In {"Hud", "Menu"}
            doc.AddSection(name)
            Dim section As IniSection = doc.GetSection(name)
            section.SubSection.AddRange({name & "A", name & "B"})
            section.Row.AddRange({"r0", "r1", "r2"})
            For sb = 0 To 1 : For rw = 0 To 2 : section.Item(sb, rw).Value = name & sb & rw : Next : Next
        Next
        doc.SaveToFile(ini)

        Dim loaded As New IniDocument(ini)
        Assert.Equal(2, loaded.GetSections().Count)
        For s = 0 To 1
            Dim a As IniSection = doc.GetSectionAt(s), b As IniSection = loaded.GetSectionAt(s)
            Assert.Equal(a.Name, b.Name)
            Assert.Equal(a.SubSection, b.SubSection)
            Assert.Equal(a.Row, b.Row)
            For sb = 0 To 1 : For rw = 0 To 2 : Assert.Equal(a.Item(sb, rw).Value, b.Item(sb, rw).Value) : Next : Next
        Next

        ' An unknown name finds a new unnamed section and removes nothing.
        Assert.Equal("", loaded.GetSection("Nope").Name)
        loaded.RemoveSection("Nope")
        loaded.RemoveSection("Hud")
        ' Save goes back to the loaded file; its lone RevokeFileIOPermission does not stop it.
        loaded.Save()
        Dim again As New IniDocument(ini)
        Assert.Equal({"Menu"}, again.GetSections().Select(Function(x) x.Name))
        Assert.Equal("Menu12", again.GetSection("Menu").Item(1, 2).Value)
    End Sub

    <Fact>
    Public Sub IniEntryBufferSavesItsEntries()
        ' The buffer's first field names the file, its second the section AddEntry writes to.
        Dim folder As String = NewTempFolder()
        Dim ini As String = Path.Combine(folder, "a.ini"), other As String = Path.Combine(folder, "b.ini")
        Dim buffer As New IniEntryBuffer(ini, "Video")
        buffer.AddEntry("Width", "800")
        buffer.AddEntryWithSection("Audio", "Volume", 7)
        buffer.SaveEntries(True)
        Assert.Equal("800", ReadIniEntry(New IniReadRequest("Video", "Width", ini)))
        Assert.Equal("7", ReadIniEntry(New IniReadRequest("Audio", "Volume", ini)))

        ' A Mask buffer masks section, key and value; a Mask read gives them back.
        Dim masked As New IniEntryBuffer(other, "Video", ConversionMode.Mask)
        masked.AddEntry("Width", "800")
        masked.SaveEntries(False)
        Assert.DoesNotContain("Width", File.ReadAllText(other))
        Dim request As New IniReadRequest("Video", "Width", other)
        request.PropertyMode = ConversionMode.Mask : request.SectionMode = ConversionMode.Mask : request.ValueMode = ConversionMode.Mask
        Assert.Equal("800", ReadIniEntry(request))

        ' Nothing is left to write after a save that clears, after Clear, or while KeyName is blank.
        File.Delete(ini) : File.Delete(other)
        buffer.SaveEntries(False)
        masked.Clear()
        masked.SaveEntries(False)
        buffer.KeyName = " "
        buffer.AddEntry("Depth", "1")
        buffer.SaveEntries(False)
        Assert.False(File.Exists(ini) Or File.Exists(other))
        ' A document never loaded or saved has no file: Save writes nothing.
        Call New IniDocument().Save()
    End Sub

End Class
