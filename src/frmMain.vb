' Reads a JSON array of photo entries from a URL, downloads the first N photos and their profile
' pictures into a chosen folder, and writes an XML list of usernames beside them. The URL, folder
' and count are kept as XML under the local application data folder. Load works out that settings
' path, Shown fills the text boxes from it, and the Fetch button saves the current values before
' running fetchImages. fetchImages chains GetJSON, ParseJSON, the purge routines, the per-item
' downloads with an icon fallback and SaveXMLUsers, reporting each step through LOG. Output files
' are named by position, as 1.png, 2.png and User1.png, User2.png.
Imports System.Net
Imports Newtonsoft.Json
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Public Class frmMain

    'Define JSON Handler
    Public Class myJSON_Item
        ''' <summary>
        ''' Json.NET fills these fields by matching JSON property names. Downloaded is set only by
        ''' fetchImages after a photo is saved, so it stays False for items past the requested count
        ''' or whose download failed.
        ''' </summary>
        Public id As String
        Public created_at As String
        Public active As Boolean
        Public photo_url As String
        Public Downloaded As Boolean
        Public instagram_name As String
        Public profile_photo_url As String
    End Class

    'Props
    Private myItems As New List(Of myJSON_Item)
    ''' <summary>
    ''' Replaced by ReadSettings when the settings file loads, and overwritten from the text boxes
    ''' by SaveSettings before every fetch.
    ''' </summary>
    Dim mySettings As New clsIGRSettings
    ''' <summary>
    ''' Set in Load to the full settings.xml path, or left as the bare folder path when that folder
    ''' cannot be created; ReadSettings and SaveSettings both use it as a file path.
    ''' </summary>
    Dim sSavePath As String = ""

#Region "Form Handlers"

    ''' <summary>
    ''' Appends "\settings.xml" only when the folder already exists or was just created, so a failed
    ''' CreateDirectory leaves sSavePath without a file name.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'If Settings directory doesnt exist -> create it
        sSavePath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\InstagramReader"
        If Directory.Exists(sSavePath) = False Then
            Dim bErr As Boolean = False
            Try
                Directory.CreateDirectory(sSavePath)
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    LOG(ex.Message)
                End If
                bErr = True
            End Try
            If bErr = False Then
                sSavePath += "\settings.xml"
            Else
                LOG("Cannot create Directory for settings")
            End If
        Else
            sSavePath += "\settings.xml"
        End If


    End Sub

    ''' <summary>
    ''' Shown fires after Load, so sSavePath is already built when ReadSettings runs.
    ''' </summary>
    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ReadSettings()
    End Sub

    ''' <summary>
    ''' A cancelled dialog leaves SelectedPath empty, which keeps the current text unchanged.
    ''' </summary>
    Private Sub txtSavePath_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtSavePath.MouseDoubleClick
        Dim fbd As New FolderBrowserDialog
        fbd.ShowDialog(Me)

        If fbd.SelectedPath <> "" Then
            txtSavePath.Text = fbd.SelectedPath
        End If

        fbd.Dispose()
    End Sub

#End Region

#Region "Helper Methods"

    ''' <summary>
    ''' Returns True only when the request succeeds and the body is not blank. On any failure
    ''' sRetJSON keeps the caller's value, so the final Trim check relies on the caller passing a
    ''' non-Nothing string, as fetchImages does with "".
    ''' </summary>
    Private Function GetJSON(ByVal sURL As String, ByRef sRetJSON As String) As Boolean
        'check for url
        If (sURL.Trim = "") Then Return False

        Dim bErr As Boolean = False
        Try
            Dim objRequest As WebRequest = WebRequest.Create(sURL)
            objRequest.Method = "GET"

            Dim objStream As Stream = Nothing
            Dim objResponse As WebResponse = Nothing
            Try
                objResponse = objRequest.GetResponse()

                ' DirectCast expects an HTTP response. Any other response type throws here, is
                ' caught by the inner Catch, and the function returns False.
                Console.WriteLine(DirectCast(objResponse, HttpWebResponse).StatusDescription)
                objStream = objResponse.GetResponseStream()
                Dim reader As New StreamReader(objStream)
                Dim subjson As String = reader.ReadToEnd()
                reader.Close()
                reader.Dispose()
                reader = Nothing
                objStream.Close()
                objStream = Nothing
                objResponse.Close()
                objResponse = Nothing
                objRequest = Nothing

                sRetJSON = subjson

            Catch ex As Exception
                bErr = True
            Finally
                ' The success path has already closed these and set them to Nothing, so this only
                ' runs after an exception partway through.
                If objStream IsNot Nothing Then objStream.Close()
                If objResponse IsNot Nothing Then objResponse.Close()
                GC.Collect()
            End Try
        Catch ex As Exception
            bErr = True
        End Try

        If bErr = False Then
            If sRetJSON.Trim <> "" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Expects a top-level JSON array. An object or malformed text throws, is logged, and returns
    ''' False. The literal "null" deserializes to Nothing while still returning True, which is why
    ''' fetchImages checks myItems for Nothing.
    ''' </summary>
    Private Function ParseJSON(ByVal sJSON As String, ByRef lstJSON As List(Of myJSON_Item)) As Boolean
        Dim bErr As Boolean = False
        Try
            lstJSON = JsonConvert.DeserializeObject(Of List(Of myJSON_Item))(sJSON)
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG(ex.Message)
            End If
            bErr = True
        End Try

        If bErr = True Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Creates the folder if needed, downloads sSRC to folder plus file name, then confirms the
    ''' file exists and is non-empty. For an empty file the function ends with no explicit Return,
    ''' which yields the Boolean default of False.
    ''' </summary>
    Private Function DownloadImage(ByVal sSRC As String, ByVal sDirectory As String, ByVal sFileName As String) As Boolean
        Dim objWebClient As New WebClient
        Dim bErr As Boolean = False
        Dim objDirInfo As New DirectoryInfo(sDirectory)

        If objDirInfo.Exists = False Then
            Directory.CreateDirectory(sDirectory)
        End If

        If sDirectory.EndsWith("\") = False Then
            sDirectory += "\"
        End If

        Try
            objWebClient.DownloadFile(sSRC, sDirectory + sFileName)
        Catch ex As Exception
            bErr = True
        End Try

        If bErr = False Then
            Dim objFileInfo As FileInfo

            Try
                objFileInfo = New FileInfo(sDirectory + sFileName)
            Catch ex As Exception
                bErr = True
            End Try

            If bErr = False Then
                If objFileInfo.Exists And objFileInfo.Length > 0 Then
                    Return True
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same steps as DownloadImage, called for the profile picture so each item's two downloads are
    ''' logged separately.
    ''' </summary>
    Private Function DownloadProfileImage(ByVal sSRC As String, ByVal sDirectory As String, ByVal sFileName As String) As Boolean
        Dim objWebClient As New WebClient
        Dim bErr As Boolean = False
        Dim objDirInfo As New DirectoryInfo(sDirectory)

        If objDirInfo.Exists = False Then
            Directory.CreateDirectory(sDirectory)
        End If

        If sDirectory.EndsWith("\") = False Then
            sDirectory += "\"
        End If

        Try
            objWebClient.DownloadFile(sSRC, sDirectory + sFileName)
        Catch ex As Exception
            bErr = True
        End Try

        If bErr = False Then
            Dim objFileInfo As FileInfo

            Try
                objFileInfo = New FileInfo(sDirectory + sFileName)
            Catch ex As Exception
                bErr = True
            End Try

            If bErr = False Then
                If objFileInfo.Exists And objFileInfo.Length > 0 Then
                    Return True
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Searches four places in order (app folder, current folder, then each one's Resources
    ''' subfolder) and copies the first IGIcon.png found. File.Copy here does not overwrite, so an
    ''' existing target throws, is logged, and returns False; fetchImages relies on
    ''' PurgeOldProfileImages having removed User{n}.png first.
    ''' </summary>
    Private Function CopyIGIconToUserProfile(ByVal sDirectory As String, ByVal sFileName As String) As Boolean

        Dim bErr As Boolean = False

        Dim objDirInfo As New DirectoryInfo(sDirectory)

        If objDirInfo.Exists = False Then
            Directory.CreateDirectory(sDirectory)
        End If

        If sDirectory.EndsWith("\") = False Then
            sDirectory += "\"
        End If

        Dim sIGImg As String = ""
        Dim bFound As Boolean = False

        'Check Application Path
        sIGImg = My.Application.Info.DirectoryPath + "\IGIcon.png"
        If IO.File.Exists(sIGImg) = True Then
            bFound = True
        End If

        'Check CurrentDirectory
        If bFound = False Then
            sIGImg = Environment.CurrentDirectory + "\IGIcon.png"
            If IO.File.Exists(sIGImg) = True Then
                bFound = True
            End If
        End If

        'Check Application\Resources Path
        If bFound = False Then
            sIGImg = My.Application.Info.DirectoryPath + "\Resources\IGIcon.png"
            If IO.File.Exists(sIGImg) = True Then
                bFound = True
            End If
        End If

        'Check CurrentDirectory\Resources
        If bFound = False Then
            sIGImg = Environment.CurrentDirectory + "\Resources\IGIcon.png"
            If IO.File.Exists(sIGImg) = True Then
                bFound = True
            End If
        End If

        If bFound = True Then
            Try
                IO.File.Copy(sIGImg, sDirectory + sFileName)
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    LOG(ex.Message)
                End If
                bErr = True
            End Try

            If bErr = False Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Nothing is downloaded unless both the URL and the save path are filled in, the JSON is
    ''' fetched, and it parses successfully.
    ''' </summary>
    Private Sub fetchImages()

        'Check required parameters
        If txtURL.Text = "" Or txtSavePath.Text = "" Then
            LOG("Error: URL or SavePath Missing")
            Exit Sub
        End If

        LOG("Checking...")

        'Get JSON from URL
        Dim json As String = ""
        If GetJSON(txtURL.Text, json) = True Then
            LOG("GetJSON returned TRUE")
            If ParseJSON(json, myItems) = True Then
                LOG("ParseJSON returned TRUE")

                'Read value of number of Images required
                Dim iNumOfImages As Integer = 1
                Try
                    ' Non-numeric text makes CInt throw, so the count falls back to 1. Note that
                    ' SaveSettings uses 5 as its fallback for the same box.
                    iNumOfImages = CInt(txtNumImages.Text)
                Catch ex As Exception
                    iNumOfImages = 1
                End Try

                'Delete all OLD images from Directory
                PurgeOldImages(iNumOfImages, txtSavePath.Text)
                ' Purging uses the requested count before it is clamped below. For example, a
                ' count of 10 with 3 items deletes positions 1 to 10 but downloads only 1 to 3.
                PurgeOldProfileImages(iNumOfImages, txtSavePath.Text)

                'Enumerate all items
                If Not myItems Is Nothing Then
                    If myItems.Count > 0 Then

                        Dim iImgIndex As Integer = 1

                        'Create XML List for each entry
                        Dim objXML As New clsOutputXML
                        ' Sized to every parsed item, but only the first iNumOfImages slots get
                        ' objects, so the remaining entries serialize as empty. An entry whose
                        ' photo failed has no InstaUsername.
                        ReDim objXML.Entries(myItems.Count - 1)

                        'If number of Images is more than the actual count, adjust the number
                        If iNumOfImages > myItems.Count Then
                            iNumOfImages = myItems.Count
                        End If

                        ' This rewrites the visible text box. The settings were already saved by
                        ' btnFetch_Click, so the stored path keeps the user's original form.
                        If txtSavePath.Text.EndsWith("\") = False Then
                            txtSavePath.Text = txtSavePath.Text + "\"
                        End If

                        'Loop required number of times
                        For iImgIndex = 0 To iNumOfImages - 1

                            'Required for XML Entry
                            objXML.Entries(iImgIndex) = New clsXMLEntry

                            ' File names are 1-based with a fixed .png extension whatever the
                            ' source format: item 0 becomes 1.png and User1.png.
                            If DownloadImage(myItems(iImgIndex).photo_url, txtSavePath.Text, iImgIndex + 1 & ".png") = True Then
                                LOG("DownloadImage returned TRUE")
                                myItems(iImgIndex).Downloaded = True
                                objXML.Entries(iImgIndex).InstaUsername = myItems(iImgIndex).instagram_name
                            Else
                                LOG("DownloadImage returned FALSE")
                            End If
                            'Download Profile Pict
                            If DownloadProfileImage(myItems(iImgIndex).profile_photo_url, txtSavePath.Text, "User" & iImgIndex + 1 & ".png") = True Then
                                LOG("DownloadProfileImage returned TRUE")
                            Else
                                LOG("DownloadProfileImage returned FALSE - Use IG Icon")
                                ' The return value is ignored, so a failed icon copy just leaves
                                ' no User{n}.png for that position.
                                CopyIGIconToUserProfile(txtSavePath.Text, "User" & iImgIndex + 1 & ".png")
                            End If

                        Next

                        'Store XML
                        SaveXMLUsers(objXML, txtSavePath.Text)

                    Else
                        LOG("myItems count was 0")
                    End If
                End If
            Else
                LOG("ParseJSON returned FALSE")
            End If
        Else
            LOG("GetJSON returned FALSE")
        End If


    End Sub

    ''' <summary>
    ''' For each position from 1 to N, deletes {n}.jpg, or {n}.png only when no jpg exists, so one
    ''' pass never removes both. A count of 0 or less runs no iterations.
    ''' </summary>
    Private Sub PurgeOldImages(ByVal iNumberOfImages As Integer, ByVal sDirectory As String)

        Dim objDirInfo As New DirectoryInfo(sDirectory)
        If objDirInfo.Exists = False Then
            Directory.CreateDirectory(sDirectory)
        End If

        If sDirectory.EndsWith("\") = False Then
            sDirectory += "\"
        End If

        If iNumberOfImages >= 0 Then
            'loop 
            Dim iIndex As Integer
            For iIndex = 1 To iNumberOfImages

                Dim sJpgFileName As String = sDirectory & iIndex & ".jpg"
                Dim sPngFileName As String = sDirectory & iIndex & ".png"
                If IO.File.Exists(sJpgFileName) = True Then
                    IO.File.Delete(sJpgFileName)
                ElseIf IO.File.Exists(sPngFileName) = True Then
                    IO.File.Delete(sPngFileName)
                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Same rule as PurgeOldImages for the User{n}.jpg and User{n}.png profile files.
    ''' </summary>
    Private Sub PurgeOldProfileImages(ByVal iNumberOfImages As Integer, ByVal sDirectory As String)

        Dim objDirInfo As New DirectoryInfo(sDirectory)
        If objDirInfo.Exists = False Then
            Directory.CreateDirectory(sDirectory)
        End If

        If sDirectory.EndsWith("\") = False Then
            sDirectory += "\"
        End If

        If iNumberOfImages >= 0 Then
            'loop 
            Dim iIndex As Integer
            For iIndex = 1 To iNumberOfImages

                Dim sJpgFileName As String = sDirectory & "User" & iIndex & ".jpg"
                Dim sPngFileName As String = sDirectory & "User" & iIndex & ".png"
                If IO.File.Exists(sJpgFileName) = True Then
                    IO.File.Delete(sJpgFileName)
                ElseIf IO.File.Exists(sPngFileName) = True Then
                    IO.File.Delete(sPngFileName)
                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Prefixes the time of day, then selects the newest line so the list box scrolls to it.
    ''' </summary>
    Private Sub LOG(ByVal sMSG As String)
        lstLogs.Items.Add(Now.TimeOfDay.ToString & " > " & sMSG)
        lstLogs.SelectedIndex = lstLogs.Items.Count - 1
    End Sub

#End Region

#Region "Button Handlers"

    ''' <summary>
    ''' Settings are saved before fetching, so the entered values persist even if the fetch fails.
    ''' </summary>
    Private Sub btnFetch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFetch.Click
        lstLogs.Items.Clear()
        'Save settings
        SaveSettings()

        'Start Process to Read Instagram Images
        fetchImages()
    End Sub

    ''' <summary>
    ''' Deletes any existing IGEntries.xml, then serializes the entries to a string and writes it.
    ''' Returns False when the argument or its array is Nothing, the old file cannot be deleted, or
    ''' serialization or writing throws.
    ''' </summary>
    Public Function SaveXMLUsers(ByVal XML2Write As clsOutputXML, ByVal sDirectory As String) As Boolean

        If XML2Write Is Nothing Then Return False
        If XML2Write.Entries Is Nothing Then Return False


        Dim objDirInfo As New DirectoryInfo(sDirectory)
        If objDirInfo.Exists = False Then
            Directory.CreateDirectory(sDirectory)
        End If

        If sDirectory.EndsWith("\") = False Then
            sDirectory += "\"
        End If

        sDirectory = sDirectory + "IGEntries.xml"

        'Output file as xml
        If IO.File.Exists(sDirectory) = True Then
            Try
                IO.File.Delete(sDirectory)
            Catch ex As Exception
                Return False
            End Try
        End If

        Try
            Dim xmlS As XmlSerializer = New XmlSerializer(XML2Write.GetType)
            Dim sXML As String = "" 'Blank XML Settings
            Dim writer As StringWriterUtf8 = New StringWriterUtf8
            xmlS.Serialize(writer, XML2Write)
            sXML = writer.ToString()

            'Set to file
            File.WriteAllText(sDirectory, sXML)

            sDirectory = Nothing
            writer.Close()
            xmlS = Nothing
            sXML = Nothing
            writer.Dispose()
            writer = Nothing

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Copies the three text boxes into mySettings. The count uses 5 when the text is not numeric
    ''' or CInt fails, for example "1e20", which IsNumeric accepts but which overflows an Integer.
    ''' The result is then written as XML to sSavePath.
    ''' </summary>
    Private Sub SaveSettings()

        If mySettings Is Nothing Then
            mySettings = New clsIGRSettings
        End If

        'Set Settings
        mySettings.GetURL = txtURL.Text
        mySettings.SaveToPath = txtSavePath.Text
        Dim bErr As Boolean = False
        Dim iNumImages As Integer = 5
        If IsNumeric(txtNumImages.Text) Then
            Try
                iNumImages = CInt(txtNumImages.Text)
            Catch ex As Exception
                bErr = True
            End Try
        Else
            bErr = True
        End If

        If bErr = True Then
            LOG("Error Reading Number of Images from selected item - Use 5")
            mySettings.NumberOfImages = 5
        Else
            mySettings.NumberOfImages = iNumImages
        End If


        '################################
        ' Save settings to xml
        '################################

        Try

            Dim xmlS As XmlSerializer = New XmlSerializer(mySettings.GetType)
            Dim sXML As String = "" 'Blank XML Settings
            Dim writer As StringWriter = New StringWriter
            xmlS.Serialize(writer, mySettings)
            sXML = writer.ToString()
            ' Errors from serializing or writing are logged, not rethrown, so the fetch that
            ' follows still runs.
            LOG("Saving to " & sSavePath)
            'Set to file
            File.WriteAllText(sSavePath, sXML)

            writer.Close()
            xmlS = Nothing
            sXML = Nothing
            writer.Dispose()
            writer = Nothing

        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG(ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Loads the settings only when the file exists. Any read or deserialization error sets bFail,
    ''' which leaves both the text boxes and the previous mySettings unchanged.
    ''' </summary>
    Private Sub ReadSettings()

        Dim oRetSettings As New clsIGRSettings
        Dim bFail As Boolean = False

        If IO.File.Exists(sSavePath) = True Then
            Try
                ' The serializer type comes from the current mySettings instance, which is the
                ' clsIGRSettings created with the field.
                Dim xmlS As XmlSerializer = New XmlSerializer(mySettings.GetType)


                Using myXMLReader As New StreamReader(sSavePath)
                    oRetSettings = xmlS.Deserialize(myXMLReader)
                End Using

                If Not oRetSettings Is Nothing Then
                    mySettings = oRetSettings
                End If

            Catch ex As Exception
                bFail = True
            End Try

            If bFail = False Then
                If Not mySettings Is Nothing Then
                    txtSavePath.Text = mySettings.SaveToPath
                    txtURL.Text = mySettings.GetURL
                    txtNumImages.Text = mySettings.NumberOfImages
                End If
            End If

        End If

    End Sub

#End Region

End Class
