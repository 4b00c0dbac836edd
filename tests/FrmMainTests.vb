''' <summary>
''' Drives frmMain through its controls as a user would: each test gets a shown form from ShownForm,
''' fills the URL, save-path and image-count boxes, clicks Fetch, and then checks the files in the
''' save folder, the settings a new form reloads, or the lines in the log list. Each test instance
''' gets three new temporary folders: a data root for settings, an output folder, and a folder that
''' FeedServer serves over HTTP. xUnit builds a new instance for every test, so each test starts
''' with empty folders, and Dispose deletes all three afterwards.
''' </summary>
Public Class FrmMainTests
    Implements IDisposable

    ''' <summary>
    ''' Because the data root is new for each instance, a test sees only the settings it saved
    ''' itself by reopening the form.
    ''' </summary>
    Private ReadOnly sAppData As String = NewTempFolder()
    Private ReadOnly sSaveFolder As String = NewTempFolder()
    Private ReadOnly sFeedFolder As String = NewTempFolder()

    Public Sub New()
        ' LocalApplicationData is XDG_DATA_HOME under Mono: the settings go to a folder of this test's.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", sAppData)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each sFolder As String In {sAppData, sSaveFolder, sFeedFolder}
            ' The delete is recursive, because the tests create subfolders such as profiles and
            ' InstagramReader.
            Directory.Delete(sFolder, True)
        Next
    End Sub

    <Fact>
    Public Sub StartCreatesTheSettingsFolderAndShowsTheFetchPicture()
        Using form As frmMain = ShownForm()
            Assert.True(Directory.Exists(Path.Combine(sAppData, "InstagramReader")))
            Assert.NotNull(form.btnFetch.BackgroundImage)
        End Using
    End Sub

    <Fact>
    Public Sub TheSaveFolderDialogFillsTheBoxWithTheChosenFolderAndCancelKeepsTheText()
        Using form As frmMain = ShownForm()
            form.txtSavePath.Text = sSaveFolder
            ' Asserting True here shows that a dialog really opened; otherwise the text check
            ' below would pass if nothing opened at all.
            Assert.True(DoubleClickSavePath(form, Sub(dialog) dialog.CancelButton.PerformClick()))
            Assert.Equal(sSaveFolder, form.txtSavePath.Text)

            ' The dialog's tree starts at Desktop, whose first child is the Personal folder.
            Assert.True(DoubleClickSavePath(form, Sub(dialog)
                                                      Dim tree As TreeView = dialog.Controls.OfType(Of TreeView).First()
                                                      tree.SelectedNode = tree.Nodes(0).Nodes(0)
                                                      dialog.AcceptButton.PerformClick()
                                                  End Sub))
            ' Accepting the dialog replaces sSaveFolder in the box with the path of the selected
            ' node.
            Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.Personal), form.txtSavePath.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsSavedByFetchComeBackAtTheNextStart()
        ' Nothing listens on this port, so the fetch itself fails; the test relies on the settings
        ' being saved anyway.
        Dim sURL As String = "http://127.0.0.1:" & FreePort() & "/feed"
        Using form As frmMain = ShownForm()
            form.txtURL.Text = sURL
            form.txtSavePath.Text = sSaveFolder
            form.txtNumImages.Text = "3"
            form.btnFetch.PerformClick()
        End Using

        ' The second form reads the settings file that the first form wrote under the same
        ' XDG_DATA_HOME.
        Using form As frmMain = ShownForm()
            Assert.Equal(sURL, form.txtURL.Text)
            Assert.Equal(sSaveFolder, form.txtSavePath.Text)
            Assert.Equal("3", form.txtNumImages.Text)

            ' The third form below shows that a count that is not a number is saved as the
            ' fallback of 5, not as the typed text.
            form.txtNumImages.Text = "three"
            form.btnFetch.PerformClick()
            Assert.True(Logged(form, "Error Reading Number of Images from selected item - Use 5"))
        End Using

        Using form As frmMain = ShownForm()
            Assert.Equal("5", form.txtNumImages.Text)
        End Using
    End Sub

    <Fact>
    Public Sub FetchSavesThePhotosProfilePicturesAndPosterNames()
        ' Three posts, fewer than asked for; carol has no profile picture.
        MakePng(Path.Combine(sFeedFolder, "alice.png"), 1)
        ' The sizes 1 to 5 give each picture different bytes, so a file copied to the wrong number
        ' fails the comparison; carol.jpg holds PNG bytes, because the feed filters by extension
        ' only.
        MakePng(Path.Combine(sFeedFolder, "bob.png"), 2)
        MakePng(Path.Combine(sFeedFolder, "carol.jpg"), 3)
        MakePng(Path.Combine(sFeedFolder, "profiles", "alice.png"), 4)
        MakePng(Path.Combine(sFeedFolder, "profiles", "bob.png"), 5)
        Dim sServer As String = StartFeedServer(sFeedFolder)
        ' This is the icon the test expects in place of a profile picture that the server answers
        ' with 404.
        Dim igIcon() As Byte = File.ReadAllBytes(Path.Combine(Environment.CurrentDirectory, "Resources", "IGIcon.png"))

        Using form As frmMain = ShownForm()
            form.txtURL.Text = sServer & "feed"
            form.txtSavePath.Text = sSaveFolder
            form.txtNumImages.Text = "5"
            form.btnFetch.PerformClick()

            ' The server sorts by file name, so the posts come in the order alice, bob, carol and
            ' are saved as 1.png to 3.png, all with the .png extension.
            Dim photos() As String = {"alice.png", "bob.png", "carol.jpg"}
            For i As Integer = 0 To 2
                Assert.Equal(File.ReadAllBytes(Path.Combine(sFeedFolder, photos(i))), File.ReadAllBytes(Path.Combine(sSaveFolder, (i + 1) & ".png")))
            Next
            ' Five were asked for but only three posts exist, so nothing past 3.png is written.
            Assert.False(File.Exists(Path.Combine(sSaveFolder, "4.png")))
            Assert.Equal(File.ReadAllBytes(Path.Combine(sFeedFolder, "profiles", "alice.png")), File.ReadAllBytes(Path.Combine(sSaveFolder, "User1.png")))
            ' User3 is carol, and profiles/carol.png doesn't exist.
            Assert.Equal(igIcon, File.ReadAllBytes(Path.Combine(sSaveFolder, "User3.png")))

            Dim sXML As String = File.ReadAllText(Path.Combine(sSaveFolder, "IGEntries.xml"), Text.Encoding.UTF8)
            ' The XML text comes through StringWriterUtf8; a plain StringWriter would report
            ' utf-16 in this declaration.
            Assert.StartsWith("<?xml version=""1.0"" encoding=""utf-8""?>", sXML)
            Assert.Equal({"alice", "bob", "carol"}, Xml.Linq.XDocument.Parse(sXML).Descendants("InstaUsername").Select(Function(x) x.Value))

            ' A second fetch replaces the files of the first, alice's profile picture by the icon now.
            MakePng(Path.Combine(sFeedFolder, "alice.png"), 6)
            ' Since the 6-pixel picture changes alice.png's bytes, a matching 1.png shows that the
            ' file was overwritten.
            File.Delete(Path.Combine(sFeedFolder, "profiles", "alice.png"))
            form.btnFetch.PerformClick()
            Assert.Equal(File.ReadAllBytes(Path.Combine(sFeedFolder, "alice.png")), File.ReadAllBytes(Path.Combine(sSaveFolder, "1.png")))
            Assert.Equal(igIcon, File.ReadAllBytes(Path.Combine(sSaveFolder, "User1.png")))
        End Using
    End Sub

    <Fact>
    Public Sub FetchErrorPathsAreLoggedAndWriteNothing()
        ' The feed folder holds no pictures, so /feed is an empty array.
        File.WriteAllText(Path.Combine(sFeedFolder, "object.json"), "{""id"":""1""}")
        ' object.json isn't a picture, so /feed stays an empty array, but a direct request returns
        ' a JSON object instead of an array.
        Dim sServer As String = StartFeedServer(sFeedFolder)

        Using form As frmMain = ShownForm()
            form.txtNumImages.Text = "2"
            ' These attempts cover, in turn, an empty URL, an empty path, a 404, JSON that isn't
            ' an array, and an empty array.
            For Each attempt As String() In {
                    ({"", sSaveFolder, "Error: URL or SavePath Missing"}),
                    ({sServer & "feed", "", "Error: URL or SavePath Missing"}),
                    ({sServer & "missing", sSaveFolder, "GetJSON returned FALSE"}),
                    ({sServer & "object.json", sSaveFolder, "ParseJSON returned FALSE"}),
                    ({sServer & "feed", sSaveFolder, "myItems count was 0"})}
                form.txtURL.Text = attempt(0)
                form.txtSavePath.Text = attempt(1)
                form.btnFetch.PerformClick()
                Assert.True(Logged(form, attempt(2)), attempt(0) & " | " & attempt(1) & " should log " & attempt(2))
            Next
        End Using

        ' No attempt gets as far as saving, so the folder must still be as empty as NewTempFolder
        ' left it.
        Assert.Empty(Directory.GetFileSystemEntries(sSaveFolder))
    End Sub

End Class
