' The form shares Mono's X connection and the process's XDG_DATA_HOME, so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module TestSupport

    Public Function NewTempFolder() As String
        ' The GUID keeps folder names unique within a run and across runs.
        NewTempFolder = Path.Combine(Path.GetTempPath(), "igr-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(NewTempFolder)
    End Function

    ''' <summary>A frmMain that has run Load and Shown, as at the program's start.</summary>
    Public Function ShownForm() As frmMain
        ShownForm = New frmMain
        ShownForm.Show()
        ' Show raises Load, and Shown arrives as a queued call, so DoEvents pumps it before the
        ' test touches the form.
        Application.DoEvents()
    End Function

    ''' <summary>Double-clicks the save-folder box and answers the dialog that opens; False when none opened.</summary>
    Public Function DoubleClickSavePath(ByVal form As frmMain, ByVal answer As Action(Of Form)) As Boolean
        Dim bOpened As Boolean = False
        ' This WinForms timer ticks on this thread's message loop, which the modal dialog keeps
        ' running, so it can answer a dialog that blocks the call below.
        Dim answerer As New Timer With {.Interval = 100}
        AddHandler answerer.Tick, Sub()
                                      ' Any open form other than the main form is taken as the
                                      ' dialog.
                                      Dim dialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot form)
                                      If dialog IsNot Nothing Then
                                          answerer.Stop()
                                          bOpened = True
                                          answer(dialog)
                                      End If
                                  End Sub
        answerer.Start()
        ' OnMouseDoubleClick is protected, so reflection raises it on the box; the call returns
        ' only after the dialog closes.
        GetType(Control).GetMethod("OnMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(form.txtSavePath, {New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0)})
        answerer.Dispose()
        Return bOpened
    End Function

    Public Function Logged(ByVal form As frmMain, ByVal sMSG As String) As Boolean
        ' Lines are matched on the text after " > ", whatever the form puts before it.
        Return form.lstLogs.Items.Cast(Of String).Any(Function(s) s.EndsWith(" > " & sMSG))
    End Function

    Public Function FreePort() As Integer
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        ' Binding to port 0 lets the system choose a free port, which is read back and then
        ' released.
        FreePort = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
    End Function

    ''' <summary>Starts the feed service's stand-in over the folder and returns its base URL once it answers.</summary>
    Public Function StartFeedServer(ByVal sFolder As String) As String
        Dim iPort As Integer = FreePort()
        ' Main loops forever, so it runs on a background thread that doesn't keep the test process
        ' alive.
        Dim server As New Threading.Thread(Sub() Global.FeedServer.FeedServer.Main({sFolder, CStr(iPort)}))
        server.IsBackground = True
        server.Start()

        StartFeedServer = "http://127.0.0.1:" & iPort & "/"
        ' The loop tries /feed up to 50 times, 100 ms apart (about 5 seconds); the URL is returned
        ' whether or not an answer came.
        For iTry As Integer = 1 To 50
            Try
                Using client As New Net.WebClient
                    client.DownloadString(StartFeedServer & "feed")
                End Using
                Exit For
            Catch ex As Net.WebException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Function

    Public Sub MakePng(ByVal sFile As String, ByVal iSize As Integer)
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        ' A blank bitmap of iSize by iSize, so that different sizes give different PNG bytes.
        Using picture As New Drawing.Bitmap(iSize, iSize)
            picture.Save(sFile, Drawing.Imaging.ImageFormat.Png)
        End Using
    End Sub

End Module
