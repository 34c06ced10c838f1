Partial Public NotInheritable Class INIWriterReaderEngine
    ''' <summary>
    ''' How a key, section or value is converted on its way to and from the file. Version takes the
    ''' Else branch of ReadIniEntry and WriteIniEntry, so it is stored as given.
    ''' </summary>
    Public Enum ConversionMode
        None = 0
        Mask
        Encrypt
        Scramble
        Version
    End Enum
End Class
