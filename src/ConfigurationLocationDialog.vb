''' <summary>
''' Lets the user choose where configuration is read from: a folder on a file server or a web URL,
''' selected by two radio buttons. The ConfigurationLocation property loads a value according to its
''' scheme prefix and reads back whichever box is selected. The radio and text change handlers keep
''' the boxes enabled and gate the OK button on live checks. The OK handler validates again, ends a
''' URL with a slash, and stores the result before closing with OK.
''' </summary>
Public Class ConfigurationLocationDialog

    ''' <summary>
    ''' Holds the last value read or accepted. The getter overwrites it from the selected box, so it
    ''' keeps its old value only when neither radio button is checked.
    ''' </summary>
    Private _ConfigurationLocation As String
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub New(ByVal InitialConfigurationLocation As String)
        Me.New()
        Me.ConfigurationLocation = InitialConfigurationLocation

        ' Run the handler once (it also runs TextBoxTextChanged) so the enabled states and the OK button
        ' match the loaded value even when setting it raised no change event, as with an empty value.
        RadioButtonCheckedChanged(Me, System.EventArgs.Empty)
    End Sub

    Private Sub BrowseFileSystem()
        Dim Browser As FolderBrowserDialog = FolderBrowserDialog1
        Browser.Description = "Select the location where Personify Automatic Updates Configuration Information can be found"

        ' An empty box starts the browser in the process's current directory; otherwise it starts
        ' at the typed path.
        If txtFileServerUNC.Text.Length > 0 Then
            Browser.SelectedPath = txtFileServerUNC.Text
        Else
            Browser.SelectedPath = Environment.CurrentDirectory
        End If
        Browser.ShowNewFolderButton = True

        ' Any result other than Cancel copies the chosen folder into the box, which raises
        ' TextChanged and re-evaluates the OK button.
        If Browser.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            txtFileServerUNC.Text = Browser.SelectedPath
        End If
    End Sub

    Private Sub BrowseNetworkPathButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowseNetworkPath.Click
        BrowseFileSystem()
    End Sub

    Private Function ValidateData() As Boolean
        'check to display invalid value and return false
        If rbFileServer.Checked Then
            If IO.Directory.Exists(txtFileServerUNC.Text) Then
                Return True
            Else
                MessageBox.Show(String.Format("{0} is an invalid path.", txtFileServerUNC.Text), "Set Additional Configuration Information Location", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        ElseIf rbWebServer.Checked Then
            If txtWebServerPath.Text.ToLower.StartsWith("http://") OrElse txtWebServerPath.Text.ToLower.StartsWith("https://") Then
                Return True
            Else
                txtWebServerPath.Text = "http://" + txtWebServerPath.Text
            End If
        End If

    End Function

    Private Sub OKButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If ValidateData() Then
            If rbWebServer.Checked Then
                If txtWebServerPath.Text.Length > 0 AndAlso Not txtWebServerPath.Text.Trim.EndsWith("/") Then
                    txtWebServerPath.Text = txtWebServerPath.Text.Trim + "/"
                End If
                _ConfigurationLocation = txtWebServerPath.Text
            Else
                _ConfigurationLocation = txtFileServerUNC.Text
            End If
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Public Property ConfigurationLocation() As String
        'value is path OR url
        Get
            If rbWebServer.Checked Then
                _ConfigurationLocation = txtWebServerPath.Text
            ElseIf rbFileServer.Checked Then
                _ConfigurationLocation = txtFileServerUNC.Text
            End If
            Return _ConfigurationLocation
        End Get
        Set(ByVal Value As String)
            ' This scheme check is case-sensitive, so any other value, including an empty one,
            ' selects the file server option.
            If Value.StartsWith("http://") OrElse Value.StartsWith("https://") Then
                rbWebServer.Checked = True
                txtWebServerPath.Text = Value
            Else
                rbFileServer.Checked = True
                txtFileServerUNC.Text = Value
            End If

        End Set
    End Property

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub RadioButtonCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFileServer.CheckedChanged, rbWebServer.CheckedChanged
        '2 radiobuttons - file server, web server
        'these enable the boxes of the checked option, and the OK button follows its box
        txtFileServerUNC.Enabled = rbFileServer.Checked
        btnBrowseNetworkPath.Enabled = rbFileServer.Checked
        txtWebServerPath.Enabled = rbWebServer.Checked
        TextBoxTextChanged(sender, e)
    End Sub

    Private Sub TextBoxTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileServerUNC.TextChanged, txtWebServerPath.TextChanged
        If rbFileServer.Checked Then
            ' The folder is checked on every keystroke, so OK stays available only while the typed
            ' path exists.
            If txtFileServerUNC.Text.Length > 0 AndAlso IO.Directory.Exists(txtFileServerUNC.Text) Then
                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If
        ElseIf rbWebServer.Checked Then
            ' Here the web option only needs non-empty text; the scheme is checked when OK is
            ' clicked.
            btnOK.Enabled = txtWebServerPath.Text.Length > 0
        End If
    End Sub
End Class
