''' <summary>
''' Drives the Scanner2Keyboard form end to end through its command line and a feed of scans. Start
''' points standard input at a new Scans feed and sets the command line before building the form.
''' The form's scanner reads each line of that input on a background thread as one scan, and an
''' empty line is a failed read. Tests add lines to Feed, then WaitFor pumps the UI thread until the
''' log, the labels or a target box show the result.
''' </summary>
Public Class Scanner2KeyboardTests

  ' The scanner stand-in reads its scans from standard input; each form gets a feed of its own.
  Private Class Scans
    Inherits IO.TextReader

    ''' <summary>
    ''' Take blocks until a test adds a line, so the reader thread waits for scans instead of
    ''' reaching end of input.
    ''' </summary>
    Public ReadOnly Lines As New Concurrent.BlockingCollection(Of String)

    Public Overrides Function ReadLine() As String
      Return Lines.Take()
    End Function

  End Class

  ''' <summary>
  ''' Replaced by every Start; each form's reader keeps the feed it was given, so lines added here
  ''' reach only the newest form.
  ''' </summary>
  Private Shared Feed As Scans

  Shared Sub New()
    ' 'Name=2' holds an '=', and CommandLineIsRead shows that it survives whole inside
    ' OPOS=Name=2.
    Environment.SetEnvironmentVariable("POS_SCANNERS", "Name=2;Conn;Scan;Typo;Err")
  End Sub

  ' Makes the form with the command line that My.Application.Run hands on, as the program does.
  Private Shared Function Start(ParamArray args As String()) As Scanner2Keyboard
    Feed = New Scans()
    Console.SetIn(Feed)
    ' InternalCommandLine is not public, so reflection sets it; the form reads these arguments
    ' during New, as the log checks right after Start show.
    GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
      .SetValue(Scanner_2_Keyboard.My.MyProject.Application, New ObjectModel.ReadOnlyCollection(Of String)(args))
    Return New Scanner2Keyboard()
  End Function

  ' Pumps the UI thread, which the form's Invoke waits for, until the condition holds or 10 s pass.
  Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
    Dim watch As Stopwatch = Stopwatch.StartNew()
    ' After 10 s the loop just ends, and the next assertion reports the failure.
    Do Until condition() OrElse watch.ElapsedMilliseconds > 10000
      Application.DoEvents()
      Threading.Thread.Sleep(10)
    Loop
  End Sub

  Private Shared Function Log(ByVal form As Scanner2Keyboard) As String()
    Return form.lbLog.Items.Cast(Of String).ToArray()
  End Function

  <Fact>
  Public Sub UsageIsShownAndTheScannerIsNotOpened()
    For Each args As String() In {New String() {}, New String() {"/?", "OPOS=Conn"}}
      Dim boxes As Int32 = 0
      ' The modal usage box blocks the constructor, so this timer ticks inside the box's message
      ' loop and closes and counts every form that is not Scanner2Keyboard.
      Using closer As New Timer() With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                  For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) Not TypeOf f Is Scanner2Keyboard).ToArray()
                                    boxes += 1
                                    box.Close()
                                  Next
                                End Sub
        closer.Start()
        Using form As Scanner2Keyboard = Start(args)
          Assert.Equal(1, boxes)
          Assert.Equal(2, Log(form).Length)
          Assert.StartsWith("Usage: ", Log(form)(1))
        End Using
      End Using
    Next
  End Sub

  <Fact>
  Public Sub CommandLineIsRead()
    Using form As Scanner2Keyboard = Start("OPOS=Name=2", "StartInTray", "Bogus")
      ' StartInTray adds no log line, and Bogus adds an error.
      Assert.Equal({"Initialising ...", "ERROR : Unknown Parameter passed to application! (Bogus)", "Scanner ready using OPOS Service 'Name=2'"}, Log(form))
    End Using
  End Sub

  <Fact>
  Public Sub ConnectsToTheScannerNamedAndOnlyOnce()
    ' All three forms stay open together: 'conn' is found but can't be claimed while ready holds
    ' 'Conn', and 'Other' is not listed.
    Using ready As Scanner2Keyboard = Start("OPOS=Conn"), refused As Scanner2Keyboard = Start("OPOS=conn"), missing As Scanner2Keyboard = Start("OPOS=Other")
      Assert.Equal("Scanner ready using OPOS Service 'Conn'", Log(ready).Last())
      Assert.Equal(3, Log(refused).Length)
      Assert.Equal("ERROR : Could not connect with OPOS Service 'conn'", Log(refused)(1))
      Assert.Equal("ERROR : Scanner with Service Object Name 'Other' was not found!", Log(missing).Last())
    End Using
  End Sub

  <Fact>
  Public Sub ScanIsCountedLoggedAndTyped()
    Using form As Scanner2Keyboard = Start("OPOS=Scan"), target As New Form(), box As New TextBox() With {.Multiline = True, .Dock = DockStyle.Fill}
      form.Show()
      target.Controls.Add(box)
      target.Show()
      box.Focus()
      Cursor.Position = box.PointToScreen(New Drawing.Point(20, 20))
      Feed.Lines.Add("Ab1=-+%!")
      Feed.Lines.Add("12")
      ' Two labels, each ending in a line break, give three lines, the last one empty.
      WaitFor(Function() box.Lines.Length > 2)
      Assert.Equal({"*ab1=-+%!", "*12", ""}, box.Lines)
      Assert.Equal("Good Scans: 2", form.lblScanCount.Text)
      Assert.Equal({"Scanned 'Ab1=-+%!'", "Scanned '12'"}, Log(form).Skip(2))
      Assert.Equal("12", form.BarCode.LabelText)
    End Using
  End Sub

  <Fact>
  Public Sub LabelThatCannotBeTypedIsLoggedAndTheNextScanStillArrives()
    Using form As Scanner2Keyboard = Start("OPOS=Typo")
      form.Show()
      Feed.Lines.Add("ab c")
      Feed.Lines.Add("12")
      ' The five lines are the two start-up lines, the two scans and the error between them.
      WaitFor(Function() Log(form).Length = 5)
      Assert.Equal({"Scanned 'ab c'", "ERROR : Cannot push key ' '", "Scanned '12'"}, Log(form).Skip(2))
    End Using
  End Sub

  <Fact>
  Public Sub DeviceErrorIsLogged()
    Using form As Scanner2Keyboard = Start("OPOS=Err")
      form.Show()
      ' An empty line is a failed read, which ErrorEvent reports with the service name; the
      ' good-scan count stays blank.
      Feed.Lines.Add("")
      WaitFor(Function() Log(form).Length = 3)
      Assert.Contains("'Err'", Log(form)(2))
      Assert.Equal("", form.lblScanCount.Text)
    End Using
  End Sub

  <Fact>
  Public Sub LogKeepsTheNewestHundredLines()
    ' Each X argument logs one error, and only the newest 100 lines are kept, so X21 coming first
    ' means the 22 oldest lines were dropped.
    Using form As Scanner2Keyboard = Start(Enumerable.Range(0, 120).Select(Function(i) "X" & i).ToArray())
      Assert.Equal(100, form.lbLog.Items.Count)
      Assert.Equal("ERROR : Unknown Parameter passed to application! (X21)", form.lbLog.Items(0))
      Assert.Equal(99, form.lbLog.SelectedIndex)
    End Using
  End Sub

  <Fact>
  Public Sub VersionIsShown()
    Using form As Scanner2Keyboard = Start("OPOS=Other")
      Assert.Matches("^Ver\. \d+\.\d+\.\d+\.\d+$", form.lblVersion.Text)
    End Using
  End Sub

  <Fact>
  Public Sub TrayShowsHidesAndQuits()
    ' No Using here, since Quit disposes the form.
    Dim form As Scanner2Keyboard = Start("OPOS=Other")
    form.Show()
    ' Each time the menu opens, the item reads &Hide while the form is visible and &Show while it
    ' is hidden.
    For Each label As String In {"&Hide", "&Show"}
      form.cmsNotification.Show(0, 0)
      Assert.Equal(label, form.tsmiShowHide.Text)
      form.cmsNotification.Close()
      form.tsmiShowHide.PerformClick()
      Assert.Equal(label = "&Show", form.Visible)
    Next
    form.WindowState = FormWindowState.Minimized
    WaitFor(Function() Not form.Visible)
    Assert.False(form.Visible)
    form.tsmiShowHide.PerformClick()
    WaitFor(Function() form.WindowState = FormWindowState.Normal)
    Assert.Equal(FormWindowState.Normal, form.WindowState)
    form.tsmiQuit.PerformClick()
    Assert.True(form.IsDisposed)
  End Sub

  <Fact>
  Public Sub StartInTrayHidesOnlyTheFirstShowing()
    Using form As Scanner2Keyboard = Start("StartInTray")
      form.Show()
      WaitFor(Function() Not form.Visible)
      Assert.False(form.Visible)
      ' This WaitFor runs the full 10 s, which gives a second hide time to happen before the
      ' check.
      form.Show()
      WaitFor(Function() Not form.Visible)
      Assert.True(form.Visible)
    End Using
  End Sub

End Class
