' Turns an OPOS barcode scanner into a keyboard. A Windows form with a tray menu opens and claims
' the scanner named on the command line, and replays each decoded scan as synthetic key presses to
' whichever window has focus. The constructor parses the arguments and calls InitScanner. After
' that, the scanner's DataEvent drives ParseData, which types the label and re-enables data events
' so the next scan can arrive. Shout is the shared log: it holds a bounded number of lines and can
' be called from the scanner's thread because it marshals to the form's thread.
#Region " Imports "

Imports Microsoft.PointOfService
Imports System.ComponentModel
Imports System.Runtime.InteropServices

#End Region

Public Class Scanner2Keyboard

  ' ------------------------------------------------------------------------------------------------------------------------------
  Public Declare Function keybd_event Lib "user32" (ByVal bVk As Byte, _
                                                    ByVal bScan As Byte, _
                                                    ByVal dwFlags As Int32, _
                                                    ByVal dwExtraInfo As Int32) As Int32

  ' ------------------------------------------------------------------------------------------------------------------------------
#Region " Enums "
#End Region ' Enums

#Region " Private Members "

  ''' <summary>
  ''' Enumerates the installed OPOS devices and creates the control instance for the chosen one.
  ''' </summary>
  Private _POSExplorer As New PosExplorer
  Private oDevice As DeviceInfo
  ''' <summary>
  ''' Declared WithEvents so the DataEvent and ErrorEvent handlers attach; it stays Nothing unless
  ''' InitScanner finds the device.
  ''' </summary>
  Private WithEvents _Scanner As Scanner = Nothing
  ''' <summary>
  ''' Replaced on every scan, so BarCode always returns the most recent one.
  ''' </summary>
  Private _BarCode As clsBarCode = Nothing
  ''' <summary>
  ''' Only ever set to True by an argument, or reset to Nothing once the form has been hidden.
  ''' </summary>
  Private _StartInTray As Boolean?
  Private _ServiceObjectName As String = ""

  ''' <summary>
  ''' The log list is trimmed to this many lines by Shout.
  ''' </summary>
  Private Const K_LinesToKeepInLog As Int32 = 100
  Private nScans As UInt64 = 0

  ''' <summary>
  ''' keybd_event flags: zero presses a key and &amp;H2 releases it.
  ''' </summary>
  Private Const KEYEVENTF_KEYDOWN As Integer = &H0
  Private Const KEYEVENTF_KEYUP As Integer = &H2

  ''' <summary>
  ''' Characters ParseData can type; letters are lowercase only because the label is lowercased
  ''' before typing.
  ''' </summary>
  Private Const K_Letters As String = "abcdefghijklmnopqrstuvwxyz"
  Private Const K_Numbers As String = "0123456789"
  ''' <summary>
  ''' Each character here needs its own Case in ParseData.
  ''' </summary>
  Private Const K_SpecialChars As String = "=-+%!"


#End Region ' Private Members

  Public ReadOnly Property BarCode() As clsBarCode
    Get
      Return Me._BarCode
    End Get
  End Property

#Region " Constructor "

  ' ------------------------------------------------------------------------------------------------------------------------------
  Public Sub New()

    MyBase.New()

    'This call is required by the Windows Form Designer.
    Me.InitializeComponent()

    Try

      Shout("Initialising ...")

      'Add any initialization after the InitializeComponent() call.
      lblVersion.Text = String.Format("Ver. {0}", System.Reflection.Assembly.GetEntryAssembly().GetName().Version.ToString)

      ' Usage is shown when there are no arguments or the first one ends in '?', such as "/?"; the
      ' scanner is then never opened.
      If (My.Application.CommandLineArgs.Count = 0 OrElse My.Application.CommandLineArgs.Item(0).EndsWith("?")) Then

        Dim s As String = "Usage: " & Environment.NewLine & _
        "    ...\Scanner-2-Keyboard.exe OPOS=<OPOS Scanner Service Name> [StartInTray]"

        MsgBox(s)

        Shout(s)

      Else
        'OPOS Smart_RS232
        For Each cmd As String In My.Application.CommandLineArgs
          ' Matching is case-insensitive, and a later OPOS= argument overrides an earlier one;
          ' unknown arguments are logged but do not stop startup.
          If cmd.StartsWith("OPOS=", StringComparison.InvariantCultureIgnoreCase) Then
            ' Takes all the text after the first '='.
            _ServiceObjectName = cmd.Split(New Char() {"="c}, 2)(1).Trim()
          ElseIf cmd.Equals("StartInTray", StringComparison.InvariantCultureIgnoreCase) Then
            _StartInTray = True
          Else
            Shout(String.Format("ERROR : Unknown Parameter passed to application! ({0})", cmd))
          End If
        Next

        ' Runs once, after every argument has been read, so it uses the final service name.
        InitScanner()

      End If

    Catch ex As Exception
      ' Failures are only logged; the form still opens and shows the log.
      Shout(String.Format("ERROR : {0}", ex.Message))
    End Try

  End Sub 'New

#End Region ' Constructor

#Region " Private Methods "

  ' ------------------------------------------------------------------------------------------------------------------------------
  Private Sub InitScanner()

    Try

      ' Find scanners by OPOS service name
      Dim byOPOSName = From oDev In _POSExplorer.GetDevices(DeviceCompatibilities.OposAndCompatibilityLevel1) _
                       Select oDevInfo = CType(oDev, DeviceInfo) _
                       Where oDevInfo.Type.Equals("Scanner", StringComparison.InvariantCultureIgnoreCase) _
                       AndAlso oDevInfo.ServiceObjectName.Equals(_ServiceObjectName, StringComparison.InvariantCultureIgnoreCase) _
                       Select oDevInfo

      ' Exactly one match is required; both none and several give the not-found error.
      If Not byOPOSName Is Nothing AndAlso byOPOSName.Count = 1 Then

        oDevice = byOPOSName(0)

        _Scanner = _POSExplorer.CreateInstance(oDevice)

        ' Open, then Claim, then enable: Claim waits up to 1000 ms for exclusive access and needs
        ' an opened device.
        _Scanner.Open()
        _Scanner.Claim(1000)
        _Scanner.DeviceEnabled = True

        ' OPOS delivers one DataEvent and then clears DataEventEnabled, which is why ParseData
        ' sets it again. DecodeData asks the service to fill the decoded label fields.
        _Scanner.DataEventEnabled = True
        _Scanner.DecodeData = True

        Shout(String.Format("Scanner ready using OPOS Service '{0}'", oDevice.ServiceObjectName))

      Else
        Shout(String.Format("ERROR : Scanner with Service Object Name '{0}' was not found!", _ServiceObjectName))
      End If

    Catch ex As Exception
      Shout(String.Format("ERROR : Could not connect with OPOS Service '{0}'", _ServiceObjectName))
      Shout(ex.Message)
      ' A device that was opened is closed again, which also ends a claim that was made.
      If _Scanner IsNot Nothing AndAlso _Scanner.State <> ControlState.Closed Then _Scanner.Close()
    End Try

  End Sub

  ' ------------------------------------------------------------------------------------------------------------------------------
  Private Sub Shout(ByVal msg As String)
    ' Scanner events may arrive on another thread; Invoke runs the same call on the form's thread
    ' and waits for it.
    If (Me.lbLog.InvokeRequired) Then
      Me.Invoke(Sub() Shout(msg))
    Else
      ' Example: with 100 lines the loop runs for i = 0 to 0, removing one line, so after the Add
      ' the list holds 100 again.
      If Me.lbLog.Items.Count >= K_LinesToKeepInLog Then
        For i As Int32 = 0 To (Me.lbLog.Items.Count - K_LinesToKeepInLog)
          Me.lbLog.Items.RemoveAt(0)
        Next
      End If

      Dim nIdx As Int32 = Me.lbLog.Items.Add(msg)
      ' Selecting the new line scrolls the list to it.
      Me.lbLog.SelectedIndex = nIdx
    End If

  End Sub 'Shout()

  ' ------------------------------------------------------------------------------------------------------------------------------
  Private Sub _Scanner_DataEvent(ByVal sender As Object, ByVal e As DataEventArgs) Handles _Scanner.DataEvent
    Try
      ParseData()
    Catch ex As Exception
      ' ParseData did not get to its last line, so the next scan is let through here.
      Shout(String.Format("ERROR : {0}", ex.Message))
      _Scanner.DataEventEnabled = True
    End Try
  End Sub

  ' ------------------------------------------------------------------------------------------------------------------------------
  Private Sub ParseData()

    ' Counted before decoding, so a label that later fails to type still counts as a good scan.
    Me.NewGoodScan()

    _BarCode = New clsBarCode(_Scanner)

    ' After logging, a shifted 8 is typed as a lead-in character ahead of the label; which
    ' character appears depends on the active keyboard layout.
    Shout(Me.BarCode.ToString)

    '  http://dotnetmob.com/control_the_mouse_and_keyboard_in_vb.net.aspx
    '  http://msdn.microsoft.com/en-gb/library/windows/desktop/ms646304%28v=vs.85%29.aspx

    ' Shift Down
    keybd_event(Keys.ShiftKey, 0, KEYEVENTF_KEYDOWN, 0)

    ' Key 8 down
    keybd_event(Keys.D8, 0, KEYEVENTF_KEYDOWN, 0)

    ' Key 8 up
    keybd_event(Keys.D8, 0, KEYEVENTF_KEYUP, 0)

    'Shift Up
    keybd_event(Keys.ShiftKey, 0, KEYEVENTF_KEYUP, 0)

    ' Lowercasing lets letters be typed without Shift. For example, "AB-12" becomes "ab-12", which
    ' is typed as A, B, OemMinus, D1, D2 and then Return.
    Dim LabelText As String = Me.BarCode.LabelText.Trim.ToLower

    ' An empty label skips the loop, so only the lead-in and Return are typed.
    For nCharIdx As Int32 = 0 To (LabelText.Length - 1)

      Dim sChar As String = LabelText.Substring(nCharIdx, 1)

      Dim nKeyCode As Keys
      Dim bUsingShiftKey As Boolean = False

      ' Digits map through the enum name, so "7" becomes "D7" and then Keys.D7; letters go through
      ' upper case, so "q" becomes Keys.Q.
      If K_Numbers.IndexOf(sChar) >= 0 Then
        nKeyCode = [Enum].Parse(GetType(Keys), String.Format("D{0}", sChar))
      ElseIf K_Letters.IndexOf(sChar) >= 0 Then
        nKeyCode = [Enum].Parse(GetType(Keys), sChar.ToUpper)
      ElseIf K_SpecialChars.IndexOf(sChar) >= 0 Then
        ' "=" and "+" share one key, with "+" adding Shift; "%" and "!" are Shift with 5 and 1, as
        ' on a US layout.
        Select Case sChar
          Case "="
            nKeyCode = Keys.Oemplus
          Case "+"
            nKeyCode = Keys.Oemplus
            bUsingShiftKey = True
          Case "-"
            nKeyCode = Keys.OemMinus
          Case "%"
            nKeyCode = Keys.D5
            bUsingShiftKey = True
          Case "!"
            nKeyCode = Keys.D1
            bUsingShiftKey = True
          Case Else
            ' Reached only if a character is added to K_SpecialChars without a matching Case here.
            Throw New NotImplementedException(String.Format("ParseData() unable to handle '{0}'!", sChar))
        End Select
      Else
        ' Any other character, such as a space or '.', throws before its keys are pressed, so
        ' Shift is not left down. Characters typed earlier stay, no Return follows, and the
        ' DataEvent handler logs the error and re-arms.
        Throw New NotImplementedException(String.Format("Cannot push key '{0}'", sChar))
      End If

      ' ------------------------------------------------------------------------------------------------------------------------
      If bUsingShiftKey Then keybd_event(Keys.ShiftKey, 0, KEYEVENTF_KEYDOWN, 0)
      ' Key Down
      keybd_event(nKeyCode, 0, KEYEVENTF_KEYDOWN, 0)
      ' Key Up
      keybd_event(nKeyCode, 0, KEYEVENTF_KEYUP, 0)
      ' ------------------------------------------------------------------------------------------------------------------------
      If bUsingShiftKey Then keybd_event(Keys.ShiftKey, 0, KEYEVENTF_KEYUP, 0)
      ' ------------------------------------------------------------------------------------------------------------------------
    Next

    ' Cr
    keybd_event(Keys.Return, 0, KEYEVENTF_KEYDOWN, 0)
    keybd_event(Keys.Return, 0, KEYEVENTF_KEYUP, 0)

    ' Re-arms the event that OPOS cleared when it delivered this scan; without it, no further
    ' scans arrive.
    _Scanner.DataEventEnabled = True

  End Sub

  ' ------------------------------------------------------------------------------------------------------------------------------
  Private Sub NewGoodScan()

    ' Runs the increment on the label's thread, so the counter and its text are only touched
    ' there.
    If Me.lblScanCount.InvokeRequired Then

      Me.lblScanCount.Invoke(Sub()
                               Me.NewGoodScan()
                             End Sub)

    Else
      Me.nScans += 1
      Me.lblScanCount.Text = String.Format("Good Scans: {0}", Me.nScans.ToString())
    End If

  End Sub 'NewGoodScan

  ' ------------------------------------------------------------------------------------------------------------------------------
  Private Sub _Scanner_ErrorEvent(ByVal sender As Object, ByVal e As DeviceErrorEventArgs) Handles _Scanner.ErrorEvent
    ' Device errors are only logged; there is no retry or reclaim.
    Shout(e.ToString)
  End Sub

#End Region ' Private Methods

  Private Sub Scanner2Keyboard_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
    ' Minimizing hides the window, which then stays reachable through the tray icon and its menu.
    If (Me.WindowState = FormWindowState.Minimized) Then Me.Hide()
  End Sub

  Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles NotifyIcon1.DoubleClick
    ' A double click on the tray icon toggles the window the same way as the menu item.
    tsmiShowHide_Click(sender, e)
  End Sub

  Private Sub Scanner2Keyboard_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
    ' _Scanner is Nothing when no device was found, and Close runs only for a device that is still
    ' open.
    If _Scanner IsNot Nothing AndAlso _Scanner.State <> ControlState.Closed Then _Scanner.Close()
  End Sub

  Private Sub tsmiQuit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmiQuit.Click
    ' Quitting goes through FormClosed, which closes the scanner.
    Me.Close()
  End Sub

  Private Sub tsmiShowHide_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmiShowHide.Click
    If Me.Visible Then
      Me.Hide()
    Else
      Me.Show()
      ' A window that minimizing hid is still minimized, so it is restored as it is shown.
      If (Me.WindowState = FormWindowState.Minimized) Then Me.WindowState = FormWindowState.Normal
    End If
  End Sub

  Private Sub cmsNotification_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmsNotification.Opening
    ' The caption reflects the window's visibility each time the menu opens; '&' marks the
    ' mnemonic letter.
    tsmiShowHide.Text = If(Visible, "&Hide", "&Show")
  End Sub

  Private Sub Scanner2Keyboard_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
    ' Applied once, after the form has first been shown; resetting it keeps later showings from
    ' hiding the form again.
    If _StartInTray.HasValue AndAlso _StartInTray.Value Then
      Me.Hide()
      _StartInTray = Nothing
    End If
  End Sub

End Class 'Scanner2Keyboard
