' Reads and writes single entries of INI files through the Windows profile-string API, converting
' key, section and value with StringModificationEngine according to each part's ConversionMode.
' ReadIniValue and WriteIniValue give all three parts one mode, take the section and file name
' from ResourceStrings, put the file under the user's application data folder, and hand the
' request to ReadIniEntry or WriteIniEntry. IniReadRequest and IniWriteRequest carry the section,
' key, value, file and per-part modes. A write stores the converted key and section, and a read
' converts them the same way so that its lookup matches the stored names. The My.Settings class in
' the same file saves settings on application shutdown.
<Serializable()> _
Partial Public NotInheritable Class INIWriterReaderEngine
    ''' <summary>
    ''' Uses the ANSI entry point, so the strings are passed as ANSI. WriteIniEntry ignores the
    ''' returned status.
    ''' </summary>
    Private Declare Function WritePrivateProfileString% Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal AppName$, ByVal KeyName$, ByVal NewString$, ByVal FileName$)
    ''' <summary>
    ''' Copies the value of KeyName in AppName into TmpVal, at most NumChars characters, and returns
    ''' how many it copied, not counting the terminating null. KeyDefault is copied when the key is
    ''' missing.
    ''' </summary>
    Private Declare Function GetPrivateProfileString% Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal AppName$, ByVal KeyName$, ByVal KeyDefault$, ByVal TmpVal$, ByVal NumChars%, ByVal FileName$)
    ''' <summary>
    ''' Passes a key event straight to user32's keybd_event. Nothing in this class calls it.
    ''' </summary>
    Public Declare Sub KeybdEvent Lib "user32" Alias "keybd_event" (ByVal bvk As Byte, ByVal bScan As Byte, ByVal dwFlags As Short, ByVal dwExtraInfo As Short)
    ''' <summary>
    ''' The String from ReadIniEntry comes back typed as Object.
    ''' </summary>
    Public Shared Function ReadIniValue(ByVal key As String, ByVal mode As ConversionMode) As Object
        Dim request As New IniReadRequest
        request.PropertyMode = mode
        request.SectionMode = mode
        request.ValueMode = mode
        ' WriteIniValue uses the same two resource ids, so a value written there is found here.
        request.Section = ResourceStrings.GetString(-1015026923)
        request.Property = key
        ' The two parts are joined with + and no separator is added, so any separator the path
        ' needs has to come from the resource string.
        request.FileName = FileIO.SpecialDirectories.CurrentUserApplicationData + ResourceStrings.GetString(-1015026940)
        Return ReadIniEntry(request)
    End Function
    ''' <summary>
    ''' Only the value gets a reverse conversion: UnmaskText, DecryptText or UnscrambleText.
    ''' </summary>
    Public Shared Function ReadIniEntry(ByVal request As IniReadRequest) As String
        Dim KeyStr As Object
        Dim maxLength As Integer
        Dim copied As Integer
        Dim strToReturn As String
        Dim SectionStr As String
        ' The buffer length and maxLength must stay equal. If maxLength were larger, the API could
        ' write past the end of the buffer.
        Dim buffer As String = Space(65535)
        maxLength = 65535 ' maximum string size to return
        If request.PropertyMode = ConversionMode.Mask Then
            ' Once any On Error Resume Next here is reached, it stays in force for the rest of the
            ' function. A conversion that throws skips its assignment and leaves the local as it
            ' was, and later errors, including in the API call, are skipped as well. If all three
            ' modes give no conversion, no handler is set and errors reach the caller.
            On Error Resume Next
            KeyStr = StringModificationEngine.UnmaskRawText(request.Property)
        ElseIf request.PropertyMode = ConversionMode.Encrypt Then
            On Error Resume Next
            ' The 99 must match the one WriteIniEntry passes to EncryptText. Otherwise the
            ' encrypted key read here will not equal the stored one.
            KeyStr = StringModificationEngine.EncryptText(request.Property, 99)
        ElseIf request.PropertyMode = ConversionMode.Scramble Then
            On Error Resume Next
            KeyStr = StringModificationEngine.ScrambleText(request.Property)
        Else
            KeyStr = request.Property
        End If
        If request.SectionMode = ConversionMode.Mask Then
            On Error Resume Next
            SectionStr = StringModificationEngine.UnmaskRawText(request.Section)
        ElseIf request.SectionMode = ConversionMode.Encrypt Then
            On Error Resume Next
            SectionStr = CStr(StringModificationEngine.EncryptText(request.Section, 99))
        ElseIf request.SectionMode = ConversionMode.Scramble Then
            On Error Resume Next
            SectionStr = StringModificationEngine.ScrambleText(request.Section)
        Else
            SectionStr = request.Section
        End If
        ' Worked example: if the stored value is abc, copied is 3; if the key is missing, the
        ' empty default is copied and copied is 0. The 65535-space buffer stays padded after the
        ' copied text.
        copied = GetPrivateProfileString(SectionStr, CStr(KeyStr), String.Empty, buffer, maxLength, request.FileName)
        ' ReadCopied keeps only the copied characters, which drops the space padding. For a
        ' missing key it returns an empty string, and that empty string still goes through the
        ' value conversion below.
        strToReturn = IniBufferReader.ReadCopied(buffer, copied)
        ' The GoTo chain works like If/ElseIf: exactly one result conversion runs, chosen by
        ' ValueMode. With none of the three modes, the value is returned as read.
        If Not request.ValueMode = ConversionMode.Mask Then GoTo NotMask
        ' If UnmaskText throws, strToReturn keeps the text as read from the file.
        On Error Resume Next : strToReturn = StringModificationEngine.UnmaskText(strToReturn)
        Return strToReturn
NotMask:
        If Not request.ValueMode = ConversionMode.Encrypt Then GoTo NotEncrypt
        ' The 99 must match the one WriteIniEntry passes to EncryptText for the value.
        On Error Resume Next : strToReturn = CStr(StringModificationEngine.DecryptText(strToReturn, 99))
        Return strToReturn
NotEncrypt:
        If Not request.ValueMode = ConversionMode.Scramble Then GoTo NotScramble
        On Error Resume Next : strToReturn = StringModificationEngine.UnscrambleText(strToReturn)
NotScramble:
        Return strToReturn
    End Function
    ''' <summary>
    ''' Mirrors ReadIniValue: one mode for key, section and value, and the same resource-based
    ''' section and file.
    ''' </summary>
    Public Shared Sub WriteIniValue(ByVal key As String, ByVal value As String, ByVal mode As ConversionMode)
        Dim request As New IniWriteRequest
        request.PropertyMode = mode
        request.SectionMode = mode
        request.ValueMode = mode
        request.Section = ResourceStrings.GetString(-1015026923)
        request.Property = key
        request.Value = value
        request.FileName = FileIO.SpecialDirectories.CurrentUserApplicationData + ResourceStrings.GetString(-1015026940)
        WriteIniEntry(request)
    End Sub
    ''' <summary>
    ''' This handler covers the whole Sub, so a failure never reaches the caller. A conversion that
    ''' throws leaves its variable Nothing, and the write below still runs.
    ''' </summary>
    Public Shared Sub WriteIniEntry(ByVal request As IniWriteRequest)
        On Error Resume Next
        Dim StrKey As String
        Dim StrSection, StrValue As String
        Select Case request.ValueMode
            Case ConversionMode.Mask
                ' Mask stores the value through UnmaskRawText; ReadIniEntry turns it back with
                ' UnmaskText.
                StrValue = StringModificationEngine.UnmaskRawText(request.Value)
            Case ConversionMode.Encrypt
                StrValue = CStr(StringModificationEngine.EncryptText(request.Value, 99))
            Case ConversionMode.Scramble
                StrValue = StringModificationEngine.ScrambleText(request.Value)
            Case Else : StrValue = request.Value
        End Select
        ' Key and section are converted here exactly as ReadIniEntry converts them for its lookup.
        ' A change to one side must be made on the other too, or stored entries can no longer be
        ' found.
        Select Case request.PropertyMode
            Case ConversionMode.Mask
                StrKey = StringModificationEngine.UnmaskRawText(request.Property)
            Case ConversionMode.Encrypt
                StrKey = CStr(StringModificationEngine.EncryptText(request.Property, 99))
            Case ConversionMode.Scramble
                StrKey = StringModificationEngine.ScrambleText(request.Property)
            Case Else : StrKey = request.Property
        End Select
        Select Case request.SectionMode
            Case ConversionMode.Mask
                StrSection = StringModificationEngine.UnmaskRawText(request.Section)
            Case ConversionMode.Encrypt
                StrSection = CStr(StringModificationEngine.EncryptText(request.Section, 99))
            Case ConversionMode.Scramble
                StrSection = StringModificationEngine.ScrambleText(request.Section)
            Case Else : StrSection = request.Section
        End Select
        ' WritePrivateProfileString creates the file and the section if they do not exist yet.
        WritePrivateProfileString(StrSection, StrKey, StrValue, request.FileName)
    End Sub
    Public NotInheritable Class IniWriteRequest
        ''' <summary>
        ''' Backing fields: StrValueWriter holds Value, StrKeyWriter holds Property, StrPathWriter
        ''' holds FileName, StrSectionWriter holds Section. The three e...Mode fields hold
        ''' PropertyMode, SectionMode and ValueMode.
        ''' </summary>
        Private StrValueWriter As String = String.Empty
        Private StrKeyWriter As String = String.Empty
        Private StrPathWriter As String = String.Empty
        Private StrSectionWriter As String = String.Empty
        Private eKeyWriterMode As ConversionMode = 0
        Private eSectionWriterMode As ConversionMode = 0
        Private eValueWriterMode As ConversionMode = 0
        ''' <summary>
        ''' The constructor with a mode sets all three modes to it; the others set them to 0. Set
        ''' PropertyMode, SectionMode and ValueMode to pick a conversion each.
        ''' </summary>
        Public Sub New()
            StrValueWriter = String.Empty : eKeyWriterMode = 0 : eSectionWriterMode = 0 : eValueWriterMode = 0 : StrKeyWriter = String.Empty : StrPathWriter = String.Empty : StrSectionWriter = String.Empty
        End Sub
        Public Sub New(ByVal Section As String)
            StrValueWriter = String.Empty : eKeyWriterMode = 0 : eSectionWriterMode = 0 : eValueWriterMode = 0 : StrKeyWriter = String.Empty : StrPathWriter = String.Empty : StrSectionWriter = Section
        End Sub
        Public Sub New(ByVal Section As String, ByVal value As String)
            StrValueWriter = value : eKeyWriterMode = 0 : eSectionWriterMode = 0 : eValueWriterMode = 0 : StrKeyWriter = String.Empty : StrPathWriter = String.Empty : StrSectionWriter = Section
        End Sub
        Public Sub New(ByVal Section As String, ByVal value As String, ByVal propertyName As String)
            StrValueWriter = value : eKeyWriterMode = 0 : eSectionWriterMode = 0 : eValueWriterMode = 0 : StrKeyWriter = propertyName : StrPathWriter = String.Empty : StrSectionWriter = Section
        End Sub
        Public Sub New(ByVal Section As String, ByVal value As String, ByVal propertyName As String, ByVal fileName As String)
            StrValueWriter = value : eKeyWriterMode = 0 : eSectionWriterMode = 0 : eValueWriterMode = 0 : StrKeyWriter = propertyName : StrPathWriter = fileName : StrSectionWriter = Section
        End Sub
        Public Sub New(ByVal Section As String, ByVal value As String, ByVal propertyName As String, ByVal fileName As String, ByVal mode As ConversionMode)
            StrValueWriter = value : eKeyWriterMode = mode : eSectionWriterMode = mode : eValueWriterMode = mode : StrKeyWriter = propertyName : StrPathWriter = fileName : StrSectionWriter = Section
        End Sub
        ''' <summary>
        ''' Brackets are needed because Property is a keyword. It holds the key name written under
        ''' Section.
        ''' </summary>
        Property [Property]() As String
            Get
                Return StrKeyWriter
            End Get
            Set(ByVal Value As String)
                StrKeyWriter = Value
            End Set
        End Property
        Property Section() As String
            Get
                Return StrSectionWriter
            End Get
            Set(ByVal Value As String)
                StrSectionWriter = Value
            End Set
        End Property
        Property Value() As String
            Get
                Return StrValueWriter
            End Get
            Set(ByVal Value As String)
                StrValueWriter = Value
            End Set
        End Property
        Property FileName() As String
            Get
                Return StrPathWriter
            End Get
            Set(ByVal Value As String)
                StrPathWriter = Value
            End Set
        End Property
        ''' <summary>
        ''' Chooses the conversion for the key name. It is kept apart from SectionMode and ValueMode
        ''' so each part can be converted differently.
        ''' </summary>
        Property PropertyMode() As ConversionMode
            Get
                Return eKeyWriterMode
            End Get
            Set(ByVal Value As ConversionMode)
                eKeyWriterMode = Value
            End Set
        End Property
        Property SectionMode() As ConversionMode
            Get
                Return eSectionWriterMode
            End Get
            Set(ByVal Value As ConversionMode)
                eSectionWriterMode = Value
            End Set
        End Property
        Property ValueMode() As ConversionMode
            Get
                Return eValueWriterMode
            End Get
            Set(ByVal Value As ConversionMode)
                eValueWriterMode = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Holds one read. All modes start at 0 in every constructor.
    ''' </summary>
    Public NotInheritable Class IniReadRequest
        ''' <summary>
        ''' StrKeyReader holds Property, StrPathReader holds FileName, StrSectionReader holds
        ''' Section. The three mode fields hold PropertyMode, SectionMode and ValueMode.
        ''' </summary>
        Private StrKeyReader As String = String.Empty
        Private StrPathReader As String = String.Empty
        Private StrSectionReader As String = String.Empty
        Private eKeyReaderMode As ConversionMode = 0
        Private eSectionReaderMode As ConversionMode = 0
        Private eValueReaderMode As ConversionMode = 0
        Public Sub New()
            StrKeyReader = String.Empty : eKeyReaderMode = 0 : eSectionReaderMode = 0 : eValueReaderMode = 0 : StrPathReader = String.Empty : StrSectionReader = String.Empty
        End Sub
        Public Sub New(ByVal Section As String)
            StrKeyReader = String.Empty : eKeyReaderMode = 0 : eSectionReaderMode = 0 : eValueReaderMode = 0 : StrPathReader = String.Empty : StrSectionReader = Section
        End Sub
        Public Sub New(ByVal Section As String, ByVal propertyName As String)
            StrKeyReader = propertyName : eKeyReaderMode = 0 : eSectionReaderMode = 0 : eValueReaderMode = 0 : StrPathReader = String.Empty : StrSectionReader = Section
        End Sub
        Public Sub New(ByVal Section As String, ByVal propertyName As String, ByVal fileName As String)
            StrKeyReader = propertyName : eKeyReaderMode = 0 : eSectionReaderMode = 0 : eValueReaderMode = 0 : StrPathReader = fileName : StrSectionReader = Section
        End Sub
        Public Sub New(ByVal Section As String, ByVal propertyName As String, ByVal fileName As String, ByVal mode As ConversionMode)
            StrKeyReader = propertyName : eKeyReaderMode = 0 : eSectionReaderMode = 0 : eValueReaderMode = 0 : StrPathReader = fileName : StrSectionReader = Section
        End Sub
        ''' <summary>
        ''' Brackets are needed because Property is a keyword. It holds the key name looked up under
        ''' Section.
        ''' </summary>
        Property [Property]() As String
            Get
                Return StrKeyReader
            End Get
            Set(ByVal Value As String)
                StrKeyReader = Value
            End Set
        End Property
        Property Section() As String
            Get
                Return StrSectionReader
            End Get
            Set(ByVal Value As String)
                StrSectionReader = Value
            End Set
        End Property
        Property FileName() As String
            Get
                Return StrPathReader
            End Get
            Set(ByVal Value As String)
                StrPathReader = Value
            End Set
        End Property
        Property PropertyMode() As ConversionMode
            Get
                Return eKeyReaderMode
            End Get
            Set(ByVal Value As ConversionMode)
                eKeyReaderMode = Value
            End Set
        End Property
        Property SectionMode() As ConversionMode
            Get
                Return eSectionReaderMode
            End Get
            Set(ByVal Value As ConversionMode)
                eSectionReaderMode = Value
            End Set
        End Property
        Property ValueMode() As ConversionMode
            Get
                Return eValueReaderMode
            End Get
            Set(ByVal Value As ConversionMode)
                eValueReaderMode = Value
            End Set
        End Property
    End Class
End Class

Namespace My
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Synchronized wraps the instance so it can be reached from several threads. Every use of
        ''' Default returns this one object.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        ''' <summary>
        ''' Set once the Shutdown handler is attached, so the handler is added at most once.
        ''' </summary>
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            ' Saves only when the application's save-on-exit setting is on.
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
                ' The first check skips the lock once the handler is attached. The second check,
                ' inside the lock, stops two threads that both passed the first check from adding
                ' the handler twice.
                If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            ' Settings are saved from the application's Shutdown event, through
                            ' AutoSaveSettings.
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                ' Returns the shared synchronized instance, whether or not the handler was
                ' attached on this call.
                Return defaultInstance
            End Get
        End Property
    End Class
End Namespace
