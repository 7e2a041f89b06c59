''' <summary>
''' Three server kinds a configuration can target: file, web and FTP.
''' </summary>
Public Enum ConfigurationServerType
    FILESERVER
    WEBSERVER
    FTPSERVER
End Enum
