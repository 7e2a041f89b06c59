Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports System.Xml

''' <summary>
''' Shares the collection with ConfigurationLocationTests, because NewInstall copies the
''' build-folder settings file that those tests rewrite.
''' </summary>
<Collection("Build folder")>
Public Class UpdateTests

    ''' <summary>
    ''' A fixed date lets AssertUpdatedToRelease2 check that the update copies a file's write time
    ''' along with its contents.
    ''' </summary>
    Private Shared ReadOnly LogoDate As New DateTime(2021, 6, 1, 12, 0, 0)

    ' An install of Personify.exe, the stand-in at version 1.0.0.0 and a native dll, with its update location set.
    Private Shared Function NewInstall(Location As String) As String
        ' The install sits in an "install" subfolder of a new folder, so "../Outside.jpg" from it
        ' stays inside that new folder.
        Dim Install As String = CopyFromBuild(Directory.CreateDirectory(Path.Combine(NewFolder(), "install")).FullName,
                                              "Personify.exe", "Personify.exe.config", "Personify.ConfigurationLocation.xml", "Personify.AutomaticUpdates.dll")
        Dim SettingsFile As String = Path.Combine(Install, "Personify.ConfigurationLocation.xml")
        Dim Settings As New XmlDocument
        Settings.Load(SettingsFile)
        ' Only the location value changes; an empty string means no update location.
        Settings.SelectSingleNode("//add[@key='ConfigurationFileLocation']/@value").Value = Location
        Settings.Save(SettingsFile)
        ' Written now, so it is newer than the release's Current.jpg dated 2020;
        ' AssertUpdatedToRelease2 expects "installed" kept, meaning an older release file does not
        ' replace it.
        File.WriteAllText(Path.Combine(Install, "Current.jpg"), "installed")
        File.WriteAllText(Path.Combine(Install, "Native.dll"), "not an assembly")
        Return Install
    End Function

    ' An update location holding release 2 of the stand-in, a new config, a new picture, an older one and a native dll, with its manifest.
    Private Shared Function NewRelease(ParamArray ExtraManifestRows() As String) As String
        ' Personify.exe is copied in so /generatemanifest can run from the release folder.
        Dim Release As String = CopyFromBuild(Directory.CreateDirectory(Path.Combine(NewFolder(), "release")).FullName, "Personify.exe")
        File.Copy(Path.Combine(BuildFolder, "Release2", "Personify.AutomaticUpdates.dll"), Path.Combine(Release, "Personify.AutomaticUpdates.dll"))
        File.WriteAllText(Path.Combine(Release, "Personify.exe.config"), "<configuration><!-- release 2 --></configuration>")
        File.WriteAllText(Path.Combine(Release, "Logo.jpg"), "logo")
        File.SetLastWriteTime(Path.Combine(Release, "Logo.jpg"), LogoDate)
        File.WriteAllText(Path.Combine(Release, "Current.jpg"), "release 2")
        File.SetLastWriteTime(Path.Combine(Release, "Current.jpg"), New DateTime(2020, 1, 1))
        File.WriteAllText(Path.Combine(Release, "Native.dll"), "not an assembly")
        ' The manifest is built from the real files; rows for files that are missing or outside
        ' the folder are added afterwards.
        RunPersonify(Release, Release, "/generatemanifest")

        Dim ManifestFile As String = Path.Combine(Release, "Personify.Manifest.xml")
        Dim Manifest As New DataSet
        Manifest.ReadXml(ManifestFile)
        For Each FileName As String In ExtraManifestRows
            ' Values go in column order FileName, FileVersion, FileDate; an empty version and a
            ' 2030 date make the row newer than anything installed, so the updater tries to fetch
            ' it.
            Manifest.Tables(0).Rows.Add(FileName, "", "2030-01-01T00:00:00")
        Next
        Manifest.WriteXml(ManifestFile)
        Return Release
    End Function

    Private Shared Sub AssertUpdatedToRelease2(Install As String, Output As String)
        Assert.Equal("Personify.AutomaticUpdates stand-in 2.0.0.0 started with [/association=test]", Output.Trim())
        Assert.Equal(New Version(2, 0, 0, 0), AssemblyName.GetAssemblyName(Path.Combine(Install, "Personify.AutomaticUpdates.dll")).Version)
        ' The config is replaced as well, though it is not an assembly.
        Assert.Equal("<configuration><!-- release 2 --></configuration>", File.ReadAllText(Path.Combine(Install, "Personify.exe.config")))
        Assert.Equal("logo", File.ReadAllText(Path.Combine(Install, "Logo.jpg")))
        Assert.Equal(LogoDate, File.GetLastWriteTime(Path.Combine(Install, "Logo.jpg")))
        Assert.Equal("installed", File.ReadAllText(Path.Combine(Install, "Current.jpg")))
    End Sub

    <Fact>
    Public Sub HelpConfigureAndNoLocationStartTheApplicationWithoutAnUpdateCheck()
        Dim Install As String = NewInstall("")
        ' A working directory apart from the install shows the launcher finds its files by its own
        ' location.
        Dim Elsewhere As String = NewFolder()
        Assert.Equal("Personify.AutomaticUpdates stand-in 1.0.0.0 started with [/help]", RunPersonify(Install, Elsewhere, "/help").Trim())
        Assert.Equal("Personify.AutomaticUpdates stand-in 1.0.0.0 started with [/configure=x]", RunPersonify(Install, Elsewhere, "/configure=x").Trim())
        Assert.Equal("Personify.AutomaticUpdates stand-in 1.0.0.0 started with [/association=test]", RunPersonify(Install, Elsewhere, "/association=test").Trim())
    End Sub

    <Fact>
    Public Sub UpdatesFromAFileShareRestartsForTheNewConfigThenStarts()
        ' "../Outside.jpg" names a file one level above the release, and it exists there, so only
        ' the path can stop it being copied.
        Dim Release As String = NewRelease("../Outside.jpg")
        File.WriteAllText(Path.Combine(Release, "..", "Outside.jpg"), "outside")
        Dim Install As String = NewInstall(Release)

        AssertUpdatedToRelease2(Install, RunPersonify(Install, NewFolder(), "/association=test"))
        ' The row that points outside the install must not put a file one level above it.
        Assert.False(File.Exists(Path.Combine(Install, "..", "Outside.jpg")))
    End Sub

    <Fact>
    Public Sub UpdatesFromAWebServerSkippingFilesItLacks()
        ' Missing.jpg is listed but absent, so the server answers 404 and the update must carry on
        ' without it.
        Dim Release As String = NewRelease("Missing.jpg")
        Dim Server As New HttpListener
        ' Port 0 lets the system pick a free port; it is read and then released for the
        ' HttpListener.
        Dim Probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        Probe.Start()
        ' HttpListener prefixes must end in "/", and the same address with its slash becomes the
        ' update location.
        Dim Address As String = String.Format("http://127.0.0.1:{0}/", CType(Probe.LocalEndpoint, IPEndPoint).Port)
        Probe.Stop()
        Server.Prefixes.Add(Address)
        Server.Start()
        Dim Serving As New Thread(Sub()
                                      Try
                                          Do
                                              Dim Context As HttpListenerContext = Server.GetContext()
                                              ' Maps the URL path onto the release folder,
                                              ' unescaping it so names with escaped characters
                                              ' still match.
                                              Dim Requested As String = Path.Combine(Release, Uri.UnescapeDataString(Context.Request.Url.AbsolutePath.TrimStart("/"c)))
                                              If File.Exists(Requested) Then
                                                  Dim Content As Byte() = File.ReadAllBytes(Requested)
                                                  Context.Response.OutputStream.Write(Content, 0, Content.Length)
                                              Else
                                                  Context.Response.StatusCode = 404
                                              End If
                                              Context.Response.Close()
                                          Loop
                                      Catch ex As Exception ' the server was stopped
                                      End Try
                                  End Sub)
        ' A background thread does not keep the process alive; Server.Stop makes GetContext throw,
        ' which ends the loop through the Catch.
        Serving.IsBackground = True
        Serving.Start()
        Try
            Dim Install As String = NewInstall(Address)
            AssertUpdatedToRelease2(Install, RunPersonify(Install, NewFolder(), "/association=test"))
            ' The file the server lacked must not appear in the install.
            Assert.False(File.Exists(Path.Combine(Install, "Missing.jpg")))
        Finally
            Server.Stop()
        End Try
    End Sub

End Class
