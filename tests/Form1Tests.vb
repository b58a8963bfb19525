''' <summary>
''' Drives Form1 as a user does, against the WMI stand-in with a host file written per test.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own Form1 and its own
    ''' hosts folder, and Dispose undoes both.
    ''' </summary>
    Private ReadOnly form As New vAudit.Form1
    ''' <summary>
    ''' A random folder name under the temp path keeps one test's broker.log and export file apart
    ''' from another's.
    ''' </summary>
    Private ReadOnly hosts As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(hosts)
        ' ManagementScope.Connect reads <host>.log from the folder in WMI_HOSTS, so the form's
        ' connection to "broker" reaches the file WriteHost writes here. The variable is
        ' process-wide and each new instance replaces it.
        Environment.SetEnvironmentVariable("WMI_HOSTS", hosts)
        ' Showing the form creates and shows its controls, which PerformClick needs, since a
        ' button clicks only when it can be selected.
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Copied with ToList because each Close removes a form from OpenForms; this also closes
        ' any LoginFailures window or dialog a test opened.
        For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
            open.Close()
        Next
        ' The delete is recursive because the folder may also hold the exported sessions.csv.
        Directory.Delete(hosts, True)
    End Sub

    ''' <summary>Writes host "broker" accepting admin/secret with the events given as (source, TimeWritten, message).</summary>
    Private Sub WriteHost(ParamArray events()() As String)
        ' Each event line gets Logfile Application, then the tab-joined source, TimeWritten and
        ' message. ManagementScope.Connect splits that layout into four fields after the
        ' admin/secret account line.
        File.WriteAllLines(Path.Combine(hosts, "broker.log"), {"admin" & vbTab & "secret"}.Concat(events.Select(Function(e) "Application" & vbTab & String.Join(vbTab, e))))
    End Sub

    Private Sub GetInformation(ByVal password As String)
        ' The search covers 1 to 8 December 2009; DateRangeTakesWholeDaysFromStartDateToEndDate
        ' pins how these days bound the events.
        form.StartDate.Value = New Date(2009, 12, 1)
        form.EndDate.Value = New Date(2009, 12, 8)
        form.rServer.Text = "broker"
        form.rUsername.Text = "admin"
        form.rPassword.Text = password
        form.Button1.PerformClick()
    End Sub

    Private Function Session(ByVal source As String, ByVal time As String, ByVal user As String, ByVal ending As String, ByVal machine As String, ByVal minutes As Integer) As String()
        ' For example, ("VMware View", "20091207100000", "DOMAIN\jdoe", "disconnected", "desk-01",
        ' 45) gives TimeWritten 20091207100000.000000+060 and the message "User DOMAIN\jdoe
        ' disconnected from machine desk-01 for desktop Pool; connected for 45 mins 10 secs".
        Return {source, time & ".000000+060", "User " & user & " " & ending & " from machine " & machine & " for desktop Pool; connected for " & minutes & " mins 10 secs"}
    End Function

    <Fact>
    Public Sub StartShowsTheSearchFormWithDefaults()
        Assert.Equal("vAudit", form.Text)
        Assert.Equal(Today.AddDays(-7), form.StartDate.Value.Date)
        Assert.Equal(Today, form.EndDate.Value.Date)
        Assert.True(form.RadioButton2.Checked)
        Assert.False(form.RadioButton1.Checked)
        Assert.Contains("Version", form.VersionInfo.Text)
        Assert.False(form.ExportToolStripMenuItem.Enabled)
        Assert.False(form.bt_failures.Enabled)
        Assert.Equal(120, form.TimeLine1.RowHeaderWidth)
        Assert.Equal(TimeLineInterval.Hours, form.TimeLine1.BottomTier.Interval)
        Assert.Equal(TimeLineInterval.Days, form.TimeLine1.MiddleTier.Interval)
        Assert.True(form.TimeLine1.HighlightCurrentTime)
    End Sub

    <Fact>
    Public Sub ResizeKeepsLabelsAtTheBottomAndGrowsTheTimeline()
        form.Size = New Size(900, 850)
        ' At a form height of 850 the three labels sit at 810, 40 pixels above the bottom edge,
        ' and the timeline takes 865 by 560 of the 900 by 850 form.
        Assert.Equal(810, form.VersionInfo.Top)
        Assert.Equal(810, form.Legend1.Top)
        Assert.Equal(810, form.legend2.Top)
        Assert.Equal(New Size(865, 560), form.TimeLine1.Size)
    End Sub

    <Fact>
    Public Sub EventTableTakesCimTimeAsShortDateAndTime()
        Dim table As DataTable = form.getEventLogStructure()
        Assert.Equal(7, table.Columns.Count)
        Assert.All(table.Columns.Cast(Of DataColumn), Sub(c) Assert.Equal(GetType(String), c.DataType))
        ' The +060 offset on the CIM time is not applied: 20091208143005 becomes 8 December 2009
        ' 14:30:05. It is shown as the short date and short time joined by one space.
        form.addEventLog(table, "0", "broker", "101", "text", "20091208143005.000000+060", "information", "")
        Dim written As New Date(2009, 12, 8, 14, 30, 5)
        Assert.Equal(written.ToShortDateString & " " & written.ToShortTimeString, table.Rows(0)("TimeWritten"))
        Assert.Equal("text", table.Rows(0)("Message"))
    End Sub

    <Fact>
    Public Sub ScaleColumnWidthAndGoToTodayChangeTheTimeline()
        form.TrackBar1.Value = 4
        ' TrackBar1 sets how many bottom-tier intervals one cell spans; TrackBar2 sets the row
        ' header width directly.
        Assert.Equal(4, form.TimeLine1.BottomTier.Count)
        form.TrackBar2.Value = 200
        Assert.Equal(200, form.TimeLine1.RowHeaderWidth)
        form.TimeLine1.FirstDate = New Date(2009, 12, 1)
        form.Button2.PerformClick()
        ' Button2 moves FirstDate to twelve hours before the click. Now is read again after the
        ' click, so the upper bound is at or after that value, and the lower bound allows one
        ' minute of delay.
        Assert.InRange(form.TimeLine1.FirstDate, Now.AddHours(-12).AddMinutes(-1), Now.AddHours(-12))
    End Sub

    <Fact>
    Public Sub CollapseHidesTheBarsAndExpandShowsThemAgain()
        WriteHost(Session("VMware View", "20091207100000", "DOMAIN\jdoe", "disconnected", "desk-01", 45))
        GetInformation("secret")
        ' The 45-minute session that ends at 10:00 on 7 December starts at 9:15, so a FirstDate of
        ' 9:00 puts its bar in view.
        form.TimeLine1.FirstDate = New Date(2009, 12, 7, 9, 0, 0)
        form.Button3.PerformClick()
        ' TimeLine.OnPaint skips the bars of collapsed rows, so none of their fill remains.
        Assert.Equal(0, BarPixels())
        form.Button4.PerformClick()
        Assert.True(BarPixels() > 100)
    End Sub

    Private Function BarPixels() As Integer
        Dim timeline As TimeLine = form.TimeLine1
        Using shot As New Bitmap(timeline.Width, timeline.Height)
            timeline.DrawToBitmap(shot, New Rectangle(Point.Empty, shot.Size))
            ' Walks every pixel row by row, where index i gives column i Mod width and row i \
            ' width, and counts exact LightBlue, the fill the form gives disconnected sessions.
            Return Enumerable.Range(0, shot.Width * shot.Height).Count(Function(i) shot.GetPixel(i Mod shot.Width, i \ shot.Width).ToArgb() = Color.LightBlue.ToArgb())
        End Using
    End Function

    <Fact>
    Public Sub GetInformationShowsEachSessionOnTheTimeline()
        WriteHost(Session("VMware View", "20091207100000", "DOMAIN\jdoe", "disconnected", "desk-01", 45),
                  Session("VMware View", "20091208120000", "DOMAIN\asmith", "logged off", "desk-02", 30),
                  Session("VMware VDM", "20091207110000", "DOMAIN\jdoe", "logged off", "desk-03", 5),
                  Session("VMware View", "20091130110000", "DOMAIN\jdoe", "logged off", "desk-04", 5),
                  {"VMware View", "20091208150000.000000+060", "User DOMAIN\bkim logged off from machine desk-05 for desktop Pool; connected for 2 hours 15 mins 3 secs"},
                  {"VMware View", "20091208160000.000000+060", "User DOMAIN\bkim disconnected from machine desk-06 for desktop Pool; connected for 40 secs"})
        GetInformation("secret")

        ' Six events give four items. The VMware VDM event is dropped because the default version
        ' reads VMware View, and the one written on 30 November falls before the start date.
        Assert.Equal(4, form.TimeLine1.Items.Count)
        ' Kept items follow the event order. Item 2 is desk-05, whose 2 hours 15 mins 3 secs count
        ' as 135 minutes. Item 3 is desk-06, whose 40 secs give zero minutes. Seconds are dropped
        ' in both.
        Assert.Equal(135, form.TimeLine1.Items(2).Duration.TotalMinutes)
        Assert.Equal(0, form.TimeLine1.Items(3).Duration.TotalMinutes)
        Dim disconnect As TimeLineItem = form.TimeLine1.Items(0)
        ' The user ID keeps the space that precedes it in the message.
        Assert.Equal(" DOMAIN\jdoe", disconnect.GetValue("UserID"))
        Assert.Equal("desk-01", disconnect.Text)
        Assert.Equal(New Date(2009, 12, 7, 10, 0, 0), disconnect.EndTime)
        ' EndTime is TimeWritten, 10:00; StartTime subtracts the 45 connected minutes to give
        ' 9:15, and the 10 seconds are ignored.
        Assert.Equal(New Date(2009, 12, 7, 9, 15, 0), disconnect.StartTime)
        ' A disconnected session is drawn LightBlue and a logged-off one Blue.
        Assert.Equal(Color.LightBlue, disconnect.ItemBarFomatStyle.BackColor)
        Assert.Equal("[desk-01] " & disconnect.StartTime.ToShortTimeString & " - " & disconnect.EndTime.ToShortTimeString, disconnect.ToolTipText)
        Dim logOff As TimeLineItem = form.TimeLine1.Items(1)
        Assert.Equal(" DOMAIN\asmith", logOff.GetValue("UserID"))
        Assert.Equal(30, logOff.Duration.TotalMinutes)
        Assert.Equal(Color.Blue, logOff.ItemBarFomatStyle.BackColor)
        Assert.True(form.ExportToolStripMenuItem.Enabled)
        Assert.Equal("Done Getting info", form.info.Items(form.info.Items.Count - 1))
    End Sub

    <Fact>
    Public Sub DateRangeTakesWholeDaysFromStartDateToEndDate()
        WriteHost(Session("VMware View", "20091130235959", "DOMAIN\a", "logged off", "before", 5),
                  Session("VMware View", "20091201000000", "DOMAIN\b", "logged off", "first", 5),
                  Session("VMware View", "20091208235959", "DOMAIN\c", "logged off", "last", 5),
                  Session("VMware View", "20091209000000", "DOMAIN\d", "logged off", "after", 5))
        GetInformation("secret")
        ' The last day counts in full: 23:59:59 on 8 December is kept and midnight on 9 December
        ' is not, while midnight on 1 December is the first time kept.
        Assert.Equal({"first", "last"}, form.TimeLine1.Items.Select(Function(i) i.Text))
    End Sub

    <Fact>
    Public Sub LoginFailuresAreCountedAndListed()
        WriteHost({"VMware View", "20091207103000.000000+060", "Login (Pool) User DOMAIN\jdoe has failed to authenticate"},
                  {"VMware VDM", "20091207113000.000000+060", "Login (Pool) User DOMAIN\other has failed to authenticate"})
        GetInformation("secret")
        ' Only the VMware View failure counts under the default version. The button shows that
        ' count and is enabled, while export stays off because no session was found.
        Assert.Equal("Show login failures (1)", form.bt_failures.Text)
        Assert.True(form.bt_failures.Enabled)
        Assert.False(form.ExportToolStripMenuItem.Enabled)

        form.bt_failures.PerformClick()
        ' Single also checks that the click opened exactly one LoginFailures window.
        Dim failures As vAudit.LoginFailures = Application.OpenForms.OfType(Of vAudit.LoginFailures).Single()
        Assert.True(failures.Visible)
        Assert.Equal(1, failures.DataGridView1.Rows.Count)
        Assert.Equal(New Date(2009, 12, 7, 10, 30, 0), failures.DataGridView1.Rows(0).Cells(0).Value)
        ' The first cell holds the failure time as a Date. The second holds the user text with the
        ' spaces around it, as it stands between User and has in the message.
        Assert.Equal(" DOMAIN\jdoe ", failures.DataGridView1.Rows(0).Cells(1).Value)
    End Sub

    <Fact>
    Public Sub WrongPasswordReportsThatItCanNotConnect()
        WriteHost(Session("VMware View", "20091207100000", "DOMAIN\jdoe", "disconnected", "desk-01", 45))
        GetInformation("wrong")
        ' ManagementScope.Connect throws UnauthorizedAccessException for the wrong password. The
        ' form reports it in info, leaves Button1 usable for another try and adds no items.
        Assert.Equal("ERROR: Can not connect, check IP/Username/Password", form.info.Items(form.info.Items.Count - 1))
        Assert.True(form.Button1.Enabled)
        Assert.Equal(0, form.TimeLine1.Items.Count)
    End Sub

    <Fact>
    Public Sub VersionChoiceIsExclusiveAndPicksTheEventSource()
        WriteHost(Session("VMware View", "20091207100000", "DOMAIN\jdoe", "disconnected", "desk-310", 45),
                  Session("VMware VDM", "20091207110000", "DOMAIN\jdoe", "disconnected", "desk-301", 45))
        ' Clicking RadioButton1 unchecks RadioButton2, and the search then keeps only the VMware
        ' VDM event, desk-301.
        form.RadioButton1.PerformClick()
        Assert.True(form.RadioButton1.Checked)
        Assert.False(form.RadioButton2.Checked)
        GetInformation("secret")
        Assert.Equal("desk-301", form.TimeLine1.Items.Single().Text)
    End Sub

    <Fact>
    Public Sub ExportWritesOneCsvLinePerSession()
        WriteHost(Session("VMware View", "20091207100000", "DOMAIN\jdoe", "disconnected", "desk-01", 45),
                  Session("VMware View", "20091208120000", "DOMAIN\asmith", "logged off", "desk-02", 30))
        GetInformation("secret")
        Dim csv As String = Path.Combine(hosts, "sessions.csv")
        ' Exporting opens a modal dialog, and PerformClick returns only when it closes. This Timer
        ' ticks every 200 ms in the dialog's message loop and plays the user; it is stopped once
        ' the export finishes.
        Dim user As New Timer With {.Interval = 200}
        AddHandler user.Tick, Sub() AnswerDialog(csv)
        user.Start()
        form.ExportToolStripMenuItem.PerformClick()
        user.Stop()

        Dim start As New Date(2009, 12, 7, 9, 15, 0), ending As New Date(2009, 12, 7, 10, 0, 0)
        Dim lines() As String = File.ReadAllLines(csv)
        ' The file holds one header line plus one line per session, with the duration in whole
        ' minutes: 45 for the 9:15 to 10:00 session.
        Assert.Equal(3, lines.Length)
        Assert.Equal("UserName,DesktopName,StartDate,StartTime,EndDate,EndTime,DurationInMinutes", lines(0))
        Assert.Equal(" DOMAIN\jdoe,desk-01," & start.ToShortDateString & "," & start.ToShortTimeString & "," & ending.ToShortDateString & "," & ending.ToShortTimeString & ",45", lines(1))
    End Sub

    ''' <summary>Types the file name into the save dialog and presses Save, then OK where it asks to create the file.</summary>
    Private Sub AnswerDialog(ByVal csv As String)
        ' The last entry of OpenForms is taken as the dialog the export just opened.
        Dim dialog As Form = Application.OpenForms(Application.OpenForms.Count - 1)
        ' The file name field is found by its default text vaudit_export.csv. Once it holds the
        ' new path it no longer matches, so later ticks leave it alone.
        For Each field As Control In dialog.Controls.Cast(Of Control).Where(Function(c) c.Text = "vaudit_export.csv").ToList()
            field.Text = csv
        Next
        Dim answer As Button = dialog.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Save" OrElse b.Text = "OK")
        ' BeginInvoke lets the Tick handler return before the click runs. Since the timer keeps
        ' ticking, a later tick presses OK on a follow-up prompt.
        If answer IsNot Nothing Then dialog.BeginInvoke(New Action(AddressOf answer.PerformClick))
    End Sub
End Class
