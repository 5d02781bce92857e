' Console entry point that either runs a named task through an OSMonitor20.OSManager or, for a
' "/PAUSE" or "/RESUME" switch, changes that manager's state, reporting the outcome through
' console text and the process exit code. Each path ends by terminating the process, so a switch
' never falls through to task execution. Exit code 0 means success, and the vbObjectError-based
' constants or the task's own result code signal failure.
Imports System.Threading

Module modMain

   Const ERC_BASE As Integer = vbObjectError

   ''' <summary>
   ''' Shares the value of ERC_BASE and also serves as the general failure code for an unknown
   ''' state, an unknown switch or a resume when not paused.
   ''' </summary>
   Const ERC_NO_ARGS As Integer = vbObjectError
   Const ERC_TIMEOUT As Integer = vbObjectError + 1
   Dim erc As Integer
   Dim mbDone As Boolean
   Dim oMgr As OSMonitor20.OSManager

   Sub Main()

      ' Counts one-second polls while a pause request is pending; it is never reset, so every
      ' pending-pause wait draws on the same 120-poll budget.
      Dim iCtr As Integer
      Dim oMgr As New OSMonitor20.OSManager
      Dim sCmd As String, sMessage As String = ""



      If Command() = "" Then
         Console.WriteLine("No task specified")
         erc = ERC_NO_ARGS
         Environment.Exit(erc)
         End

      ElseIf Left(Command(), 1) = "/" Then
         If UCase(Command()) = "/PAUSE" Then
            ' Only the pending-pause case loops back to re-read State; every other case terminates
            ' the process.
            Do
               Select Case oMgr.State
                  ' An idle service is reported as paused with exit 0 without calling Pause.
                  Case OSMonitor20.OSMgrStateEnum.osStateIdle
                     Console.WriteLine("Service paused")
                     Environment.Exit(0)
                     Exit Do

                  Case OSMonitor20.OSMgrStateEnum.osStateRunning

                     oMgr.Pause()
                     Console.WriteLine("Service paused")
                     Environment.Exit(0)
                     Exit Do

                  Case OSMonitor20.OSMgrStateEnum.osStatePaused
                     Console.WriteLine("Service paused")
                     Environment.Exit(0)
                     Exit Do

                  Case OSMonitor20.OSMgrStateEnum.osStatePauseRequest
                     ' Polls once a second until the request settles, then the outer loop
                     ' re-evaluates the new state; after 120 polls, about two minutes, it gives up
                     ' with ERC_TIMEOUT.
                     Do While oMgr.State = OSMonitor20.OSMgrStateEnum.osStatePauseRequest
                        Thread.Sleep(1000)
                        iCtr = iCtr + 1
                        If iCtr = 120 Then
                           Console.WriteLine("Error: Timeout waiting for service to complete task")
                           Environment.Exit(ERC_TIMEOUT)
                        End If
                     Loop

                  Case Else
                     Console.WriteLine("Error: Service state unknown")
                     Environment.Exit(ERC_NO_ARGS)
                     Exit Do

               End Select
            Loop

         ElseIf UCase(Command()) = "/RESUME" Then
            ' Continue is called only from the paused state; pending-pause, running and idle all
            ' give the error.
            If oMgr.State = OSMonitor20.OSMgrStateEnum.osStatePaused Then
               oMgr.Continue()
               Console.WriteLine("Service resumed")
               Environment.Exit(0)
            Else
               Console.WriteLine("Error: Service not paused")
               Environment.Exit(ERC_NO_ARGS)
            End If

         Else
            Console.WriteLine("Error: unknown command")
            Environment.Exit(ERC_NO_ARGS)

         End If
      End If

      ' Reached only for arguments not starting with "/", because every switch branch above exits
      ' the process.
      sCmd = Command()
      Try
         Console.WriteLine("Running task: " & sCmd)
         ' A nonzero result is the failure code, and sMessage then carries the text that is printed.
         erc = oMgr.RunNow(sCmd, sMessage)
         If erc <> 0 Then
            Console.WriteLine("Error: " & sMessage)
            Environment.Exit(erc)
         Else
            Console.WriteLine("Complete")
            End
         End If

      Catch ex As Exception
         ' The manager's "Invalid state" error is reworded as a busy service, and the exception's
         ' error number becomes the exit code.
         If Err.Description = "Invalid state" Then
            Console.WriteLine("Error: OpenSync Service is busy")
         Else
            Console.WriteLine("Error: " & Err.Description)
         End If
         erc = Err.Number
         Environment.Exit(erc)

      End Try
   End Sub
End Module
