' Buffers INI write requests and passes them to INIWriterReaderEngine in the order they were added
' when SaveEntries runs. Each request is built when it is added, from the current SectionName,
' KeyName and mode, so changing those properties later affects only entries added afterwards.
Imports System.Collections.ObjectModel
Imports AlbeTo.INIWriterReaderEngine

''' <summary>
''' Collects write requests and writes them in insertion order when saved. SectionName is the
''' file and KeyName the INI section that AddEntry writes to. Mode is fixed at construction, since
''' no setter changes it, and applies to each entry's section, key and value.
''' </summary>
Public NotInheritable Class IniEntryBuffer
    Private m_SectionName As String
    Private m_Mode As ConversionMode
    Private m_Entries As Collection(Of IniWriteRequest)
    Private m_KeyName As String

    Public Sub New()
        m_SectionName = String.Empty
        m_Mode = ConversionMode.None
        m_Entries = New Collection(Of IniWriteRequest)
        m_KeyName = String.Empty
    End Sub

    Public Sub New(ByVal sectionName As String)
        m_SectionName = sectionName
        m_Mode = ConversionMode.None
        m_Entries = New Collection(Of IniWriteRequest)
        m_KeyName = String.Empty
    End Sub

    Public Sub New(ByVal sectionName As String, ByVal mode As ConversionMode)
        m_SectionName = sectionName
        m_Mode = mode
        m_Entries = New Collection(Of IniWriteRequest)
        m_KeyName = String.Empty
    End Sub

    Public Sub New(ByVal sectionName As String, ByVal keyName As String)
        m_SectionName = sectionName
        m_Mode = ConversionMode.None
        m_Entries = New Collection(Of IniWriteRequest)
        m_KeyName = keyName
    End Sub

    Public Sub New(ByVal sectionName As String, ByVal keyName As String, ByVal mode As ConversionMode)
        m_SectionName = sectionName
        m_Mode = mode
        m_Entries = New Collection(Of IniWriteRequest)
        m_KeyName = keyName
    End Sub

    Public Property KeyName() As String
        Get
            Return m_KeyName
        End Get
        Set(ByVal value As String)
            m_KeyName = value
        End Set
    End Property

    Public Property SectionName() As String
        Get
            Return m_SectionName
        End Get
        Set(ByVal value As String)
            m_SectionName = value
        End Set
    End Property

    Public Sub AddEntry(ByVal name As String, ByVal value As Object)
        ' A blank or whitespace-only KeyName silently drops the entry; value must not be Nothing,
        ' since ToString is called on it.
        If m_KeyName.Trim() = String.Empty Then
            Exit Sub
        End If
        m_Entries.Add(New IniWriteRequest(m_KeyName, value.ToString(), name, m_SectionName, m_Mode))
    End Sub

    Public Sub AddEntryWithSection(ByVal section As String, ByVal name As String, ByVal value As Object)
        ' Takes the section explicitly instead of KeyName and skips the blank check, so whatever
        ' section is given is stored as is.
        m_Entries.Add(New IniWriteRequest(section, value.ToString(), name, m_SectionName, m_Mode))
    End Sub

    Public Sub Clear()
        ResetEntries(m_Entries)
    End Sub

    Private Sub ResetEntries(ByVal entries As Collection(Of IniWriteRequest))
        ' Clearing the passed collection is what empties the caller's buffer; the reassignments
        ' after it change only this ByVal parameter.
        entries.Clear()
        entries = Nothing
        entries = New Collection(Of IniWriteRequest)
    End Sub

    ''' <summary>
    ''' Works on any collection, not only this buffer's. Entries are written in enumeration order;
    ''' if a write throws, the loop stops and nothing is cleared.
    ''' </summary>
    Public Sub WriteEntries(ByRef entries As Collection(Of IniWriteRequest), ByVal clearAfter As Boolean)
        Dim entry As IniWriteRequest
        For Each entry In entries
            INIWriterReaderEngine.WriteIniEntry(entry)
        Next
        If clearAfter Then
            ResetEntries(entries)
        End If
    End Sub

    Public Sub SaveEntries(ByVal clearAfter As Boolean)
        WriteEntries(m_Entries, clearAfter)
    End Sub

End Class
