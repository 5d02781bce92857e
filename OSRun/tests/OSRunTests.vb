' Runs the built OSRun as a user does, and OSManager's events as a VB caller handles them, on the
' stand-in for the OSMonitor20 COM server. Each test points TMPDIR at a fresh folder, where the
' stand-in keeps the service's state, so that each starts from an idle service.
Public Class OSRunTests

   ''' <summary>
   ''' Read once, before any constructor changes TMPDIR, because on Unix Path.GetTempPath follows
   ''' TMPDIR; this keeps each test's folder directly under the original temp root instead of nested
   ''' inside the previous test's folder.
   ''' </summary>
   Private Shared ReadOnly msTempRoot As String = Path.GetTempPath()

   Private ReadOnly oMgr As OSMonitor20.OSManager

   Public Sub New()
      Dim sTemp As String = Path.Combine(msTempRoot, Path.GetRandomFileName())
      Directory.CreateDirectory(sTemp)
      ' Set before the manager is created, so the manager and every OSRun process started later by
      ' this test see the same fresh folder.
      Environment.SetEnvironmentVariable("TMPDIR", sTemp)
      oMgr = New OSMonitor20.OSManager
   End Sub

   Private Shared Function Start(sArgs As String) As Process
      Dim oInfo As New ProcessStartInfo("dotnet") With {.RedirectStandardOutput = True}
      oInfo.ArgumentList.Add(Path.Combine(AppContext.BaseDirectory, "OSRun.dll"))
      ' An empty string adds no argument at all, so OSRun sees zero arguments rather than one
      ' empty one.
      If sArgs <> "" Then oInfo.ArgumentList.Add(sArgs)
      Return Process.Start(oInfo)
   End Function

   Private Shared Function Finish(oProcess As Process) As (Output As String, ExitCode As Integer)
      ' Output is read to the end before waiting, so a child that fills the pipe buffer cannot
      ' block on a parent that is waiting for it to exit.
      Dim sOutput As String = oProcess.StandardOutput.ReadToEnd()
      oProcess.WaitForExit()
      ' Line endings are normalised to LF so the expected strings match on Windows as well.
      Return (sOutput.Replace(vbCrLf, vbLf), oProcess.ExitCode)
   End Function

   Private Shared Function Run(sArgs As String) As (Output As String, ExitCode As Integer)
      Return Finish(Start(sArgs))
   End Function

   ' Starts the stand-in's long task and waits until the service runs it.
   Private Function StartLongTask() As Process
      Dim oRunner As Process = Start("Inventory")
      ' Polls for up to 10000 ms; SpinUntil returns False on timeout, which fails the test instead
      ' of letting it continue against an idle service.
      Assert.True(SpinWait.SpinUntil(Function() oMgr.State = OSMonitor20.OSMgrStateEnum.osStateRunning, 10000))
      Return oRunner
   End Function

   <Fact>
   Public Sub NoArgumentSaysNoTaskSpecified()
      Assert.Equal("No task specified" & vbLf, Run("").Output)
   End Sub

   <Fact>
   Public Sub UnknownCommandIsRefused()
      Assert.Equal("Error: unknown command" & vbLf, Run("/other").Output)
   End Sub

   <Fact>
   Public Sub RunsATask()
      Dim oResult = Run("Customers")
      Assert.Equal("Running task: Customers" & vbLf & "Complete" & vbLf, oResult.Output)
      Assert.Equal(0, oResult.ExitCode)
      Assert.Equal(OSMonitor20.OSMgrStateEnum.osStateIdle, oMgr.State)
   End Sub

   <Fact>
   Public Sub UnknownTaskPrintsTheManagersMessageAndExitsWithItsCode()
      Dim oResult = Run("Nope")
      Assert.Equal("Running task: Nope" & vbLf & "Error: Unknown task: Nope" & vbLf, oResult.Output)
      Assert.NotEqual(0, oResult.ExitCode)
   End Sub

   <Fact>
   Public Sub BusyServiceIsReported()
      Dim oRunner As Process = StartLongTask()
      Dim oResult = Run("Orders")
      Assert.Equal("Running task: Orders" & vbLf & "Error: OpenSync Service is busy" & vbLf, oResult.Output)
      Assert.NotEqual(0, oResult.ExitCode)
      ' Waiting for the first runner keeps it from outliving the test, and shows that the refused
      ' second run did not disturb the running task.
      Assert.EndsWith("Complete" & vbLf, Finish(oRunner).Output)
   End Sub

   ' Idle and paused only print; a running service is asked to pause, and a pause still pending
   ' is waited out until the running task completes it.
   <Fact>
   Public Sub PauseTakesEachState()
      Assert.Equal("Service paused" & vbLf, Run("/PAUSE").Output)
      ' On an idle service, /PAUSE only prints and leaves the state unchanged.
      Assert.Equal(OSMonitor20.OSMgrStateEnum.osStateIdle, oMgr.State)

      Dim oRunner As Process = StartLongTask()
      Assert.Equal("Service paused" & vbLf, Run("/pause").Output)
      ' A running service is only asked to pause; the state stays at pause requested while the
      ' task keeps going.
      Assert.Equal(OSMonitor20.OSMgrStateEnum.osStatePauseRequest, oMgr.State)

      Assert.Equal("Service paused" & vbLf, Run("/Pause").Output)
      Assert.EndsWith("Complete" & vbLf, Finish(oRunner).Output)
      ' The pause request is turned into paused only once the long task has finished.
      Assert.Equal(OSMonitor20.OSMgrStateEnum.osStatePaused, oMgr.State)

      Assert.Equal("Service paused" & vbLf, Run("/PAUSE").Output)

      ' A state the switch doesn't know is refused, not run as a task.
      File.WriteAllText(Path.Combine(Path.GetTempPath(), "OSMonitor20.state"), "4 0 0 0")
      Assert.Equal("Error: Service state unknown" & vbLf, Run("/PAUSE").Output)
   End Sub

   <Fact>
   Public Sub ResumeActsOnlyWhenPaused()
      ' The service is paused directly, without a running task, so /RESUME finds it paused.
      oMgr.Pause()
      Assert.Equal("Service resumed" & vbLf, Run("/RESUME").Output)
      Assert.Equal(OSMonitor20.OSMgrStateEnum.osStateIdle, oMgr.State)
      Assert.Equal("Error: Service not paused" & vbLf, Run("/resume").Output)
   End Sub

   <Fact>
   Public Sub HandlersRunWhileAddedAndNotAfterRemoved()
      Dim iRecords As Integer, iCompleted As Integer, sStatus As String = ""
      ' Each handler is held in a variable so that RemoveHandler later gets the same delegate; a
      ' second lambda written in its place would not match and would remove nothing.
      Dim onRecord As OSMonitor20.__OSManager_RecordProcessedEventHandler =
         Sub(ByRef CurrentRecord As Integer, ByRef TotalRecords As Integer, ByRef bCancelRet As Boolean) iRecords += 1
      Dim onStatus As OSMonitor20.__OSManager_StatusUpdateEventHandler =
         Sub(ByRef Message As String, ByRef RecordCount As Integer, ByRef TotalRecords As Integer, ByRef CancelRet As Boolean) sStatus = Message & " " & RecordCount & "/" & TotalRecords
      Dim onComplete As OSMonitor20.__OSManager_TaskCompleteEventHandler = Sub() iCompleted += 1
      AddHandler oMgr.RecordProcessed, onRecord
      AddHandler oMgr.StatusUpdate, onStatus
      AddHandler oMgr.TaskComplete, onComplete

      Assert.Equal(0, oMgr.RunNow("Customers", ""))
      Assert.Equal(3, iRecords)
      ' The status handler overwrites sStatus on each call, so only the last update is checked: 3
      ' of 3 records for Customers.
      Assert.Equal("Running Customers 3/3", sStatus)
      Assert.Equal(1, iCompleted)

      RemoveHandler oMgr.RecordProcessed, onRecord
      RemoveHandler oMgr.StatusUpdate, onStatus
      RemoveHandler oMgr.TaskComplete, onComplete
      Assert.Equal(0, oMgr.RunNow("Customers", ""))
      ' The counts stay at 3 and 1 after a second full run, which shows that the removed handlers
      ' were not called.
      Assert.Equal(3, iRecords)
      Assert.Equal(1, iCompleted)
   End Sub

   <Fact>
   Public Sub HandlerSettingTheCancelFlagStopsTheTask()
      Dim iRecords As Integer, sError As String = "", sMessage As String = ""
      Dim onRecord As OSMonitor20.__OSManager_RecordProcessedEventHandler =
         Sub(ByRef CurrentRecord As Integer, ByRef TotalRecords As Integer, ByRef bCancelRet As Boolean)
            iRecords += 1
            ' Cancelling on the first record stops the task after exactly one record.
            bCancelRet = True
         End Sub
      AddHandler oMgr.RecordProcessed, onRecord
      ' This handler cannot be removed, but xUnit builds a new instance, and so a new manager, for
      ' each test.
      AddHandler oMgr.TaskError, Sub(ByRef Message As String) sError = Message

      Assert.NotEqual(0, oMgr.RunNow("Orders", sMessage))
      Assert.Equal(1, iRecords)
      Assert.Equal("Task cancelled: Orders", sMessage)
      Assert.Equal(sMessage, sError)
      ' A cancelled task returns the service to idle, not to paused.
      Assert.Equal(OSMonitor20.OSMgrStateEnum.osStateIdle, oMgr.State)
   End Sub
End Class
