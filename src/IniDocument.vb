' Keeps a list of IniSection objects in memory and reads or writes it as an INI file, one key at a
' time, through INIWriterReaderEngine. The file has a header section with the section count. For
' each section it has a section named by a resource prefix plus the index, holding the subsection
' and row counts and their names, and an item section holding one value per subsection/row pair.
' LoadFromFile and SaveToFile must visit keys in the same order, because where a section's name
' key lands depends on the section left current by the previous pass. Name lookups go through
' IndexOfSection, and missing names or indexes are quietly ignored.
Imports System.Collections.ObjectModel
Imports AlbeTo.INIWriterReaderEngine

Public NotInheritable Class IniDocument
    Protected Sections As List(Of IniSection)
    ''' <summary>
    ''' Set by LoadFromFile and SaveToFile and reused by Save; it stays Nothing after the
    ''' parameterless constructor until one of them runs.
    ''' </summary>
    Protected FilePath As String

    Public Sub New()
        MyBase.New()
        Sections = New List(Of IniSection)
    End Sub

    Public Sub New(ByVal file As String)
        MyBase.New()
        Sections = New List(Of IniSection)()
        LoadFromFile(file)
    End Sub

    ''' <summary>
    ''' Appends the file's sections to the current list without clearing it, so loading twice into
    ''' one instance holds both sets of sections.
    ''' </summary>
    Public Sub LoadFromFile(ByVal file As String)
        FilePath = file
        IniFileGuard.SetFileIOPermission(FilePath)

        Dim Reader As IniReadRequest = New IniReadRequest(FilePath)
        With Reader
            .PropertyMode = ConversionMode.None : .SectionMode = ConversionMode.None : .ValueMode = ConversionMode.None
            .FileName = FilePath
        End With

        Dim sectionCount As Integer = 0
        Reader.Section = ResourceStrings.GetString(-1015028698)
        Reader.Property = ResourceStrings.GetString(-1015028710)

        sectionCount = CInt(INIWriterReaderEngine.ReadIniEntry(Reader))

        For s As Integer = 0 To sectionCount - 1
            ' The name key is read from whatever section is current: the header for s = 0, and for
            ' later s the item section of s - 1, which is still selected from the end of the
            ' previous pass. SaveToFile writes names in the same place, so the two loops must keep
            ' this order.
            Reader.Property = ResourceStrings.GetString(-1015028623) + CStr(s)
            Dim sectionName As String = INIWriterReaderEngine.ReadIniEntry(Reader)
            Dim tmpSec As IniSection = New IniSection(sectionName)
            Reader.Section = ResourceStrings.GetString(-1015028609) + CType(s, String)
            Reader.Property = ResourceStrings.GetString(-1015028654)

            Dim sbcnt As Integer = CInt(INIWriterReaderEngine.ReadIniEntry(Reader))
            Reader.Property = ResourceStrings.GetString(-1015028670)
            Dim rwcnt As Integer = CInt(INIWriterReaderEngine.ReadIniEntry(Reader))

            For sb As Integer = 0 To sbcnt - 1
                Reader.Property = ResourceStrings.GetString(-1015028297) + CStr(sb)

                tmpSec.SubSection.Add(INIWriterReaderEngine.ReadIniEntry(Reader))
            Next sb

            For rw As Integer = 0 To rwcnt - 1
                Reader.Property = ResourceStrings.GetString(-1015028319) + CStr(rw)

                tmpSec.Row.Add(INIWriterReaderEngine.ReadIniEntry(Reader))
            Next rw

            Reader.Section = ResourceStrings.GetString(-1015028308) + CType(s, String)

            ' Values are read only after SubSection and Row are filled. The grid takes sbcnt *
            ' rwcnt reads, so 2 subsections and 3 rows give 6, each key being a prefix, sb, a
            ' separator and rw, as prefix & 1 & separator & 2 for sb = 1, rw = 2.
            For sb As Integer = 0 To sbcnt - 1
                For rw As Integer = 0 To rwcnt - 1
                    Reader.Property = ResourceStrings.GetString(-1015028351) + CStr(sb) + ResourceStrings.GetString(-1015028342) + CStr(rw)
                    tmpSec.Item(sb, rw).Value = INIWriterReaderEngine.ReadIniEntry(Reader)
                Next
            Next

            Sections.Add(tmpSec)
            tmpSec = Nothing

            sbcnt = 0
            rwcnt = 0
            sectionName = Nothing
        Next s

        sectionCount = 0

        Reader = Nothing
        IniFileGuard.RevokeFileIOPermission(FilePath)
    End Sub

    Public Sub SaveToFile(ByVal file As String)
        FilePath = file

        Dim Writer As IniWriteRequest
        Dim sectionCount As Integer

        ' The file is rebuilt from scratch so no keys remain from a larger earlier document; if
        ' the old file cannot be deleted, nothing is written and no error is raised, though
        ' FilePath has already changed.
        If FileIO.FileSystem.FileExists(FilePath) Then
            Try
                FileIO.FileSystem.DeleteFile(FilePath)
            Catch ex As Exception
                Exit Sub
            End Try
        End If

        Writer = New IniWriteRequest(FilePath)
        With Writer
            .PropertyMode = ConversionMode.None : .SectionMode = ConversionMode.None : .ValueMode = ConversionMode.None
            .FileName = FilePath
        End With

        sectionCount = Sections.Count
        Writer.Section = ResourceStrings.GetString(-1015028698)
        Writer.Property = ResourceStrings.GetString(-1015028710)
        Writer.Value = CStr(sectionCount)
        INIWriterReaderEngine.WriteIniEntry(Writer)

        For s As Integer = 0 To sectionCount - 1
            Writer.Property = ResourceStrings.GetString(-1015028623) + CStr(s)
            Writer.Value = Sections(s).Name
            INIWriterReaderEngine.WriteIniEntry(Writer)

            Writer.Section = ResourceStrings.GetString(-1015028609) + CStr(s)
            Writer.Property = ResourceStrings.GetString(-1015028654)
            Writer.Value = CStr(Sections(s).SubSection.Count)
            INIWriterReaderEngine.WriteIniEntry(Writer)

            Writer.Property = ResourceStrings.GetString(-1015028670)
            Writer.Value = CStr(Sections(s).Row.Count)
            INIWriterReaderEngine.WriteIniEntry(Writer)

            For sb As Integer = 0 To Sections(s).SubSection.Count - 1
                Writer.Property = ResourceStrings.GetString(-1015028297) + CStr(sb)
                Writer.Value = Sections(s).SubSection(sb)
                INIWriterReaderEngine.WriteIniEntry(Writer)
            Next sb

            For rw As Integer = 0 To Sections(s).Row.Count - 1
                Writer.Property = ResourceStrings.GetString(-1015028319) + CStr(rw)
                Writer.Value = Sections(s).Row(rw)
                INIWriterReaderEngine.WriteIniEntry(Writer)
            Next rw

            Writer.Section = ResourceStrings.GetString(-1015028308) + CStr(s)

            For sb As Integer = 0 To Sections(s).SubSection.Count - 1
                For rw As Integer = 0 To Sections(s).Row.Count - 1
                    Writer.Property = ResourceStrings.GetString(-1015028351) + CStr(sb) + ResourceStrings.GetString(-1015028342) + CStr(rw)
                    Writer.Value = Sections(s).Item(sb, rw).Value
                    INIWriterReaderEngine.WriteIniEntry(Writer)
                Next
            Next
        Next s

        sectionCount = 0

        Writer = Nothing
        IniFileGuard.RevokeFileIOPermission(FilePath)
    End Sub

    ''' <summary>
    ''' Writes back to the path from the last LoadFromFile or SaveToFile call.
    ''' </summary>
    Public Sub Save()
        SaveToFile(FilePath)
    End Sub

#Region " --Properties-- "

    Public Function GetSections() As ReadOnlyCollection(Of IniSection)
        ' The wrapper is read-only but not a copy: it reflects later AddSection and RemoveSection
        ' calls, and the IniSection objects in it can still be changed.
        Return New ReadOnlyCollection(Of IniSection)(Sections)
    End Function

#End Region

#Region " --Methods-- "

    Public Sub AddSection(ByVal name As String)
        Sections.Add(New IniSection(name))
    End Sub

    Public Sub RemoveSection(ByVal name As String)
        On Error Resume Next
        ' An unknown name gives -1, RemoveAt then throws and On Error Resume Next swallows it, so
        ' unknown names are ignored; with duplicate names only the first match is removed.
        RemoveSectionAt(IndexOfSection(name))
    End Sub

    Public Sub RemoveSectionAt(ByVal index As Integer)
        On Error Resume Next
        Sections.RemoveAt(index)
    End Sub

    Public Function GetSection(ByVal sctName As String) As IniSection
        Return GetSectionAt(IndexOfSection(sctName))
    End Function

    Public Function GetSectionAt(ByVal index As Integer) As IniSection
        Dim temp As IniSection
        Try
            temp = Sections.Item(index)
        Catch ex As Exception
            ' Any bad index, including -1 from an unknown name, yields a new empty-named section
            ' that is not in the list, so edits made to it are never saved.
            temp = New IniSection(String.Empty)
        End Try
        Return temp
    End Function

    Protected Function IndexOfSection(ByVal sctName As String) As Integer
        For s As Integer = 0 To Sections.Count - 1
            If Sections(s).Name = sctName Then Return s
        Next
        Return -1
    End Function

#End Region

#Region " --Misc-- "

    Public Function GetFilePath() As String
        Return FilePath
    End Function

#End Region

End Class
