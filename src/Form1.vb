''' <summary>
''' Reads one remote machine's Application event log over WMI and draws one timeline bar for each
''' desktop session that was disconnected or logged off. Each bar ends at the event time and starts
''' earlier by the duration parsed from the message. Button1_Click drives the whole path: it clears
''' earlier results, connects with the entered credentials and runs two queries. It fills the
''' timeline and the login-failures grid, then enables the failures button and the export menu.
''' Form1_Load must run first, because it registers the "UserID" field and group that every item
''' writes into.
''' </summary>
Public Class Form1


    ''' <summary>
    ''' Read by both Form1_Load and Button1_Click. When True, each item is grouped under the user
    ''' name parsed from its message and the row header is shown. When False, every item goes under
    ''' one "Desktops" group and the header-width track bar is hidden.
    ''' </summary>
    Private ShowUsers As Boolean = True

    ''' <summary>
    ''' Shown in the VersionInfo label when the form loads.
    ''' </summary>
    Dim programinfo As String = "Written by J.Sample - www.sample-site.example - Version 1.5"

    ''' <summary>
    ''' Builds an empty table of seven untyped columns whose names match the keys that addEventLog
    ''' writes, so rows from addEventLog fit this table.
    ''' </summary>
    Public Function getEventLogStructure() As DataTable

        Dim dt As New DataTable

        dt.Columns.Add(New DataColumn("Category"))
        dt.Columns.Add(New DataColumn("ComputerName"))
        dt.Columns.Add(New DataColumn("EventCode"))
        dt.Columns.Add(New DataColumn("Message"))
        dt.Columns.Add(New DataColumn("TimeWritten"))
        dt.Columns.Add(New DataColumn("Type"))
        dt.Columns.Add(New DataColumn("Data"))

        Return dt

    End Function


    ''' <summary>
    ''' TimeWritten must begin with fourteen digits in yyyyMMddHHmmss order, as WMI returns it. Any
    ''' text after that is not read.
    ''' </summary>
    Public Sub addEventLog(ByRef dt As DataTable, ByVal Category As String, ByVal ComputerName As String, ByVal EventCode As String, ByVal Message As String, ByVal TimeWritten As String, ByVal Type As String, ByVal Data As String)

        Dim dr As DataRow
        Dim d As DateTime

        dr = dt.NewRow()
        dr("Category") = Category
        dr("ComputerName") = ComputerName
        dr("EventCode") = EventCode
        dr("Message") = Message

        ' Characters 1-4 give the year, 5-6 the month, 7-8 the day, 9-10 the hour, 11-12 the
        ' minute and 13-14 the second. The time is taken as written, with no zone conversion.
        d = New Date(Int(Mid(TimeWritten, 1, 4)), Int(Mid(TimeWritten, 5, 2)), Int(Mid(TimeWritten, 7, 2)), Int(Mid(TimeWritten, 9, 2)), Int(Mid(TimeWritten, 11, 2)), Int(Mid(TimeWritten, 13, 2)))

        ' Stored as text in the current culture's short date and short time formats, so the
        ' seconds are not kept.
        dr("TimeWritten") = d.ToShortDateString & " " & d.ToShortTimeString

        dr("Type") = Type


        dr("Data") = Data

        dt.Rows.Add(dr)

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click


        ' The search runs on the UI thread, so the button is disabled and a wait cursor shown
        ' until the end. A failed connect also restores them.
        Button1.Enabled = False
        Cursor.Current = Cursors.WaitCursor

        Dim i As Integer
        ' Holds each created item, indexed by itemnumber starting at 1.
        Dim newitem(25000) As Janus.Windows.TimeLine.TimeLineItem

        Dim hosts As List(Of String) = New List(Of String)

        ' Clears the earlier results so each run shows only this search, and resets the failures
        ' button until new failures are counted.
        TimeLine1.Items.Clear()
        LoginFailures.DataGridView1.Rows.Clear()
        bt_failures.Text = "Show Login Failures"
        bt_failures.Enabled = False

        Dim itemnumber As Integer = 1 'start counting at 1

        ' The list holds only the server box entry, so the loop below runs once.
        hosts.Add(rServer.Text)

        Dim sourcename As String


        ' The radio click handlers keep exactly one of the two checked, which picks the event
        ' source name used in both queries.
        If RadioButton1.Checked Then sourcename = "VMware VDM"
        If RadioButton2.Checked Then sourcename = "VMware View"


        For i = 0 To hosts.Count - 1
            Dim fromdate As String = ""
            Dim todate As String = ""
            fromdate = Format(StartDate.Value, "yyyyMMdd")
            ' The end date is moved one day forward so that events written during the chosen end
            ' day still fall under the upper bound.
            todate = Format(EndDate.Value.AddDays(1), "yyyyMMdd")
            info.Items.Add("Searching from " & fromdate & " - " & todate)

            Dim objConn As System.Management.ConnectionOptions = New System.Management.ConnectionOptions

            objConn.Username = rUsername.Text
            objConn.Password = rPassword.Text
            Dim canconnect As Boolean = True

            ' Win32_NTLogEvent lives in the root\cimv2 namespace of the named host.
            Dim objScope As System.Management.ManagementScope = New System.Management.ManagementScope("\\" & hosts(i) & "\root\cimv2", objConn)

            Try
                ' If the connect throws, canconnect stays False, so both queries for this host are
                ' skipped.
                objScope.Connect()
            Catch
                info.Items.Add("ERROR: Can not connect, check IP/Username/Password")
                canconnect = False
                Button1.Enabled = True
                Cursor.Current = Cursors.Arrow
            End Try
            ' Repaints the form so the messages in the info list show while the search blocks.
            Me.Update()

            If canconnect = True Then

                ' Selects events from this source in the date range whose message reports a
                ' disconnect or a log-off from a machine.
                Dim objQuery As System.Management.ObjectQuery = New System.Management.ObjectQuery("select * FROM Win32_NTLogEvent where Logfile='Application' and SourceName='" & sourcename & "' and TimeWritten >= '" & fromdate & "' and TimeWritten <= '" & todate & "' and (Message like '%disconnected from machine%' or Message like '%logged off from machine%') ")

                Dim objSearcher As System.Management.ManagementObjectSearcher = New System.Management.ManagementObjectSearcher(objScope, objQuery)

                Dim obj As System.Management.ManagementObject

                info.Items.Add("Getting info")
                info.Update()
                Me.Update()
                For Each obj In objSearcher.Get()

                    Dim timewritten As String
                    Dim eventtime As Date
                    Dim desktopname As String


                    timewritten = Convert.ToString(obj("TimeWritten"))

                    desktopname = ""
                    Dim eventtext As String = obj("Message")
                    eventtime = New Date(Int(Mid(timewritten, 1, 4)), Int(Mid(timewritten, 5, 2)), Int(Mid(timewritten, 7, 2)), Int(Mid(timewritten, 9, 2)), Int(Mid(timewritten, 11, 2)), Int(Mid(timewritten, 13, 2)))

                    newitem(itemnumber) = New Janus.Windows.TimeLine.TimeLineItem

                    Dim frommachinepos, fordesktoppos, keywordpos, durationpos, minspos, hourspos As Integer


                    frommachinepos = InStr(eventtext, "from machine")

                    fordesktoppos = InStr(eventtext, "for desktop")
                    ' The name starts 13 characters after "from machine" (its 12 characters plus a
                    ' space) and stops before the space that precedes "for desktop". For example,
                    ' with "from machine" at 10, the name starts at 23. With "for desktop" at 28,
                    ' the length is 28 - 24 = 4, so "PC01" is read.
                    desktopname = Mid(eventtext, frommachinepos + 13, fordesktoppos - (frommachinepos + 14))

                    ' Disconnects are colored light blue and log-offs blue, matching the legends
                    ' set in Form1_Load. keywordpos then holds whichever keyword was found and is
                    ' reused for the user name below.
                    keywordpos = InStr(eventtext, "disconnected")
                    If keywordpos > 0 Then newitem(itemnumber).ItemBarFomatStyle.BackColor = Color.LightBlue


                    If keywordpos = 0 Then
                        keywordpos = InStr(eventtext, "logged off")
                        newitem(itemnumber).ItemBarFomatStyle.BackColor = Color.Blue
                    End If

                    ' Skips "connected for " to the first digit. minspos and hourspos are the
                    ' spaces before "mins" and "hours", 0 where the message has no such part. For
                    ' example, "connected for 2 hours 15 mins 3 secs" gives 135 minutes,
                    ' "connected for 40 secs" gives 0.
                    durationpos = InStr(eventtext, "connected for") + 14
                    ' Both searches start at durationpos, so only the text after "connected for"
                    ' is read.
                    minspos = InStr(durationpos, eventtext, " min")

                    hourspos = InStr(durationpos, eventtext, " hour")

                    Dim minutes As Integer = 0
                    ' InStrRev finds the space before the number that precedes the unit. Val then
                    ' reads the digits from there and stops at the next non-numeric character, so
                    ' "15 mins" yields 15.
                    If minspos > 0 Then minutes = Val(Mid(eventtext, InStrRev(eventtext, " ", minspos - 1) + 1))
                    If hourspos > 0 Then minutes = minutes + 60 * Val(Mid(eventtext, InStrRev(eventtext, " ", hourspos - 1) + 1))
                    ' The event time becomes the session end, and the start is that time minus the
                    ' hours and minutes in the message. Seconds are not read.
                    newitem(itemnumber).EndTime = eventtime
                    newitem(itemnumber).StartTime = eventtime.AddMinutes(0 - minutes)
                    newitem(itemnumber).Text = desktopname

                    TimeLine1.Items.Add(newitem(itemnumber))

                    If ShowUsers = True Then
                        ' Takes the characters from position 5 up to the one before the space that
                        ' precedes the keyword. For example, a keyword at 20 gives characters 5
                        ' through 18. Items that share this value share one group row.
                        newitem(itemnumber).SetValue("UserID", Mid(eventtext, 5, keywordpos - 6))
                    Else
                        newitem(itemnumber).SetValue("UserID", "Desktops")
                    End If

                    ' The tooltip shows the desktop name with the start and end times in short
                    ' form.
                    newitem(itemnumber).ToolTipText = "[" & desktopname & "] " & newitem(itemnumber).StartTime.ToShortTimeString & " - " & newitem(itemnumber).EndTime.ToShortTimeString


                    itemnumber = itemnumber + 1


                Next

                ' Get the login failures...

                Dim tfailures As Integer = 0

                ' Reuses the scope, source and date range for messages reporting a failed
                ' authentication.
                objQuery = New System.Management.ObjectQuery("select * FROM Win32_NTLogEvent where Logfile='Application' and SourceName='" & sourcename & "' and TimeWritten >= '" & fromdate & "' and TimeWritten <= '" & todate & "' and (Message like '%has failed to authenticate%') ")

                objSearcher = New System.Management.ManagementObjectSearcher(objScope, objQuery)

                info.Items.Add("Checking for login failures")
                info.Update()
                Me.Update()
                For Each obj In objSearcher.Get()

                    Dim timewritten As String
                    Dim eventtime As Date
                    Dim Logintext As String


                    timewritten = Convert.ToString(obj("TimeWritten"))

                    Logintext = ""
                    Dim eventtext As String = obj("Message")
                    eventtime = New Date(Int(Mid(timewritten, 1, 4)), Int(Mid(timewritten, 5, 2)), Int(Mid(timewritten, 7, 2)), Int(Mid(timewritten, 9, 2)), Int(Mid(timewritten, 11, 2)), Int(Mid(timewritten, 13, 2)))

                    Dim nameend, namestart As Integer

                    nameend = InStr(eventtext, "has failed")
                    ' namestart lands just past the 6 characters of ") User", and the length ends
                    ' the text one character before "has failed". Any spaces around the name are
                    ' kept.
                    namestart = InStr(eventtext, ") User") + 6

                    Logintext = Mid(eventtext, namestart, nameend - namestart)

                    ' The grid was cleared at the start of this run.
                    LoginFailures.DataGridView1.Rows.Add(eventtime, Logintext)
                    tfailures = tfailures + 1
                Next

                ' The button, reset at the start of this run, is only enabled when failures
                ' were found.
                If tfailures > 0 Then
                    bt_failures.Text = "Show login failures (" & tfailures.ToString & ")"
                    bt_failures.Enabled = True
                End If
                info.Items.Add("Done Getting info")
            End If
        Next

        ' Runs after every host has been handled, whether or not it connected.
        Cursor.Current = Cursors.Arrow
        Button1.Enabled = True


        ' Export only becomes available once the timeline holds at least one item.
        If TimeLine1.Items.Count > 0 Then ExportToolStripMenuItem.Enabled = True

    End Sub

    ''' <summary>
    ''' Clears the connection fields, sets the default range from seven days ago to now and sets up
    ''' the timeline. The timeline gets hour ticks counted by TrackBar1 and no editing or dragging.
    ''' Its view starts 12 hours back.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        rServer.Text = ""
        rUsername.Text = ""
        rPassword.Text = ""

        ExportToolStripMenuItem.Enabled = False

        StartDate.Value = Now.AddDays(-7)
        EndDate.Value = Now

        Dim userfield As Janus.Windows.TimeLine.TimeLineField

        userfield = New Janus.Windows.TimeLine.TimeLineField("UserID")


        ' The field must exist before Button1_Click calls SetValue("UserID"). Grouping on it gives
        ' each distinct value its own row.
        TimeLine1.Fields.Add(userfield)
        Dim g As Janus.Windows.TimeLine.TimeLineGroup

        g = New Janus.Windows.TimeLine.TimeLineGroup(userfield)
        TimeLine1.Groups.Add(g)


        TimeLine1.BottomTier.Interval = Janus.Windows.TimeLine.TimeLineInterval.Hours
        TimeLine1.GridLines = Janus.Windows.TimeLine.GridLines.Blanked

        TimeLine1.BottomTier.Count = TrackBar1.Value

        TimeLine1.AllowEdit = False
        TimeLine1.AllowItemDrag = Janus.Windows.TimeLine.AllowItemDrag.Never
        TimeLine1.AllowDrop = False

        Legend1.BackColor = Color.LightBlue

        legend2.BackColor = Color.Blue
        legend2.ForeColor = Color.White
        RadioButton1.Checked = False
        RadioButton2.Checked = True
        TimeLine1.HighlightCurrentTime = True
        TimeLine1.MiddleTier.Interval = 3

        ' Button2 resets the view to this same 12-hour-back start.
        TimeLine1.FirstDate = Now.AddHours(-12)
        VersionInfo.Text = programinfo

        VersionInfo.TextAlign = ContentAlignment.MiddleLeft

        ' With users shown, the last group becomes the row header, and TrackBar2 sets its width.
        If ShowUsers = True Then
            TimeLine1.ShowLastGroupAsRowHeader = True
            TimeLine1.RowHeaderWidth = 120
            TrackBar2.Value = 120
        Else
            TimeLine1.ShowLastGroupAsRowHeader = False
            TimeLine1.RowHeaderWidth = 0
            TrackBar2.Visible = False
            Label7.Visible = False
            Button3.Text = "Collapse Desktops"
            Button4.Text = "Expand Desktops"
        End If

        TrackBar2.Value = 120

        bt_failures.Enabled = False
    End Sub

    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll

    End Sub

    Private Sub TrackBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.ValueChanged
        ' Each track bar step changes how many hours one bottom-tier cell spans.
        TimeLine1.BottomTier.Count = TrackBar1.Value
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

    End Sub

    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Scrolls the view back to 12 hours before now.
        TimeLine1.FirstDate = Now.AddHours(-12)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        TimeLine1.CollapseGroups()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        TimeLine1.ExpandGroups()
    End Sub

    Private Sub RadioButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.Click
        ' Keeps the two source options mutually exclusive.
        RadioButton1.Checked = False
        RadioButton2.Checked = True
    End Sub

    Private Sub RadioButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        RadioButton2.Checked = False
        RadioButton1.Checked = True
    End Sub

    Private Sub TrackBar2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar2.ValueChanged
        ' Row header width in pixels follows the track bar.
        TimeLine1.RowHeaderWidth = TrackBar2.Value
    End Sub

    Private Sub bt_failures_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_failures.Click
        ' Shows the failures grid filled during the last search.
        LoginFailures.Visible = True
    End Sub

    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

    End Sub

    Private Sub Form1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Keeps the version label and both legends 40 pixels above the bottom edge. The timeline
        ' fills the form less 35 pixels of width and 290 of height.
        Dim loc As Point

        loc = New Point()

        loc.Y = Me.Height - 40
        loc.X = Me.Width - 330
        VersionInfo.Location = loc

        loc.X = 10
        Legend1.Location = loc

        loc.X = 216
        legend2.Location = loc


        TimeLine1.Width = Me.Width - 35
        TimeLine1.Height = Me.Height - 290
    End Sub

    Private Sub ExportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToolStripMenuItem.Click
        ' Asks for a file, writes a header line, then writes one comma-joined line per timeline
        ' item, in item order.
        Dim csvfile As IO.StreamWriter
        Dim saveFileDialog1 As New SaveFileDialog()


        ' Makes the dialog ask before creating a file that does not exist yet.
        saveFileDialog1.CreatePrompt = True
        saveFileDialog1.FileName = "vaudit_export.csv"
        saveFileDialog1.Filter = "All files (*.*)|*.*"

        If (saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then


            Dim timeItem As Janus.Windows.TimeLine.TimeLineItem

            csvfile = IO.File.CreateText(saveFileDialog1.FileName)
            csvfile.WriteLine("UserName,DesktopName,StartDate,StartTime,EndDate,EndTime,DurationInMinutes")
            For i As Integer = 0 To TimeLine1.Items.Count - 1
                timeItem = TimeLine1.Items(i)
                ' Fields are user, desktop, then start and end, each as short date and short time,
                ' then the duration converted to minutes.
                csvfile.WriteLine(timeItem.GetValue("UserID") + "," + timeItem.Text + "," + timeItem.StartTime.ToShortDateString + "," + timeItem.StartTime.ToShortTimeString + "," + timeItem.EndTime.ToShortDateString + "," + timeItem.EndTime.ToShortTimeString + "," + timeItem.Duration.TotalMinutes.ToString)


            Next
            ' Closing flushes the buffered lines to the file.
            csvfile.Close()
        End If
    End Sub
End Class
