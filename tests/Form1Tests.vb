Imports System.IO, System.Reflection, Xunit

' Each test starts Form1 as the program does, on a data folder of its own (Form1.lDir): standalone, unless it makes
' the office share at the share's path or serves the website from the website stand-in.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Tests that call MakeShare create this folder, and Dispose deletes it, so each other test
    ''' starts with no share and runs Form1 standalone.
    ''' </summary>
    Const Share As String = "/fileserver.example/Public/Bridge/BridgeMAP/Data/"
    ''' <summary>
    ''' Tab-separated row in the same five columns as the header that ListWith writes; seeing 77001
    ''' first in BrArray shows that the local copy was kept.
    ''' </summary>
    Const OldRow As String = "77001	CSAH 1	OLD CREEK	450000	930000"
    ''' <summary>
    ''' A random folder under the temp path gives each test instance its own data folder; the
    ''' trailing slash lets paths be built by plain concatenation.
    ''' </summary>
    ReadOnly Data As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
    ReadOnly Site As String = Data & "site/"
    ''' <summary>
    ''' Every form a test starts is kept here so Dispose can dispose all of them.
    ''' </summary>
    ReadOnly Forms As New List(Of Form1)

    Public Sub New()
        Directory.CreateDirectory(Site)
        Net.WebRequest.DefaultWebProxy = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form1 In Forms
            f.Dispose()
        Next
        ' Recursive delete also removes the site subfolder and every file Form1 wrote into its
        ' data folder.
        Directory.Delete(Data, True)
        If Directory.Exists(Share) Then Directory.Delete(Share, True)
    End Sub

    Private Function Start() As Form1
        ' lDir is set in the initializer, before Show raises Load, so the form reads and writes
        ' its files in this test's folder.
        Dim f As New Form1 With {.lDir = Data}
        Forms.Add(f)
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' Reflection reaches Form1's non-public handlers by name; Invoke returns the method's result,
    ''' or Nothing for a Sub, and wraps anything the method throws in a TargetInvocationException.
    ''' </summary>
    Private Shared Function Run(ByVal f As Form1, ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Return GetType(Form1).GetMethod(Name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, Args)
    End Function

    Private Shared Sub Search(ByVal f As Form1, ByVal Text As String)
        f.TextBox1.Text = Text
        ' Calling the Enter handler directly runs the search at once, without waiting for the
        ' timer that the timer test polls for.
        Run(f, "TextBox1_KeyDown", f.TextBox1, New KeyEventArgs(Keys.Enter))
    End Sub

    Private Shared Function Items(ByVal f As Form1) As String()
        Return f.ListBox1.Items.Cast(Of String).ToArray()
    End Function

    ''' <summary>
    ''' A header line plus one data row, tab-separated, each ending in CRLF, as the list file Form1
    ''' loads.
    ''' </summary>
    Private Shared Function ListWith(ByVal Row As String) As String
        Return "BRIDGE	FACILITY CARRIED	FEATURE CROSSED	LAT	LON" & vbCrLf & Row & vbCrLf
    End Function

    Private Sub LocalCopy(ByVal lDate As String)
        File.WriteAllText(Data & "lDate.dat", lDate)
        File.WriteAllText(Data & "LATLON.txt", ListWith(OldRow))
    End Sub

    Private Shared Sub MakeFolder(ByVal Folder As String, ByVal DateFile As String, ByVal svNum As String, ByVal Row As String)
        Directory.CreateDirectory(Folder)
        ' Share and site get the same date, 2026-12-01, so a local copy dated 2026-11-01 is older
        ' and gets replaced, while one dated 2027-01-01 is newer and is kept.
        File.WriteAllText(Folder & DateFile, "2026-12-01 08:00:00")
        File.WriteAllText(Folder & "svNum.dat", svNum)
        File.WriteAllText(Folder & "LATLON.txt", ListWith(Row))
        ' The text "installer" lets the update test confirm that this file was fetched into the
        ' data folder.
        File.WriteAllText(Folder & "install.tmp", "installer")
    End Sub

    Private Sub MakeShare(ByVal svNum As String)
        ' Bridge 88001 marks a list that came from the share.
        MakeFolder(Share, "sDate.dat", svNum, "88001	CSAH 9	CROW RIVER	451020	934510")
        ' An empty log, so the test can check that the log starts with the entry Form1 appends.
        File.WriteAllText(Share & "MAPlog.dat", "")
    End Sub

    Private Sub StartSite()
        MakeFolder(Site, "iDate.dat", "1.42", "88002	TH 7	MINNEHAHA CREEK	445510	932005")
        ' Port 0 lets the system choose a free port, which is read back from LocalEndpoint for the
        ' proxy.
        Dim Listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Listener.Start()
        ' Serve loops forever, so it runs on a background thread that does not keep the test
        ' process alive.
        Dim Serving As New Threading.Thread(Sub() Website.Server.Serve(Listener, Site)) With {.IsBackground = True}
        Serving.Start()
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", CType(Listener.LocalEndpoint, Net.IPEndPoint).Port)
    End Sub

    <Fact>
    Public Sub Start_ShowsTitleEmbeddedListNoSettingsAndWritesPreferences()
        Dim f As Form1 = Start()
        Assert.Equal("BridgeMAP v1.4s", f.Text)
        Assert.Equal(12, f.BrArray.GetLength(0))
        Assert.Equal({"No matches found."}, Items(f))
        Assert.False(f.Panel1.Visible)
        ' Three comma-separated choices; the other tests show the first is ListBox2's index and
        ' the others follow the radio buttons, "0,2,1" after choosing RadioButton3 and
        ' RadioButton5.
        Assert.Equal("0,0,0", File.ReadAllText(Data & "p.dat"))
    End Sub

    <Fact>
    Public Sub Search_AfterTimer_ListsExactNumberFirstAndSelected_DoubleClickClears()
        Dim f As Form1 = Start()
        f.TextBox1.Text = "27004"
        Dim Until As Date = Now.AddSeconds(5)
        ' Polls for up to 5 seconds, pumping messages with DoEvents so the form's timer can fire
        ' and run the search.
        Do While f.ListBox1.Items.Count < 3 And Now < Until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Assert.Equal({"27004 (TH 55 over MISSISSIPPI RIVER)", "27004A (TH 55 RAMP over TH 55)", "270045 (CSAH 12 over RUM RIVER)"}, Items(f))
        Assert.Equal(0, f.ListBox1.SelectedIndex)
        Assert.Equal("3 results returned.", f.ToolStripStatusLabel1.Text)
        Assert.Equal(104 + 4 * 14, f.Height)
        Run(f, "TextBox1_MouseDoubleClick", Nothing, Nothing)
        Assert.Equal("", f.TextBox1.Text)
    End Sub

    <Fact>
    Public Sub Search_AllWordsMustMatch()
        Dim f As Form1 = Start()
        Search(f, "csah rum river")
        Assert.Equal({"270045 (CSAH 12 over RUM RIVER)", "02512 (CSAH 12 over RUM RIVER)"}, Items(f))
        Assert.Equal(-1, f.ListBox1.SelectedIndex)
        Assert.Equal("2 results returned.", f.ToolStripStatusLabel1.Text)
    End Sub

    <Fact>
    Public Sub Search_NoMatch()
        Dim f As Form1 = Start()
        Search(f, "rum creek")
        Assert.Equal({"No matches found"}, Items(f))
        Assert.False(f.ListBox1.Enabled)
        Assert.Equal("0 results returned.", f.ToolStripStatusLabel1.Text)
    End Sub

    <Fact>
    Public Sub Map_ConvertLL_TurnsTheListsDDMMSSIntoDegrees()
        Dim f As Form1 = Start()
        Search(f, "27004")
        ' ConvertLL turns DDMMSS into degrees: 45°05'12" gives 45 + 5/60 + 12/3600 ≈ 45.0866667,
        ' compared to 9 decimal places.
        Assert.Equal(45 + 5 / 60 + 12 / 3600, CDbl(Run(f, "ConvertLL", f.BrLATLON(1, 0))), 9)
        Assert.Equal(93 + 25 / 60 + 12 / 3600, CDbl(Run(f, "ConvertLL", f.BrLATLON(2, 0))), 9)
    End Sub

    <Fact>
    Public Sub MapSite_ChoiceKeptAndRestored()
        ' The second form reads the p.dat written by the first, so it shows the restored choice.
        Start().ListBox2.SelectedIndex = 1
        Assert.Equal("1,0,0", File.ReadAllText(Data & "p.dat"))
        Assert.Equal(1, Start().ListBox2.SelectedIndex)
    End Sub

    <Fact>
    Public Sub Report_RightClickOpensReportWithSettings_ClosedAfter2s()
        Dim f As Form1 = Start()
        f.RadioButton2.Checked = True
        f.RadioButton5.Checked = True
        Search(f, "27004")
        Dim Seen As String = ""
        Dim Watch As New Threading.Thread(Sub()
                                              Dim Until As Date = Now.AddSeconds(3)
                                              Do While Seen = "" And Now < Until
                                                  For Each Window As SHDocVw.InternetExplorer In New SHDocVw.ShellWindows
                                                      If Window.LocationURL.Contains("bridgerptviewer") Then Seen = Window.LocationURL
                                                  Next
                                              Loop
                                          End Sub)
        Watch.Start()
        ' A point 5 pixels inside item 1's rectangle right-clicks the second result, 27004A.
        Dim Item As Drawing.Rectangle = f.ListBox1.GetItemRectangle(1)
        Run(f, "ListBox1_MouseDown", f.ListBox1, New MouseEventArgs(MouseButtons.Right, 1, Item.X + 5, Item.Y + 5, 0))
        ' Joining waits for the watch to finish; by then the report window should already be
        ' closed, which the last assertion checks on a fresh snapshot.
        Watch.Join()
        Assert.Contains("SingleBridge=27004A&Roadways=2&", Seen)
        Assert.Contains("&BridgeInfoToggle=2&", Seen)
        Assert.DoesNotContain(New SHDocVw.ShellWindows, Function(Window) Window.LocationURL.Contains("bridgerptviewer"))
    End Sub

    <Fact>
    Public Sub Settings_GearShowsAndHidesThem_ChoicesKeptAndRestored()
        Dim f As Form1 = Start()
        Run(f, "ToolStripDropDownButton2_Click", Nothing, Nothing)
        Assert.True(f.Panel1.Visible)
        Assert.Equal("Click the gear to go back to the main screen.", f.ToolStripStatusLabel1.Text)
        f.RadioButton3.Checked = True
        f.RadioButton5.Checked = True
        Run(f, "ToolStripDropDownButton2_Click", Nothing, Nothing)
        Assert.False(f.Panel1.Visible)
        Assert.Equal("0,2,1", File.ReadAllText(Data & "p.dat"))
        Dim g As Form1 = Start()
        Assert.True(g.RadioButton3.Checked And g.RadioButton5.Checked)
    End Sub

    <Fact>
    Public Sub Share_CopiesListAndDateWhenMissing_LogsUser()
        MakeShare("1.42")
        Dim f As Form1 = Start()
        Assert.Equal("BridgeMAP v1.4i", f.Text)
        Assert.Equal("88001", f.BrArray(0, 0))
        Assert.Equal("2026-12-01 08:00:00", File.ReadAllText(Data & "lDate.dat"))
        ' Each log entry starts with CRLF, the user name and the version read from svNum.dat, here
        ' v1.42.
        Assert.StartsWith(vbCrLf & Environment.UserName & " v1.42 ", File.ReadAllText(Share & "MAPlog.dat"))
    End Sub

    <Fact>
    Public Sub Share_ReplacesAnOlderLocalCopy_LeavesANewerOneAlone()
        MakeShare("1.42")
        LocalCopy("2026-11-01 08:00:00")
        Assert.Equal("88001", Start().BrArray(0, 0))
        LocalCopy("2027-01-01 08:00:00")
        Assert.Equal("77001", Start().BrArray(0, 0))
        Assert.Equal("2027-01-01 08:00:00", File.ReadAllText(Data & "lDate.dat"))
    End Sub

    <Fact>
    Public Sub Share_DeclinedOfferCountsDownBeforeAskingAgain()
        MakeShare("1.5")
        File.WriteAllText(Data & "vOpenWait.dat", "5")
        Start()
        ' With the share offering 1.5, a stored wait of 5 is counted down to 4 instead of asking
        ' again.
        Assert.Equal("4", File.ReadAllText(Data & "vOpenWait.dat"))
    End Sub

    <Fact>
    Public Sub Website_DownloadsANewerListAndDate()
        StartSite()
        LocalCopy("2026-11-01 08:00:00")
        Dim f As Form1 = Start()
        ' The title's last letter shows where the list came from: s when standalone, i from the
        ' share, e from the website.
        Assert.Equal("BridgeMAP v1.4e", f.Text)
        Assert.Equal("88002", f.BrArray(0, 0))
        Assert.Equal("2026-12-01 08:00:00", File.ReadAllText(Data & "lDate.dat"))
    End Sub

    ' Runs UpdateApp from the website with a cmd.exe that notes what it was given in Data & "ran", closing the boxes it shows.
    Private Sub Update(ByVal f As Form1)
        Dim Interpreter As String = Data & "cmd.exe"
        File.WriteAllText(Interpreter, "#!/bin/sh" & vbLf & "echo ""$@"" > """ & Data & "ran""" & vbLf)
        ' Waiting for chmod makes the script executable before UpdateApp can start it.
        Process.Start("chmod", "+x " & Interpreter).WaitForExit()
        Dim Path As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", Data & ":" & Path)
        ' The timer ticks on the UI thread even while a message box runs its modal loop, closing
        ' every open form except Form1.
        Dim Boxes As New Timer With {.Interval = 200}
        AddHandler Boxes.Tick, Sub()
                                   ' ToArray takes a snapshot first, since closing a form changes
                                   ' OpenForms during the loop.
                                   For Each Box As Form In Application.OpenForms.Cast(Of Form).Where(Function(w) Not TypeOf w Is Form1).ToArray()
                                       Box.Close()
                                   Next
                               End Sub
        Boxes.Start()
        Try
            Run(f, "UpdateApp", False)
        Finally
            ' Stopping the timer and restoring PATH in Finally keeps later tests unaffected even
            ' if UpdateApp throws.
            Boxes.Dispose()
            Environment.SetEnvironmentVariable("PATH", Path)
        End Try
    End Sub

    <Fact>
    Public Sub Update_WritesScriptFetchesInstallerStartsInterpreterAndCloses()
        StartSite()
        Dim f As Form1 = Start()
        Update(f)
        Dim Script As New StreamReader(GetType(Form1).Assembly.GetManifestResourceStream("BridgeMAP.update.txt"))
        Assert.Equal(Script.ReadToEnd(), File.ReadAllText(Application.StartupPath & "/update.bat"))
        ' update.bat is written in the program's startup folder, outside the data folder, so
        ' Dispose would not remove it.
        File.Delete(Application.StartupPath & "/update.bat")
        Assert.Equal("installer", File.ReadAllText(Data & "install.tmp"))
        Dim Until As Date = Now.AddSeconds(5)
        ' The interpreter runs as a separate process, so this waits up to 5 seconds for it to
        ' write "ran".
        Do Until File.Exists(Data & "ran") Or Now > Until
            Threading.Thread.Sleep(50)
        Loop
        ' The script echoes "/c" and the script path, so the recorded line ends with update.bat.
        Assert.EndsWith("update.bat", File.ReadAllText(Data & "ran").Trim())
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub Update_InstallerNotFetched_InterpreterNotStarted()
        StartSite()
        File.Delete(Site & "install.tmp")
        Dim f As Form1 = Start()
        Update(f)
        ' A second gives any started interpreter time to write "ran" before its absence is
        ' checked.
        Threading.Thread.Sleep(1000)
        Assert.False(File.Exists(Data & "ran"))
        Assert.True(f.IsDisposed)
    End Sub
End Class
