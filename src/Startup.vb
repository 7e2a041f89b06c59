Imports System.Reflection
Imports System.Xml
Imports System.Net
Imports System.IO
Imports System.Globalization

Public Module Startup

    'Constants
    Const C_CONFIGURATIONFILELOCATION_KEY As String = "ConfigurationFileLocation"
    Const C_MAIN_ASSEMBLY_FILENAME As String = "Personify.AutomaticUpdates.dll"
    Const C_MAIN_CLASSNAMETOCREATE As String = "Personify.AutomaticUpdates"
    Const C_MANIFEST_FILE_NAME As String = "Personify.Manifest.xml"
    Const C_ADDITIONAL_CONFIG_FILENAME As String = "Personify.ConfigurationLocation.xml"
    Const C_APPLICATION_CONFIG_FILENAME As String = "Personify.exe.config"

    'Commandline parameters
    Public Const C_CONFIGURE_COMMANDLINEPARAMETER As String = "/configure"
    Public Const C_GENERATEMANIFEST_COMMANDLINEPARAMETER As String = "/generatemanifest"
    Public Const C_APPSERVERURI_COMMANDLINEPARAMETER As String = "/applicationserver="
    Public Const C_ASSOCIATION_COMMANDLINEPARAMETER As String = "/association="
    Public Const C_APPLICATIONTYPE_COMMANDLINEPARAMETER As String = "/applicationtype="
    Public Const C_SETCONFIGURATIONLOCATION_COMMANDLINEPARAMETER As String = "/setnetworkupdatelocation"
    Public Const C_HELP_1_COMMANDLINEPARAMETER As String = "/help"
    Public Const C_HELP_2_COMMANDLINEPARAMETER As String = "/?"

    'Variables
    Private _XMLConfigurationDoc As XmlDocument
    Private _GenerateManifest, _ManifestExists As Boolean
    Private _Configure As Boolean
    Private _Help As Boolean
    Private _SetConfigurationLocation As Boolean
    Private _FileDownloaded As Boolean
    Private _StatusDialog As UpdateStatusDialog
    Private _RestartRequired As Boolean

    <STAThread()>
    Sub Main(Args() As String)
        Application.EnableVisualStyles()
        ProcessCommandArgs(Args)

        Dim ConfigurationFileLocation As String
        Dim PerformUpdateCheck As Boolean

        If _GenerateManifest Then
            GenerateManifest()
            Exit Sub
        End If

        If _SetConfigurationLocation Then
            ConfigurationFileLocation = BrowseFileSystem(LoadSetting(C_CONFIGURATIONFILELOCATION_KEY))
            If ConfigurationFileLocation.Length > 0 Then
                SaveSetting(C_CONFIGURATIONFILELOCATION_KEY, ConfigurationFileLocation)
            End If
            Exit Sub
        End If

        'If any of the help parameters were included on the command line do not perform the update check
        'simply start the application and let it handle the help
        Dim RunUpdater As Boolean
        If _Help OrElse _Configure Then
            RunUpdater = False
            StartApplication(Args)
        Else
            RunUpdater = True
        End If

        If Not RunUpdater Then
            Exit Sub
        End If

        'Purpose of the update check code below is to first determine if an additional configuration file
        'exists and would therefore contain a value for the ConfigurationFileLocation setting. If it
        'exists and if the user has pointed the application to an updated exists then read the updated
        'package into an internal dataset.

        _StatusDialog = New UpdateStatusDialog
        If IO.File.Exists(FullyQualifiedFileName(C_ADDITIONAL_CONFIG_FILENAME)) Then
            Try
                If Not String.IsNullOrEmpty(LoadSetting(C_CONFIGURATIONFILELOCATION_KEY).Trim) Then
                    PerformUpdateCheck = True
                Else
                    PerformUpdateCheck = False
                End If
            Catch ex As Exception
                PerformUpdateCheck = False
            End Try
        End If

        If PerformUpdateCheck Then
            Try
                'A location for the configuration files has already been established and the user
                'has already pointed the applicaiton to a valid location. If for some reason something has
                'changed do a final check to make sure we have a valid place to load the configuration files from.
                'If we don't have a valid place to load them from then call the ConfigurationLocationDialog
                ConfigurationFileLocation = LoadSetting(C_CONFIGURATIONFILELOCATION_KEY)

                If String.IsNullOrEmpty(ConfigurationFileLocation) Then
                    'If there is not a path to load the configuration file from present the user with a dialog
                    'prompting him to provide a path for loading the configration files from. Or, the user may
                    'exit the dialog.
                    ConfigurationFileLocation = BrowseFileSystem(ConfigurationFileLocation)
                End If

                Dim UpdateCheck As Boolean
                If String.IsNullOrEmpty(ConfigurationFileLocation) Then
                    UpdateCheck = False
                Else
                    UpdateCheck = True
                End If

                If UpdateCheck Then
                    Dim RawConfiguration As DataTable
                    Dim ConfigurationURI As New Uri(ConfigurationFileLocation)

                    'Let user know we are checking for newer versions
                    _StatusDialog.StatusLine1 = "Checking for Updates..."
                    _StatusDialog.Show()
                    _StatusDialog.Refresh()

                    If Not Path.GetDirectoryName(Path.Combine(ConfigurationFileLocation, "foo.bar")) = Path.GetDirectoryName(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "foo.bar")) Then
                        Select Case ConfigurationURI.Scheme
                            Case Uri.UriSchemeFile
                                ' open a UNC path
                                RawConfiguration = DownloadManifestFromUNC(ConfigurationURI.AbsoluteUri)
                            Case Uri.UriSchemeHttp, Uri.UriSchemeHttps
                                ' open a web path
                                RawConfiguration = DownloadManifestFromWeb(ConfigurationURI)
                            Case Else
                                ' invalid URI scheme
                                MessageBox.Show("Only http:// and file:// URI schemes as well as UNC paths are supported. Please contact your system administrator for assistance.")
                                Exit Sub
                        End Select

                        If _ManifestExists Then
                            ProcessManifest(RawConfiguration, ConfigurationURI)
                        End If
                    End If

                End If
            Catch ex As WebDownLoadException
                MessageBox.Show(ex.Message, "Personify Automatic Updates Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Exit Sub
            Catch ex As Exception
                MessageBox.Show(String.Format("An error occured while checking for Personify Automatic Updates. The error reported was {0}{1}", Environment.NewLine, ex.Message), "Personify Automatic Updates Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Exit Sub
            End Try
        End If  'PerformUpdateCheck?

        'Finishing up
        Try
            If _RestartRequired Then
                _StatusDialog.Close()
                _StatusDialog = Nothing
                Application.Restart()
            Else
                _StatusDialog.Close()
                _StatusDialog = Nothing
                StartApplication(Args)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("An error occured while preparing Personify Automatic Updates. The error reported was {0}{1}", Environment.NewLine, ex.Message), "Personify Automatic Updates Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Exit Sub
        End Try

    End Sub

    Private Sub StartApplication(args As String())
        Reflection.Assembly.LoadFile(FullyQualifiedFileName(C_MAIN_ASSEMBLY_FILENAME))
        Dim MainAssemblyClassToCreate As Object
        MainAssemblyClassToCreate = AppDomain.CurrentDomain.CreateInstanceFromAndUnwrap(FullyQualifiedFileName(C_MAIN_ASSEMBLY_FILENAME), C_MAIN_CLASSNAMETOCREATE)
        MainAssemblyClassToCreate.Start(args)
    End Sub

    Private Function BrowseFileSystem(InitialLocation As String) As String
        Dim ConfigurationLocnDialog As New ConfigurationLocationDialog(InitialLocation)

        If ConfigurationLocnDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            SaveSetting(C_CONFIGURATIONFILELOCATION_KEY, ConfigurationLocnDialog.ConfigurationLocation)
            Return ConfigurationLocnDialog.ConfigurationLocation
        Else
            Return String.Empty
        End If
    End Function

    Private Function FullyQualifiedFileName(FileName As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, FileName)
    End Function

    Private Function IsWithinBaseDirectory(FileName As String) As Boolean
        Dim BaseDirectory As String = Path.GetFullPath(AppDomain.CurrentDomain.BaseDirectory)
        If Not BaseDirectory.EndsWith(Path.DirectorySeparatorChar.ToString) Then
            BaseDirectory &= Path.DirectorySeparatorChar
        End If
        Dim FullName As String
        Try
            FullName = Path.GetFullPath(FullyQualifiedFileName(FileName))
        Catch ex As Exception
            Return False
        End Try
        Return FullName.StartsWith(BaseDirectory, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Function ProcessManifest(ManifestTable As DataTable, DownloadURI As Uri) As Boolean
        For Each DR As DataRow In ManifestTable.Rows
            If IsWithinBaseDirectory(CStr(DR("FileName"))) AndAlso DownloadRequired(DR) Then
                'depending on the action downloadfile from configurationuri for each config file in
                'the configuration file, assume a single file for now, depending on the action type
                If _StatusDialog Is Nothing Then
                    _StatusDialog = New UpdateStatusDialog
                End If
                _StatusDialog.StatusLine1 = String.Format("Downloading {0}", DR("FileName"))
                _StatusDialog.Show()
                _StatusDialog.Refresh()

                Select Case DownloadURI.Scheme
                    Case Uri.UriSchemeFile
                        DownloadFileFromUNC(DownloadURI.AbsoluteUri, CStr(DR("FileName")), CDate(DR("FileDate")))
                        _FileDownloaded = True
                    Case Uri.UriSchemeHttp, Uri.UriSchemeHttps
                        ' open a web path
                        DownloadFileFromWeb(DownloadURI, CStr(DR("FileName")), CDate(DR("FileDate")))
                        _FileDownloaded = True
                End Select
                'at this point the file(s) will be downloaded; a new Personify.xx.config file requires a restart
                If DR("FileName").ToString.ToLower = C_APPLICATION_CONFIG_FILENAME.ToLower OrElse DR("FileName").ToString.ToLower = C_ADDITIONAL_CONFIG_FILENAME.ToLower Then
                    _RestartRequired = True
                End If

            End If
        Next
    End Function

    Private Function DownloadRequired(DR As DataRow) As Boolean
        Dim AssemblyVersion As AssemblyName
        Dim FileLastWriteDate As DateTime
        Dim ConfigurationFileDate As DateTime

        If Not File.Exists(FullyQualifiedFileName(CStr(DR("FileName")))) Then
            'If filename specified in config file does not exist then download it
            Return True
        End If

        Select Case Path.GetExtension(CStr(DR("FileName"))).ToLower
            Case ".dll", ".exe"
                Try
                    AssemblyVersion = AssemblyName.GetAssemblyName(FullyQualifiedFileName(CStr(DR("FileName"))))
                Catch ex As BadImageFormatException
                    'A native (non-managed) file has no assembly version; only its date is compared
                    AssemblyVersion = Nothing
                End Try
                If AssemblyVersion IsNot Nothing Then
                    If Not CStr(DR("FileVersion")).Trim = AssemblyVersion.Version.ToString.Trim Then
                        Return True
                    End If
                End If
        End Select

        'If the file date attibute in the config file is more recent than the last write time in the file system
        'then download it
        ConfigurationFileDate = CDate(DR("FileDate"))
        FileLastWriteDate = File.GetLastWriteTime(FullyQualifiedFileName(CStr(DR("FileName"))))
        If ConfigurationFileDate > FileLastWriteDate Then
            Return True
        End If

        Return False
    End Function

    Private Sub ProcessCommandArgs(CommandArgs() As String)
        For Each Param As String In CommandArgs
            If Param.ToLower.StartsWith(C_CONFIGURE_COMMANDLINEPARAMETER.ToLower) Then
                _Configure = True
            ElseIf Param.ToLower = C_GENERATEMANIFEST_COMMANDLINEPARAMETER.ToLower Then
                _GenerateManifest = True
            ElseIf Param.ToLower = C_HELP_1_COMMANDLINEPARAMETER.ToLower OrElse Param.ToLower = C_HELP_2_COMMANDLINEPARAMETER.ToLower Then
                _Help = True
            ElseIf Param.ToLower = C_SETCONFIGURATIONLOCATION_COMMANDLINEPARAMETER Then
                _SetConfigurationLocation = True
            End If
        Next
    End Sub

    Private Function LoadSetting(Key As String) As String
        OpenXMLFile()

        ' Select the list node
        Dim ConfigurationFileLocationNode As XmlNode = _XMLConfigurationDoc.SelectSingleNode("//configuration/appSettings")
        If Not ConfigurationFileLocationNode Is Nothing Then

            ' Get the list item -> value
            Dim AddNode As XmlElement = CType(ConfigurationFileLocationNode.SelectSingleNode(String.Format("//add[@key='{0}']", Key)), XmlElement)
            If (Not AddNode Is Nothing) AndAlso (Not AddNode.Attributes Is Nothing) Then
                Return AddNode.Attributes("value").Value
            Else
                Return String.Empty
            End If
        Else
            Return String.Empty
        End If
    End Function

    ' SaveSetting
    '
    ' Given a name and value. Saves the info to the configuration file.
    ' Return: true if it was successful saving, otherwise an exception will
    ' be thrown.
    Private Function SaveSetting(Key As String, Value As String) As Boolean

        ' Open the configuration file if necessary
        OpenXMLFile()

        ' Select the appSettings node
        Dim AppSettingsNode As XmlNode = _XMLConfigurationDoc.SelectSingleNode("//appSettings")
        If Not AppSettingsNode Is Nothing Then

            ' Set the value element of the desired add key node
            Dim AddNode As XmlElement = CType(AppSettingsNode.SelectSingleNode(String.Format("//add[@key='{0}']", Key)), XmlElement)
            If Not AddNode Is Nothing Then
                AddNode.SetAttribute("value", Value)
            End If
        End If

        ' Save the application configuration file
        _XMLConfigurationDoc.Save(FullyQualifiedFileName(C_ADDITIONAL_CONFIG_FILENAME))
        _XMLConfigurationDoc = Nothing
        Return True

    End Function

    Private Sub OpenXMLFile()
        ' Open the configuration file if necessary
        If _XMLConfigurationDoc Is Nothing Then
            _XMLConfigurationDoc = New XmlDocument
            If File.Exists(FullyQualifiedFileName(C_ADDITIONAL_CONFIG_FILENAME)) Then
                _XMLConfigurationDoc.Load(FullyQualifiedFileName(C_ADDITIONAL_CONFIG_FILENAME))
            Else
                'Before the file exists start from an empty setting; SaveSetting creates the file
                _XMLConfigurationDoc.LoadXml(String.Format("<configuration><appSettings><add key=""{0}"" value="""" /></appSettings></configuration>", C_CONFIGURATIONFILELOCATION_KEY))
            End If
        End If
    End Sub

    Private Sub DownloadFileFromWeb(ConfigurationURI As Uri, FileName As String)
        Dim Wc As WebClient

        Try
            Wc = New WebClient
            'Download a file from the webserver
            If ConfigurationURI.AbsoluteUri.Trim.EndsWith("/") Then
                Wc.DownloadFile(String.Format("{0}{1}", ConfigurationURI, FileName), FullyQualifiedFileName(FileName))
            Else
                Wc.DownloadFile(String.Format("{0}/{1}", ConfigurationURI, FileName), FullyQualifiedFileName(FileName))
            End If
            'Exit here if any error happens in reading the raw configuration xml. If the configuration file location or name is invalid downloading
            'the updated config file fails.
        Catch ex As WebException 'When File Not Found or any other web exception occurs
            If ex.Message.Contains("404") Then
                'Do nothing. Not every file needs to be updated i.e.there may be nothing to update for certain files in the program. 
                'Continue like nothing happened.
            Else
                Throw New WebDownLoadException(ConfigurationURI, FileName, ex.Message)
            End If
        Catch ex As Exception
            Throw New WebDownLoadException(ConfigurationURI, FileName, ex.Message)
        End Try

    End Sub

    Private Sub DownloadFileFromWeb(ConfigurationURI As Uri, FileName As String, OriginalFileDate As DateTime)
        DownloadFileFromWeb(ConfigurationURI, FileName)
        Try
            File.SetCreationTime(FullyQualifiedFileName(FileName), OriginalFileDate)
            File.SetLastAccessTime(FullyQualifiedFileName(FileName), OriginalFileDate)
            File.SetLastWriteTime(FullyQualifiedFileName(FileName), OriginalFileDate)

            If Path.GetFileName(FileName).ToLower = "personify.exe.xml" Then
                File.Copy(FullyQualifiedFileName(FileName), FullyQualifiedFileName(C_APPLICATION_CONFIG_FILENAME), True)
                _RestartRequired = True
            End If
        Catch ex As Exception
            'Don't care if an exception is thrown when setting files times. If an error occured in the 
            'SetFileDate functions files times will be set to current time and the file will be downloaded the next time
            'the file's creation date is older than the date attibute in the configuration file.
        End Try
    End Sub

    Private Sub DownloadFileFromUNC(ConfigurationURI As String, FileName As String)
        If File.Exists(Path.Combine(New Uri(ConfigurationURI).LocalPath, FileName)) Then
            'Download a file from a UNC path 
            File.Copy(Path.Combine(New Uri(ConfigurationURI).LocalPath, FileName), FullyQualifiedFileName(FileName), True)
            If Path.GetFileName(FileName).ToLower = "personify.exe.xml" Then
                File.Copy(FullyQualifiedFileName(FileName), FullyQualifiedFileName(C_APPLICATION_CONFIG_FILENAME), True)
                _RestartRequired = True
            End If
        Else
            'An error is reported by the method which calls this method to check whether it was successful.
            _ManifestExists = False
        End If

    End Sub

    Private Sub DownloadFileFromUNC(ConfigurationURI As String, FileName As String, OriginalFileDate As DateTime)
        DownloadFileFromUNC(ConfigurationURI, FileName)
        Try
            File.SetCreationTime(FullyQualifiedFileName(FileName), OriginalFileDate)
            File.SetLastAccessTime(FullyQualifiedFileName(FileName), OriginalFileDate)
            File.SetLastWriteTime(FullyQualifiedFileName(FileName), OriginalFileDate)
        Catch ex As Exception
            'Only care about an error in this situation if no files were downloaded. If a file or files was were downloaded
            'then do not want to stop the show and just simply let the update process continue
        End Try
    End Sub

    Private Function DownloadManifestFromUNC(ConfigurationURI As String) As DataTable
        Dim ConfigurationTable As New DataTable
        Dim ManifestDataset As New DataSet

        'Download raw configuration file and replace any local (existing) version
        DownloadFileFromUNC(ConfigurationURI, C_MANIFEST_FILE_NAME)

        'If the raw configuration file was successfully downloaded read in configuration items (files) to be checked for possible file updates
        If File.Exists(FullyQualifiedFileName(C_MANIFEST_FILE_NAME)) Then
            _ManifestExists = True
            ManifestDataset.ReadXml(FullyQualifiedFileName(C_MANIFEST_FILE_NAME))
            'Can bind directly from this datatables, but this implementation assumes only the first table contains config items.
            If ManifestDataset.Tables IsNot Nothing AndAlso ManifestDataset.Tables.Count > 0 Then
                ConfigurationTable = ManifestDataset.Tables(0)
            End If
        Else
            _ManifestExists = False
        End If

        Return ConfigurationTable

    End Function

    Private Function DownloadManifestFromWeb(ConfigurationURI As Uri) As DataTable
        Dim ConfigurationTable As New DataTable
        Dim ManifestDataset As New DataSet

        'Download raw configuration file and replace any local (existing) version
        DownloadFileFromWeb(ConfigurationURI, C_MANIFEST_FILE_NAME)

        'If the raw configuration file was successfully downloaded read in configuration items (files) to be checked for possible file updates
        If File.Exists(FullyQualifiedFileName(C_MANIFEST_FILE_NAME)) Then
            _ManifestExists = True
            ManifestDataset.ReadXml(FullyQualifiedFileName(C_MANIFEST_FILE_NAME))
            'Can bind directly from this datatables, but this implementation assumes only the first table contains config items.
            If ManifestDataset.Tables IsNot Nothing AndAlso ManifestDataset.Tables.Count > 0 Then
                ConfigurationTable = ManifestDataset.Tables(0)
            End If
        Else
            _ManifestExists = False
        End If

        Return ConfigurationTable

    End Function

    Private Sub GenerateManifest()
        Dim DirectoryFiles() As String
        Dim FileVersion As String
        Dim IsValidConfigFile As Boolean
        Dim AssemblyVersion As AssemblyName
        Dim BaseFileName As String
        Dim DS As DataSet = CreateDataset()
        Dim DR As DataRow
        Dim DT As DataTable = DS.Tables(0)

        DirectoryFiles = Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
        For Each FileName As String In DirectoryFiles
            Select Case Path.GetExtension(FileName).ToLower
                Case ".exe", ".dll"
                    'If file is an executable or an assembly then get the version number using the Microsoft supplied class and decide whether we want to include file
                    If Path.GetFileName(FileName).ToLower = "personify.exe" Then
                        'Do not include personify.exe as part of the configuration file in this release because you wouldn't want to replace the main executable after the first release of this program
                        IsValidConfigFile = False
                        FileVersion = String.Empty
                    Else
                        IsValidConfigFile = True
                        Try
                            AssemblyVersion = AssemblyName.GetAssemblyName(FileName)
                            FileVersion = AssemblyVersion.Version.ToString
                        Catch ex As BadImageFormatException
                            'A native (non-managed) file has no assembly version; it is listed with its date only
                            FileVersion = String.Empty
                        End Try
                    End If
                Case ".xml"
                    'If file is an XML then always include file as part of the configuration file except for the manifest file itself.
                    If Path.GetFileName(FileName).ToLower = C_MANIFEST_FILE_NAME.ToLower Then
                        IsValidConfigFile = False
                        FileVersion = String.Empty
                    Else
                        FileVersion = String.Empty
                        IsValidConfigFile = True
                    End If
                Case ".config"
                    'if file is a .config file then copy it to .xml and assign the .xml file name to filename
                    'in manifest to be copied down to client. If personify.exe.xml is on the client the client app will be on initial conf when the .xml file is copied down to the client
                    'so the end user won't see a dialog asking him to locate conf file location, but instead the app will come up looking for updates on the server network location.
                    If Path.GetFileName(FileName).ToLower = "personify.exe.xml" Then
                        'Do not include personify.exe.xml as part of the configuration file in this release
                        FileVersion = String.Empty
                        IsValidConfigFile = False
                    Else
                        File.Copy(FileName, Path.Combine(Path.GetDirectoryName(FileName), Path.GetFileNameWithoutExtension(FileName) + ".xml"), True)
                        BaseFileName = Path.GetFileNameWithoutExtension(FileName)
                        FileName = Path.Combine(Path.GetDirectoryName(FileName), BaseFileName + ".xml")
                        FileVersion = String.Empty
                        IsValidConfigFile = True
                    End If

                Case ".jpg"
                    FileVersion = String.Empty
                    IsValidConfigFile = True

                Case ".pdb"
                    FileVersion = String.Empty
                    IsValidConfigFile = False
                Case Else
                    IsValidConfigFile = False
                    FileVersion = String.Empty
            End Select

            If IsValidConfigFile Then
                DR = DT.NewRow
                DR("FileName") = Path.GetFileName(FileName)
                DR("FileVersion") = FileVersion
                'Get last write time to populate the creation date for the network file so a client will always replace the file if the expected version is not there
                DR("FileDate") = File.GetLastWriteTime(FileName).ToString(DateTimeFormatInfo.InvariantInfo.SortableDateTimePattern)
                DT.Rows.Add(DR)
            End If
        Next

        DS.WriteXml(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, C_MANIFEST_FILE_NAME))

    End Sub

    Private Function CreateDataset() As DataSet
        CreateDataset = New DataSet("AutomaticUpdateManifest")
        CreateDataset.Tables.Add(CreateDataTable)
    End Function

    Private Function CreateDataTable() As DataTable
        CreateDataTable = New DataTable("AutomaticUpdateManifest")
        CreateDataTable.Columns.Add(New DataColumn("FileName", GetType(String)))
        CreateDataTable.Columns.Add(New DataColumn("FileVersion", GetType(String)))
        CreateDataTable.Columns.Add(New DataColumn("FileDate", GetType(String)))
    End Function

End Module

'Web download error
Public Class WebDownLoadException
    Inherits ApplicationException
    Private _Message As String

    Public Sub New(DownloadURI As Uri, Filename As String, ErrorMessage As String)
        _Message = String.Format("An error occured attempting to download {0} from {1}. {3}The specific error reported was{3}{2}{3}Please contact your system administrator", Filename, DownloadURI.AbsoluteUri, ErrorMessage, Environment.NewLine)
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            Return _Message
        End Get
    End Property


End Class
