Namespace lh_SqlServerSelect
Module Module1

    ''' <summary>
    ''' The dialogs' saved settings, kept in config.xml in the startup folder.
    ''' </summary>
    Public Xml_config As New lh.config.Xml_Config

End Module
End Namespace
