<Serializable()> _
Partial Public NotInheritable Class INIWriterReaderEngine
    ''' <summary>
    ''' The ANSI entry points are used, so every string passes through the system code page on the
    ''' way in and out. Characters outside that page do not round-trip.
    ''' </summary>
    Private Declare Function WritePrivateProfileString% Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal AppName$, ByVal KeyName$, ByVal NewString$, ByVal FileName$)
    ''' <summary>
    ''' Returns the number of characters copied into TmpVal, not counting the terminating null.
    ''' NumChars must not exceed the length of TmpVal.
    ''' </summary>
    Private Declare Function GetPrivateProfileString% Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal AppName$, ByVal KeyName$, ByVal KeyDefault$, ByVal TmpVal$, ByVal NumChars%, ByVal FileName$)
    Public Declare Sub KeybdEvent Lib "user32" Alias "keybd_event" (ByVal bvk As Byte, ByVal bScan As Byte, ByVal dwFlags As Short, ByVal dwExtraInfo As Short)
    ''' <summary>
    ''' The same mode is applied to key, section and value. A value written by WriteIniValue with a
    ''' given mode must be read back with that same mode. Section and file come from the same
    ''' resource strings as in WriteIniValue, so both always address the same entry.
    ''' </summary>
    Public Shared Function ReadIniValue(ByVal Key As String, ByVal ModifierFunc As INIWriterReaderEngine.ConversionMode) As Object
        Dim Ini_Writer As New INIWriterReaderEngine
        Dim lola As New INIWriterReaderEngine.IniReadRequest
        lola.PropertyMode = ModifierFunc
        lola.SectionMode = ModifierFunc
        lola.ValueMode = ModifierFunc
        lola.Section = ResourceStrings.GetString(-1015026923)
        lola.Property = Key
        ' The resource suffix is appended to the folder path as is, with no separator added. It
        ' must therefore carry its own separator for the file to land inside that folder.
        lola.FileName = FileIO.SpecialDirectories.CurrentUserApplicationData + ResourceStrings.GetString(-1015026940)
        Return ReadIniEntry(lola)
    End Function
    ''' <summary>
    ''' Finds the stored entry by converting the key and section exactly as the write path does,
    ''' then undoes the value conversion on the result.
    ''' </summary>
    Public Shared Function ReadIniEntry(ByVal func As INIWriterReaderEngine.IniReadRequest) As String
        Dim KeyStr As Object
        Dim max4 As Integer
        Dim Bi_res As Integer
        Dim strToReturn As String
        Dim SectionStr As String
        ' The buffer length and max4 must stay equal. If max4 were larger, the API could write
        ' past the end of the buffer.
        Dim sV As String = Space(65535) ' buffer for result
        max4 = 65535 ' maximum string size to return
        If func.PropertyMode = ConversionMode.Mask Then
            ' Once executed, On Error Resume Next stays active for the rest of this procedure. Any
            ' later error, including one in the API call or the result conversion, is skipped
            ' instead of raised.
            On Error Resume Next
            ' Mask uses UnmaskRawText here, not its inverse, because the key must match the form
            ' WriteIniEntry stored. Encrypt with 99 and ScrambleText follow the same rule.
            KeyStr = StringModificationEngine.UnmaskRawText(func.Property)
        ElseIf func.PropertyMode = ConversionMode.Encrypt Then
            On Error Resume Next
            KeyStr = StringModificationEngine.EncryptText(func.Property, 99)
        ElseIf func.PropertyMode = ConversionMode.Scramble Then
            On Error Resume Next
            KeyStr = StringModificationEngine.ScrambleText(func.Property)
        Else
            KeyStr = func.Property
        End If
        If func.SectionMode = ConversionMode.Mask Then
            On Error Resume Next
            SectionStr = StringModificationEngine.UnmaskRawText(func.Section)
        ElseIf func.SectionMode = ConversionMode.Encrypt Then
            On Error Resume Next
            SectionStr = CStr(StringModificationEngine.EncryptText(func.Section, 99))
        ElseIf func.SectionMode = ConversionMode.Scramble Then
            On Error Resume Next
            SectionStr = StringModificationEngine.ScrambleText(func.Section)
        Else
            SectionStr = func.Section
        End If
        ' The empty default means a missing key or section gives a count of 0 rather than an
        ' error.
        Bi_res = GetPrivateProfileString(SectionStr, CStr(KeyStr), String.Empty, sV, max4, func.FileName)
        strToReturn = IniBufferReader.ReadCopied(sV, Bi_res)
        ' The GoTo chain works like If/ElseIf: exactly one result conversion runs, chosen by
        ' ValueMode. With none of the three modes, the value is returned as read.
        If Not func.ValueMode = ConversionMode.Mask Then GoTo Dudu
        On Error Resume Next : strToReturn = StringModificationEngine.UnmaskText(strToReturn)
        Return strToReturn
Dudu:
        If Not func.ValueMode = ConversionMode.Encrypt Then GoTo Dudu1
        ' The key 99 has to match the one EncryptText used when the value was written, or the
        ' value will not decrypt.
        On Error Resume Next : strToReturn = CStr(StringModificationEngine.DecryptText(strToReturn, 99))
        Return strToReturn
Dudu1:
        If Not func.ValueMode = ConversionMode.Scramble Then GoTo Dudu2
        On Error Resume Next : strToReturn = StringModificationEngine.UnscrambleText(strToReturn)
Dudu2:
        Return strToReturn
    End Function
    ''' <summary>
    ''' Writes one value into the fixed section and file that ReadIniValue reads. The value is
    ''' converted the same way as the key and section.
    ''' </summary>
    Public Shared Sub WriteIniValue(ByVal key As String, ByVal Value As String, ByVal Whatisthevalue As INIWriterReaderEngine.ConversionMode)
        Dim Ini_Writer_M_This_Module_Info_Of_This_Module As INIWriterReaderEngine
        Dim Ini_Writer_O As New INIWriterReaderEngine.IniWriteRequest
        Ini_Writer_M_This_Module_Info_Of_This_Module = New INIWriterReaderEngine
        Ini_Writer_O.PropertyMode = Whatisthevalue
        Ini_Writer_O.SectionMode = Whatisthevalue
        Ini_Writer_O.ValueMode = Whatisthevalue
        Ini_Writer_O.Section = ResourceStrings.GetString(-1015026923)
        Ini_Writer_O.Property = key
        Ini_Writer_O.Value = Value
        Ini_Writer_O.FileName = FileIO.SpecialDirectories.CurrentUserApplicationData + ResourceStrings.GetString(-1015026940)
        WriteIniEntry(Ini_Writer_O)
        Ini_Writer_M_This_Module_Info_Of_This_Module = Nothing
    End Sub
    ''' <summary>
    ''' Any error in a conversion is skipped. The affected string then stays Nothing, and Nothing
    ''' reaches the API as a null pointer. For WritePrivateProfileString, a null value deletes the
    ''' key and a null key deletes the whole section.
    ''' </summary>
    Public Shared Sub WriteIniEntry(ByVal func As INIWriterReaderEngine.IniWriteRequest)
        On Error Resume Next
        Dim StrKey As String
        Dim StringModificationEngine_File_Encryption_Part_2_Alt_3_Write As New StringModificationEngine
        Dim StrSection, StrValue As String
        ' The three conversions are independent, so their order does not matter. Only the final
        ' strings passed to the API count.
        Select Case func.ValueMode
            Case ConversionMode.Mask
                StrValue = StringModificationEngine.UnmaskRawText(func.Value)
            Case ConversionMode.Encrypt
                StrValue = CStr(StringModificationEngine.EncryptText(func.Value, 99))
            Case ConversionMode.Scramble
                StrValue = StringModificationEngine.ScrambleText(func.Value)
            Case Else : StrValue = func.Value
        End Select
        Select Case func.PropertyMode
            Case ConversionMode.Mask
                StrKey = StringModificationEngine.UnmaskRawText(func.Property)
            Case ConversionMode.Encrypt
                StrKey = CStr(StringModificationEngine.EncryptText(func.Property, 99))
            Case ConversionMode.Scramble
                StrKey = StringModificationEngine.ScrambleText(func.Property)
            Case Else : StrKey = func.Property
        End Select
        Select Case func.SectionMode
            Case ConversionMode.Mask
                StrSection = StringModificationEngine.UnmaskRawText(func.Section)
            Case ConversionMode.Encrypt
                StrSection = CStr(StringModificationEngine.EncryptText(func.Section, 99))
            Case ConversionMode.Scramble
                StrSection = StringModificationEngine.ScrambleText(func.Section)
            Case Else : StrSection = func.Section
        End Select
        ' The return value is not read, so the caller cannot tell whether the file was changed.
        WritePrivateProfileString(StrSection, StrKey, StrValue, func.FileName)
    End Sub
    ''' <summary>
    ''' Holds one write: section, key, value, file path and a separate conversion mode for each of
    ''' the three strings.
    ''' </summary>
    Public NotInheritable Class IniWriteRequest
        Private StrValeWriteResult As String = String.Empty
        Private StrKeyWriter As String = String.Empty
        Private StrPathWriter As String = String.Empty
        Private StrSectionWriter As String = String.Empty
        Private eWriterReadFunc As ConversionMode = 0
        Private swriterModFunc As ConversionMode = 0
        Private sWriteResultMod As ConversionMode = 0
        ''' <summary>
        ''' The constructor with a mode sets all three modes to it; the others set them to 0. Set
        ''' PropertyMode, SectionMode and ValueMode to pick a conversion each.
        ''' </summary>
        Public Sub New()
            StrValeWriteResult = String.Empty : eWriterReadFunc = 0 : swriterModFunc = 0 : sWriteResultMod = 0 : StrKeyWriter = String.Empty : StrPathWriter = String.Empty : StrSectionWriter = String.Empty
        End Sub
        Public Sub New(ByVal Section As String)
            StrValeWriteResult = String.Empty : eWriterReadFunc = 0 : swriterModFunc = 0 : sWriteResultMod = 0 : StrKeyWriter = String.Empty : StrPathWriter = String.Empty : StrSectionWriter = Section
        End Sub
        Public Sub New(ByVal Section As String, ByVal ValueToWrite As String)
            StrValeWriteResult = ValueToWrite : eWriterReadFunc = 0 : swriterModFunc = 0 : sWriteResultMod = 0 : StrKeyWriter = String.Empty : StrPathWriter = String.Empty : StrSectionWriter = Section
        End Sub
        Public Sub New(ByVal Section As String, ByVal ValueToWrite As String, ByVal NameOfKeyName As String)
            StrValeWriteResult = ValueToWrite : eWriterReadFunc = 0 : swriterModFunc = 0 : sWriteResultMod = 0 : StrKeyWriter = NameOfKeyName : StrPathWriter = String.Empty : StrSectionWriter = Section
        End Sub
        Public Sub New(ByVal Section As String, ByVal ValueToWrite As String, ByVal NameOfKeyName As String, ByVal PathOfCfgFile As String)
            StrValeWriteResult = ValueToWrite : eWriterReadFunc = 0 : swriterModFunc = 0 : sWriteResultMod = 0 : StrKeyWriter = NameOfKeyName : StrPathWriter = PathOfCfgFile : StrSectionWriter = Section
        End Sub
        Public Sub New(ByVal Section As String, ByVal ValueToWrite As String, ByVal NameOfKeyName As String, ByVal PathOfCfgFile As String, ByVal cfgFolder As ConversionMode)
            StrValeWriteResult = ValueToWrite : eWriterReadFunc = cfgFolder : swriterModFunc = cfgFolder : sWriteResultMod = cfgFolder : StrKeyWriter = NameOfKeyName : StrPathWriter = PathOfCfgFile : StrSectionWriter = Section
        End Sub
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
                Return StrValeWriteResult
            End Get
            Set(ByVal Value As String)
                StrValeWriteResult = Value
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
        Property PropertyMode() As ConversionMode
            Get
                Return eWriterReadFunc
            End Get
            Set(ByVal Value As ConversionMode)
                eWriterReadFunc = Value
            End Set
        End Property
        Property SectionMode() As ConversionMode
            Get
                Return swriterModFunc
            End Get
            Set(ByVal Value As ConversionMode)
                swriterModFunc = Value
            End Set
        End Property
        Property ValueMode() As ConversionMode
            Get
                Return sWriteResultMod
            End Get
            Set(ByVal Value As ConversionMode)
                sWriteResultMod = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Holds one read. StrINIResult holds the file path, exposed as FileName, not a read
    ''' result. All modes start at 0 in every constructor.
    ''' </summary>
    Public NotInheritable Class IniReadRequest
        Private StrParse4Key As String = String.Empty
        Private StrINIResult As String = String.Empty
        Private StrParse4Sec As String = String.Empty
        Private eReaderReadInputFunc As ConversionMode = 0
        Private eReaderReadInputSec As ConversionMode = 0
        Private eReaderReadResultMod As ConversionMode = 0
        Public Sub New()
            StrParse4Key = String.Empty : eReaderReadInputFunc = 0 : eReaderReadInputSec = 0 : eReaderReadResultMod = 0 : StrINIResult = String.Empty : StrParse4Sec = String.Empty
        End Sub
        Public Sub New(ByVal Section As String)
            StrParse4Key = String.Empty : eReaderReadInputFunc = 0 : eReaderReadInputSec = 0 : eReaderReadResultMod = 0 : StrINIResult = String.Empty : StrParse4Sec = Section
        End Sub
        Public Sub New(ByVal Section As String, ByVal Parse4keyname As String)
            StrParse4Key = Parse4keyname : eReaderReadInputFunc = 0 : eReaderReadInputSec = 0 : eReaderReadResultMod = 0 : StrINIResult = String.Empty : StrParse4Sec = Section
        End Sub
        Public Sub New(ByVal Section As String, ByVal Parse4keyname As String, ByVal PathOfCfgFile As String)
            StrParse4Key = Parse4keyname : eReaderReadInputFunc = 0 : eReaderReadInputSec = 0 : eReaderReadResultMod = 0 : StrINIResult = PathOfCfgFile : StrParse4Sec = Section
        End Sub
        Public Sub New(ByVal Section As String, ByVal Parse4keyname As String, ByVal PathOfCfgFile As String, ByVal ModifierFunc As ConversionMode)
            StrParse4Key = Parse4keyname : eReaderReadInputFunc = 0 : eReaderReadInputSec = 0 : eReaderReadResultMod = 0 : StrINIResult = PathOfCfgFile : StrParse4Sec = Section
        End Sub
        Property [Property]() As String
            Get
                Return StrParse4Key
            End Get
            Set(ByVal Value As String)
                StrParse4Key = Value
            End Set
        End Property
        Property Section() As String
            Get
                Return StrParse4Sec
            End Get
            Set(ByVal Value As String)
                StrParse4Sec = Value
            End Set
        End Property
        Property FileName() As String
            Get
                Return StrINIResult
            End Get
            Set(ByVal Value As String)
                StrINIResult = Value
            End Set
        End Property
        Property PropertyMode() As ConversionMode
            Get
                Return eReaderReadInputFunc
            End Get
            Set(ByVal Value As ConversionMode)
                eReaderReadInputFunc = Value
            End Set
        End Property
        Property SectionMode() As ConversionMode
            Get
                Return eReaderReadInputSec
            End Get
            Set(ByVal Value As ConversionMode)
                eReaderReadInputSec = Value
            End Set
        End Property
        Property ValueMode() As ConversionMode
            Get
                Return eReaderReadResultMod
            End Get
            Set(ByVal Value As ConversionMode)
                eReaderReadResultMod = Value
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
        ''' Synchronized wraps the shared instance so that concurrent access to its settings is
        ''' serialised.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            ' Saving happens only when the project enables saving settings on exit. Otherwise,
            ' changes made at run time are lost on shutdown unless Save is called elsewhere.
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
                ' Double-checked locking attaches the Shutdown handler exactly once. Without the
                ' inner check, two threads reading Default together could both attach it, and
                ' settings would be saved twice at shutdown.
                If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
    End Class
End Namespace
