Imports System.Math, System.Text.RegularExpressions
''' <summary>
''' Main window: it loads the tab-separated bridge table into memory, filters it by up to five
''' space-separated terms, and opens the chosen bridge in an online map or its report in a browser.
''' Startup runs Updates first to sync data, check the version and restore preferences, then
''' Form1_Load fills BrArray and TempBrArray, which every search reads.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Raw table with one row per data line and five tab-separated fields per row; filled in
    ''' Form1_Load.
    ''' </summary>
    Public BrArray As String(,) = New String(1, 1) {}
    ''' <summary>
    ''' Per-row search copy: column 0 is "number (field1 over field2)", the text the search matches
    ''' against; columns 1 and 2 are fields 3 and 4, which are passed to ConvertLL as latitude and
    ''' longitude.
    ''' </summary>
    Public TempBrArray As String(,) = New String(1, 1) {}
    ''' <summary>
    ''' Results of the last search as (number, lat, lon) by match slot; slot 0 is reserved for an
    ''' exact bridge-number match, and later matches start at slot 1.
    ''' </summary>
    Public BrLATLON As String(,) = New String(2, 0) {}
    ''' <summary>
    ''' Display strings parallel to BrLATLON; slot 0 stays Nothing unless an exact match was found.
    ''' </summary>
    Public BrMatches(0) As String
    ''' <summary>
    ''' Holds the status text while the settings panel is shown, so activateSettings can restore it.
    ''' </summary>
    Public StatusHolder As String = "Enter a bridge number and/or feature crossed."
    Public LastMod As DateTime
    ''' <summary>
    ''' Date read from the web copy of the date file; set only as a side effect of
    ''' InternetConnection.
    ''' </summary>
    Public iDataDate As DateTime
    Public sDataDate As DateTime
    Public lDataDate As DateTime
    ''' <summary>
    ''' IC = web date file reachable, LC = server share readable, WC = server share writable; chosen
    ''' once in Updates.
    ''' </summary>
    Public IC As Boolean
    Public LC As Boolean
    Public WC As Boolean
    Public conn As String
    Public GOOG As Boolean
    ''' <summary>
    ''' Offset from a ListBox1 index to a BrLATLON/BrMatches slot: 0 when slot 0 holds an exact
    ''' match, 1 otherwise, because the list then starts at slot 1.
    ''' </summary>
    Public ExactMatch As Int16
    Public Shared Event Idle As EventHandler
    ''' <summary>
    ''' Guards Updates so the sync and version check run only once per process.
    ''' </summary>
    Public RanLoad As Boolean = False
    Public WinState As System.Windows.Forms.FormWindowState = FormWindowState.Normal
    ''' <summary>
    ''' Set when the user drags the form to a height other than its minimum; while set, ResizeForm
    ''' leaves the size alone.
    ''' </summary>
    Public ManualResize As Boolean = False
    ''' <summary>
    ''' Local version number, compared with the server and web version files to offer updates.
    ''' </summary>
    Const lvNum As Single = 1.42
    ''' <summary>
    ''' Server folder; file names are appended directly, so it must end with a separator.
    ''' </summary>
    Const sDir As String = "\\fileserver.example\Public\Bridge\BridgeMAP\Data\" 'Server Path
    Const website As String = "http://www.transport.example/stateaid/bridge/BridgeMAP/" 'FTP Path
    ''' <summary>
    ''' Local data folder for the date, data, preference and version files; created on demand.
    ''' </summary>
    Public lDir As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\BridgeMap\"  'Local Path

    ''' <summary>
    ''' Enter bypasses the two-second typing delay and searches at once.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        'after user enters ENTER key
        If e.KeyCode = Keys.Enter Then
            Timer1.Stop() 'reset Timer which will call UPDATE after it ends
            'built in delay so you don't call UPDATE on every letter (avoids lag)
            UpdateTxtBox() 'sub that updates list of matching bridge number
        End If
    End Sub

    Private Sub TextBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseDoubleClick
        TextBox1.Clear()
    End Sub

    ''' <summary>
    ''' Chooses a data source in priority order (server share, then web, then whatever local copy
    ''' exists), refreshes the local data if the source is newer, offers an app update, restores
    ''' saved preferences and sets the title suffix.
    ''' </summary>
    Private Sub Updates()
        If RanLoad Then Exit Sub
        If Not System.IO.Directory.Exists(lDir) Then System.IO.Directory.CreateDirectory(lDir)
        ' Must run before the web branch below, because it is what sets iDataDate.
        IC = InternetConnection() 'True or false if you can connect to the web and get Date.txt
        LC = False
        WC = False
        Try
            ' Read access is inferred only from the log file's existence; it does not throw when
            ' the file is missing.
            LC = My.Computer.FileSystem.FileExists(sDir & "MAPlog.dat")
            Debug.Print("User can read bridge office network location")
            ' Appending a line with user name, version and time is the write test; any exception
            ' skips WC = True.
            My.Computer.FileSystem.WriteAllText(sDir & "MAPlog.dat", vbNewLine & Environment.UserName & " v" & Format(lvNum, "0.00") & " " & Now(), True)
            Debug.Print("User can write to PrideRio bridge office network")
            WC = True
        Catch ex As Exception
            Debug.Print("User does not have full permissions on the bridge office network")
            WC = False
        End Try
        ' A successful append creates the file if needed, so write access implies read access even
        ' when the file did not exist before.
        If WC = True Then LC = True 'if user can both read and write - then they can read too!
        If LC Then
            ' First run on this machine: the server copy is taken unconditionally.
            If Not System.IO.File.Exists(lDir & "lDate.dat") Then
                Try
                    My.Computer.FileSystem.CopyFile(sDir & "sDate.dat", lDir & "lDate.dat", True)
                    My.Computer.FileSystem.CopyFile(sDir & "LATLON.txt", lDir & "LATLON.txt", True)
                Catch ex As Exception
                    Debug.Print("Error copying file from Server Connection")
                End Try
            Else
                Try
                    ' A failed read leaves that date at its previous value, which on a first run
                    ' is DateTime's minimum, so the comparison below then skips the copy.
                    sDataDate = Convert.ToDateTime(My.Computer.FileSystem.ReadAllText(sDir & "sDate.dat"))
                    lDataDate = Convert.ToDateTime(My.Computer.FileSystem.ReadAllText(lDir & "lDate.dat"))
                Catch ex As Exception
                    Debug.Print("Error reading the date files")
                End Try
                'overwrite Local with Server if it's newer
                If sDataDate > lDataDate Then
                    Try
                        My.Computer.FileSystem.CopyFile(sDir & "sDate.dat", lDir & "lDate.dat", True)
                        My.Computer.FileSystem.CopyFile(sDir & "LATLON.txt", lDir & "LATLON.txt", True)
                    Catch ex As Exception
                        Debug.Print("Error copying file from Server Connection")
                    End Try
                End If
                ' Re-reads so lDataDate reflects the local file after any copy above.
                lDataDate = Convert.ToDateTime(My.Computer.FileSystem.ReadAllText(lDir & "lDate.dat"))
            End If

            Try
                ' Text is converted implicitly to Single; a non-numeric file drops into the Catch
                ' and ErrHandle.
                Dim svNum As Single = My.Computer.FileSystem.ReadAllText(sDir & "svNum.dat")
                Dim vOpenWait As Single
                ' vOpenWait is a per-machine launch countdown, decremented on each start. Example:
                ' after a "No" it is 5, the next five launches write 4, 3, 2, 1, 0 while seeing 5
                ' to 1, and the sixth reads 0 and prompts again.
                If System.IO.File.Exists(lDir & "vOpenWait.dat") Then
                    vOpenWait = My.Computer.FileSystem.ReadAllText(lDir & "vOpenWait.dat")
                    My.Computer.FileSystem.WriteAllText(lDir & "vOpenWait.dat", vOpenWait - 1, False)
                Else
                    My.Computer.FileSystem.WriteAllText(lDir & "vOpenWait.dat", 0, False)
                    vOpenWait = 0
                End If
                ' Uses the value read before the decrement, so the prompt appears only once the
                ' stored count has reached 0.
                If svNum > lvNum And vOpenWait <= 0 Then
                    If MsgBox("There is a new version of BridgeMAP available, would you like to update?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        UpdateApp(True) 'true b/c it is being updated from a server connection
                    Else
                        My.Computer.FileSystem.WriteAllText(lDir & "vOpenWait.dat", 5, False) 'wait for 5 open events before asking again
                    End If

                End If
            Catch ex As Exception
                ErrHandle(Err.Number, Err.Description)
            End Try
        ElseIf IC Then
            If Not System.IO.File.Exists(lDir & "lDate.dat") Then 'if there is no local file then just copy the Web version
                DownloadFTP("iDate.dat", "lDate.dat") 'download and saveas ftp file 
                DownloadFTP("LATLON.txt", "LATLON.txt")
            Else 'if there is a local file, then check the dates
                ' iDataDate comes from the probe in InternetConnection, so this comparison relies
                ' on that call having run first.
                If iDataDate > Convert.ToDateTime(My.Computer.FileSystem.ReadAllText(lDir & "lDate.dat")) Then 'if webfile is newer
                    DownloadFTP("iDate.dat", "lDate.dat") 'download and saveas ftp file 
                    DownloadFTP("LATLON.txt", "LATLON.txt")
                End If
            End If
            Try
                ' Saved as ivNum.dat so it does not collide with the server version file name.
                DownloadFTP("svNum.dat", "ivNum.dat")
                Dim WebSvNum As Single = My.Computer.FileSystem.ReadAllText(lDir & "ivNum.dat")
                If WebSvNum > lvNum Then
                    If MsgBox("There is a new version of BridgeMAP available, would you like to update?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then UpdateApp(False) 'false b/c it is being updated from a web connection
                End If
            Catch ex As Exception
                ErrHandle(Err.Number, Err.Description)
            End Try
        End If

        Try
            ' p.dat holds "map,report,roads": map is 0/1 for the ListBox2 index; report is 0, 1 or
            ' 2 for RadioButton1, 2 or 3; roads is 0 or 1 for RadioButton4 or 5.
            If System.IO.File.Exists(lDir & "p.dat") Then
                Dim tmp() As String
                tmp = My.Computer.FileSystem.ReadAllText(lDir & "p.dat").Split(",")
                ' One field is treated as a map-only file; three fields restore all settings; any
                ' other count is rewritten with defaults.
                If UBound(tmp) = 0 Then
                    GOOG = CBool(tmp(0))
                ElseIf UBound(tmp) = 2 Then
                    GOOG = CBool(tmp(0))
                    If tmp(1) = "1" Then
                        RadioButton2.Checked = True
                    ElseIf tmp(1) = "2" Then
                        RadioButton3.Checked = True
                    Else
                        RadioButton1.Checked = True
                    End If
                    If tmp(2) = "1" Then
                        RadioButton5.Checked = True
                    Else
                        RadioButton4.Checked = True
                    End If
                Else
                    My.Computer.FileSystem.WriteAllText(lDir & "p.dat", "0,0,0", False)
                    GOOG = False
                End If
            Else
                My.Computer.FileSystem.WriteAllText(lDir & "p.dat", "0,0,0", False) 'GOOG,RADIO,Checkbox
                GOOG = False 'Bing Maps is default
            End If
            ' True is -1 in VB, so negating gives index 1 for the second map service and 0 for the
            ' first. Setting it fires ListBox2_SelectedIndexChanged, which rewrites p.dat from the
            ' radios already set above, so this must come after them.
            ListBox2.SelectedIndex = -GOOG  'If Google then select ListBox2 index 1 or index 0
        Catch ex As Exception
            ErrHandle(Err.Number, Err.Description)
        End Try

        Try
            ' The letter follows the same priority as the sync above: server, then web, then
            ' neither.
            If LC Then
                conn = "i" '(i)ntranet
            ElseIf IC Then
                conn = "e" '(e)xtranet
            Else
                conn = "s" '(s)tandalone
            End If
            ' Keeps the first three characters of the version, so 1.42 shows as "1.4", followed by
            ' the connection letter.
            Me.Text = "BridgeMAP v" & lvNum.ToString.Substring(0, 3) & conn
        Catch ex As Exception
            ErrHandle(Err.Number, Err.Description)
        End Try
        RanLoad = True
    End Sub

    Private Sub TextBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            Timer1.Stop() 'reset Timer which will call UPDATE after it ends
            UpdateTxtBox()
        End If
    End Sub

    ''' <summary>
    ''' Every keystroke restarts the two-second interval, so a search runs only after typing pauses.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        Timer1.Stop() 'reset Timer which will call UPDATE after it ends
        Timer1.Start() '2 sec Timer so you don't call UPDATE on every letter (avoids lag)
    End Sub


    ''' <summary>
    ''' After the search, focus goes to the map button when an exact match was preselected,
    ''' otherwise back to the text box for more typing.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        'Call text box update event
        UpdateTxtBox()
        If ExactMatch = 0 Then
            Button1.Focus()
            Button1.Select()
        Else
            TextBox1.Focus()
            TextBox1.Select()
        End If
    End Sub

    ''' <summary>
    ''' Scans every TempBrArray row and keeps those whose display string contains all search terms,
    ''' ignoring case. The first exact bridge-number match goes into slot 0 and the rest go into
    ''' slots from 1. ListBox1 is then filled, ExactMatch is set, and the form is resized. The input
    ''' controls stay disabled during the scan.
    ''' </summary>
    Private Sub UpdateTxtBox()
        Dim BridgeSearch As Int64 = 1, FirstBridgePart As Int16, tmpBrg As String, searchArray(4) As String, SearchNum As Int64, brCnt, i As Int64
        Dim SpaceCount As Integer = 0
        ListBox1.Enabled = True
        ListBox1.Items.Clear()
        Button1.Enabled = False
        ToolStripProgressBar1.Maximum = UBound(BrArray)
        ToolStripStatusLabel1.Text = "Searching..."
        ToolStripDropDownButton1.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        ListBox2.Enabled = False
        TextBox1.Enabled = False
        StatusStrip1.Update()
        ToolStripProgressBar1.Step = 1
        ToolStripProgressBar1.Visible = True
        ' Clears the previous results; slot 0 becomes Nothing, which VB string comparison treats
        ' as equal to "".
        ReDim BrMatches(0)
        If Not TextBox1.Text = "" Then
            tmpBrg = TextBox1.Text
            ' Counts every space in the input, not only leading ones, by checking and dropping the
            ' first character on each pass. Example: "CSAH 12 rum" gives 2.
            For i = 0 To tmpBrg.Length - 1
                If tmpBrg.StartsWith(" ") Then SpaceCount = SpaceCount + 1
                tmpBrg = tmpBrg.Remove(0, 1)
                Debug.Print(tmpBrg)
            Next
            ' Split yields SpaceCount + 1 terms; consecutive spaces produce empty terms, and InStr
            ' finds an empty term in any row.
            If InStr(TextBox1.Text, " ", CompareMethod.Text) Then
                searchArray = TextBox1.Text.Split(" ")
            Else
                searchArray(0) = TextBox1.Text
                searchArray(1) = ""
            End If
            SearchNum = SpaceCount + 1
            ' Truncates to five terms, so any words after the fifth are ignored; shorter inputs
            ' get their unused terms blanked below.
            ReDim Preserve searchArray(4) 'max of 5 keywords MAX
            For i = SearchNum To 4
                searchArray(i) = ""
            Next
            ReDim BrLATLON(2, 0)
            ' A row matches when each of the first SpaceCount + 1 terms, up to five, appears in
            ' its display string. Example: "rum river" needs both "RUM" and "RIVER" somewhere in
            ' "number (x over y)".
            For i = 0 To UBound(BrArray)
                'If SpaceCount = 0 then search entire line (brg,name,etc), SpaceCount=1 signifies that first space was found in input search: search second substring (name,loc,county etc),
                'else search third column (Location Description) for substring
                If (SpaceCount = 0 And InStr(TempBrArray(i, 0).ToUpper, TextBox1.Text.ToUpper, CompareMethod.Text) <> 0) Or _
                (SpaceCount = 1 And (InStr(TempBrArray(i, 0).ToUpper, searchArray(0).ToUpper, CompareMethod.Text) <> 0 And InStr(TempBrArray(i, 0).ToUpper, searchArray(1).ToUpper, CompareMethod.Text) <> 0)) Or _
                (SpaceCount = 2 And (InStr(TempBrArray(i, 0).ToUpper, searchArray(0).ToUpper, CompareMethod.Text) <> 0 And InStr(TempBrArray(i, 0).ToUpper, searchArray(1).ToUpper, CompareMethod.Text) <> 0 And InStr(TempBrArray(i, 0).ToUpper, searchArray(2).ToUpper, CompareMethod.Text) <> 0)) Or _
                (SpaceCount = 3 And (InStr(TempBrArray(i, 0).ToUpper, searchArray(0).ToUpper, CompareMethod.Text) <> 0 And InStr(TempBrArray(i, 0).ToUpper, searchArray(1).ToUpper, CompareMethod.Text) <> 0 And InStr(TempBrArray(i, 0).ToUpper, searchArray(2).ToUpper, CompareMethod.Text) <> 0 And InStr(TempBrArray(i, 0).ToUpper, searchArray(3).ToUpper, CompareMethod.Text) <> 0)) Or _
                (SpaceCount >= 4 And (InStr(TempBrArray(i, 0).ToUpper, searchArray(0).ToUpper, CompareMethod.Text) <> 0 And InStr(TempBrArray(i, 0).ToUpper, searchArray(1).ToUpper, CompareMethod.Text) <> 0 And InStr(TempBrArray(i, 0).ToUpper, searchArray(2).ToUpper, CompareMethod.Text) <> 0 And InStr(TempBrArray(i, 0).ToUpper, searchArray(3).ToUpper, CompareMethod.Text) <> 0 And InStr(TempBrArray(i, 0).ToUpper, searchArray(4).ToUpper, CompareMethod.Text) <> 0)) Then
                    ' Grows the arrays before knowing whether this is the exact match; an exact
                    ' match does not advance BridgeSearch, so the next match reuses the same size.
                    ReDim Preserve BrLATLON(2, BridgeSearch)
                    ReDim Preserve BrMatches(BridgeSearch)
                    'add to TXT
                    FirstBridgePart = InStr(TempBrArray(i, 0), " ")
                    ' The display string always contains " (", so a space exists; tmpstr is the
                    ' text before the first space, the bridge number.
                    Dim tmpstr As String = TempBrArray(i, 0).Remove(FirstBridgePart - 1, TempBrArray(i, 0).Length - FirstBridgePart + 1)
                    ' Only the first exact match goes to slot 0; later rows with the same number
                    ' are added as ordinary matches.
                    If TextBox1.Text.ToUpper = tmpstr And BrMatches(0) = "" Then
                        'insert as first in array, write counts, which will put ALL at front if any exact matches
                        BrMatches(0) = TempBrArray(i, 0)
                        BrLATLON(0, 0) = tmpstr
                        BrLATLON(1, 0) = TempBrArray(i, 1)
                        BrLATLON(2, 0) = TempBrArray(i, 2)
                    Else
                        BrMatches(BridgeSearch) = TempBrArray(i, 0)
                        ' Keeps the number together with its trailing space; the report link
                        ' strips spaces before use.
                        BrLATLON(0, BridgeSearch) = TempBrArray(i, 0).Remove(FirstBridgePart, TempBrArray(i, 0).Length - FirstBridgePart)
                        BrLATLON(1, BridgeSearch) = TempBrArray(i, 1)
                        BrLATLON(2, BridgeSearch) = TempBrArray(i, 2)
                        BridgeSearch = BridgeSearch + 1
                    End If
                End If
                ToolStripProgressBar1.PerformStep()
            Next
        End If

        ' Slots in use are 0 to BridgeSearch - 1. Example: three matches, one exact, give slots 0
        ' to 2 and BridgeSearch = 3; with none exact, only slots 1 to 2 are filled.
        For brCnt = 0 To BridgeSearch - 1
            ' With no exact match, slot 0 is skipped so list index k maps to slot k + 1, which is
            ' why ExactMatch becomes 1.
            If BrMatches(0) = "" And brCnt = 0 Then brCnt = 1 'if first entry after sort is not equal to NULL then brcnt should be 1
            ' Nothing matched at all, so nothing is listed.
            If BrMatches(0) = "" And UBound(BrMatches) = 0 Then Exit For
            ListBox1.Items.Add(BrMatches(brCnt))
        Next
        ToolStripProgressBar1.Value = 0
        ToolStripProgressBar1.Visible = False

        ' Passes BridgeSearch, which is one more than the number of non-exact matches.
        ResizeForm(BridgeSearch)

        LastMod = Now()
        ' Empty input leaves the list empty and shows the prompt; a non-empty input with no hits
        ' reports "0 results" and gets the placeholder item below.
        If ListBox1.Items.Count = 1 Then
            ToolStripStatusLabel1.Text = "1 result returned."
        ElseIf TextBox1.Text.Length = 0 Then
            ToolStripStatusLabel1.Text = "Enter a bridge number and/or feature crossed."
            ListBox1.Items.Add("No matches found.")
            ListBox1.Enabled = False
        Else
            ToolStripStatusLabel1.Text = ListBox1.Items.Count & " results returned."
        End If
        ' Preselecting the exact match fires ListBox1_SelectedIndexChanged, which enables Button1.
        If BrMatches(0) <> Nothing Then
            ListBox1.SelectedIndex = 0 ' gets the next set: new arraylist 'filteredlist' will match listbox and brArray(row,0) because brarray is ordered by: from 1 to 17000
            ExactMatch = 0
        Else
            ExactMatch = 1
        End If
        If ListBox1.Items.Count = 0 Then
            ListBox1.Items.Add("No matches found")
            ListBox1.Enabled = False
        End If
        Me.Cursor = Cursors.Default
        ListBox2.Enabled = True
        ToolStripDropDownButton1.Enabled = True
        TextBox1.Enabled = True
    End Sub

    ''' <summary>
    ''' Sizes the form to the result count unless it is maximized or was resized by hand.
    ''' </summary>
    Private Sub ResizeForm(ByVal Results As Integer)
        If Me.WindowState = FormWindowState.Maximized Or ManualResize = True Then
            Exit Sub
        End If

        ' 14 pixels per row plus one row of padding. Example: 10 results give a 154-pixel list and
        ' a 258-pixel form; 30 results give 434 and 538, which are capped at 391 and 495.
        Dim ListLength As Integer = (Results + 1) * 14
        Dim NewFormHeight As Integer = 104 + ListLength

        If NewFormHeight > 495 Then
            Me.Height = 495
        Else
            Me.Height = NewFormHeight
        End If

        If ListLength > 391 Then
            ListBox1.Height = 391
        Else
            ' A single result would give 28 pixels; it is raised to 50.
            If Results = 1 Then ListLength = 50 'just looks better :)
            ListBox1.Height = ListLength
        End If

    End Sub

    ''' <summary>
    ''' Updates must run first because it may replace the local data file that is read below. Data
    ''' comes from the local copy if it exists, otherwise from the copy embedded in the assembly,
    ''' whose date is taken from the executable's write time.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Updates()

        Dim Line() As String = {}, Value() As String
        ToolStripStatusLabel1.Spring = True ' set after build
        ListBox1.Items.Add("No matches found.")
        ListBox1.Enabled = False
        activateSettings() 'turn off Settings  'set Arrays after build

        'check for local copy
        Try
            If System.IO.File.Exists(lDir & "LATLON.txt") Then
                ' Any line-feed characters left in fields after this split are removed in the loop
                ' below.
                Line = My.Computer.FileSystem.ReadAllText(lDir & "LATLON.txt").Split(Environment.NewLine)
                If System.IO.File.Exists(lDir & "lDate.dat") Then
                    lDataDate = Convert.ToDateTime(My.Computer.FileSystem.ReadAllText(lDir & "lDate.dat"))
                Else
                    lDataDate = IO.File.GetLastWriteTime(lDir & "LATLON.txt")
                End If
            Else 'Create a local copy from the embedded file
                Dim ExecutingAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
                Dim ResourceStream As New System.IO.StreamReader(ExecutingAssembly.GetManifestResourceStream("BridgeMAP.LATLON.txt"))
                Line = ResourceStream.ReadToEnd().Split(Environment.NewLine)
                ResourceStream.Close()
                lDataDate = IO.File.GetLastWriteTime(Application.ExecutablePath)
            End If
        Catch ex As Exception
            ErrHandle(Err.Number, Err.Description)
        End Try

        Try
            ReDim BrArray(UBound(Line) - 2, 4) 'leaves room for MN-34 
            Dim Z As Int64, j As Int64
            For j = 1 To UBound(Line) - 1
                Value = Line(j).Split(Chr(9))
                For Z = 0 To 4
                    ' Each line must have at least five tab-separated fields; a shorter line
                    ' throws and goes to ErrHandle.
                    BrArray(j - 1, Z) = Value(Z).Replace(Chr(10), "")
                Next
            Next
        Catch ex As Exception
            ErrHandle(Err.Number, Err.Description)
        End Try        'Redim larger to account for the name and category
        ReDim TempBrArray(UBound(BrArray), 2) 'last one is "Cat"
        Dim i As Int64
        For i = 0 To UBound(BrArray)
            ' This joined string is what the search matches against and what the list shows.
            TempBrArray(i, 0) = BrArray(i, 0) & " (" & BrArray(i, 1) & " over " & BrArray(i, 2) & ")"
            TempBrArray(i, 1) = BrArray(i, 3)
            TempBrArray(i, 2) = BrArray(i, 4)
        Next

        ' Attached only after Updates has set the radios from p.dat, so restoring them does not
        ' trigger rewrites.
        AddHandler RadioButton1.CheckedChanged, AddressOf OnRadioChange
        AddHandler RadioButton2.CheckedChanged, AddressOf OnRadioChange
        AddHandler RadioButton3.CheckedChanged, AddressOf OnRadioChange
        AddHandler RadioButton4.CheckedChanged, AddressOf OnRadioChange
        AddHandler RadioButton5.CheckedChanged, AddressOf OnRadioChange


        ' Same interval is used for the typing delay started in TextBox1_TextChanged.
        Timer1.Interval = 2000 ' 2 sec timer after ENTER, after letter or MOUSE CLICK event
        ' use ENTER key for IMMEDIATE response, using Mouse Click will not work 
        ' as it allows user to change selection without having unwant UPDATES called on them
        TextBox1.Select() 'initial startup action
    End Sub

    ''' <summary>
    ''' Writes the embedded update script next to the executable, fetches the install file into the
    ''' local folder from the server or the web, then runs the script and closes this form. If the
    ''' fetch fails, the script is written but not run.
    ''' </summary>
    Private Sub UpdateApp(ByVal ServerInstall As Boolean)
        'Copy Update batch file out to local and execute.
        Dim ExecutingAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim ResourceStream As New System.IO.StreamReader(ExecutingAssembly.GetManifestResourceStream("BridgeMAP.update.txt"))
        Dim fileRead As String = ResourceStream.ReadToEnd()
        ResourceStream.Close()
        My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\update.bat", fileRead, False)

        'copy down tmp install file from server - This is important in case they can see the server but don't have read access to the "Install" folder
        Try
            If ServerInstall Then
                My.Computer.FileSystem.CopyFile(sDir & "install.tmp", lDir & "install.tmp", True)
            Else
                ' DownloadFTP reports failure by returning False, so it is turned into an
                ' exception to reach the shared failure handling.
                If Not DownloadFTP("install.tmp", "install.tmp") Then Throw New System.Net.WebException("Could not download " & website & "install.tmp.")
            End If
        Catch ex As Exception
            MsgBox("Installation failed!", MsgBoxStyle.Critical)
            ErrHandle(Err.Number, Err.Description)
            Exit Sub
        End Try

        Shell(Application.StartupPath & "\update.bat")
        'Kill the App (allow shell to execute)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Converts a DDMMSS-style value to decimal degrees: first two digits are degrees, the next two
    ''' minutes, and the remainder seconds. Example: "451230" gives 45 + 12/60 + 30/3600 = 45.2083.
    ''' The value needs at least four characters.
    ''' </summary>
    Private Function ConvertLL(ByVal Num As String) As Double
        Return CDbl(Microsoft.VisualBasic.Left(Num, 2)) + CDbl(Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Left(Num, 4), 2)) / 60 + ((CDbl(Num) - (CDbl(Microsoft.VisualBasic.Left(Num, 2)) * 10000) - (CDbl(Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Left(Num, 4), 2)) * 100)) / 3600)
    End Function

    ''' <summary>
    ''' Right-click opens the inspection report for the clicked row; middle-click maps it.
    ''' </summary>
    Private Sub ListBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDown
        Dim selected As String
        Dim invcheck As String = "1"
        Dim rdsCheck As String = "1"

        ' Report option codes: RadioButton1, 2 or 3 give 1, 2 or 3; RadioButton4 or 5 give 1 or 2.
        If RadioButton2.Checked Then
            invcheck = "2"
        ElseIf RadioButton3.Checked Then
            invcheck = "3"
        End If
        If RadioButton5.Checked Then
            rdsCheck = "2"
        End If
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ListBox1.SelectedIndex = ListBox1.IndexFromPoint(e.X, e.Y) 'highlight the listitem at the point where the cursor is clicked
            If ListBox1.SelectedIndex <> -1 Then 'if it is not highlighting blank space then it is a valid selection
                ' ExactMatch maps the list index to the result slot; spaces are removed from the
                ' stored number.
                selected = BrLATLON(0, ListBox1.SelectedIndex + ExactMatch).Replace(" ", "")

                System.Diagnostics.Process.Start("iexplore.exe", "http://reports.transport.example/bridgerptviewer/Viewer.aspx?rName=Bridge+Inspection+and+Inventory+Report&rFormat=p&SingleBridge=" & selected & "&Roadways=" & rdsCheck & "&AgencyNameNBE=0&Selection%20Criteria-Inspection%20Period=6&BridgeInfoToggle=" & invcheck & "&Sort%20Order=1&RouteSystem=All&RouteNumber=All&BeginRefPoint=All&EndRefPoint=All&ShowOldElements=0&ShowNBEInspections=1&ShowTitlePage=0")
                ' After two seconds, every shell window whose URL contains the report viewer path
                ' is closed.
                Threading.Thread.Sleep(2000)
                'Wait 2 seconds
                Dim MyExplorer As SHDocVw.InternetExplorer

                For Each MyExplorer In New SHDocVw.ShellWindows
                    If MyExplorer.LocationURL.Contains("bridgerptviewer") Then
                        MyExplorer.Quit()
                    End If
                Next
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            ListBox1.SelectedIndex = ListBox1.IndexFromPoint(e.X, e.Y) 'highlight the listitem at the point where the cursor is clicked
            If ListBox1.SelectedIndex <> -1 Then
                Button1_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub ListBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDoubleClick
        If Button1.Enabled = True Then
            Button1_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Button1.Enabled = True
        Button1.Select()
    End Sub

#Region "FTP and Internet Functions"

    ''' <summary>
    ''' Downloads website + name into lDir, optionally under a different local name, bypassing
    ''' caches. Returns True on success, False after showing a warning on failure, and False without
    ''' trying when IC is False, since the function's default return is False.
    ''' </summary>
    Private Function DownloadFTP(ByVal FTPfilename As String, Optional ByVal SaveName As String = "") As Boolean
        Dim DataWebClient As System.Net.WebClient = New System.Net.WebClient()
        DataWebClient.CachePolicy = New System.Net.Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.NoCacheNoStore)
        If Not System.IO.Directory.Exists(lDir) Then System.IO.Directory.CreateDirectory(lDir) 'Create the folder if needed
        If IC Then
            Try
                If SaveName = "" Then
                    DataWebClient.DownloadFile(website & FTPfilename, lDir & FTPfilename) 'download and saveas ftp file 
                Else
                    DataWebClient.DownloadFile(website & FTPfilename, lDir & SaveName) 'download and saveas ftp file 
                End If
                Return True
            Catch ex As Exception
                MessageBox.Show("Error when attempting to download data from PrideRio server. " & vbNewLine & vbNewLine & "This error occurred even though an internet connection is available." _
                    , "Uh-oh...", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False 'there was a problem downloading FTP file 
            Finally
                DataWebClient.Dispose()
            End Try
        Else
            DataWebClient.Dispose()
        End If
    End Function

    ''' <summary>
    ''' Probes the web by downloading the date file; on success it also stores that date in
    ''' iDataDate for Updates.
    ''' </summary>
    Private Function InternetConnection() As Boolean
        Dim InternetClient As System.Net.WebClient = New System.Net.WebClient()
        InternetClient.CachePolicy = New System.Net.Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.NoCacheNoStore)
        Try
            iDataDate = Convert.ToDateTime(InternetClient.DownloadString(website & "iDate.dat"))
            InternetConnection = True
        Catch ex As Exception
            InternetConnection = False
        End Try
        InternetClient.Dispose()
    End Function

    ''' <summary>
    ''' Shows the error and closes the form, so any error routed here ends the session.
    ''' </summary>
    Private Sub ErrHandle(ByVal Number, ByVal Description)
        MsgBox("Error " & Number & vbNewLine & Description & vbNewLine & vbNewLine & "Contact bridge.support@transport.example for help with this issue")
        Me.Close()
    End Sub

#End Region

    ''' <summary>
    ''' Maps the selected row: the list index is shifted by ExactMatch to reach its BrLATLON slot,
    ''' and both coordinates go through ConvertLL.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim selected As String
        selected = BrLATLON(0, ListBox1.SelectedIndex + ExactMatch)
        Dim convLAT As Double = ConvertLL(BrLATLON(1, ListBox1.SelectedIndex + ExactMatch))
        Dim convLON As Double = ConvertLL(BrLATLON(2, ListBox1.SelectedIndex + ExactMatch))

        ' ListBox2 index 0 selects the first map service; any other index selects the second. Both
        ' URLs put a minus sign in front of the longitude.
        If ListBox2.SelectedIndex = 0 Then
            'this code will call the external process ListBox2.SelectedItem.ToString (bingmaps, or google) ie "bing.com/maps/" etc.
            System.Diagnostics.Process.Start("http://www.bing.com/maps/?v=2&cp=" & convLAT & "~-" & convLON & "&lvl=13&sty=r&where1=" & convLAT & "%2C%20-" & convLON)
        Else
            System.Diagnostics.Process.Start("http://maps.google.com/maps?q=" & convLAT & ",-" & convLON & "+(Bridge%20" & selected & ")&z=13")
        End If
        Button1.Enabled = False
        ListBox1.SelectedValue = ""
    End Sub

    ''' <summary>
    ''' Saves the current map choice and radio settings to p.dat in the three-field format Updates
    ''' reads.
    ''' </summary>
    Private Sub WritePrefFile()
        Dim Pref(2) As String
        Pref(0) = 0
        Pref(1) = 0
        Pref(2) = 0
        Pref(0) = ListBox2.SelectedIndex
        If RadioButton2.Checked Then 'inv
            Pref(1) = 1
        ElseIf RadioButton3.Checked Then 'insp
            Pref(1) = 2
        End If
        If RadioButton5.Checked Then
            Pref(2) = 1
        End If
        Try
            My.Computer.FileSystem.WriteAllText(lDir & "p.dat", Pref(0) & "," & Pref(1) & "," & Pref(2), False)
        Catch ex As Exception
            ErrHandle(Err.Number, Err.Description)
        End Try
        ' Changing a setting re-enables mapping if a row is still selected.
        If ListBox1.SelectedIndex <> -1 Then
            Button1.Enabled = True
        End If
    End Sub

    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged
        WritePrefFile()
    End Sub

    Private Sub ToolStripDropDownButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripDropDownButton1.Click
        MessageBox.Show("You have version: " & lvNum & conn & vbNewLine & "Datafile date: " & lDataDate.ToString & vbNewLine & "Questions to: bridge.support@transport.example" & vbNewLine & vbNewLine & "Helpful hints:" & vbNewLine & "Enter a bridge number in the text box to give a list of possible matches." & vbNewLine & _
                        "A resulting bridge number that exactly matches the input will be placed at the top of the list." & vbNewLine & "Select which website you wish to map with by clicking Bing or Google." & vbNewLine & "Double click a bridge number in the list or click the 'Map With:' button to map." & vbNewLine & "Double click the textbox to clear the existing text." & vbNewLine & "Right click a result for the current Inventory & Inspection Report." & vbNewLine & _
                        "You can enter roadway, feature crossed, or bridge name instead of a bridge number (see example below)." & vbNewLine & vbNewLine & "Examples:" & vbNewLine & "Enter '27004' for bridge 27004" & vbNewLine & "Enter 'rum river' for a list of bridges with that have 'rum river' in the location description." & vbNewLine & "Enter 'CSAH 12 rum' for a list of CSAH bridges with 12 and rum in the location description and/or bridge number." & vbNewLine & "Enter 'Sorlie' to search feature crossed, facility carried or bridge name.", _
                        "About BridgeMAP", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 0, "mailto:bridge.support@transport.example")
    End Sub

    ''' <summary>
    ''' Refits to the list when the window is restored from maximized, since ResizeForm skipped
    ''' resizing while it was maximized.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize 'UP ARROW
        If WinState = FormWindowState.Maximized And Me.WindowState = FormWindowState.Normal Then
            ResizeForm(ListBox1.Items.Count)
        End If
        WinState = Me.WindowState
    End Sub

    ''' <summary>
    ''' Dragging back to exactly the minimum height turns automatic sizing back on.
    ''' </summary>
    Private Sub Form1_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        If Me.Height = Me.MinimumSize.Height Then
            ManualResize = False
        Else
            ManualResize = True
        End If
    End Sub

#Region "Settings Button"

    ''' <summary>
    ''' Flips the settings panel: showing it swaps in the spinning gear and saves the status text,
    ''' hiding it restores both.
    ''' </summary>
    Private Sub activateSettings()
        Dim ExecutingAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim ResourceStream As System.IO.Stream
        If Panel1.Visible = False Then
            ResourceStream = ExecutingAssembly.GetManifestResourceStream("BridgeMAP.grey_gear_spin.gif")
            ToolStripDropDownButton2.Image = System.Drawing.Image.FromStream(ResourceStream)
            Panel1.Visible = True
            StatusHolder = ToolStripStatusLabel1.Text
            ToolStripStatusLabel1.Text = "Click the gear to go back to the main screen."
        Else
            ResourceStream = ExecutingAssembly.GetManifestResourceStream("BridgeMAP.grey_gear_nospin.png")
            ToolStripDropDownButton2.Image = System.Drawing.Image.FromStream(ResourceStream)
            Panel1.Visible = False
            ToolStripStatusLabel1.Text = StatusHolder
        End If
    End Sub

    Private Sub ToolStripDropDownButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripDropDownButton2.Click
        activateSettings()
    End Sub

    ''' <summary>
    ''' Fires for both the radio that was unchecked and the one that was checked, so each change
    ''' writes p.dat twice, and the second write holds the final state.
    ''' </summary>
    Private Sub OnRadioChange(ByVal sender As Object, ByVal e As EventArgs)
        Dim rb As RadioButton = CType(sender, RadioButton)
        Console.WriteLine(rb.Name + " " + rb.Checked.ToString())
        WritePrefFile()
    End Sub

#End Region

End Class
