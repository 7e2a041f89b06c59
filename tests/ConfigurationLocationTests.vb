Imports System.IO
Imports System.Reflection
Imports System.Xml

' Runs Startup.Main and shows the real ConfigurationLocationDialog in the test process. Its tests change the build folder's
' settings file, which UpdateTests copies, so the two classes share one collection and never run side by side.
<Collection("Build folder")>
Public Class ConfigurationLocationTests

    ''' <summary>
    ''' The title that WhenDialogOpens looks for in Application.OpenForms, so a test can find the
    ''' window that Startup.Main opens for /setnetworkupdatelocation.
    ''' </summary>
    Private Const DialogTitle As String = "Personify Automatic Update Configuration Location"
    ''' <summary>
    ''' Each test that writes this build-folder file reads its bytes first and writes them back in
    ''' Finally, so UpdateTests always copies the file as it was built.
    ''' </summary>
    Private Shared ReadOnly SettingsFile As String = Path.Combine(BuildFolder, "Personify.ConfigurationLocation.xml")

    ''' <summary>
    ''' Searches only the form's top-level Controls by Name; with no match the indexer gives
    ''' Nothing, so a renamed control fails the test at its first use, and a control of another type
    ''' makes CType throw.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(Dialog As Form, Name As String) As T
        Return CType(Dialog.Controls(Name), T)
    End Function

    ' Acts on the window with this title as soon as the launcher has it open, from a timer on the test's own thread.
    Private Shared Sub WhenDialogOpens(Title As String, Act As Action(Of Form))
        ' A Tick handler and Interval make this a Windows Forms timer, which fires only while a
        ' message loop runs on this thread; that loop is the one the launcher's dialog starts, so
        ' Act runs while Startup.Main is still blocked.
        Dim Poll As New Timer With {.Interval = 50}
        AddHandler Poll.Tick, Sub()
                                  Dim Dialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(Open) Open.Text = Title)
                                  ' The form can be listed before it is shown; waiting for Visible
                                  ' makes sure its controls respond to PerformClick.
                                  If Dialog IsNot Nothing AndAlso Dialog.Visible Then
                                      ' Stopped before Act, so Act runs once even if it closes the
                                      ' dialog; a second dialog needs a new WhenDialogOpens call.
                                      Poll.Stop()
                                      Act(Dialog)
                                  End If
                              End Sub
        Poll.Start()
    End Sub

    ' A launcher starts with Startup's fields clear; clear what an earlier run in this process left in them.
    Private Shared Sub RunMain(ParamArray Args() As String)
        ' Sets every non-constant shared field of Startup back to Nothing, so each Main call
        ' behaves like a fresh process; constants (IsLiteral) cannot be set and are skipped.
        For Each Field As FieldInfo In GetType(Startup).GetFields(BindingFlags.NonPublic Or BindingFlags.Static)
            If Not Field.IsLiteral Then Field.SetValue(Nothing, Nothing)
        Next
        Startup.Main(Args)
    End Sub

    <Fact>
    Public Sub SetNetworkUpdateLocationSavesTheChosenFolderOnOkOnly()
        ' The shipped bytes are kept so Finally can restore the file exactly, whichever assertion
        ' fails.
        Dim Shipped As Byte() = File.ReadAllBytes(SettingsFile)
        Dim UpdateFolder As String = NewFolder()
        Try
            ' The handler must be armed before RunMain, because RunMain does not return until the
            ' dialog closes.
            WhenDialogOpens(DialogTitle, Sub(Dialog)
                                             Find(Of TextBox)(Dialog, "txtFileServerUNC").Text = UpdateFolder
                                             Find(Of Button)(Dialog, "btnCancel").PerformClick()
                                         End Sub)
            RunMain("/setnetworkupdatelocation")
            ' Cancel must leave the file byte for byte as it was, even though a folder was typed.
            Assert.Equal(Shipped, File.ReadAllBytes(SettingsFile))

            File.Delete(SettingsFile) ' OK also creates the file where it is missing
            WhenDialogOpens(DialogTitle, Sub(Dialog)
                                             Find(Of TextBox)(Dialog, "txtFileServerUNC").Text = UpdateFolder
                                             Find(Of Button)(Dialog, "btnOK").PerformClick()
                                         End Sub)
            RunMain("/setnetworkupdatelocation")
            Dim Settings As New XmlDocument
            Settings.Load(SettingsFile)
            ' OK stores the folder as the value attribute of the appSettings entry keyed
            ' ConfigurationFileLocation.
            Assert.Equal(UpdateFolder, Settings.SelectSingleNode("//appSettings/add[@key='ConfigurationFileLocation']/@value").Value)
        Finally
            File.WriteAllBytes(SettingsFile, Shipped)
        End Try
    End Sub

    <Fact>
    Public Sub AnUpdateLocationThatIsNoAddressIsReportedAndStartsNothing()
        Dim Shipped As Byte() = File.ReadAllBytes(SettingsFile)
        Try
            ' "updates" is a bare relative name rather than a share path or web address; the
            ' normal start must show an error box with this title instead of starting the
            ' application.
            File.WriteAllText(SettingsFile, "<configuration><appSettings><add key=""ConfigurationFileLocation"" value=""updates"" /></appSettings></configuration>")
            Dim Reported As Boolean
            WhenDialogOpens("Personify Automatic Updates Error", Sub(Box)
                                                                     Reported = True
                                                                     Box.Close()
                                                                 End Sub)
            ' No arguments takes the normal start path, which reads the settings file written
            ' above.
            RunMain()
            Assert.True(Reported)
        Finally
            File.WriteAllBytes(SettingsFile, Shipped)
        End Try
    End Sub

    <Fact>
    Public Sub OkNeedsAnExistingFolder()
        ' Built directly with an empty location and opened with Show, not ShowDialog, so the test
        ' thread stays free to drive the controls.
        Using Dialog As New ConfigurationLocationDialog("")
            Dialog.Show()
            Dim FolderBox As TextBox = Find(Of TextBox)(Dialog, "txtFileServerUNC")
            ' OK is disabled for empty text and for a path inside a new folder that does not
            ' exist, and is enabled once the text names an existing folder; the check therefore
            ' runs on every text change.
            Assert.False(Find(Of Button)(Dialog, "btnOK").Enabled)
            FolderBox.Text = Path.Combine(NewFolder(), "missing")
            Assert.False(Find(Of Button)(Dialog, "btnOK").Enabled)
            FolderBox.Text = NewFolder()
            Assert.True(Find(Of Button)(Dialog, "btnOK").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub WebAddressGetsItsPrefixOnFirstOkAndItsSlashOnTheSecond()
        ' An http starting location must select the web-server option.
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

    <Fact>
    Public Sub SecureWebAddressIsKeptOnFirstOk()
        Using Dialog As New ConfigurationLocationDialog("https://127.0.0.1/old")
            Dialog.Show()
            Assert.True(Find(Of RadioButton)(Dialog, "rbWebServer").Checked)
            ' With https already present, the first OK accepts at once and only the trailing slash
            ' is added.
            Find(Of TextBox)(Dialog, "txtWebServerPath").Text = "https://127.0.0.1/updates"
            Find(Of Button)(Dialog, "btnOK").PerformClick()
            Assert.Equal(DialogResult.OK, Dialog.DialogResult)
            Assert.Equal("https://127.0.0.1/updates/", Dialog.ConfigurationLocation)
        End Using
    End Sub

End Class
