' Stand-in for POS for .NET (Microsoft.PointOfService) and an OPOS scanner, which can't be had here.
' It holds only the members that Scanner-2-Keyboard calls. The scanners are the OPOS service names
' in the environment variable POS_SCANNERS, separated by ';'. Once a scanner is enabled, each line
' of standard input is one scan, and an empty line is a failed read.

Public Enum DeviceCompatibilities
  OposAndCompatibilityLevel1
End Enum

Public Enum ControlState
  Closed
  Idle
End Enum

Public Class DeviceInfo

  Public ReadOnly Property Type As String
  Public ReadOnly Property ServiceObjectName As String

  Public Sub New(ByVal type As String, ByVal serviceObjectName As String)
    Me.Type = type
    Me.ServiceObjectName = serviceObjectName
  End Sub

End Class

Public Class PosExplorer

  ' Every device listed is an OPOS scanner, so the compatibility asked for lets all of them through.
  Public Function GetDevices(ByVal compatibility As DeviceCompatibilities) As List(Of DeviceInfo)
    Dim devices As New List(Of DeviceInfo)
    For Each name As String In (If(Environment.GetEnvironmentVariable("POS_SCANNERS"), "")).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
      devices.Add(New DeviceInfo("Scanner", name))
    Next
    Return devices
  End Function

  Public Function CreateInstance(ByVal device As DeviceInfo) As Scanner
    Return New Scanner(device)
  End Function

End Class

Public Class DataEventArgs
  Inherits EventArgs
End Class

Public Class DeviceErrorEventArgs
  Inherits EventArgs

  Private ReadOnly _Message As String

  Public Sub New(ByVal message As String)
    _Message = message
  End Sub

  Public Overrides Function ToString() As String
    Return _Message
  End Function

End Class

Public Class Scanner

  Public Event DataEvent As EventHandler(Of DataEventArgs)
  Public Event ErrorEvent As EventHandler(Of DeviceErrorEventArgs)

  Public Property DecodeData As Boolean
  Public ReadOnly Property State As ControlState = ControlState.Closed
  Public Property ScanDataLabel As Byte() = New Byte() {}

  Private ReadOnly _Device As DeviceInfo
  Private Shared ReadOnly _Claimed As New List(Of String)
  Private ReadOnly _Queue As New Queue(Of String)
  Private _Claim As FileStream
  Private _DeviceEnabled As Boolean
  Private _DataEventEnabled As Boolean
  Private _Delivering As Boolean

  Friend Sub New(ByVal device As DeviceInfo)
    _Device = device
  End Sub

  ' There is no device to open: the scanner is only its queue of scans.
  Public Sub Open()
    _State = ControlState.Idle
  End Sub

  ' Ends the claim, if one is held, and delivers no more scans.
  Public Sub Close()
    SyncLock _Claimed
      If _Claim IsNot Nothing Then
        _Claimed.Remove(_Device.ServiceObjectName)
        _Claim.Dispose()
        _Claim = Nothing
      End If
    End SyncLock
    _DeviceEnabled = False
    _DataEventEnabled = False
    _State = ControlState.Closed
  End Sub

  ' Holds a locked file named after the service in the temp folder, which keeps other processes
  ' out until this one ends, and the service name in a list, which keeps other Scanners out.
  Public Sub Claim(ByVal timeout As Int32)
    Dim name As String = _Device.ServiceObjectName
    Dim watch As Stopwatch = Stopwatch.StartNew()
    Do
      SyncLock _Claimed
        If Not _Claimed.Contains(name) Then
          Dim file As New FileStream(IO.Path.Combine(IO.Path.GetTempPath(), name & ".claim"), FileMode.OpenOrCreate)
          Try
            file.Lock(0, 1)
            _Claim = file
            _Claimed.Add(name)
            Return
          Catch ex As IOException
            file.Dispose()
          End Try
        End If
      End SyncLock
      If watch.ElapsedMilliseconds >= timeout Then
        Throw New IOException(String.Format("Scanner '{0}' is claimed by another application.", name))
      End If
      Thread.Sleep(50)
    Loop
  End Sub

  ' Enabling the device starts reading scans from standard input on a thread of its own.
  Public Property DeviceEnabled As Boolean
    Get
      Return _DeviceEnabled
    End Get
    Set(ByVal value As Boolean)
      If value AndAlso Not _DeviceEnabled Then
        Dim input As TextReader = Console.In
        Dim reader As New Thread(Sub() Read(input))
        reader.IsBackground = True
        reader.Start()
      End If
      _DeviceEnabled = value
    End Set
  End Property

  ' While True, the next queued scan is delivered; delivering a label sets it back to False.
  Public Property DataEventEnabled As Boolean
    Get
      Return _DataEventEnabled
    End Get
    Set(ByVal value As Boolean)
      _DataEventEnabled = value
      If value Then Deliver()
    End Set
  End Property

  Private Sub Read(ByVal input As TextReader)
    Dim line As String = input.ReadLine()
    Do Until line Is Nothing
      SyncLock _Queue
        _Queue.Enqueue(line)
      End SyncLock
      Deliver()
      line = input.ReadLine()
    Loop
  End Sub

  ' Raises the queued scans in order on the calling thread. A handler that sets DataEventEnabled
  ' again lets this loop go on to the next scan, rather than starting a loop of its own.
  Private Sub Deliver()
    SyncLock _Queue
      If _Delivering Then Return
      _Delivering = True
    End SyncLock
    Do
      Dim label As String
      SyncLock _Queue
        If Not _DataEventEnabled OrElse _Queue.Count = 0 Then
          _Delivering = False
          Return
        End If
        label = _Queue.Dequeue()
        If label.Length > 0 Then _DataEventEnabled = False
      End SyncLock
      If label.Length = 0 Then
        RaiseEvent ErrorEvent(Me, New DeviceErrorEventArgs(String.Format("Scanner '{0}' failed to read a label.", _Device.ServiceObjectName)))
      Else
        ScanDataLabel = If(DecodeData, Text.Encoding.ASCII.GetBytes(label), New Byte() {})
        RaiseEvent DataEvent(Me, New DataEventArgs())
      End If
    Loop
  End Sub

End Class
