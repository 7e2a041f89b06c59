Imports System.IO
Imports System.Xml

' Shows the real ConfigurationLocationDialog in the test process; one class, so its tests never run side by side.
Public Class ConfigurationLocationTests

    Private Shared Function Find(Of T As Control)(Dialog As Form, Name As String) As T
        Return CType(Dialog.Controls(Name), T)
    End Function

    ' Acts on the dialog as soon as the launcher has it open, from a timer on the test's own thread.
    Private Shared Sub WhenDialogOpens(Act As Action(Of Form))
        Dim Poll As New Timer With {.Interval = 50}
        AddHandler Poll.Tick, Sub()
                                  Dim Dialog As Form = Application.OpenForms.OfType(Of ConfigurationLocationDialog).FirstOrDefault()
                                  If Dialog IsNot Nothing AndAlso Dialog.Visible Then
                                      Poll.Stop()
                                      Act(Dialog)
                                  End If
                              End Sub
        Poll.Start()
    End Sub

    <Fact>
    Public Sub SetNetworkUpdateLocationSavesTheChosenFolderOnOkOnly()
        Dim SettingsFile As String = Path.Combine(BuildFolder, "Personify.ConfigurationLocation.xml")
        Dim Shipped As Byte() = File.ReadAllBytes(SettingsFile)
        Dim UpdateFolder As String = NewFolder()
        Try
            WhenDialogOpens(Sub(Dialog)
                                Find(Of TextBox)(Dialog, "txtFileServerUNC").Text = UpdateFolder
                                Find(Of Button)(Dialog, "btnCancel").PerformClick()
                            End Sub)
            Startup.Main({"/setnetworkupdatelocation"})
            Assert.Equal(Shipped, File.ReadAllBytes(SettingsFile))

            WhenDialogOpens(Sub(Dialog)
                                Find(Of TextBox)(Dialog, "txtFileServerUNC").Text = UpdateFolder
                                Find(Of Button)(Dialog, "btnOK").PerformClick()
                            End Sub)
            Startup.Main({"/setnetworkupdatelocation"})
            Dim Settings As New XmlDocument
            Settings.Load(SettingsFile)
            Assert.Equal(UpdateFolder, Settings.SelectSingleNode("//appSettings/add[@key='ConfigurationFileLocation']/@value").Value)
        Finally
            File.WriteAllBytes(SettingsFile, Shipped)
        End Try
    End Sub

    <Fact>
    Public Sub OkNeedsAnExistingFolder()
        Using Dialog As New ConfigurationLocationDialog("")
            Dialog.Show()
            Dim FolderBox As TextBox = Find(Of TextBox)(Dialog, "txtFileServerUNC")
            Assert.False(Find(Of Button)(Dialog, "btnOK").Enabled)
            FolderBox.Text = Path.Combine(NewFolder(), "missing")
            Assert.False(Find(Of Button)(Dialog, "btnOK").Enabled)
            FolderBox.Text = NewFolder()
            Assert.True(Find(Of Button)(Dialog, "btnOK").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub WebAddressGetsItsPrefixOnFirstOkAndItsSlashOnTheSecond()
        Using Dialog As New ConfigurationLocationDialog("http://127.0.0.1/old")
            Dialog.Show()
            Assert.True(Find(Of RadioButton)(Dialog, "rbWebServer").Checked)
            Find(Of TextBox)(Dialog, "txtWebServerPath").Text = "127.0.0.1/updates"
            Find(Of Button)(Dialog, "btnOK").PerformClick()
            Assert.True(Dialog.Visible)
            Assert.Equal("http://127.0.0.1/updates", Dialog.ConfigurationLocation)
            Find(Of Button)(Dialog, "btnOK").PerformClick()
            Assert.Equal(DialogResult.OK, Dialog.DialogResult)
            Assert.Equal("http://127.0.0.1/updates/", Dialog.ConfigurationLocation)
        End Using
    End Sub

End Class
