Partial Public NotInheritable Class ShellHelper

    ''' <summary>
    ''' Values follow declaration order: Other is 3 and Audio 4, so reordering changes any stored or
    ''' cast value.
    ''' </summary>
    Public Enum FileCategory
        Video
        Image
        Document
        Other
        Audio
    End Enum

    Public Enum ExtensionFormat
        List
        Filter
    End Enum

    Public Enum PowerAction
        Lock
        ShutDown
        Restart
    End Enum

End Class
